' Lists the drawing's surfaces in a name/type grid (SurGrd) and shows statistics for the selected
' one in a report grid (RepGrd). A change of selection calls ShowDetails, which fills the report
' from Surfaces.GetStatDict. Attach, import, export, delete, rename and pick each wrap their
' Surfaces calls in a transaction of their own on the active database. The IsInit flag stops the
' selection handler from running while the form loads and while import adds a row. The splitter
' width and the extended-statistics check box are read from the registry at load and written back
' at close. Toolbar buttons export the report grid or zoom the editor to the extents it lists.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class SurManager

    ''' <summary>
    ''' Starts True so the SelectionChanged events raised while Load fills SurGrd build no report.
    ''' MainForm_Shown clears it, and SurImp_Click sets it again briefly.
    ''' </summary>
    Private IsInit As Boolean = True

    ''' <summary>
    ''' Names the registry subkey for this dialog's saved settings and is also the help topic passed
    ''' to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "SurManDia"

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Closing raises FormClosing, which saves the layout settings.
        Me.Close()
    End Sub

    Private Sub ExtSta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtSta.Click
        ' Calls the selection handler with null arguments, which it ignores, so the current
        ' surface's report is rebuilt using the new extended-statistics setting.
        SurGrd_SelectionChanged(Nothing, Nothing)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stores the values that MainForm_Load reads back under the same key and value names.
        ' Every close also sets the USERS4 system variable to "Surfaces".
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "ExtSta", ExtSta.Checked)
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("USERS4", "Surfaces")
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape reaches the form from any focused control because Load turns on KeyPreview.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        ' Each default is the current designer value, so the first run keeps the designed layout
        ' and leaves extended statistics off.
        SplCon.SplitterDistance = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
        ExtSta.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "ExtSta", False)

        Using DbsTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Each entry becomes a row with the name in column 0 and the type in column 1. Every
            ' other handler reads the grid by these column indexes.
            For Each NamVal As KeyValuePair(Of String, String) In Surfaces.GetNameDict
                SurGrd.Rows.Add(NamVal.Key, NamVal.Value)
            Next : DbsTrs.Commit()
        End Using

        KeyPreview = True
        SurAtt.Enabled = False


    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' IsInit is still True here, so the SelectionChanged this raises is ignored and the form
        ' opens with no surface current and an empty report.
        SurGrd.CurrentCell = Nothing
        IsInit = False

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub


    ''' <summary>
    ''' Attaches a surface file without importing it. Paths of 255 characters or more are rejected
    ''' before any database work. On success the row is named from the file name without its
    ''' extension, keeping its case, so Site.tin gives Site. The transaction is committed whether or
    ''' not the attach succeeds.
    ''' </summary>
    Private Sub SurAtt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurAtt.Click

        Using OpnSur As New OpenFileDialog
            With OpnSur
                .Title = "Select Surface File" : .Filter = DotNetSupp.GenSystem.ExtFilters(TorneTix.ComSurFileIO.SurImpFmtList)
                If OpnSur.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    If OpnSur.FileName.Length < 255 Then
                        Using SurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            If Surfaces.Attach(OpnSur.FileName) Then
                                Dim NamSur As String = IO.Path.GetFileNameWithoutExtension(OpnSur.FileName)
                                Dim SurTyp As String = Surfaces.FileType(OpnSur.FileName)

                                ' Rows.Add returns the new row's index, and that row's name cell
                                ' is made current.
                                Me.SurGrd.CurrentCell = Me.SurGrd(0, Me.SurGrd.Rows.Add(NamSur, SurTyp))
                                ShowDetails(SurGrd.CurrentCell.RowIndex)

                            Else
                                MsgBox("Error Attaching Surface", MsgBoxStyle.Exclamation, Me.Text)
                            End If
                            SurTrs.Commit()
                        End Using
                    Else
                        MsgBox("Excessive Path Length Exceeds 255 Characters", MsgBoxStyle.Critical, Me.Text)
                    End If
                End If
            End With
        End Using
    End Sub


    ''' <summary>
    ''' Deletes the surface in the current row. If a block with the surface's name carries the
    ''' geometry-block comment, every direct reference to it is erased and then the block itself.
    ''' Surfaces.Remove runs whether or not such a block was found. AppUpdAct stays True until the
    ''' grid row is gone.
    ''' </summary>
    Private Sub SurDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurDel.Click

        If Me.SurGrd.CurrentCell Is Nothing Then Exit Sub

        TorneTix.AppSupport.AppUpdAct = True

        Dim SurNam As String = CStr(Me.SurGrd(0, Me.SurGrd.CurrentCell.RowIndex).Value)

        Using BlkTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, SurNam, OpenMode.ForWrite)
            If BlkTbl IsNot Nothing Then
                ' The comment marks blocks that hold surface geometry, so an unrelated block with
                ' the same name is not erased.
                If BlkTbl.Comments = "MapWorks Surface Geometry Block" Then
                    TorneTix.AppSupport.AppUpdAct = True
                    ' The first argument limits the result to direct references; nested references
                    ' are not returned.
                    Dim BlkGrd As ObjectIdCollection = BlkTbl.GetBlockReferenceIds(True, False)
                    For Each BtsId As ObjectId In BlkGrd
                        Dim BlkEnt As BlockReference = CType(BtsId.GetObject(OpenMode.ForWrite), BlockReference)
                        BlkEnt.Erase()
                    Next : BlkTbl.Erase()
                End If
            End If
            Surfaces.Remove(SurNam)
            BlkTrs.Commit()
        End Using
        ' Removes only the current row, even when several rows are selected.
        Me.SurGrd.Rows.RemoveAt(Me.SurGrd.CurrentCell.RowIndex)

        TorneTix.AppSupport.AppUpdAct = False

    End Sub

    ''' <summary>
    ''' Asks for one output file for each selected row. GRID surfaces get grid filters and an output
    ''' option derived from the chosen filter. TIN surfaces get TIN filters and option 0. Rows of
    ''' any other type are skipped without a message. OverwritePrompt is off, so an existing file
    ''' can be chosen without a confirmation prompt.
    ''' </summary>
    Private Sub SurExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurExp.Click

        If Me.SurGrd.CurrentCell IsNot Nothing Then

            For Each SurRow As DataGridViewRow In Me.SurGrd.SelectedRows

                Dim SurNam As String = CStr(SurRow.Cells(0).Value)
                Dim SurTyp As String = CStr(SurRow.Cells(1).Value)

                If SurTyp = "GRID" Then

                    Using ExpPnt As New SaveFileDialog
                        ExpPnt.Filter = DotNetSupp.GenSystem.ExtFilters(GridSupport.GrdExportFilters)
                        ExpPnt.Title = "Designate Output File" : ExpPnt.OverwritePrompt = False
                        ExpPnt.InitialDirectory = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
                        If ExpPnt.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            Dim OutNam As String = ExpPnt.FileName
                            ' The dialog's chosen filter string is turned into the numeric option
                            ' that Surfaces.Export expects for grids.
                            Dim OutOpt As Integer = GridSupport.GrdOutputOption(DotNetSupp.GenForms.FilterString(ExpPnt))
                            Using ExpTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                If Not Surfaces.Export(SurNam, OutNam, OutOpt) Then
                                    MsgBox("Error Creating File", MsgBoxStyle.Exclamation)
                                End If
                                ExpTrs.Commit()
                            End Using
                        End If
                    End Using

                ElseIf SurTyp = "TIN" Then

                    Using ExpPnt As New SaveFileDialog
                        ExpPnt.Filter = DotNetSupp.GenSystem.ExtFilters(TinSupport.TinExportFilters)
                        ExpPnt.Title = "Designate Output File"
                        ExpPnt.OverwritePrompt = False
                        ExpPnt.InitialDirectory = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
                        If ExpPnt.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            Dim OutNam As String = ExpPnt.FileName
                            Using ExpTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                If Not Surfaces.Export(SurNam, OutNam, 0) Then
                                    MsgBox("Error Creating File", MsgBoxStyle.Exclamation)
                                End If
                                ExpTrs.Commit()
                            End Using
                        End If
                    End Using

                End If

            Next

        Else
            MsgBox("No Surface Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    ''' <summary>
    ''' Imports a surface file with an empty second argument and adds its name in upper case, so
    ''' site.tin appears as SITE. Unlike attach, it makes no path-length check.
    ''' </summary>
    Private Sub SurImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurImp.Click

        Using ImpSur As New OpenFileDialog

            With ImpSur
                .Title = "Select Surface File" : .Filter = DotNetSupp.GenSystem.ExtFilters(TorneTix.ComSurFileIO.SurImpFmtList)
                .InitialDirectory = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
                If ImpSur.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                    Using ImpTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        If Surfaces.Import(ImpSur.FileName, "") Then
                            Dim NamSur As String = IO.Path.GetFileNameWithoutExtension(ImpSur.FileName)
                            Dim SurTyp As String = Surfaces.FileType(ImpSur.FileName)
                            ' Raising IsInit stops Rows.Add and the CurrentCell reset from
                            ' triggering a report. The grid is left with no current cell before
                            ' the flag is cleared.
                            Me.IsInit = True
                            Me.SurGrd.Rows.Add(NamSur.ToUpper, SurTyp)
                            Me.SurGrd.CurrentCell = Nothing : Me.IsInit = False
                        Else
                            MsgBox("Error Importing Surface", MsgBoxStyle.Exclamation, Me.Text)
                        End If
                        ImpTrs.Commit()
                    End Using

                End If
            End With

        End Using

    End Sub

    ''' <summary>
    ''' A report is built only when there is a current cell and exactly one row is selected. With
    ''' several rows selected the report stays cleared and only the count changes, so three rows
    ''' give "(3) Surfaces Selected".
    ''' </summary>
    Private Sub SurGrd_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SurGrd.SelectionChanged

        If Not Me.IsInit Then
            Me.RepGrd.Rows.Clear()
            If Me.SurGrd.CurrentCell IsNot Nothing AndAlso Me.SurGrd.SelectedRows.Count = 1 Then
                ' DoEvents after each cursor change lets the wait cursor appear before the
                ' statistics are gathered and lets the default cursor appear once they are done.
                Cursor = Cursors.WaitCursor : DotNetSupp.GenSystem.DoEvents()
                Using SurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    ShowDetails(SurGrd.CurrentCell.RowIndex)
                    SurTrs.Commit()
                End Using
                Cursor = Cursors.Default : DotNetSupp.GenSystem.DoEvents()
            End If
            StaLab.Text = "(" & CStr(SurGrd.SelectedRows.Count) & ") Surfaces Selected"
        End If

    End Sub

    ''' <summary>
    ''' Hides the dialog so the user can pick a surface in the drawing. If the pick is valid, the
    ''' first row whose name matches, ignoring case, becomes current, and that triggers its report.
    ''' The form is shown again after the transaction ends.
    ''' </summary>
    Private Sub SurPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurPik.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Using InfTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim SurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect
            If SurInf.ValRes Then
                For RowIdx As Integer = 0 To SurGrd.RowCount - 1
                    If SurGrd(0, RowIdx).Value.ToString.ToUpper = SurInf.SurNam.ToUpper Then
                        SurGrd.CurrentCell = SurGrd(0, RowIdx) : Exit For
                    End If
                Next
            End If
            InfTrs.Commit()
        End Using
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' With one row selected, asks for a new name, defaulting to the old one. With several rows
    ''' selected, applies a find-and-replace to each name. Grid cells change only where
    ''' Surfaces.Rename reports success.
    ''' </summary>
    Private Sub SurRen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurRen.Click

        If SurGrd.CurrentCell Is Nothing Then Exit Sub
        If SurGrd.SelectedRows.Count = 1 Then

            Dim OldNam As String = CStr(SurGrd(0, SurGrd.CurrentCell.RowIndex).Value)
            Dim NewNam As String = InputBox("New Surface Name:", "Surface Rename", OldNam)

            If DotNetSupp.GenStrings.IsValid(NewNam) Then

                Using RenTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                    If Surfaces.Rename(OldNam, NewNam) Then
                        SurGrd(0, SurGrd.CurrentCell.RowIndex).Value = NewNam
                        ' Writes the new name into the value column of the report's first row so
                        ' the displayed report matches.
                        If RepGrd.RowCount > 0 Then RepGrd(1, 0).Value = NewNam
                    End If

                    RenTrs.Commit()

                End Using

            End If

        Else

            Dim FndVal As String = InputBox("Find In Name:", "Surface Rename")

            If DotNetSupp.GenStrings.IsValid(FndVal) Then

                Dim RepVal As String = InputBox("Replacement Value:", "Surface Rename")

                If DotNetSupp.GenStrings.IsValid(RepVal) Then

                    Using RenTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                        For Each SelRow As DataGridViewRow In SurGrd.SelectedRows

                            Dim OldNam As String = CStr(SelRow.Cells(0).Value)
                            ' String.Replace is case-sensitive, so finding OLD and replacing with
                            ' NEW turns SITE_OLD into SITE_NEW but leaves site_old unchanged.
                            ' Names without a match are passed to Rename unchanged.
                            Dim NewNam As String = OldNam.Replace(FndVal, RepVal)

                            If Surfaces.Rename(OldNam, NewNam) Then SelRow.Cells(0).Value = NewNam

                        Next

                        RenTrs.Commit()

                    End Using

                End If
            End If
        End If

    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCpy.Click
        ' The report toolbar exports RepGrd as it stands; each button hands it to a single helper.
        DotNetSupp.GenDataGrid.SendToClipboard(RepGrd)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSav.Click
        DotNetSupp.GenDataGrid.SendToFile(RepGrd)

    End Sub

    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(RepGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrTbl.Click
        ' The title string is stored in RepGrd.Tag just before SendToTable receives the grid.
        RepGrd.Tag = "Surface Data Report"
        SupExtDataGrid.SendToTable(RepGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click
        DotNetSupp.GenDataGrid.SendToExcel(RepGrd, False)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click
        DotNetSupp.GenDataGrid.SendToWord(RepGrd, False)
    End Sub

    ''' <summary>
    ''' Runs only when the report has more than six rows. It scans for the four extent fields by
    ''' name, and any that are missing stay 0. Easting is used as X and northing as Y. For example,
    ''' MinEasting 1000, MaxEasting 2000, MinNorthing 500 and MaxNorthing 900 give the window from
    ''' (1000,500,0) to (2000,900,0).
    ''' </summary>
    Private Sub TbrZom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrZom.Click

        If RepGrd.RowCount > 6 Then

            Dim MaxEst, MaxNor, MinEst, MinNor As Double
            For LinIdx As Integer = 0 To RepGrd.RowCount - 1
                Dim FldNam As String = CStr(RepGrd(0, LinIdx).Value)
                Dim FldVal As String = CStr(RepGrd(1, LinIdx).Value)
                Select Case FldNam
                    Case "MinNorthing" : MinNor = DotNetSupp.GenStrings.ToDouble(FldVal)
                    Case "MinEasting" : MinEst = DotNetSupp.GenStrings.ToDouble(FldVal)
                    Case "MaxNorthing" : MaxNor = DotNetSupp.GenStrings.ToDouble(FldVal)
                    Case "MaxEasting" : MaxEst = DotNetSupp.GenStrings.ToDouble(FldVal)
                End Select
            Next
            SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, New Point3d(MinEst, MinNor, 0), New Point3d(MaxEst, MaxNor, 0), 0.025F)

        End If

    End Sub

#Region "Functions"

    ''' <summary>
    ''' Maps the five operator symbols to words. Any other string comes back unchanged, so "%"
    ''' returns "%".
    ''' </summary>
    Private Function FactorWord(ByVal FacStr As String) As String
        FactorWord = FacStr
        Select Case FacStr
            Case "+" : FactorWord = "Plus"
            Case "-" : FactorWord = "Minus"
            Case "*" : FactorWord = "MultipliedBy"
            Case "/" : FactorWord = "DividedBy"
            Case "^" : FactorWord = "ToPowerOf"
        End Select
    End Function

    ''' <summary>
    ''' Rebuilds the report from the statistics for the named surface's object id, passing the
    ''' extended-statistics setting. Both callers open a transaction before calling it.
    ''' </summary>
    Private Sub ShowDetails(ByVal ShoRow As Integer)
        RepGrd.Rows.Clear()

        Dim SurStr As String = CStr(SurGrd(0, ShoRow).Value)

        For Each StrVal As KeyValuePair(Of String, String) In Surfaces.GetStatDict(Surfaces.GetObjectId(SurStr), ExtSta.Checked)
            RepGrd.Rows.Add(StrVal.Key, StrVal.Value)
        Next

    End Sub

#End Region

End Class
