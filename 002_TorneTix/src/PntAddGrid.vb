' A dialog that builds a rectangular grid of survey points over a northing and easting window at
' set spacings and posts them to the drawing in a chosen point group. On load it fills the
' elevation box with surface names and a default of 0.00, fills the group list with existing group
' names, and takes both spacings from SNAPUNIT. The pick button lets the user drag a window with
' snap set to those spacings and writes its bounds into the four extent boxes. Accept checks the
' fields, generates the points row by row, and either gives each a fixed elevation or samples a
' named surface at its location.
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenForms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports SupExtDictionary
Imports SupExtEditor
Imports SupExtDatabase
Imports SupExtCoordSystem

Public Class PntAddGrid
    ''' <summary>
    ''' Help topic key handed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PntAddGrd"

    Private Sub Accept_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Accept.Click
        ' All four extents must be filled and both spacings must be positive, because a zero step
        ' would never advance the For loops below.
        Dim InpOk As Boolean = True
        If LowNor.Text = "" Then
            InpOk = False
        End If
        If LowEas.Text = "" Then
            InpOk = False
        End If
        If HghNor.Text = "" Then
            InpOk = False
        End If
        If HghEas.Text = "" Then
            InpOk = False
        End If
        If IntVer.Text = "" Then
            InpOk = False
        ElseIf ToDouble(IntVer.Text) <= 0 Then
            InpOk = False
        End If
        If IntHor.Text = "" Then
            InpOk = False
        ElseIf ToDouble(IntHor.Text) <= 0 Then
            InpOk = False
        End If
        ' Text that is not numeric, or is numeric above 32767, is taken as a surface name; for
        ' example "12.5" gives every point that elevation, while a surface name is sampled per
        ' point.
        Dim UseSur As Boolean = False
        If IsNumeric(PntElv.Text) Then
            If ToDouble(PntElv.Text) > 32767 Then
                UseSur = True
            End If
        Else
            UseSur = True
        End If
        If InpOk Then
            Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim NewLst As New List(Of SurveyPoint)
                Dim LowNorVal As Double = ToDouble(LowNor.Text)
                Dim HghNorVal As Double = ToDouble(HghNor.Text)
                Dim IntVerVal As Double = ToDouble(IntVer.Text)
                Dim Nor As Decimal
                ' Decimal counters keep repeated steps exact, with no binary drift. Northing
                ' drives the rows and easting the columns. For example, low 100, high 120 and step
                ' 10 give 100, 110 and 120; the high bound is reached only when it falls on a
                ' step.
                For Nor = CDec(LowNorVal) To CDec(HghNorVal) Step CDec(IntVerVal)
                    Dim LowEasVal As Double = ToDouble(LowEas.Text)
                    Dim HghEasVal As Double = ToDouble(HghEas.Text)
                    Dim IntHorVal As Double = ToDouble(IntHor.Text)
                    Dim Eas As Decimal
                    For Eas = CDec(LowEasVal) To CDec(HghEasVal) Step CDec(IntHorVal)
                        Dim NewPnt As New SurveyPoint
                        NewPnt.Point = "<Auto>"
                        NewPnt.Northing = Nor
                        NewPnt.Easting = Eas
                        If Not UseSur Then
                            NewPnt.Elevation = ToDouble(PntElv.Text)
                        Else
                            ' Elevation is read from the surface named in PntElv at this point's
                            ' location.
                            NewPnt.Elevation = Surfaces.ElevAtPoint(NewPnt.Location, PntElv.Text)
                        End If
                        NewPnt.RawDescription = PntDes.Text
                        NewLst.Add(NewPnt)
                    Next
                Next
                ' The list is empty when a high bound is below its low bound, since a positive
                ' step then runs no iterations.
                If NewLst.Count > 0 Then
                    EchoString(ActEdt, "DS> Posting Points to Drawing ... ", False)
                    DoEvents()
                    ' The whole grid is posted in one call into the group named in PntGrp.
                    Points.Add(NewLst, False, PntGrp.Text)
                    EchoString(ActEdt, "DS> Posting Points to Drawing ... Done.", True)
                    DoEvents()
                Else
                    EchoString(ActEdt, "DS> No Qualifying Points Found !!!", True)
                    DoEvents()
                End If
                Tr.Commit()
                Close()
            End Using
            Close()
        Else
            ' The same message is shown when a spacing is zero or negative.
            MsgBox("One or more fields are blank", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
    End Sub

    Private Sub Cancel_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub MainForm_Load( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then
            Text = "MapWorks " & Text
        End If
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
            PntElv.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict))
            PntElv.Text = "0.00"
            ' The first existing group becomes the default selection, and the list is left empty
            ' when the drawing has none.
            Dim PntGrdNam As List(Of String) = Points.GroupNames
            If PntGrdNam.Count > 0 Then
                PntGrp.Items.AddRange(PntGrdNam.ToArray)
                PntGrp.Text = PntGrp.Items.Item(0)
            End If
            ' SNAPUNIT X becomes the easting spacing and Y the northing spacing, matching how the
            ' pick button writes them back.
            Dim SnapUnit As Point2d = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("SNAPUNIT")
            IntHor.Text = Format(SnapUnit.X, "0.00")
            IntVer.Text = Format(SnapUnit.Y, "0.00")
            Tr.Commit()
        End Using
    End Sub

    Private Sub PntPik_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles PntPik.Click
        FormHide(ActEdt, Me, False)
        ' Snap settings are saved so that snap can be forced on at the grid spacings, which makes
        ' the picked corners land on grid positions.
        Dim SnapMod As Short = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("SNAPMODE")
        Dim SnapUnit As Point2d = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("SNAPUNIT")
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("SNAPMODE", CShort(1))
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("SNAPUNIT", New Point2d(ToDouble(IntHor.Text), ToDouble(IntVer.Text)))
        If SnapMod = 0 Then
            EchoString(ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
        End If
        Dim PickOpt As New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim PickRes As PromptPointResult = ActEdt.GetPoint(PickOpt)
        If PickRes.Status = PromptStatus.OK Then
            Dim CornOpt As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", PickRes.Value)
            Dim CornRes As PromptPointResult = ActEdt.GetCorner(CornOpt)
            If CornRes.Status = PromptStatus.OK Then
                ' Extents3d orders the two corners whichever way the window was dragged; for
                ' example, corners (50,200) and (10,100) give low northing 100, low easting 10,
                ' high northing 200 and high easting 50.
                Dim WinExt As New Extents3d
                WinExt.AddPoint(PickRes.Value)
                WinExt.AddPoint(CornRes.Value)
                LowNor.Text = Format(WinExt.MinPoint.Y, "0.00")
                LowEas.Text = Format(WinExt.MinPoint.X, "0.00")
                HghNor.Text = Format(WinExt.MaxPoint.Y, "0.00")
                HghEas.Text = Format(WinExt.MaxPoint.X, "0.00")
            End If
        End If
        ' Both settings are restored even when either prompt was cancelled, and the form is shown
        ' again.
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("SNAPUNIT", SnapUnit)
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("SNAPMODE", SnapMod)
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ShoHlp_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
