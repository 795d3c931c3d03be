' Lets the user pick lightweight polylines and erases each one whose elevation, rounded to three
' decimals, is not a whole multiple of the typed interval. SelPol_Click fills the shared id list
' and enables Accept; Accept_Click then opens each listed polyline for write inside one
' transaction. The interval text is loaded from the registry on load and written back on any
' close.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.Math

Public Class PlcIntermediate
    ''' <summary>
    ''' Replaced by each successful selection; Accept stays disabled until then, so it is never
    ''' processed empty.
    ''' </summary>
    Private OidLst As List(Of ObjectId) = New List(Of ObjectId)
    Private ObjKey As String = "PlcDelInt"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim ele, rem2 As Double
        ' Text that is not a number, or that rounds to 0, leaves the form open. CLng rounds
        ' fractions, so an entry of 2.5 gives 2.
        Dim rangeVal As Double
        If Not Double.TryParse(MajInt.Text, rangeVal) OrElse CLng(rangeVal) = 0 Then
            MajInt.Focus()
            Exit Sub
        End If
        Dim range As Integer = CLng(rangeVal)
        Dim docList As New Dictionary(Of String, String)
        Using mTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim drgPol As Polyline
            For Each pgonOid In OidLst
                drgPol = pgonOid.GetObject(OpenMode.ForWrite)
                ele = Round(drgPol.Elevation, 3)
                ' With interval 10, elevation 25.0004 rounds to 25, leaves 5 and is erased, while
                ' 30 leaves 0 and stays; 30.5 leaves 0.5 and is also erased.
                rem2 = ele Mod range
                If rem2 <> 0 Then
                    ' Remove it
                    drgPol.Erase()
                End If
            Next
            ' Erasures only persist once committed, so an exception inside the loop leaves every
            ' polyline in place.
            mTrans.Commit()
        End Using
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on Cancel too, so an unaccepted interval is still remembered.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "MajInt", MajInt.Text)
    End Sub


    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If ActEdt.DarkTheme Then
            GenForms.SetDark(Me, AppUseBlu)
        End If
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        MajInt.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "MajInt", "10")
        SelInf.Text = ""
        Accept.Enabled = False
        Cancel.Focus()
        DoEvents()
    End Sub


    Private Sub SelPol_Click(sender As Object, e As EventArgs) Handles SelPol.Click
        Dim BldSel As PromptSelectionResult
        Dim BldFlt As SelectionFilter
        Dim tv As New List(Of TypedValue)

        ' The form is hidden so the drawing can take the pick, then shown again whatever the
        ' result.
        Me.Hide()

        ActEdt.WriteMessage(vbLf & "DS> Select Polylines ...")

        tv.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        BldFlt = New SelectionFilter(tv.ToArray)
        BldSel = ActEdt.GetSelection(BldFlt)
        If BldSel.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            ' A cancelled or failed pick keeps the earlier list and Accept state.
            OidLst = New List(Of ObjectId)(BldSel.Value.GetObjectIds())
            SelInf.Text = "(" & Format(OidLst.Count) & ") Objects Selected"
            Accept.Enabled = True
        End If

        Me.Show()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
