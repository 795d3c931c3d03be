' Event handlers for a form that sets up how shapefile data is imported into the active AutoCAD
' drawing and exported from it. On load, each control is restored from values stored under
' "MapWorks" and ObjKey, and the folder fields are filled from the drawing's path. Each import
' grid row holds a file, a draw code and a properties string. The property grid edits that string
' for the current row: ImportMainToGrid splits it into rows, and ImportGridToMain writes the rows
' back. Import settings are saved to, and loaded from, files as a table with Fil, Drw and Prp
' columns.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp

Partial Public Class MapShapeMan
    Inherits System.Windows.Forms.Form

#Region " Main Form "

    ''' <summary>
    ''' Each saved setting is read with a default, so a first run still gets usable values. DwgFol
    ''' must be filled before ImpFol, ExpFol and the default for TrnSmt are built from it. IsInit is
    ''' cleared only after every control has been filled.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Apply theme color
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The product prefix is added only when no debugger is attached.
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        'Restore window position
        VerSpl.SplitterDistance = GenRegistry.RegGetValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)

        'Add properties
        DrwCol.Items.AddRange(BuildDrawCodes.ToArray)

        'Import controls
        ImpHyp.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ImpHyp", True)
        ImpGrp.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ImpGrp", True)
        ImpUpd.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ImpUpd", True)

        'Export controls
        ExpChd.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ExpChd", True)
        ExpChp.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ExpChp", True)
        ExpChl.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ExpChl", True)
        ExpNum.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ExpNum", True)

        'Review controls
        RevSiz.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "LabSiz", "8")
        ' The label size is stored under the key "LabSiz", not under the control's own name.
        RevSpl.SplitterDistance = GenRegistry.RegGetValue("MapWorks", ObjKey, "RevSpl", RevSpl.Panel1.Height)
        ' The zoom buffer is read back as text, and "50.0" is used when nothing has been stored.
        RevZom.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "ZomBuf", "50.0")

        'Project file names
        DwgFol.Text = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
        ' No separator is added, so the path must already end in one; for example "C:\Jobs\" gives
        ' "C:\Jobs\Import".
        ImpFol.Text = DwgFol.Text & "Import"
        ExpFol.Text = DwgFol.Text & "Export"

        'Tab locations
        Dim TabPag As String = GenRegistry.RegGetValue("MapWorks", ObjKey, "TabPag", "TabImp")
        ' The tab page is looked up by the name that was stored, and "TabImp" is used when none
        ' was stored.
        TabCon.SelectTab(TabCon.TabPages(TabPag))
        ' By default the settings file is Settings.smt in the drawing folder.
        TrnSmt = GenRegistry.RegGetValue("MapWorks", ObjKey, "TrnSmt", DwgFol.Text & "Settings.smt")

        'Adjust all controls
        MainForm_Resize(Nothing, Nothing)

        'Import settings
        If IO.File.Exists(TrnSmt) Then GenDataGrid.FileLoad(TrnGrd, "", TrnSmt)

        'Turn on preview
        Me.KeyPreview = True
        ' The review panel is cleared before the form is first shown.
        DotNetSupp.GenPanel.ClearAll(DwgVue)
        TabCon.Focus()
        IsInit = False

    End Sub

    ''' <summary>
    ''' This runs on both Shown and Resize, and it redraws only while the review tab is active.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown, Me.Resize

        'Redraw review
        If TabCon.SelectedTab.Name = "TabRev" Then DotNetSupp.GenPanel.RedrawAll(DwgVue)

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        'Show help file
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' The folder frame is hidden on the review tab and shown on every other tab.
    ''' </summary>
    Private Sub TabCon_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabCon.SelectedIndexChanged

        'Adjust controls
        If TabCon.SelectedTab.Name = "TabRev" Then
            FolFrm.Visible = False
        Else
            FolFrm.Visible = True
        End If

    End Sub

#End Region
#Region " Fields "

    ''' <summary>
    ''' Column 0 of FldGrd is the check column that these three buttons set.
    ''' </summary>
    Private Sub FldAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldAll.Click

        'Check all fields
        For Row As Integer = 0 To FldGrd.RowCount - 1
            FldGrd.Item(0, Row).Value = True
        Next

    End Sub

    ''' <summary>
    ''' A checkbox click is committed at once, without waiting for the cell to lose focus. ImpGrd is
    ''' then refreshed so it shows the new field choice.
    ''' </summary>
    Private Sub FldGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged

        'Commit end click on check box
        If FldGrd.IsCurrentCellDirty AndAlso _
            FldGrd.Columns.Item(FldGrd.CurrentCell.ColumnIndex).CellType.Equals(GetType(DataGridViewCheckBoxCell)) Then
            FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            ImpGrd.Refresh()
        End If

    End Sub

    Private Sub FldInv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldInv.Click

        'Invert all fields
        For Row As Integer = 0 To FldGrd.RowCount - 1
            ' Each row's check value is flipped separately from its current state.
            FldGrd.Item(0, Row).Value = Not FldGrd.Item(0, Row).Value
        Next

    End Sub

    Private Sub FldNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldNon.Click

        'Uncheck all fields
        For Row As Integer = 0 To FldGrd.RowCount - 1
            FldGrd.Item(0, Row).Value = False
        Next

    End Sub

    ''' <summary>
    ''' Each "[key]" token in the text is replaced by the matching value from the dictionary. For
    ''' example, "Pole [Id]" with Id=12 gives "Pole 12". Tokens with no key in the dictionary stay
    ''' unchanged.
    ''' </summary>
    Private Function FieldParse(ByVal FldTxt As String, ByVal DatDic As System.Collections.Generic.Dictionary(Of String, String)) As String

        'Copy original
        Dim RetVal As String = FldTxt

        'Replace all keys with corresponding data
        Dim NewKey As String
        For Each sKVP As KeyValuePair(Of String, String) In DatDic
            NewKey = "[" & sKVP.Key & "]"
            If RetVal.Contains(NewKey) Then RetVal = RetVal.Replace(NewKey, sKVP.Value)
        Next

        'Return value
        Return RetVal

    End Function

#End Region
#Region " Import "

    Private Sub ImpExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpExl.Click

        'Export to excel
        GenDataGrid.SendToExcel(ImpGrd, True)

    End Sub

    ''' <summary>
    ''' Every dirty cell is committed, not only checkboxes, so a combo box choice takes effect as
    ''' soon as it is made.
    ''' </summary>
    Private Sub ImpGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImpGrd.CurrentCellDirtyStateChanged

        'Keep track of changes in setting controls
        If ImpGrd.IsCurrentCellDirty Then
            ImpGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            ImpGrd.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' The empty handler stops the default DataGridView error dialog, for example when a cell value
    ''' is not among the combo box items.
    ''' </summary>
    Private Sub ImpGrd_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ImpGrd.DataError
        'Override standard error handling
    End Sub

    ''' <summary>
    ''' Although the method is named for loading, it handles ImpImp.Click; the user picks an .smi
    ''' file in a dialog.
    ''' </summary>
    Private Sub ImpLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpImp.Click

        'Import settings from file
        Using OpnDlg As New OpenFileDialog
            OpnDlg.Filter = "Shapefile Import Settings (*.smi)|*.smi"
            OpnDlg.Title = "Select Load File"
            If OpnDlg.ShowDialog = DialogResult.OK Then ImportLoadSet(OpnDlg.FileName)
        End Using

    End Sub

    Private Sub ImpPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpPrt.Click

        'Export to brower
        SupExtDataGrid.SendToBrowser(ImpGrd)

    End Sub

    ''' <summary>
    ''' This handles ImpExp.Click and writes the current grid to the .smi file the user chooses.
    ''' </summary>
    Private Sub ImpSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpExp.Click

        'Export settings to file
        Using SavDlg As New SaveFileDialog
            SavDlg.Filter = "Shapefile Import Settings (*.smi)|*.smi"
            SavDlg.Title = "Specify Save File"
            If SavDlg.ShowDialog = DialogResult.OK Then ImportSaveSet(SavDlg.FileName)
        End Using

    End Sub

    Private Sub ImpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpSel.Click

        'Select import folder
        Using FldBrs As New FolderBrowserDialog
            FldBrs.Description = "Select Folder"
            FldBrs.ShowNewFolderButton = False
            ' The browser starts at the drawing folder. The chosen path replaces ImpFol only when
            ' the user presses OK.
            FldBrs.RootFolder = Environment.SpecialFolder.MyComputer
            FldBrs.SelectedPath = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
            FldBrs.Description = FldBrs.SelectedPath
            Dim RetVal As DialogResult = FldBrs.ShowDialog(Me)
            If RetVal = Windows.Forms.DialogResult.OK Then ImpFol.Text = FldBrs.SelectedPath
        End Using

    End Sub

    Private Sub ImpTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpTbl.Click

        'Export to table
        SupExtDataGrid.SendToTable(ImpGrd)

    End Sub

    Private Sub ImpWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpWrd.Click

        'Export to word
        GenDataGrid.SendToWord(ImpGrd, True)

    End Sub

