' Shows and edits the key/value data attached to one selected drawing entity, in a floating form.
' SelChanged runs on implied-selection changes in each hooked document. When exactly one object is
' picked, it lists that entity's data tables in TblNam, and picking a table fills WrkGrd through
' FillDataGrid. ObjSav_Click writes the grid back with EntityData.SetDataDict, can copy matching
' values into block attributes, and deletes the DSMW_XDATA xdata when the grid is empty. ActOid
' and XdaAct carry the current entity and whether its table allows row edits between selection,
' filling, saving and button updates. Handlers added at load are removed on dispose.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Class EntDataFloat

    ''' <summary>
    ''' Current single selected entity; it is reset to Null whenever the selection is not exactly
    ''' one object, which makes FillDataGrid and ObjSav_Click do nothing.
    ''' </summary>
    Private ActOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Used both as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "EntDatEdt"
    ''' <summary>
    ''' True when the chosen table name starts with "XD"; only then can rows be added, inserted or
    ''' deleted.
    ''' </summary>
    Private XdaAct As Boolean = False

#Region "Clip Board"

    Private Sub ClpCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCut.Click
        DotNetSupp.GenDataGrid.Cut(WrkGrd)
    End Sub

    Private Sub ClpCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCpy.Click
        DotNetSupp.GenDataGrid.Copy(WrkGrd)
    End Sub

    Private Sub ClpPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpPst.Click
        DotNetSupp.GenDataGrid.Paste(WrkGrd)
    End Sub

#End Region

#Region "Export Data"

    Private Sub ExpExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpExl.Click
        DotNetSupp.GenDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    Private Sub ExpTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpTbl.Click
        ' The table export runs from a form event rather than a command, so the active document is
        ' locked for its duration.
        Using lck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument
            SupExtDataGrid.SendToTable(WrkGrd)
        End Using
    End Sub

    Private Sub ExpWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpWrd.Click
        DotNetSupp.GenDataGrid.SendToWord(WrkGrd, False)
    End Sub

#End Region

