' Builds a proximity report for a survey point group. Every pair of points in the chosen group
' that lies within the search radius, optionally filtered by a description pattern, is collected
' and grouped under a base point. The result is written to the work grid as northing/easting
' deltas, or as station/offset differences when an alignment is selected. Changing the group or
' alignment list selection reruns the report through the Generate button, so the grid, SvyLst and
' PrcDic hold the latest run. The label command and the export buttons reuse that state, and the
' radius and option settings persist in the registry.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System.Collections.Generic
Imports DotNetSupp

Public Class PntInqCompare

    ''' <summary>
    ''' Alignment used for station/offset output. It is only consulted when AliLst has a selected
    ''' index, so a value held here alone does not switch the report out of coordinate mode.
    ''' </summary>
    Private AliInf As AlignInfo = Nothing
    ''' <summary>
    ''' Serves as the registry key for saved settings, the help topic name, and the name of the
    ''' label block definition.
    ''' </summary>
    Private ObjKey As String = "PntInqCmp"
    ''' <summary>
    ''' Points of the most recently reported group. Both the report and the labels look points up
    ''' here by name, so it must come from the same run as PrcDic.
    ''' </summary>
    Private SvyLst As List(Of SurveyPoint) = New List(Of SurveyPoint)
    ''' <summary>
    ''' Maps each base point name to the names of points found within range of it. It is rebuilt by
    ''' GenRep_Click and read by TbrLab_Click.
    ''' </summary>
    Private PrcDic As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
    Private NorBak As Color
    ''' <summary>
    ''' Background for shaded row blocks in the grid, replaced by a darker shade under the dark
    ''' theme.
    ''' </summary>
    Private GraBak As Color

    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged

        ' ========================================
        ' Get selected Alignment
        ' ========================================
        Using Doc_Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Only the alignment info is refreshed here. The report is then rebuilt so the
            ' station/offset columns follow the new selection.
            AliInf = GetInfo(AliLst.Text)
        End Using
        GenRep.PerformClick()

    End Sub

    Private Sub AliPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliPik.Click

        ' ========================================
        ' Get selected Alignment
        ' ========================================
        Dim PntJig As PromptEntityOptions = New PromptEntityOptions(vbLf + "DS> Select Alignment: ")
        PntJig.SetRejectMessage(vbLf + "DS> Selection Error !")
        ' No entity class restriction is set, so any entity can be picked. The validity of HorOid
        ' from GetInfo decides whether it is used as an alignment.
        Dim PntJigRes As PromptEntityResult = ActEdt.GetEntity(PntJig)
        If (PntJigRes.Status = PromptStatus.OK) Then
            Dim HorOid As ObjectId = PntJigRes.ObjectId
            Using Doc_Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                AliInf = GetInfo(HorOid)
                If (AliInf.HorOid.IsValid) Then
                    ' Only the list text is set. The report chooses station/offset mode from
                    ' AliLst.SelectedIndex, so that output depends on this text selecting a list
                    ' item.
                    AliLst.Text = AliInf.AliNam
                    EchoString(ActEdt, "DS> Alignment: " + AliInf.AliNam + " (" + AliInf.BegSta.ToString("0.00") + " > " + AliInf.EndSta.ToString("0.00") + ")", True)
                End If
            End Using
        End If

    End Sub

    Private Sub GenRep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GenRep.Click

        Dim SmpLst As List(Of GenStrings.StringPair) = New List(Of GenStrings.StringPair)
        ' Search radius from the form. A pair is kept when its distance is at most this value;
        ' with the default 1.0, points 0.8 apart are matched and points 1.2 apart are not.
        Dim FndRng As Double = ToDouble(FndRad.Text)

        ' =========================================
        ' Initialize
        ' =========================================
        PrcDic = New Dictionary(Of String, List(Of String))

        ' ========================================
        ' Get the Points of the Group
        ' ========================================
        Using Doc_Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' SvyLst is replaced by the group's points. All later name lookups, including those
            ' made when labelling, use this list.
            SvyLst = Points.GetGroup(GrpLst.Text)
            Doc_Trans.Commit()
        End Using
        If (SvyLst.Count > 0) Then

            ' =========================================
            ' Track Time
            ' =========================================
            Dim StrTme As DateTime = Now
            EchoString(ActEdt, "DS> Comparing (" & SvyLst.Count & ") Total Points ... ", False)
            DoEvents()

            ' ========================================
            ' Loop through Selected Points
            ' ========================================
            For Each SvyPnt1 As SurveyPoint In SvyLst
                ' Every ordered pair is visited, so each two points are met twice. For example,
                ' 100 points give 9,900 visits, and the SmpLst.Contains check grows with the
                ' number of matches.
                For Each SvyPnt2 As SurveyPoint In SvyLst
                    ' Comparing a point with itself is skipped by ObjectId, not by name.
                    If (Not SvyPnt1.ObjectId.Equals(SvyPnt2.ObjectId)) Then
                        Dim AllMth As Boolean = True
                        ' When a pattern is entered and the first point has a description, the
                        ' second point's raw description must match it with the VB Like operator.
                        ' For example, "CP*" keeps a neighbour described "CP12". Otherwise every
                        ' pair passes.
                        If (IsValid(FndLik.Text) AndAlso IsValid(SvyPnt1.RawDescription)) Then
                            AllMth = (SvyPnt2.RawDescription Like FndLik.Text)
                        End If
                        If (AllMth) Then
                            Dim PntPrs As GenStrings.StringPair = Nothing
                            ' The pair is put in a fixed order so the reversed visit of the same
                            ' two points builds an equal pair, which Contains then rejects. With a
                            ' top description entered, the point whose description contains it
                            ' becomes the base (Item1); without one, SvyPntComp decides and the
                            ' lower point comes first.
                            If (IsValid(TopDes.Text)) Then
                                ' If both descriptions contain the top description, the two visits
                                ' produce opposite orders, and both pairs can be kept.
                                If (SvyPnt2.RawDescription.Contains(TopDes.Text)) Then
                                    PntPrs.Item1 = SvyPnt2.Point
                                    PntPrs.Item2 = SvyPnt1.Point
                                Else
                                    PntPrs.Item1 = SvyPnt1.Point
                                    PntPrs.Item2 = SvyPnt2.Point
                                End If
                            ElseIf (Points.SvyPntComp(SvyPnt1, SvyPnt2) < 0) Then
                                PntPrs.Item1 = SvyPnt1.Point
                                PntPrs.Item2 = SvyPnt2.Point
                            Else
                                PntPrs.Item1 = SvyPnt2.Point
                                PntPrs.Item2 = SvyPnt1.Point
                            End If
                            ' Testing Contains before measuring skips the distance calculation for
                            ' the second visit of a pair already accepted.
                            If (Not SmpLst.Contains(PntPrs)) Then
                                Dim Distan As Double = Distance(SvyPnt1.Location, SvyPnt2.Location, False)
                                ' The comparison is inclusive, so a pair exactly at the radius is
                                ' reported.
                                If (Distan <= FndRng) Then
                                    SmpLst.Add(PntPrs)
                                End If
                            End If
                        End If
                    End If
                Next SvyPnt2
            Next SvyPnt1
            EchoString(ActEdt, "DS> Comparing (" & SvyLst.Count & ") Total Points ... " & (Now.Subtract(StrTme).TotalSeconds).ToString("0.0000 Seconds"), True)
            DoEvents()
        End If

        ' ========================================
        ' Loop through Matched Pairs
        ' ========================================
        For Each PntPrs As GenStrings.StringPair In SmpLst
            ' Pairs are grouped by base point. For example, pairs (A,B), (A,C) and (B,C) become
            ' A→[B,C] and B→[C], so C is listed under both A and B.
            If (PrcDic.ContainsKey(PntPrs.Item1) = False) Then
                PrcDic.Add(PntPrs.Item1, New List(Of String)(New String() {PntPrs.Item2}))
            Else
                PrcDic.Item(PntPrs.Item1).Add(PntPrs.Item2)
            End If
        Next
        ' SmpLst was only needed for de-duplication. From here on the report and labels use
        ' PrcDic.
        SmpLst.Clear()

        ' =========================================
        ' Track Time
        ' =========================================
        If (PrcDic.Count > 0) Then
            Dim TmeDbs As DateTime = Now

            ' ========================================
            ' Add data to Work Grid
            ' ========================================
            EchoString(ActEdt, "DS> Generating Report, Please Wait ... ", False)
            DoEvents()

            ' ========================================
            ' Configure the Report
            ' ========================================
            If (AliLst.SelectedIndex = -1) Then
                ' A SelectedIndex of -1 means no alignment is chosen. Columns 1–2 then show
                ' coordinates and columns 5–6 coordinate deltas; otherwise they show
                ' station/offset and their differences.
                WrkGrd.Columns.Item(1).HeaderText = "Northing"
                WrkGrd.Columns.Item(2).HeaderText = "Easting"
                WrkGrd.Columns.Item(5).HeaderText = "DeltaX"
                WrkGrd.Columns.Item(6).HeaderText = "DeltaY"
            Else
                WrkGrd.Columns.Item(1).HeaderText = "Station"
                WrkGrd.Columns.Item(2).HeaderText = "Offset"
                WrkGrd.Columns.Item(5).HeaderText = "StaDiff"
                WrkGrd.Columns.Item(6).HeaderText = "OfsDiff"
            End If

            ' ========================================
            ' Suspend Layout of Grid
            ' ========================================
            WrkGrd.SuspendLayout()
            ' Rows are cleared after SuspendLayout, so the rebuild is not laid out row by row.
            WrkGrd.Rows.Clear()

            ' =========================================
            ' Start Transaction
            ' =========================================
            Dim GraFlg As Boolean = False
            Using Doc_Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                ' =========================================
                ' Loop through Points
                ' =========================================
                For Each PrcPar As KeyValuePair(Of String, List(Of String)) In PrcDic

                    ' =========================================
                    ' Retrieve the SurveyPoint
                    ' =========================================
                    Dim SvyP01 As SurveyPoint = SvyLst.Item(PointList.IndexOf(SvyLst, PrcPar.Key))
                    ' The base point gets its own row with empty difference columns, and each
                    ' match follows it. Column 0's Tag carries the base name on all of these rows.
                    AddRow(WrkGrd.Rows.Add(), SvyP01.Point, SvyP01, GraFlg)
                    For Each MtcPnt As String In PrcPar.Value

                        ' =========================================
                        ' Add the new Row
                        ' =========================================
                        Dim SvyP02 As SurveyPoint = SvyLst.Item(PointList.IndexOf(SvyLst, MtcPnt))
                        ' Each match row shows the match point's own values. The difference
                        ' columns below are match minus base.
                        AddRow(WrkGrd.Rows.Add(), SvyP01.Point, SvyP02, GraFlg)
                        If (AliLst.SelectedIndex = -1) Then
                            ' DeltaX receives the easting difference and DeltaY the northing
                            ' difference. A base at E 500, N 1000 and a match at E 504, N 1003
                            ' give 4.000 and 3.000.
                            WrkGrd.Item(5, WrkGrd.RowCount - 1).Value = GenDouble.Subtract(SvyP02.Easting, SvyP01.Easting).ToString("0.000")
                            WrkGrd.Item(6, WrkGrd.RowCount - 1).Value = GenDouble.Subtract(SvyP02.Northing, SvyP01.Northing).ToString("0.000")
                        Else
                            Dim SvySta01 As Double = 0
                            Dim SvyOfs01 As Double = 0
                            Dim SvySta02 As Double = 0
                            Dim SvyOfs02 As Double = 0
                            ' Both points must resolve to a station and offset on the alignment.
                            ' If either fails, the two difference cells stay empty while
                            ' elevation, azimuth and distance are still filled.
                            If (StationOffset(AliInf.HorOid, SvyP01.Northing, SvyP01.Easting, SvySta01, SvyOfs01)) Then
                                If (StationOffset(AliInf.HorOid, SvyP02.Northing, SvyP02.Easting, SvySta02, SvyOfs02)) Then
                                    WrkGrd.Item(5, WrkGrd.RowCount - 1).Value = GenDouble.Subtract(SvySta02, SvySta01).ToString("0.000")
                                    WrkGrd.Item(6, WrkGrd.RowCount - 1).Value = GenDouble.Subtract(SvyOfs02, SvyOfs01).ToString("0.000")
                                End If
                            End If
                        End If
                        ' Elevation difference, match minus base, in both report modes.
                        WrkGrd.Item(7, WrkGrd.RowCount - 1).Value = GenDouble.Subtract(SvyP02.Elevation, SvyP01.Elevation).ToString("0.000")

                        ' =========================================
                        ' Calculate Azimuth of Line
                        ' =========================================
                        Dim Angle As Double = Azimuth(SvyP01.Location, SvyP02.Location)
                        Dim Distan As Double = Distance(SvyP01.Location, SvyP02.Location, False)
                        ' Azimuth runs from the base to the match and is shown in
                        ' degrees-minutes-seconds. The distance is measured the same way as in the
                        ' radius test.
                        WrkGrd.Item(8, WrkGrd.RowCount - 1).Value = FmtDmsAng(Angle, 0)
                        WrkGrd.Item(9, WrkGrd.RowCount - 1).Value = Format(Distan, "0.000")
                    Next MtcPnt
                    ' The flag flips once per base point, so blocks of rows (a base plus its
                    ' matches) alternate shading, starting unshaded.
                    GraFlg = Not GraFlg
                Next PrcPar
                Doc_Trans.Commit()
            End Using

            ' ========================================
            ' AutoSize the Columns
            ' ========================================
            WrkGrd.AutoResizeColumns(System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells)
            WrkGrd.CurrentCell = Nothing
            ' Pairs with the SuspendLayout call made before the rows were cleared.
            WrkGrd.ResumeLayout()
            EchoString(ActEdt, "DS> Generating Report, Please Wait ... " + (Now.Subtract(TmeDbs).TotalSeconds).ToString("0.0000 Seconds"), True)
            DoEvents()
        Else
            ' With an empty group or no matches, the previous report's rows are removed so the
            ' grid does not show stale results.
            WrkGrd.Rows.Clear()
        End If

    End Sub

    Private Sub GrpLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpLst.SelectedIndexChanged

        ' A new group reruns the whole comparison.
        GenRep.PerformClick()

    End Sub

    Private Sub GrpTmp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpTmp.Click

        ' =======================================
        ' DS> Hide the Form
        ' =======================================
        FormHide(ActEdt, Me, False)

        ' =======================================
        ' Creating a Temporary Point Group
        ' =======================================
        Using Doc_Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The temporary group's name is added to the list once (via CheckAdd) and selected
            ' only when the group was created. Selecting it may rerun the report through the group
            ' list's change handler.
            If (Points.GroupMakeTemp) Then
                CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            Doc_Trans.Commit()
        End Using

        ' =======================================
        ' DS> Show the form
        ' =======================================
        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' ========================================
        ' Save last used Settings
        ' ========================================
        RegPutValue("MapWorks", ObjKey, "FndRad", FndRad.Text)
        ' Settings are stored under MapWorks and ObjKey with the same value names MainForm_Load
        ' reads back.
        RegPutValue("MapWorks", ObjKey, "ShoNom", ShoNom.Checked)
        RegPutValue("MapWorks", ObjKey, "TbrOld", TbrOld.Checked)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' This reaches the form because MainForm_Load sets KeyPreview, which lets the form see
        ' keys before the focused control does.
        If (e.KeyCode = Windows.Forms.Keys.Escape) Then Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' ====================================
        ' Initialize Variables
        ' ====================================
        NorBak = Color.White
        GraBak = Color.Gainsboro

        ' =========================================
        ' Check Color Scheme
        ' =========================================
        If (DarkTheme(ActEdt)) Then
            ' The dark theme swaps both row backgrounds and restyles the form's controls.
            NorBak = Color.FromArgb(50, 50, 50)
            GraBak = Color.Black
            SetDark(Me, AppUseBlu)
        End If

        ' ========================================
        ' Edit Caption if not Debugging
        ' ========================================
        If (Not Debugger.IsAttached) Then Me.Text = "MapWorks " + Me.Text

        ' ========================================
        ' Restore last used Setting
        ' ========================================
        FndRad.Text = RegGetValue("MapWorks", ObjKey, "FndRad", "1.0")
        ' The defaults 1.0, True and True apply when no value has been stored yet.
        ShoNom.Checked = RegGetValue("MapWorks", ObjKey, "ShoNom", True)
        TbrOld.Checked = RegGetValue("MapWorks", ObjKey, "TbrOld", True)

        ' ====================================
        ' Start Transaction
        ' ====================================
        Using Doc_Trans As Transaction = ActDbs.TransactionManager.StartTransaction

            ' ====================================
            ' Get Alignments
            ' ====================================
            Dim AliNam As List(Of String) = Alignments.GetList()
            ' With no alignments, the alignment controls are disabled. SelectedIndex then stays -1
            ' and every report is in coordinate mode.
            If (AliNam.Count > 0) Then
                AliLst.Items.AddRange(AliNam.ToArray())
            Else
                AliLbl.Enabled = False
                AliLst.Enabled = False
                AliPik.Enabled = False
            End If

            ' ====================================
            ' Get Point Groups
            ' ====================================
            Dim GrpNam As List(Of String) = Points.GroupNames()
            ' An empty group list leaves the selector empty; a report run then finds no points and
            ' clears the grid.
            If (GrpNam.Count > 0) Then GrpLst.Items.AddRange(GrpNam.ToArray)

            ' ====================================
            ' Commit Points
            ' ====================================
            Doc_Trans.Commit()
        End Using

        ' ====================================
        ' Enable KeyDown
        ' ====================================
        Me.KeyPreview = True

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Each export works from the grid's current contents, so it reflects the last generated report
    ''' rather than recomputing it.
    ''' </summary>
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click

        ' ====================================
        ' Send to Clipboard
        ' ====================================
        GenDataGrid.SendToClipboard(WrkGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        ' ====================================
        ' Send to Spreadsheet
        ' ====================================
        GenDataGrid.SendToExcel(WrkGrd, False)

    End Sub

    Private Sub TbrLab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrLab.Click

        ' ========================================
        ' Test if we have calculated points 
        ' ========================================
        If (PrcDic.Count > 0) Then
            ' BlkNam is the registered application name used to tag and later find labels. The
            ' block definition itself is named ObjKey.
            Dim BlkNam As String = "DSCS_PNTINQCMP"
            Dim NewOids As List(Of ObjectId) = New List(Of ObjectId)

            ' =========================================
            ' Start Transaction
            ' =========================================
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                ' ====================================
                ' Make new Block Def, if non-existent
                ' ====================================
                Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                ' The definition is created only when missing. Later runs reuse whatever
                ' definition exists under that name.
                If (Not BlkTbl.Has(ObjKey)) Then
                    Using BlkRec As New BlockTableRecord

                        ' ========================================
                        ' Add to BlockTable and Transaction
                        ' ========================================
                        BlkRec.Name = ObjKey
                        BlkTbl.Add(BlkRec)
                        Trans.AddNewlyCreatedDBObject(BlkRec, True)

                        ' ========================================
                        ' Add Block attributes
                        ' ========================================
                        Dim TagLst1 As List(Of String) = New List(Of String)
                        ' These attribute specs contain the tags VERT and HORZ, which are the keys
                        ' filled through Refers for each inserted label.
                        TagLst1.Add("TA,0,0.75,0.25,VERT,1.0,BL")
                        TagLst1.Add("TA,0,0.75,-1.25,HORZ,1.0,BL")
                        AddStrings(BlkRec, TagLst1)
                    End Using
                End If

                ' ========================================
                ' Clear previous Labels
                ' ========================================
                If (TbrOld.Checked) Then
                    ' Earlier labels are found by selecting every entity whose XData names the
                    ' BlkNam application, which is how this command tags what it inserts, and
                    ' erasing them.
                    Dim FltLst As List(Of TypedValue) = New List(Of TypedValue)
                    FltLst.Add(New TypedValue(1001, BlkNam))
                    Dim SelFlt As SelectionFilter = New SelectionFilter(FltLst.ToArray)
                    Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(FltLst.ToArray))
                    If (SelRes.Value IsNot Nothing) Then ObjectErase(ActDbs, SelRes.Value.GetObjectIds)
                End If

                ' ========================================
                ' Create the Label Blocks
                ' ========================================
                For Each PrcPar As KeyValuePair(Of String, List(Of String)) In PrcDic
                    ' Labels come from PrcDic and SvyLst of the last report, so a group change
                    ' without a new report is not reflected.
                    Dim SvyP01 As SurveyPoint = SvyLst.Item(PointList.IndexOf(SvyLst, PrcPar.Key))
                    For Each MtcPnt As String In PrcPar.Value
                        Dim SvyP02 As SurveyPoint = SvyLst.Item(PointList.IndexOf(SvyLst, MtcPnt))

                        ' ========================================
                        '  Adjust the Angle for Direction
                        ' ========================================
                        Dim DstPnt As Point3d = HalfWayTo(SvyP01.Location, SvyP02.Location)
                        ' Deltas are match minus base. For example, a base at (100,200) and a
                        ' match at (103,196) give XDelta 3 and YDelta −4, labelled "3.000 E" and
                        ' "4.000 S".
                        Dim XDelta As Double = GenDouble.Subtract(SvyP02.Location.X, SvyP01.Location.X)
                        Dim YDelta As Double = GenDouble.Subtract(SvyP02.Location.Y, SvyP01.Location.Y)
                        ' A zero delta picks "W" or "S", but the text below is then left blank, so
                        ' the letter never shows.
                        Dim EstWst As String = IIf(XDelta > 0, "E", "W")
                        Dim NthSth As String = IIf(YDelta > 0, "N", "S")

                        ' ========================================
                        ' Add Attribute to Block Definition
                        ' ========================================
                        Dim BlkDef As BlockTableRecord = BlockRecByName(ActDbs, ObjKey, OpenMode.ForWrite)
                        Dim Refers As Dictionary(Of String, String) = New Dictionary(Of String, String)
                        Refers.Add("VERT", IIf(Math.Abs(YDelta) > 0, Math.Abs(YDelta).ToString("0.000") + " " + NthSth, ""))
                        Refers.Add("HORZ", IIf(Math.Abs(XDelta) > 0, Math.Abs(XDelta).ToString("0.000") + " " + EstWst, ""))
                        ' One label per matched pair, inserted at the midpoint between the two
                        ' points and sized from the database Textsize.
                        Dim BlkRef As BlockReference = AddInsert(ModSpc, BlkDef, DstPnt, ActDbs.Textsize, 0, Refers)
                        NewOids.Add(BlkRef.ObjectId)
                    Next MtcPnt
                Next PrcPar
                ' The application name must be registered before XData naming it is assigned,
                ' because AutoCAD rejects XData for an unregistered application.
                RegAppAdd(ActDbs, BlkNam)

                ' ========================================
                ' Create the XData
                ' ========================================
                Using ResBuf1 As New ResultBuffer
                    ' One buffer is assigned to every new label. Its 1001 application name is what
                    ' the erase filter above matches on the next run.
                    ResBuf1.Add(New TypedValue(1001, BlkNam))
                    ResBuf1.Add(New TypedValue(1000, ""))

                    ' ========================================
                    ' Add XData to Objects
                    ' ========================================
                    For Each NewOid As ObjectId In NewOids
                        Dim NewEnt As Entity = NewOid.GetObject(OpenMode.ForWrite)
                        NewEnt.XData = ResBuf1
                    Next NewOid
                End Using

                ' ========================================
                ' Commit the completed Transactions
                ' ========================================
                Trans.Commit()
            End Using ' Transaction
        Else
            ' PrcDic is empty until a report finds at least one pair.
            MsgBox("No calculated points to label !!!", MsgBoxStyle.Information)
        End If

    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click

        ' ====================================
        ' Send to Browser
        ' ====================================
        SupExtDataGrid.SendToBrowser(WrkGrd)

    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click

        ' ====================================
        ' Save to File
        ' ====================================
        GenDataGrid.SendToFile(WrkGrd)

    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click

        ' ====================================
        ' Send to Table
        ' ====================================
        SendToTable(WrkGrd)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        ' ====================================
        ' Send to Word Document
        ' ====================================
        GenDataGrid.SendToWord(WrkGrd, False)

    End Sub

    ''' <summary>
    ''' Fills columns 0–4 of the given row with the point's name, position, elevation and raw
    ''' description, and shades the row when UseGra is set. Difference columns are left to the
    ''' caller.
    ''' </summary>
    Sub AddRow(ByVal RowInd As Integer, ByVal BasPnt As String, ByVal SvyPnt As SurveyPoint, ByVal UseGra As Boolean)

        ' ========================================
        ' Add the Row
        ' ========================================
        WrkGrd(0, RowInd).Tag = BasPnt
        WrkGrd(0, RowInd).Value = SvyPnt.Point
        If (AliLst.SelectedIndex = -1) Then
            WrkGrd(1, RowInd).Value = SvyPnt.Northing.ToString("0.000")
            WrkGrd(2, RowInd).Value = SvyPnt.Easting.ToString("0.000")
        Else
            Dim SvySta01 As Double = 0
            Dim SvyOfs01 As Double = 0
            ' In station mode the cells are written to the grid's last row, which relies on the
            ' caller having just appended this row. If StationOffset fails, both cells stay empty.
            If (StationOffset(AliInf.HorOid, SvyPnt.Northing, SvyPnt.Easting, SvySta01, SvyOfs01)) Then
                WrkGrd.Item(1, WrkGrd.RowCount - 1).Value = SvySta01.ToString("0.000")
                WrkGrd.Item(2, WrkGrd.RowCount - 1).Value = SvyOfs01.ToString("0.000")
            End If
        End If
        WrkGrd(3, RowInd).Value = SvyPnt.Elevation.ToString("0.000")
        WrkGrd(4, RowInd).Value = SvyPnt.RawDescription
        ' Shading is applied per cell across all columns, so every cell in the row uses GraBak.
        If (UseGra) Then
            For ColCnt As Integer = 0 To WrkGrd.Columns.Count - 1
                WrkGrd(ColCnt, RowInd).Style.BackColor = GraBak
            Next
        End If

    End Sub

End Class