#End Region
#Region " Properties "

    ''' <summary>
    ''' When a property row is current, its name and value are overwritten; otherwise a new row is
    ''' added. CurrentCell is then cleared so the next add creates a new row. The result is written
    ''' back to the import grid at once.
    ''' </summary>
    Private Sub PrpAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrpAdd.Click

        'Data validation
        If Not GenStrings.IsValid(PrpNam.Text) OrElse _
            Not GenStrings.IsValid(PrpVal.Text) Then Exit Sub

        'Add/update data row
        If PrpGrd.CurrentCell IsNot Nothing Then
            PrpGrd.Item(0, PrpGrd.CurrentCell.RowIndex).Value = PrpNam.Text
            PrpGrd.Item(1, PrpGrd.CurrentCell.RowIndex).Value = PrpVal.Text
        Else
            PrpGrd.Rows.Add(PrpNam.Text, PrpVal.Text)
        End If

        'Reset grid and controls
        PrpGrd.CurrentCell = Nothing
        Call ImportGridToMain()
        PrpNam.SelectedIndex = -1
        PrpVal.SelectedIndex = -1

    End Sub

    Private Sub PrpDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrpDel.Click

        'Delete current row
        If PrpGrd.SelectedRows.Count = 1 Then
            GenDataGrid.RowDelete(PrpGrd)
            Call ImportGridToMain()
        End If

    End Sub

    Private Sub PrpGrd_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles PrpGrd.DataError
        'Override standard error handling
    End Sub

    Private Sub PrpGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrpGrd.CurrentCellDirtyStateChanged

        'Auto update properties
        If PrpGrd.IsCurrentCellDirty Then PrpGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)

    End Sub

    Private Sub PrpUpd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrpUpd.Click

        'Manual updating of properties
        Call ImportGridToMain()

    End Sub

    ''' <summary>
    ''' The property rows are joined into a "name:value" string stored on the current import row.
    ''' Colons are removed from names and values because the colon is the separator; this also
    ''' removes the trailing colon that ImportMainToGrid shows. For example, ("Type:", "Pole") and
    ''' ("Size:", "10") become "Type:Pole" and "Size:10" on separate lines. ImpGrd must have a
    ''' current cell.
    ''' </summary>
    Private Sub ImportGridToMain()

        'Initialize
        Dim PrpStr As String = ""

        'Extract all properties
        For Row As Integer = 0 To PrpGrd.RowCount - 1
            Dim sNam As String = PrpGrd.Item(0, Row).Value.ToString.Replace(":", "")
            Dim sVal As String = PrpGrd.Item(1, Row).Value.ToString.Replace(":", "")
            ' A newline is added only before the second and later entries.
            PrpStr &= IIf(GenStrings.IsValid(PrpStr), Environment.NewLine, "")
            PrpStr &= sNam & ":" & sVal
        Next

        'Assign to cell
        ImpGrd.Item(PrpCol.Index, ImpGrd.CurrentCell.RowIndex).Value = PrpStr

    End Sub

    ''' <summary>
    ''' A hyperlink is attached only when the option is checked and the source data has a non-empty
    ''' Photo entry. Only the file name part of Photo is used, and it is searched for recursively
    ''' under the drawing folder.
    ''' </summary>
    Public Sub ImportHyperCheck(ByRef AddEnt As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal SrcDic As Generic.Dictionary(Of String, String))

        'Add hyperlink if it exists & is valid
        If Not ImpHyp.Checked OrElse Not SrcDic.ContainsKey("Photo") OrElse Not GenStrings.IsValid(SrcDic.Item("Photo")) Then Exit Sub

        'Initialize name
        Dim Fullnam As String = IO.Path.GetFileName(SrcDic.Item("Photo")).Replace("/", "\")

        'Look for any matching file
        Dim FilLst As New List(Of String)(IO.Directory.GetFiles(DwgFol.Text, Fullnam, IO.SearchOption.AllDirectories))

        'Only a single matching file is linked
        If FilLst.Count <> 1 Then Exit Sub

        'Build path relative to the drawing
        Dim HypNam As String = GenSystem.GetRelativePath(SupExtEditor.DwgFull(SupExtEditor.ActEdt), FilLst.Item(0))

        'Add matching files
        Using HypCol As HyperLinkCollection = AddEnt.Hyperlinks()
            Using HypLnk As New HyperLink
                HypLnk.Name = HypNam
                HypLnk.Description = IO.Path.GetFileNameWithoutExtension(HypNam)
                HypCol.Add(HypLnk)
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Saved rows are matched to grid rows by their Fil value. Saved rows with no matching grid row
    ''' are ignored, and only the first match is updated. A saved draw code that DrwCol does not
    ''' hold is skipped, so the current choice is kept.
    ''' </summary>
    Private Sub ImportLoadSet(ByVal FilNam As String)

        'Initialize
        Dim ImpDat As New Data.DataTable("SET-SMI")

        'Retrieve actions and settings from database
        GenDataTable.LoadData(ImpDat, FilNam)

        'Process all actions
        For Each DatRow As Data.DataRow In ImpDat.Rows

            'Look for existing entry
            For Row As Integer = 0 To ImpGrd.RowCount - 1

                If ImpGrd.Item(FilCol.Index, Row).Value.Equals(DatRow("Fil")) Then

                    'Update all controls
                    If DrwCol.Items.Contains(DatRow("Drw")) Then ImpGrd.Item(DrwCol.Index, Row).Value = DatRow("Drw")
                    ImpGrd.Item(PrpCol.Index, Row).Value = DatRow("Prp")
                    For Col As Integer = 1 To ImpGrd.ColumnCount - 1
                        ' Empty database values from the file become empty strings, so later code
                        ' that calls ToString on the cells gets text.
                        If IsDBNull(ImpGrd.Item(Col, Row).Value) Then ImpGrd.Item(Col, Row).Value = ""
                    Next

                    'Stop loop
                    Exit For

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' This is the reverse of ImportGridToMain: the current row's properties string is split and
    ''' shown as rows, with each key followed by a colon.
    ''' </summary>
    Private Sub ImportMainToGrid()

        'Populate property grid when working row in grid changes
        If ImpGrd.CurrentCell Is Nothing Then Exit Sub
        PrpGrd.Rows.Clear()

        'Retrieve properties and create dictionary
        Dim PrpTxt As String = ImpGrd.Item(PrpCol.Index, ImpGrd.CurrentCell.RowIndex).FormattedValue.Trim()

        'Add properties to grid
        If GenStrings.IsValid(PrpTxt) Then
            Dim PrpDic As Generic.Dictionary(Of String, String) = ImportPropToDict(PrpTxt)
            For Each sKVP As Generic.KeyValuePair(Of String, String) In PrpDic
                PrpGrd.Rows.Add(sKVP.Key & ":", sKVP.Value)
            Next
        End If

        'Reset current cell to force commit when moving through properties grid
        PrpGrd.CurrentCell = Nothing

    End Sub

    ''' <summary>
    ''' Newlines are turned into pipes, so either character can separate entries. Each entry is
    ''' split at a colon into a key and a value. For example, "Type:Pole|Size:10" gives Type=Pole
    ''' and Size=10. Dictionary.Add throws on a repeated key.
    ''' </summary>
    Private Function ImportPropToDict(ByVal PrpStr As String) As Generic.Dictionary(Of String, String)

        'Initialize
        Dim SplStr As Generic.List(Of String)
        Dim PrpDic As New Generic.Dictionary(Of String, String)
        Dim PrpKey As String, PrpVal As String

        'Split by pipe character
        PrpStr = PrpStr.Replace(Environment.NewLine, "|")
        SplStr = New Generic.List(Of String)(PrpStr.Split("|"c))

        'Extract key & value into dictionary
        For Each sStr As String In SplStr
            PrpKey = GenStrings.SplitFirst(sStr, ":").Trim
            PrpVal = GenStrings.SplitLast(sStr, ":").Trim
            PrpDic.Add(PrpKey, PrpVal)
        Next

        'Return properties
        Return PrpDic

    End Function

    ''' <summary>
    ''' One table row is written for each grid row, with the Fil, Drw and Prp column names that
    ''' ImportLoadSet reads.
    ''' </summary>
    Private Sub ImportSaveSet(ByVal FilNam As String)

        'Create output table
        Dim ImpDat As New Data.DataTable("SET-SMI")
        ImpDat.Columns.Add("Fil", GetType(String))
        ImpDat.Columns.Add("Drw", GetType(String))
        ImpDat.Columns.Add("Prp", GetType(String))

        'Process all actions
        For Row As Integer = 0 To ImpGrd.RowCount - 1

            Dim NewRow As Data.DataRow = ImpDat.Rows.Add()
            NewRow.Item("Fil") = ImpGrd.Item(FilCol.Index, Row).Value
            NewRow.Item("Drw") = ImpGrd.Item(DrwCol.Index, Row).Value
            NewRow.Item("Prp") = ImpGrd.Item(PrpCol.Index, Row).Value

        Next

        'Save data
        GenDataTable.SaveData(ImpDat, FilNam)

    End Sub

#End Region
#Region " Export "

    ''' <summary>
    ''' Only the top-level nodes of ExpNod are changed; child nodes keep their check state.
    ''' </summary>
    Private Sub ConAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConAll.Click

        'Check all items
        For Each NodChi As TreeNode In ExpNod.Nodes
            NodChi.Checked = True
        Next

    End Sub

    Private Sub ConNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConNon.Click

        'Uncheck all items
        For Each NodChi As TreeNode In ExpNod.Nodes
            NodChi.Checked = False
        Next

    End Sub

#End Region

End Class