#Region "Events"

    Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' Documents opened after the form loads get the same selection handler as the active one.
        AddDocEvents(e.Document)
    End Sub

    Private Sub MainForm_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Removes the handlers added in MainForm_Load and AddDocEvents, so no document event calls
        ' into the disposed form.
        RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        For Each OpnDoc As Document In Application.DocumentManager
            RemoveHandler OpnDoc.ImpliedSelectionChanged, AddressOf SelChanged
        Next
        ' Stored so MainForm_Load can restore the checkbox next time.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "SynAtt", SynAtt.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt()) Then DotNetSupp.GenForms.SetDark(Me, AppUseBlu)

        If Not System.Diagnostics.Debugger.IsAttached Then
            ' The title prefix is added only when no debugger is attached.
            Text = "MapWorks " & Text
        End If

        AddHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        ' Only the active document is hooked here; documents created later are hooked through
        ' DocCreated.
        AddDocEvents(Application.DocumentManager.MdiActiveDocument)

        SynAtt.Checked = CBool(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "SynAtt", False))

        ' Called directly with Nothing arguments so the form reflects whatever is already selected
        ' when it opens.
        SelChanged(Nothing, Nothing)

    End Sub

    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the table combo filling the grid width to the right of its label, with a 10 pixel
        ' margin.
        TblNam.Width = WrkGrd.Width - TblLbl.Width - 10
        WrkGrd.AutoResizeColumns()
    End Sub

    Private Sub ObjSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSav.Click

        ' Nothing is written when no single entity is active.
        If ActOid.IsValid Then

            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                Using Doclck As DocumentLock = ActDoc.LockDocument

                    Dim ActEnt As Entity = ActOid.GetObject(OpenMode.ForWrite)

                    ' A non-empty grid is written as the table's data; an empty grid instead
                    ' removes the entity's DSMW_XDATA xdata, whichever table is shown.
                    If WrkGrd.Rows.Count > 0 Then

                        ' Keys compare case-insensitively, so two rows named "Name" and "NAME"
                        ' make Add throw.
                        Dim DatDct As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

                        Dim Key As String
                        Dim Val As String

                        For Ctr As Integer = 0 To CInt(WrkGrd.Rows.Count - 1)
                            Key = WrkGrd.Rows(Ctr).Cells(0).Value.ToString.Trim
                            Val = ""
                            ' An empty value cell is saved as an empty string.
                            If WrkGrd.Rows(Ctr).Cells(1).Value <> Nothing Then
                                Val = WrkGrd.Rows(Ctr).Cells(1).Value.ToString.Trim
                            End If
                            ' Resets the red colour that WrkGrd_CellEndEdit gives edited cells,
                            ' marking the values as saved.
                            If DarkTheme(ActEdt()) Then
                                WrkGrd.Item(1, Ctr).Style.ForeColor = Color.FromArgb(240, 240, 240)
                            Else
                                WrkGrd.Item(1, Ctr).Style.ForeColor = SystemColors.WindowText
                            End If
                            DatDct.Add(Key, Val)
                        Next

                        EntityData.SetDataDict(ActOid, TblNam.Text, DatDct)

                        'Synchronize Attributes - only if Block

                        If TypeOf ActEnt Is BlockReference Then

                            ' Attribute sync applies only to block references and only when the
                            ' user has ticked the box.
                            If SynAtt.Checked Then

                                Dim Fnd As Boolean = False

                                Dim ActBrf As BlockReference = ActEnt

                                ' Only attribute tags that also appear as field names get new
                                ' values; other attributes keep theirs.
                                Dim AttDct As Dictionary(Of String, String) = ActBrf.GetAttributes

                                For Each kvp As KeyValuePair(Of String, String) In DatDct
                                    If AttDct.ContainsKey(kvp.Key) Then
                                        AttDct(kvp.Key) = DatDct(kvp.Key)
                                        Fnd = True
                                    End If
                                Next

                                ' Attributes are written back only if at least one tag matched.
                                ' With fields A and B and attributes B and C, only B changes.
                                If Fnd Then ActBrf.SetAttributes(AttDct)

                            End If

                        End If

                    Else

                        ActEnt.XdataDelete("DSMW_XDATA")

                    End If

                End Using

                ' Commits the data write, attribute sync or xdata deletion together; this runs
                ' after the document lock is released.
                ActTrn.Commit()

            End Using

            StaLab.Text = "(1) Object Saved"

        End If

    End Sub

    Private Sub PrtDat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrtDat.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub RowAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowAdd.Click

        ' InputBox returns an empty string on cancel, so the length check skips adding.
        Dim Val As String = InputBox("Field Name", "Extended Data")

        If Val.Length > 0 Then

            Dim Rtn As Integer = -1

            For Ctr As Integer = 0 To CInt(WrkGrd.Rows.Count - 1)
                ' Field names are compared upper-cased, so a case-only duplicate is rejected here
                ' before saving.
                If WrkGrd.Item(0, Ctr).Value.ToString.ToUpper = Val.ToUpper Then
                    Rtn = Ctr
                    Exit For
                End If
            Next

            If Rtn = -1 Then
                WrkGrd.Rows.Add(New Object() {Val, ""})
                ' Scrolls so the newly appended row is visible.
                WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.RowCount - 1
            Else
                WrkGrd.FirstDisplayedScrollingRowIndex = Rtn
                MsgBox("Field Already Exists", MsgBoxStyle.Exclamation, Text)
            End If

            WrkGrd.BeginEdit(False)

        End If

        WrkGrd.Focus()

    End Sub

    Private Sub RowDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowDel.Click
        DotNetSupp.GenDataGrid.RowDelete(WrkGrd)
    End Sub

    Private Sub RowDwn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowDwn.Click
        DotNetSupp.GenDataGrid.MoveRowsDown(WrkGrd)
    End Sub

    Private Sub RowIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowIns.Click

        Dim Val As String = InputBox("Field Name", "Extended Data")

        ' Uses GenStrings.IsValid instead of the length check used by RowAdd_Click.
        If DotNetSupp.GenStrings.IsValid(Val) Then

            Dim Rtn As Integer = -1

            For Ctr As Integer = 0 To CInt(WrkGrd.Rows.Count - 1)
                If WrkGrd.Item(0, Ctr).Value.ToString.ToUpper = Val.ToUpper Then
                    Rtn = Ctr
                    Exit For
                End If
            Next

            If Rtn = -1 Then
                ' After the insert, the current row sits one index lower, so index - 1 addresses
                ' the new blank row. With row 3 current, the blank goes in at 3 and the name is
                ' written to row 3.
                WrkGrd.Rows.Insert(WrkGrd.CurrentRow.Index, 1)
                WrkGrd.Item(0, WrkGrd.CurrentRow.Index - 1).Value = Val
                WrkGrd.Item(1, WrkGrd.CurrentRow.Index - 1).Value = ""
                WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.CurrentRow.Index - 1
            Else
                WrkGrd.FirstDisplayedScrollingRowIndex = Rtn
                MsgBox("Field Already Exists", MsgBoxStyle.Exclamation, Text)
            End If

            WrkGrd.BeginEdit(False)

        End If

        WrkGrd.Focus()

    End Sub

    Private Sub RowUpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowUpp.Click
        DotNetSupp.GenDataGrid.MoveRowsUp(WrkGrd)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub SrtAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrtAsc.Click
        ' Sorts on the field name column, ascending.
        DotNetSupp.GenDataGrid.Sort(WrkGrd, 0, "A")
    End Sub

    Private Sub TblNam_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblNam.SelectedIndexChanged
        ' Changing the table reloads the grid from the entity.
        FillDataGrid()
    End Sub

    Private Sub WrkGrd_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit
        ' Red marks edited cells whose values are not yet saved; ObjSav_Click restores the normal
        ' colour.
        WrkGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub

    Private Sub WrkGrd_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEnter
        StaLab.Text = "(1) Objects Selected"
    End Sub

    Private Sub WrkGrd_RowsAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles WrkGrd.RowsAdded
        ' Button states follow the row count, so they are refreshed on every add and remove.
        ResGrdButtons()
    End Sub

    Private Sub WrkGrd_RowsRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles WrkGrd.RowsRemoved
        ResGrdButtons()
    End Sub

