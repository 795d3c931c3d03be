' Lets the user resize a circle interactively by dragging a distance from its fixed center.
' Sampler reads each cursor distance and keeps it as the new radius; Update then writes that
' radius to the circle and shows it in the status bar.
Imports cadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports cadDocMgr = Autodesk.AutoCAD.ApplicationServices.DocumentCollection
Imports cadDb = Autodesk.AutoCAD.DatabaseServices
Imports cadEd = Autodesk.AutoCAD.EditorInput
Imports cadGe = Autodesk.AutoCAD.Geometry
Imports cadGi = Autodesk.AutoCAD.GraphicsInterface

Friend Class CircleJig
    Inherits cadEd.EntityJig

    Private JigCir As cadDb.Circle
    ''' <summary>
    ''' Last accepted radius, which Sampler compares against each new reading.
    ''' </summary>
    Private JigRad As Double
    Private JigCen As cadGe.Point3d

    Public Sub New(ByVal UseCir As cadDb.Circle)
        MyBase.New(UseCir)
        'Set values
        JigCir = UseCir
        ' Seeded from the circle so that an unchanged first reading returns NoChange.
        JigRad = JigCir.Radius
        JigCen = JigCir.Center
    End Sub

    Protected Overrides Function Update() As Boolean
        JigCir.Radius = JigRad
        'Report the radius in the status bar
        cadApp.SetSystemVariable("MODEMACRO", JigCir.Radius.ToString("0.000"))
        Return True
    End Function

    Protected Overrides Function Sampler(ByVal JigPmt As cadEd.JigPrompts) As cadEd.SamplerStatus
        'Prompt for Radius
        Dim JigOpts As New cadEd.JigPromptDistanceOptions(vbLf & "DS> Radius:")
        'Set Base Pont
        JigOpts.BasePoint = JigCen
        ' The distance is measured from the circle's center, so the cursor reading becomes the
        ' radius.
        JigOpts.UseBasePoint = True
        'Refuse zero and negative values
        JigOpts.UserInputControls = cadEd.UserInputControls.NoZeroResponseAccepted Or cadEd.UserInputControls.NoNegativeResponseAccepted
        'Acquire Distance 
        Dim RadRslt As cadEd.PromptDoubleResult = JigPmt.AcquireDistance(JigOpts)
        'Do Tests
        Select Case RadRslt.Status
            Case cadEd.PromptStatus.OK
                ' Exact equality means no redraw is needed.
                If RadRslt.Value = JigRad Then
                    Sampler = cadEd.SamplerStatus.NoChange
                Else
                    JigRad = RadRslt.Value
                    Sampler = cadEd.SamplerStatus.OK
                End If
            Case Else
                ' Any status other than OK ends the jig.
                Sampler = cadEd.SamplerStatus.Cancel
        End Select
    End Function

End Class
