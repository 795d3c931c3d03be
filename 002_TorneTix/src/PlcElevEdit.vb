Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

Public Class PlcElevEdit

    ''' <summary>
    ''' Key passed to ShowHelp to identify this form's help entry.
    ''' </summary>
    Private ObjKey As String = "PlcEdtElv"

    Private Sub CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit

        ' A red fore colour marks a cell as edited. TbrSav_Click uses it to decide which rows to
        ' write back, but it only checks column 3.
        sender.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The dark theme is applied only when DarkTheme reports True for the active editor.
        If DarkTheme(ActEdt) = True Then Call SetDark(Me, AppUseBlu)
#If DEBUG Then
#Else
        Me.Text = "MapWorks " & Me.Text
#End If
    End Sub

    Private Sub TbrSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSel.Click

        ' The form is hidden so the user can pick objects in the drawing. It is shown again at the
        ' end whether or not the selection succeeded.
        Call FormHide(ActEdt(), Me, False)
        Call ActEdt().WriteMessage(vbLf & "DS> Select Polylines ...")

        Dim PlgAno As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim PlgCol As New List(Of TypedValue)
        Dim PlgFil As SelectionFilter
        Dim PlgSet As PromptSelectionResult
        Dim PlgTyp As TypedValue
        Dim PlgEnt As Autodesk.AutoCAD.DatabaseServices.Polyline

        'find existing
        PlgTyp = New TypedValue(DxfCode.Start, "LWPOLYLINE")
        ' A single DXF start-type entry limits the picks to LWPOLYLINE entities, so every selected
        ' id opens as a Polyline.
        PlgCol.Add(PlgTyp)
        PlgFil = New SelectionFilter(PlgCol.ToArray)
        PlgSet = ActEdt().GetSelection(PlgFil)

        If PlgSet.Status = PromptStatus.OK Then

            Dim PlgIds As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)(PlgSet.Value.GetObjectIds)
            Dim Rowndx As Integer
            Using PlgTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs().TransactionManager.StartTransaction
                ' Rows are appended to whatever the grid already holds. Selecting the same
                ' polyline twice gives two rows for it.
                For Each PlgAno In PlgIds

                    PlgEnt = PlgAno.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' The column order is handle, area, length, elevation. Elevation lands at
                    ' index 3, which is the column TbrSav_Click reads.
                    Rowndx = WrkGrd.Rows.Add(PlgEnt.Handle.ToString, PlgEnt.Area, PlgEnt.Length, PlgEnt.Elevation)
                    ' The row Tag keeps the ObjectId so that save and show can reopen the same
                    ' entity later.
                    WrkGrd.Rows(Rowndx).Tag = PlgAno

                Next
                PlgTrn.Commit()
            End Using
            StaLbl.Text = "(" & PlgIds.Count & ") Objects Selected"

        End If

        Call FormShow(ActEdt(), Me, False)

    End Sub

    Private Sub TbrPrc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrc.Click

        For Each GrdSel As DataGridViewCell In WrkGrd.SelectedCells

            ' Read-only cells are skipped. Every other selected cell gets the chosen operation,
            ' for example a value of 10 with Multiply and 1.5 becomes 15.
            If GrdSel.ReadOnly = True Then Continue For
            Select Case TbrCmd.Text
                Case "Add" : GrdSel.Value += ToDouble(TbrVal.Text)
                Case "Divide" : GrdSel.Value /= ToDouble(TbrVal.Text)
                Case "Multiply" : GrdSel.Value *= ToDouble(TbrVal.Text)
                Case "Set" : GrdSel.Value = ToDouble(TbrVal.Text)
                Case "Subtract" : GrdSel.Value -= ToDouble(TbrVal.Text)
            End Select
            ' The cell is marked red even if TbrCmd.Text matches no case. That still flags its row
            ' for saving when it is in column 3.
            GrdSel.Style.ForeColor = Color.Red

        Next

    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click

        Dim Secid As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim Plyln As Autodesk.AutoCAD.DatabaseServices.Polyline
        Dim Elevst As Double

        Using locktr As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

            For RowSec = 0 To WrkGrd.RowCount - 1

                ' Only rows whose elevation cell is red are written back. Edits marked in other
                ' columns are not saved.
                If WrkGrd.Item(3, RowSec).Style.ForeColor = Color.Red Then

                    Secid = WrkGrd.Rows(RowSec).Tag
                    Plyln = Secid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    ' The cell value is converted implicitly to Double before it is assigned as
                    ' the new elevation.
                    Elevst = WrkGrd.Item(3, RowSec).Value
                    Plyln.Elevation = Elevst

                End If

            Next
            ' All elevation changes are committed together. If an exception occurs first, the
            ' transaction is disposed without commit and nothing is written.
            locktr.Commit()

        End Using

    End Sub

    Private Sub TbrSho_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSho.Click

        ' This counts selected cells, not rows, so exactly one cell must be selected.
        If WrkGrd.SelectedCells.Count <> 1 Then Call MsgBox("Select One Row!", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub

        Using locktr As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

            Dim PolyRc As Autodesk.AutoCAD.DatabaseServices.Polyline
            Dim Pltyid As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim PolyEx As Autodesk.AutoCAD.DatabaseServices.Extents3d
            Dim ObjPro As Autodesk.AutoCAD.EditorInput.PromptStringOptions
            Dim ObjRst As Autodesk.AutoCAD.EditorInput.PromptResult

            ' The row comes from the selected cell's row index, and its Tag holds the polyline's
            ' ObjectId.
            Pltyid = WrkGrd.Rows.Item(WrkGrd.SelectedCells(0).RowIndex).Tag
            PolyRc = Pltyid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            PolyEx = PolyRc.GeometricExtents

            Call FormHide(ActEdt, Me, False)
            Call ZoomWindow(ActEdt(), PolyEx.MinPoint, PolyEx.MaxPoint, 0.05F)

            PolyRc.Highlight()

            ObjPro = New Autodesk.AutoCAD.EditorInput.PromptStringOptions(vbCrLf & "DS> Press ENTER to continue:")
            ' The prompt only pauses while the polyline stays highlighted. The response is not
            ' examined.
            ObjRst = ActEdt.GetString(ObjPro)
            ' The highlight is removed before the form returns, so the drawing is left
            ' unhighlighted.
            PolyRc.Unhighlight()

            Call FormShow(ActEdt, Me, False)
            locktr.Commit()

        End Using

    End Sub

    Private Sub TbrHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrHlp.Click

        Call ShowHelp(ActEdt, ObjKey)

    End Sub

End Class
