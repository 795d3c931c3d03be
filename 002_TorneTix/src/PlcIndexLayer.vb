' A form that moves selected lightweight polylines onto one of two layers according to their
' elevation. On load it restores the saved major interval and fills both layer lists from the
' drawing. Selecting polylines hides the form, stores the picked object ids and enables Accept
' only when a selection succeeds. Accept resolves both layers, then sorts each stored polyline
' inside one transaction. Closing the form by any route saves the interval back to the registry.
Imports System.Collections.Generic
Imports System.Windows.Forms

' AutoCAD Namespaces
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class PlcIndexLayer

#Region " Form Variables "
    Private LayLst As List(Of String)
    ''' <summary>
    ''' Starts empty so Accept has nothing to process, though Accept stays disabled until a
    ''' selection succeeds anyway.
    ''' </summary>
    Private OidLst As List(Of ObjectId) = New List(Of ObjectId)
    Private ObjKey As String = "PlcLayInd"
#End Region

#Region " Accept "
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Initialize
        Dim MajIntVal As Integer = DotNetSupp.GenStrings.ToInteger(MajInt.Text)

        ' Transaction
        Using Trns As Transaction = ActDbs.TransactionManager.StartTransaction

            ' Get Layers
            Dim MajOid As ObjectId = LayerAdd(ActDbs, MajLay.Text, -1)
            Dim MinOid As ObjectId = LayerAdd(ActDbs, MinLay.Text, -1)

            ' Assign
            Dim PolObj As Polyline
            Dim PolZco As Double
            Dim PolDec As Double
            For Each Oid As ObjectId In OidLst

                ' Get Polyline Elevation
                PolObj = Oid.GetObject(OpenMode.ForWrite)
                ' Rounding to three decimals absorbs tiny elevation noise, so 120.0004 becomes
                ' 120.0 and still counts as a major contour.
                PolZco = Math.Round(PolObj.Elevation, 3)

                ' Major Contour
                PolDec = PolZco Mod MajIntVal
                ' With an interval of 10, 120 Mod 10 is 0 and goes to the major layer, while 125.5
                ' Mod 10 is 5.5 and goes to the minor layer. An interval of zero makes the Double
                ' Mod yield NaN, so every polyline lands on the minor layer.
                If PolDec = 0 Then
                    PolObj.LayerId = MajOid
                Else
                    PolObj.LayerId = MinOid
                End If

            Next

            ' Commit
            Trns.Commit()
        End Using

        ' Exit
        Close()
    End Sub
#End Region

#Region " Cancel "
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub
#End Region

#Region " Help Show "
    Private Sub HelpShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
#End Region

#Region " Main Form Register "
    ' Register Form
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Parameters
        RegPutValue("MapWorks", ObjKey, "MajInt", MajInt.Text)
    End Sub
#End Region

#Region " Main Load "
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Active Theme
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        ' Debug
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        ' Read Registry
        MajInt.Text = RegGetValue("MapWorks", ObjKey, "MajInt", "10")

        ' Read Layers
        Using Trns As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The layer table is read inside a transaction, which is committed even though nothing
            ' is changed.
            LayLst = LayerList(ActDbs, False)
            Trns.Commit()
        End Using

        ' Filter Layers
        LayLst.Sort()
        MajLay.Items.AddRange(LayLst.ToArray)
        ' The default names are set as text, so they show even when the drawing has no such
        ' layers.
        MajLay.Text = "CONTMAJ"
        MinLay.Items.AddRange(LayLst.ToArray)
        MinLay.Text = "CONTMIN"

        ' Parameters
        SelInf.Text = ""

        ' Accept
        Accept.Enabled = False

        ' Set Focus
        Cancel.Focus()
    End Sub
#End Region

#Region " Select Polylines "
    Private Sub SelPol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelPol.Click

        ' Hide
        Hide()

        ' Initialize
        ActEdt.WriteMessage(vbLf & "DS> Select Polylines ...")

        ' Area Filter
        Dim Flt As SelectionFilter
        Dim TypVal As New List(Of TypedValue) From {New TypedValue(DxfCode.Start, "LWPOLYLINE")}
        Flt = New SelectionFilter(TypVal.ToArray)

        ' Filter
        Dim Res As PromptSelectionResult = ActEdt.GetSelection(Flt)
        If Res.Status = PromptStatus.OK Then
            ' A cancelled or failed prompt leaves the previous list and the Accept state
            ' unchanged.
            OidLst = New List(Of ObjectId)(Res.Value.GetObjectIds)
            SelInf.Text = "(" & Format(OidLst.Count) & ") Objects Selected"
            Accept.Enabled = True
        End If

        ' Reshow
        Show()
    End Sub
#End Region

End Class