#End Region

#Region "Subroutines"

    Private Sub AddDocEvents(ByRef PrcDoc As Document)
        ' Paired with the RemoveHandler loop in MainForm_Disposed.
        AddHandler PrcDoc.ImpliedSelectionChanged, AddressOf SelChanged
    End Sub

    Private Sub ResGrdButtons()

        Dim GrdCnt As Boolean = WrkGrd.RowCount > 0

        ' An empty grid can still be saved on an xdata table, which removes the xdata.
        ObjSav.Enabled = GrdCnt OrElse XdaAct

        ' Row structure can change only on xdata tables.
        RowAdd.Enabled = XdaAct
        RowIns.Enabled = XdaAct
        RowDel.Enabled = XdaAct

        ' These actions need at least one row.
        RowUpp.Enabled = GrdCnt
        RowDwn.Enabled = GrdCnt

        SrtAsc.Enabled = GrdCnt
        PrtDat.Enabled = GrdCnt
        ExpTbl.Enabled = GrdCnt
        ExpWrd.Enabled = GrdCnt
        ExpExl.Enabled = GrdCnt
        ClpCut.Enabled = GrdCnt
        ClpCpy.Enabled = GrdCnt
        ClpPst.Enabled = GrdCnt

    End Sub

    Private Sub FillDataGrid()

        If ActOid.IsValid Then

            ' Clearing first keeps rows from a previously shown table out of the grid.
            WrkGrd.Rows.Clear()
            WrkGrd.Enabled = True

            Dim DatDct As Dictionary(Of String, String) = EntityData.GetDataDict(ActOid, TblNam.Text)

            For Each KvpFld As KeyValuePair(Of String, String) In DatDct
                WrkGrd.Rows.Add(New Object() {KvpFld.Key, KvpFld.Value})
            Next

            ' The "XD" prefix marks an xdata table, as in the fallback name "XD¦DSMW_XDATA" added
            ' by SelChanged.
            XdaAct = CBool(IIf(TblNam.Text.StartsWith("XD"), True, False))

            ' Sets the same three buttons ResGrdButtons does, because XdaAct may change here
            ' without any row being added.
            RowAdd.Enabled = XdaAct
            RowDel.Enabled = XdaAct
            RowIns.Enabled = XdaAct

            WrkGrd.Focus()

        End If

    End Sub

    Private Sub SelChanged(ByVal sender As Object, ByVal e As EventArgs)

        ' The table list is rebuilt on each selection change.
        TblNam.Items.Clear()

        Dim Valid As Boolean = False

        StaLab.Text = "(0) Objects Selected"

        ' Reads the pickfirst selection, which is the set of objects selected before any command
        ' runs.
        Dim PrmSlt As PromptSelectionResult = ActEdt.SelectImplied

        If PrmSlt.Value IsNot Nothing Then

            Dim SltSet As SelectionSet = PrmSlt.Value
            Dim OidCol As New ObjectIdCollection(SltSet.GetObjectIds)

            StaLab.Text = "(" & OidCol.Count.ToString & ") Objects Selected"

            ' Only a single selected object is edited; a multiple selection falls through to the
            ' invalid branch.
            If OidCol.Count = 1 Then

                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                    Using ActDln As DocumentLock = ActDoc.LockDocument

                        ActOid = OidCol.Item(0)

                        Dim LstStr As List(Of String) = EntityData.TableList(ActOid)

                        TblNam.Items.AddRange(LstStr.ToArray)

                        ' An entity with no tables still gets an xdata table entry, so new fields
                        ' can be entered for it.
                        If TblNam.Items.Count = 0 Then TblNam.Items.Add("XD¦DSMW_XDATA")

                        ' Setting the index raises TblNam_SelectedIndexChanged, which fills the
                        ' grid while the transaction and lock are still open.
                        TblNam.SelectedIndex = 0

                        ' Attribute sync is offered only for block references.
                        If ActOid.ObjectClass.Name = "AcDbBlockReference" Then
                            SynAtt.Enabled = True
                        Else
                            SynAtt.Enabled = False
                        End If

                    End Using

                End Using

                WrkGrd.Enabled = True
                TooBar.Enabled = True
                ' Runs after FillDataGrid has set XdaAct, so the button states match the chosen
                ' table.
                ResGrdButtons()

                Valid = True

            End If

        End If

        ' With no selection or a multiple selection, the grid and toolbar are disabled and the
        ' active entity is cleared.
        If Not Valid Then

            WrkGrd.Rows.Clear()
            WrkGrd.Enabled = False
            TooBar.Enabled = False

            ActOid = ObjectId.Null

        End If

    End Sub

#End Region

End Class
