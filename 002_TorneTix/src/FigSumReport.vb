' Builds a tabular report of properties for arcs, lines, multilines, polylines and splines in the
' active drawing, and shows it in an HTML viewer with optional SUM, MIN, MAX and AVG rows. Load
' collects every matching entity into NamDic and the figure list, and restores the field grid and
' options from the registry. GenReport looks up each selected list name through NamDic, reads the
' entity's properties and fills RepTbl. RepTit, RepHdr and RepTbl are kept, so the formatting
' handlers can re-render the report without reading the drawing again. IsInit holds off those
' handlers until Load finishes, and FormClosing writes the settings back.
Imports DotNetSupp

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class FigSumReport
    ''' <summary>
    ''' Stays True until the end of MainForm_Load, so the formatting handlers do not re-render while
    ''' Load is setting their controls from the stored report settings.
    ''' </summary>
    Private IsInit As Boolean = True
    Private RepTit As String = ""
    ''' <summary>
    ''' Header and table from the last GenReport run, reused by the formatting handlers and export
    ''' buttons; until a report is built they are Nothing and are passed on as such.
    ''' </summary>
    Private RepHdr As Dictionary(Of String, String)
    Private RepTbl As DataTable
    ''' <summary>
    ''' Maps each name shown in FigLst to its entity; Dictionary.Add throws on a repeated key, so
    ''' every listed name must be unique.
    ''' </summary>
    Private NamDic As New Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' Reverse of NamDic, filled in the same Load loop.
    ''' </summary>
    Private OidDic As New Dictionary(Of ObjectId, String)
    ''' <summary>
    ''' Set in Load to every matching entity, then replaced by the ids picked through FigSel_Click.
    ''' </summary>
    Private OidLst As List(Of ObjectId)
    ''' <summary>
    ''' Section key for the registry settings saved and restored by this form, and the topic passed
    ''' to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "FigSumRep"
    ''' <summary>
    ''' Select All & None Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FigAllNonClick(ByVal sender As Object, _
                               ByVal e As System.EventArgs) _
                               Handles FigAll.Click, _
                                       FigNon.Click
        ' One handler serves both buttons: sender Is FigAll yields True for Select All and False
        ' for Select None.
        For I As Integer = 0 To FigLst.Items.Count - 1
            FigLst.SetSelected(I, sender Is FigAll)
        Next I
    End Sub
    ''' <summary>
    ''' Select Figures In Drawing
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FigSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FigSel.Click
        ' The form is hidden so the user can pick in the drawing; it is shown again at the end
        ' whether or not the pick succeeded.
        FormHide(ActEdt, Me, False)
        Dim OidLst As List(Of ObjectId)
        Dim FilLst As New List(Of TypedValue)
        ' DxfCode.Start filters by entity type name, using the same type list as the Load scan, so
        ' only listed kinds can be picked.
        FilLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim SelFil As SelectionFilter = New SelectionFilter(FilLst.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If SelRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
            ' The list selection is made to mirror the drawing pick: items whose ObjectId was
            ' picked are selected and all others are cleared. Every item came from NamDic, so the
            ' lookup finds each one, and picked entities that are not in the list are ignored.
            For I As Integer = 0 To FigLst.Items.Count - 1
                Dim Key As String = FigLst.Items(I)
                FigLst.SetSelected(I, OidLst.Contains(NamDic(Key)))
            Next I
            Me.OidLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
        End If
        FormShow(ActEdt, Me, False)
    End Sub
    ''' <summary>
    ''' Show Figures In Drawing
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FigSho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FigSho.Click
        If FigLst.SelectedItems.Count > 0 Then
            ' Starts empty, and AddExtents grows it to the union of the selected figures' bounds,
            ' so the zoom frames all of them.
            Dim Ext As New Extents3d
            Dim OidLst As New List(Of ObjectId)
            Using AcTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each Key As String In FigLst.SelectedItems
                    Dim Oid As ObjectId = NamDic(Key)
                    Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                    Ext.AddExtents(Ent.GeometricExtents)
                    OidLst.Add(Oid)
                Next
                ' The form is hidden before the zoom and highlight so the drawing is visible while
                ' the user looks.
                FormHide(ActEdt, Me, False)
                ZoomWindow(ActEdt, Ext.MinPoint, Ext.MaxPoint, 0.05F)
                For Each Oid As ObjectId In OidLst
                    Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                    Ent.Highlight()
                Next Oid
                ' GetString blocks until the user presses Enter, which keeps the highlight on
                ' screen until then.
                Dim PSO As New PromptStringOptions(vbCrLf & "DS> Press ENTER to continue:")
                Dim PSR As PromptResult = ActEdt.GetString(PSO)
                ' The highlight is removed before the form returns, so the figures do not stay
                ' highlighted.
                For Each Oid As ObjectId In OidLst
                    Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                    Ent.Unhighlight()
                Next Oid
                FormShow(ActEdt, Me, False)
                AcTrs.Commit()
            End Using
        Else
            ' Nothing is zoomed when no list item is selected.
            MsgBox("No Figures Selected!", vbExclamation, Me.Text)
        End If
    End Sub
    ''' <summary>
    ''' Move Row To Bottom Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FldBot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldBot.Click
        ' Moving grid rows changes the report's column order, so the report is rebuilt at once
        ' when figures are selected. The three handlers below follow the same pattern.
        GenDataGrid.MoveRowsToBottom(FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub
    ''' <summary>
    ''' Move Row Down Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FldDnn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldDnn.Click
        GenDataGrid.MoveRowsDown(FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub
    ''' <summary>
    ''' Move Row To Top Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FldTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldTop.Click
        GenDataGrid.MoveRowsToTop(FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub
    ''' <summary>
    ''' Move Row Up Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FldUpp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldUpp.Click
        GenDataGrid.MoveRowsUp(FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub
    ''' <summary>
    ''' Create Report
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GenReport()
        ' With no figures selected nothing happens, and the previous report stays in place.
        If FigLst.SelectedItems.Count > 0 Then
            'Setup Header
            RepHdr = New Dictionary(Of String, String)
            RepHdr.Add("Drawing:", DwgFull(ActEdt))
            RepHdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))
            RepTbl = New DataTable
            ' A fixed Name column comes first. Each checked grid row then adds a column named by
            ' its label (cell 2), with its field key (cell 0, e.g. "FigAreFlt:") as the caption;
            ' the caption later matches NumDat for the total rows.
            RepTbl.Columns.Add("Name", GetType(String))
            ' The column type follows the field key: Int32 for the vertex count, String for the
            ' closed flag, description and clockwise flag, and Double for every other key.
            Dim IntColLst As New List(Of String)(New String() {"FigVtxCnt:"})
            Dim StrColLst As New List(Of String)(New String() {"FigClsFlg:", "FigDesTxt:", "FigVtxClk:"})
            For Row As Integer = 0 To FldGrd.RowCount - 1
                If FldGrd.Item(1, Row).Value = True Then
                    Dim Col As DataColumn
                    If StrColLst.Contains(FldGrd.Item(0, Row).Value) Then
                        ' DataTable column names must be unique, so two checked rows with the same
                        ' label, or a label of "Name", make Columns.Add throw.
                        Col = RepTbl.Columns.Add(FldGrd.Item(2, Row).Value, GetType(String))
                    ElseIf IntColLst.Contains(FldGrd.Item(0, Row).Value) Then
                        Col = RepTbl.Columns.Add(FldGrd.Item(2, Row).Value, GetType(Int32))
                    Else
                        Col = RepTbl.Columns.Add(FldGrd.Item(2, Row).Value, GetType(Double))
                    End If
                    Col.Caption = FldGrd.Item(0, Row).Value
                End If
            Next
            'Gather Data
            Dim NumDat As New Dictionary(Of String, List(Of Double))
            Using AcTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                ProgressInit(ActEdt, "Processing:", FigLst.SelectedItems.Count - 1)
                For I As Integer = 0 To FigLst.SelectedItems.Count - 1
                    Dim Key As String = FigLst.SelectedItems(I)
                    StaLab.Text = "Evaluating Figure (" & Key & ") ... "
                    ' DoEvents lets the status label repaint between figures during a long run.
                    GenSystem.DoEvents()
                    Dim Oid As ObjectId = NamDic(Key)
                    Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                    Dim Dic As Dictionary(Of String, Object) = GenFigures.GetProperties(Ent)
                    Dim Row As DataRow = RepTbl.Rows.Add()
                    Row.Item("Name") = GetNameDesc(Ent).Item1
                    For J As Integer = 0 To FldGrd.RowCount - 1
                        If FldGrd.Item(1, J).Value = True Then
                            Dim Key2 As String = FldGrd.Item(0, J).Value
                            ' Characters 3 to 8 of the key are the property name, e.g.
                            ' "FigAreFlt:" gives "AreFlt"; the three text cases below use fixed
                            ' property names instead.
                            Dim KeyNum As String = Key2.Substring(3, 6)
                            Select Case Key2
                                Case "FigDesTxt:"
                                    Row.Item(FldGrd.Item(2, J).Value) = Dic("FigDes").ToString
                                Case "FigVtxClk:"
                                    Row.Item(FldGrd.Item(2, J).Value) = Dic("VtxClk").ToString
                                Case "FigClsFlg:"
                                    Row.Item(FldGrd.Item(2, J).Value) = Dic("FigCls").ToString
                                Case Else
                                    ' Numeric values also go into NumDat under the full key (e.g.
                                    ' "FigAreFlt:"), which equals the column caption, so the total
                                    ' rows can find each column's values.
                                    Row.Item(FldGrd.Item(2, J).Value) = Dic(KeyNum)
                                    If Not NumDat.ContainsKey(Key2) Then
                                        NumDat.Add(Key2, New List(Of Double)(New Double() {Dic(KeyNum)}))
                                    Else
                                        NumDat.Item(Key2).Add(Dic(KeyNum))
                                    End If
                            End Select
                        End If
                    Next J
                    ProgressBump(ActEdt)
                Next I
                ProgressStop(ActEdt)
                StaLab.Text = "Evaluating Figures ... Done."
                GenSystem.DoEvents()
            End Using
            'Add Totals/Averages
            Dim CalLst As New List(Of String)
            If SumBtn.Checked Then CalLst.Add("SUM")
            If MinBtn.Checked Then CalLst.Add("MIN")
            If MaxBtn.Checked Then CalLst.Add("MAX")
            If AvgBtn.Checked Then CalLst.Add("AVG")
            For Each TypStr As String In CalLst
                Dim Row As DataRow = RepTbl.Rows.Add()
                ' Text columns have no NumDat entry, so their cells stay empty in these rows; only
                ' the Name cell gets the label, e.g. "{SUM}".
                Row.Item("Name") = "{" & TypStr & "}"
                For Each Col As DataColumn In RepTbl.Columns
                    If NumDat.ContainsKey(Col.Caption) Then
                        Select Case TypStr
                            Case "AVG" : Row.Item(Col.ColumnName) = GenDouble.Average(NumDat.Item(Col.Caption))
                            Case "MAX" : Row.Item(Col.ColumnName) = GenDouble.Maximum(NumDat.Item(Col.Caption))
                            Case "MIN" : Row.Item(Col.ColumnName) = GenDouble.Minimum(NumDat.Item(Col.Caption))
                            Case "SUM" : Row.Item(Col.ColumnName) = GenDouble.Total(NumDat.Item(Col.Caption))
                        End Select
                    End If
                Next Col
            Next
            'Show Report
            RepTit = "Figure Summary Report"
            ' Renders the title, header and table into WebWin; the filled fields stay set for
            ' later re-renders and exports.
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                     Handles Me.FormClosing
        ' Settings are stored under "MapWorks" and ObjKey, and MainForm_Load reads the same names
        ' back.
        RegPutValue("MapWorks", ObjKey, "HorSpl", HorSpl.Panel1.Width)
        RegPutValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)
        RegPutValue("MapWorks", ObjKey, "AvgBtn", AvgBtn.Checked)
        RegPutValue("MapWorks", ObjKey, "MaxBtn", MaxBtn.Checked)
        RegPutValue("MapWorks", ObjKey, "MinBtn", MinBtn.Checked)
        RegPutValue("MapWorks", ObjKey, "SumBtn", SumBtn.Checked)
        RegPutValue("MapWorks", ObjKey, "FldCnt", FldGrd.RowCount)
        For I As Integer = 0 To FldGrd.RowCount - 1
            Dim Nam As String = "Fld" & Format(I, "000")
            ' Each grid row is saved as Fld000, Fld001, … holding the key without its colon, the
            ' check flag and the label, joined by ¦. CInt(True) is -1 in VB, so Math.Abs turns it
            ' into 1: a checked "FigAreFlt:" row labelled Area2D is saved as "FigAreFlt¦1¦Area2D".
            Dim Val As String = String.Concat(FldGrd.Item(0, I).Value.ToString.Replace(":", ""), "¦", CStr(Math.Abs(CInt(FldGrd.Item(1, I).Value))), "¦") & FldGrd.Item(2, I).Value
            RegPutValue("MapWorks", ObjKey, Nam, Val)
        Next
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview, set at the end of Load, lets the form see Escape before the focused control
        ' does.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        'Setup HTML Tool Bar
        For Each Fnt As FontFamily In FontFamily.Families
            HtmFnt.Items.Add(Fnt.Name)
        Next
        'Setup Form
        HorSpl.SplitterDistance = CInt(RegGetValue("MapWorks", ObjKey, "HorSpl", HorSpl.Panel1.Width))
        VerSpl.SplitterDistance = CInt(RegGetValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width))
        AvgBtn.Checked = RegGetValue("MapWorks", ObjKey, "AvgBtn", False)
        MaxBtn.Checked = RegGetValue("MapWorks", ObjKey, "MaxBtn", False)
        MinBtn.Checked = RegGetValue("MapWorks", ObjKey, "MinBtn", False)
        SumBtn.Checked = RegGetValue("MapWorks", ObjKey, "SumBtn", True)
        Dim FldCol As New Dictionary(Of String, String)
        ' Saved rows are read first, so a user's labels and check flags take precedence over the
        ' defaults below.
        Dim SavCnt As Integer = RegGetValue("MapWorks", ObjKey, "FldCnt", 0)
        For I As Integer = 0 To SavCnt - 1
            Dim Dat As String = RegGetValue("MapWorks", ObjKey, String.Concat("Fld", Format(I, "000")), "")
            Dim Ary As New List(Of String)(Dat.Split("¦"c))
            ' The saved value is split back into key, flag and label; the flag and label are
            ' stored together, as in the default entries.
            FldCol.Add(Ary(0), String.Concat(Ary(1), "¦", Ary(2)))
        Next
        ' Default field entries, each written as key ¦ default checked (1/0) ¦ label.
        Dim KeyLst As New List(Of String)
        KeyLst.Add("FigAreFlt¦1¦Area2D")
        KeyLst.Add("FigClsFlg¦0¦Closed")
        KeyLst.Add("FigDesTxt¦0¦Description")
        KeyLst.Add("FigElvAvg¦1¦AvgElev")
        KeyLst.Add("FigElvMax¦1¦MaxElev")
        KeyLst.Add("FigElvMin¦1¦MinElev")
        KeyLst.Add("FigElvMed¦1¦MedElev")
        KeyLst.Add("FigGrdMin¦1¦MinGrade")
        KeyLst.Add("FigGrdMax¦1¦MaxGrade")
        KeyLst.Add("FigGrdAvg¦1¦AvgGrade")
        KeyLst.Add("FigGrdOvr¦1¦OvrGrade")
        KeyLst.Add("FigGrdWgt¦1¦WgtGrade")
        KeyLst.Add("FigLenFlt¦1¦Length2D")
        KeyLst.Add("FigLenSlp¦1¦Length3D")
        KeyLst.Add("FigRatMin¦0¦MinRatio")
        KeyLst.Add("FigRatMax¦0¦MaxRatio")
        KeyLst.Add("FigRatAvg¦0¦AvgRatio")
        KeyLst.Add("FigRatOvr¦0¦OvrRatio")
        KeyLst.Add("FigRatWgt¦0¦WgtRatio")
        KeyLst.Add("FigSlpMin¦0¦MinSlope")
        KeyLst.Add("FigSlpMax¦0¦MaxSlope")
        KeyLst.Add("FigSlpAvg¦0¦AvgSlope")
        KeyLst.Add("FigSlpOvr¦0¦OvrSlope")
        KeyLst.Add("FigSlpWgt¦0¦WgtSlope")
        KeyLst.Add("FigVtxCnt¦0¦Vertices")
        KeyLst.Add("FigVtxClk¦0¦Clockwise")
        For Each Str As String In KeyLst
            Dim Ary As New List(Of String)(Str.Split("¦"c))
            ' Only keys missing from the saved rows take their defaults, so fields not seen before
            ' still appear.
            If Not FldCol.ContainsKey(Ary(0)) Then FldCol.Add(Ary(0), String.Concat(Ary(1), "¦", Ary(2)))
        Next
        For Each KVP As KeyValuePair(Of String, String) In FldCol
            Dim Ary As New List(Of String)(KVP.Value.Split("¦"c))
            Dim Chk As Boolean = False
            For Each Str As String In KeyLst
                ' StartsWith checks the key against each default entry; saved keys that have no
                ' default entry are dropped from the grid.
                If Str.StartsWith(KVP.Key) Then Chk = True : Exit For
            Next Str
            ' The colon is restored on the key, because GenReport compares against keys that end
            ' in ":".
            If Chk Then FldGrd.Rows.Add(String.Concat(KVP.Key, ":"), GenStrings.ToBoolean(Ary(0)), Ary(1))
        Next KVP
        'Setup Figures
        Using AcTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim FilLst As New List(Of TypedValue)
            FilLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
            ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
            Dim SelFil As SelectionFilter = New SelectionFilter(FilLst.ToArray)
            ' SelectAll takes every matching entity in the drawing without prompting the user.
            Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)
            If SelRes.Status = PromptStatus.OK Then
                OidLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
                For Each Oid As ObjectId In OidLst
                    Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                    Dim Nam As String = GetNameDesc(Ent).Item1
                    ' Entities whose name fails IsValid get a DateTimeKey value instead, because
                    ' NamDic needs a distinct key for each entity.
                    If Not GenStrings.IsValid(Nam) Then Nam = DateTimeKey(Nothing) : GenSystem.DoEvents()
                    NamDic.Add(Nam, Oid)
                    OidDic.Add(Oid, Nam)
                    FigLst.Items.Add(Nam)
                Next Oid
            End If
            AcTrs.Commit()
        End Using
        ' Sorting the list also sets the order of SelectedItems, which is the row order of the
        ' report.
        FigLst.Sorted = True
        'Add Report Settings
        HtmBdr.Checked = ReportBorder(WebWin)
        HtmFnt.Text = ReportFont(WebWin)
        ' The size combo's index is the stored size minus one; HtmSiz_SelectedIndexChanged passes
        ' back the first character of the item text.
        HtmSiz.SelectedIndex = ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = ReportPadding(WebWin)
        NumDec.SelectedIndex = ReportDecimals(WebWin)
        UseCom.Checked = ReportCommas(WebWin)
        Me.KeyPreview = True
        IsInit = False
    End Sub
    ''' <summary>
    ''' Report Generate
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RepGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepGen.Click
        GenReport()
    End Sub
    ''' <summary>
    ''' Show Help
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub FldGrd_CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged
        ' A checkbox click is committed at once, so the cell Value is already updated when the
        ' report is built; without this GenReport would read the old check state.
        If FldGrd.IsCurrentCellDirty AndAlso _
           FldGrd.Columns(FldGrd.CurrentCell.ColumnIndex).CellType.Equals(GetType(DataGridViewCheckBoxCell)) Then
            FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SendToBrowser(WebWin)
    End Sub
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SendToClipboard(WebWin)
    End Sub
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SendToExcel(WebWin)
    End Sub
    Private Sub TbrExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExp.Click
        ' RepTbl is Nothing until GenReport has run, so export is refused before then.
        If RepTbl IsNot Nothing Then
            Using Grd As New DataGridView
                Grd.AllowUserToAddRows = False
                ' A temporary grid without the new-row line is filled from RepTbl and passed to
                ' GenDataGrid.SendToFile.
                GenDataGrid.FillFromData(Grd, RepTbl)
                GenDataGrid.SendToFile(Grd)
            End Using
        Else
            MsgBox("No Report Data Generated", vbExclamation, Me.Text)
        End If
    End Sub
    Private Sub TbrMtx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMtx.Click
        SendToMtext(WebWin)
    End Sub
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        ' The form is hidden while the table is sent to the drawing and shown again afterwards.
        FormHide(ActEdt, Me, False)
        Using Grd As New DataGridView
            GenDataGrid.FillFromData(Grd, RepTbl)
            SendToTable(Grd)
        End Using
        FormShow(ActEdt, Me, False)
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SendToWord(WebWin)
    End Sub
    Private Sub HtmBdr_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmBdr.CheckedChanged
        ' Each formatting handler stores its setting on WebWin, then re-renders the retained
        ' report with it, without reading the drawing again.
        If Not IsInit Then
            SetReportBorder(WebWin, HtmBdr.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub
    Private Sub HtmFnt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged
        If Not IsInit Then
            SetReportFont(WebWin, HtmFnt.Text)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub
    Private Sub HtmPad_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmPad.SelectedIndexChanged
        If Not IsInit Then
            SetReportPadding(WebWin, HtmPad.Text)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub
    Private Sub HtmSiz_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged
        If Not IsInit Then
            ' Only the first character of the chosen item is passed as the size.
            SetReportSize(WebWin, HtmSiz.Text.Substring(0, 1))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub
    Private Sub NumDec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If Not IsInit Then
            SetReportDecimals(WebWin, NumDec.Text)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub
    Private Sub UseCom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseCom.CheckedChanged
        If Not IsInit Then
            SetReportCommas(WebWin, UseCom.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub
End Class
