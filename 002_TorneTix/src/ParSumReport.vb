' Drives a dialog that tabulates the chosen parcels of the active drawing into an HTML report
' shown in an embedded browser. The report can include user-picked fields, a traverse closure
' check built from bearing and curve labels, and nearest-alignment offsets. Load restores
' splitter, option and field-grid settings from the registry, and Closing writes them back. The
' parcel list, the field grid and the buttons feed GenReport, which rebuilds RepHdr and RepTbl and
' hands them to ReportGenerate; formatting handlers re-render that stored data without
' re-evaluating parcels. Labels and alignments are read once and cached in LabLst and AliDic for
' later runs.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class ParSumReport
    'Local Variables
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Title, header and table of the last GenReport run, kept so the formatting handlers and
    ''' exports can re-render or copy them without evaluating parcels again.
    ''' </summary>
    Private RepTit As String = ""
    Private RepHdr As Dictionary(Of String, String)
    Private RepTbl As DataTable
    ''' <summary>
    ''' Alignment names mapped to ids, filled on the first run that needs an offset field and reused
    ''' afterwards, because GenReport only reloads it while it is empty.
    ''' </summary>
    Private AliDic As New Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' Point labels from the drawing, collected on the first run with a closure field; if the
    ''' collection comes back empty, the next run collects again.
    ''' </summary>
    Private LabLst As New List(Of SupExtEditor.PntLabType)
    ''' <summary>
    ''' Registry section name for every saved setting, and the key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "ParSumRep"

    'Form Event Handlers
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Save User Settings
        GenRegistry.RegPutValue("MapWorks", ObjKey, "HorSpl", HorSpl.Panel1.Width)
        ' Splitter positions are stored as the first panel width and restored into
        ' SplitterDistance on load.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CloChd", CloChd.Checked)
        ' The row count tells MainForm_Load how many Fld entries to read back.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FldCnt", FldGrd.RowCount)

        'Save Field Settings
        For I As Integer = 0 To FldGrd.RowCount - 1
            ' Keys are zero-padded, so the first row is saved as Fld000 and the second as Fld001.
            Dim SetKey As String = "Fld" & Format(I, "000")
            ' Each row becomes key¦flag¦caption, with the colon dropped from the key and the
            ' checkbox stored as 1 or 0, since CInt(True) is -1 in VB; a checked Area row gives
            ' ParTotAre¦1¦Area.
            Dim SetVal As String = FldGrd(0, I).Value.ToString.Replace(":", "") & "¦" & Math.Abs(CInt(FldGrd(1, I).Value)) & "¦" & FldGrd(2, I).Value
            GenRegistry.RegPutValue("MapWorks", ObjKey, SetKey, SetVal)
        Next
    End Sub

    'Parcel Summary Report Code
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' This also catches keys pressed over child controls, because MainForm_Shown turns on
        ' KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    ''' <summary>
    ''' Restores settings, builds the field grid, lists the parcels and syncs the formatting
    ''' controls; IsInit stays True throughout so their change handlers do not re-render.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Process Drawing Theme
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu) : WebWin.Navigate("about:blank")

        'Set Form Caption
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        'Load WebBrowser Font Names
        For Each CurFmy As FontFamily In FontFamily.Families
            ' These names fill the font picker, whose text is later set from ReportFont.
            HtmFnt.Items.Add(CurFmy.Name)
        Next

        'Get Form Settings
        HorSpl.SplitterDistance = GenRegistry.RegGetValue("MapWorks", ObjKey, "HorSpl", HorSpl.Panel1.Width)
        VerSpl.SplitterDistance = GenRegistry.RegGetValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)
        CloChd.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "CloChd", False)

        'Populate Field Grid
        Dim SavDic As New Dictionary(Of String, String)
        ' A field count of 0 on a first run skips the saved-entry loop, so the grid is built from
        ' the defaults only.
        Dim FldCnt As Integer = GenRegistry.RegGetValue("MapWorks", ObjKey, "FldCnt", 0)
        For I As Integer = 0 To FldCnt - 1
            Dim SetVal As String = GenRegistry.RegGetValue("MapWorks", ObjKey, "Fld" & Format(I, "000"), "")
            Dim SetLst As New List(Of String)(SetVal.Split("¦"c))
            ' Saved entries go in first, keyed by field name, with flag and caption joined back as
            ' flag¦caption.
            SavDic.Add(SetLst(0), SetLst(1) & "¦" & SetLst(2))
        Next
        ' Default fields in key¦checked¦caption form; only Area, Perimeter and Description start
        ' checked.
        Dim DefLst As New List(Of String)
        DefLst.Add("ParTotAre¦1¦Area")
        DefLst.Add("ParTotPer¦1¦Perimeter")
        DefLst.Add("ParTotAcr¦0¦Acres")
        DefLst.Add("ParAddVal¦0¦Address")
        DefLst.Add("ParPntCrd¦0¦Coordinates")
        DefLst.Add("ParNumVal¦0¦Number")
        DefLst.Add("ParNumSeg¦0¦Segments")
        DefLst.Add("ParNumVtx¦0¦Vertices")
        DefLst.Add("ParTaxIdv¦0¦TaxIdv")
        DefLst.Add("ParCenNor¦0¦CenNorth")
        DefLst.Add("ParCenEas¦0¦CenEast")
        DefLst.Add("CloDirAzi¦0¦CloAzimuth")
        DefLst.Add("CloDirBrg¦0¦CloBearing")
        DefLst.Add("CloPntCrd¦0¦CloCoord")
        DefLst.Add("CloNorDif¦0¦CloNorth")
        DefLst.Add("CloEasDif¦0¦CloEast")
        DefLst.Add("CloTrvDat¦0¦CloData")
        DefLst.Add("CloDisErr¦0¦CloError")
        DefLst.Add("CloTotDis¦0¦CloTotal")
        DefLst.Add("CloRatVal¦0¦CloRatio")
        DefLst.Add("CloTrvAre¦0¦CloArea")
        DefLst.Add("ParDesTxt¦1¦Description")
        DefLst.Add("ParExtDat¦0¦Extended")
        DefLst.Add("DimAliNam¦0¦Alignment")
        DefLst.Add("DimMinOfs¦0¦MinOffset")
        DefLst.Add("DimMaxOfs¦0¦MaxOffset")
        DefLst.Add("DimEstDep¦0¦EstDepth")
        DefLst.Add("ParOrgPnt¦0¦ParOrgPnt")
        DefLst.Add("ParPerAre¦0¦Percent")
        For Each DefStr As String In DefLst
            Dim DefSpl As New List(Of String)(DefStr.Split("¦"c))
            ' A default is added only when no saved entry already has its key, so saved flags and
            ' captions win and fields absent from the registry are added after the saved ones.
            If Not SavDic.ContainsKey(DefSpl(0)) Then SavDic.Add(DefSpl(0), DefSpl(1) & "¦" & DefSpl(2))
        Next
        For Each CurKvp As KeyValuePair(Of String, String) In SavDic
            Dim CurLst As New List(Of String)(CurKvp.Value.Split("¦"c))
            Dim IsValid As Boolean = False
            For Each DefStr As String In DefLst
                ' A saved key is kept only if some default entry starts with it, which drops
                ' stored fields that are not in the default list.
                If DefStr.StartsWith(CurKvp.Key) Then IsValid = True : Exit For
            Next
            ' Grid columns are the key with a trailing colon, the checked flag and the caption;
            ' GenReport matches on the colon form and uses the caption as the table column name.
            If IsValid Then FldGrd.Rows.Add(CurKvp.Key & ":", CBool(CurLst(0)), CurLst(1))
        Next

        ' Parcel names are read inside a transaction that is committed once the list box is
        ' filled.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            'Load Parcel Names
            Dim ParNms As List(Of String) = Parcels.List
            If ParNms.Count > 0 Then ParLst.Items.AddRange(ParNms.ToArray)

            'Finish Transaction
            Trans.Commit()
        End Using

        'Set Miscellaneous Controls
        HtmBdr.Checked = ReportBorder(WebWin)
        HtmFnt.Text = ReportFont(WebWin)
        ' The size and padding lists hold 1-based values, so the stored value minus one is the
        ' list index; the decimals value is used as the index directly.
        HtmSiz.SelectedIndex = ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = ReportPadding(WebWin) - 1
        NumDec.SelectedIndex = ReportDecimals(WebWin)
        UseCom.Checked = ReportCommas(WebWin)

        'End Form Load Processing
        IsInit = False
    End Sub
    ''' <summary>
    ''' The move buttons reorder the selected grid rows and rebuild the report only when a parcel is
    ''' selected, because GenReport adds the table columns in grid order.
    ''' </summary>
    Private Sub FldBot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldBot.Click
        'Move Selected Fields To Bottom
        GenDataGrid.MoveRowsToBottom(FldGrd)

        'Refresh Preview Window
        If ParLst.SelectedIndex > -1 Then GenReport()
    End Sub
    Private Sub FldDnn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldDnn.Click
        'Move Selected Fields Down
        GenDataGrid.MoveRowsDown(FldGrd)

        'Refresh Preview Window
        If ParLst.SelectedIndex > -1 Then GenReport()
    End Sub
    Private Sub FldTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldTop.Click
        'Move Selected Fields To Top
        GenDataGrid.MoveRowsToTop(FldGrd)

        'Refresh Preview Window
        If ParLst.SelectedIndex > -1 Then GenReport()
    End Sub
    Private Sub FldUpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldUpp.Click
        'Move Selected Fields Up
        GenDataGrid.MoveRowsUp(FldGrd)

        'Refresh Preview Window
        If ParLst.SelectedIndex > -1 Then GenReport()
    End Sub
    Private Sub FldGrd_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles FldGrd.CellBeginEdit
        ' Keeps the formatting handlers idle while a grid cell is open for editing.
        IsInit = True
    End Sub
    Private Sub FldGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FldGrd.CellEndEdit
        IsInit = False
        ' Leaving the cell re-enables the handlers and rebuilds the report with the new caption or
        ' flag.
        If ParLst.SelectedIndex > -1 Then GenReport()
    End Sub
    Private Sub FldGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged
        ' Checkbox cells are committed as soon as they turn dirty, so ticking a field updates the
        ' report at once instead of waiting for the cell to lose focus.
        If FldGrd.IsCurrentCellDirty AndAlso FldGrd.Columns(FldGrd.CurrentCell.ColumnIndex).CellType Is GetType(DataGridViewCheckBoxCell) Then
            FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            If ParLst.SelectedIndex > -1 Then GenReport()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the header and table from the checked grid rows and the selected parcels, then
    ''' renders them. For each parcel it reads the polyline, optionally runs the closure traverse
    ''' and the alignment search, and fills one row. After the loop it adds area percentages and a
    ''' totals row. The grid is disabled during the run so rows cannot be moved or edited partway
    ''' through.
    ''' </summary>
    Private Sub GenReport()
        'Disable Field Grid
        FldGrd.Enabled = False

        'Build Report Header
        RepHdr = New Dictionary(Of String, String)
        RepHdr.Add("Drawing:", DwgFull(ActEdt))
        RepHdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))

        'Test For Required Data
        Dim CloFlg As Boolean = False
        Dim DimFlg As Boolean = False
        Dim PerFld As String = ""
        ' Maps each parcel name to its area; used after the loop for the area percent column.
        Dim TotDic As New Dictionary(Of String, Double)
        RepTbl = New DataTable
        RepTbl.Columns.Add("Name", GetType(String))
        ' Count fields become Integer columns and text fields become String columns; every other
        ' field becomes a Double column. Only Double columns are summed in the totals row.
        Dim LstFlt As New List(Of String)(New String() {"ParNumSeg:", "ParNumVal:", "ParNumVtx:"})
        Dim LstChm As New List(Of String)(New String() {"CloDirAzi:", "CloDirBrg:", "CloRatVal:", "CloTrvDat:", "CloPntCrd:", "DimAliNam:", "ParAddVal:", "ParDesTxt:", "ParPntCrd:", "ParExtDat:", "ParOrgPnt:", "ParTaxIdv:"})
        For I As Integer = 0 To FldGrd.RowCount - 1
            ' Only checked rows add a column, named by the caption in grid column 2. The Clo and
            ' Dim prefixes decide whether labels or alignments must be loaded, and the caption of
            ' the percent field is remembered for the pass after the loop.
            If FldGrd(1, I).Value = True Then
                If LstChm.Contains(FldGrd(0, I).Value) Then
                    RepTbl.Columns.Add(FldGrd(2, I).Value, GetType(String))
                ElseIf LstFlt.Contains(FldGrd(0, I).Value) Then
                    RepTbl.Columns.Add(FldGrd(2, I).Value, GetType(Integer))
                Else
                    RepTbl.Columns.Add(FldGrd(2, I).Value, GetType(Double))
                End If
                If FldGrd(0, I).Value.ToString.StartsWith("Clo") Then CloFlg = True
                If FldGrd(0, I).Value.ToString.StartsWith("Dim") Then DimFlg = True
                If FldGrd(0, I).Value = "ParPerAre:" Then PerFld = FldGrd(2, I).Value
            End If
        Next
        ' Labels and alignments are fetched only when a checked field needs them, and only while
        ' the cache is empty.
        If CloFlg And LabLst.Count = 0 Then LabLst = Parcels.CollectLabels()
        If DimFlg And AliDic.Count = 0 Then
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                AliDic = Alignments.GetDictionary
                Trans.Commit()
            End Using
        End If

        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            'Evaluate Selected Parcels
            ProgressInit(ActEdt, "Processing:", ParLst.SelectedItems.Count - 1)
            For ParIdx As Integer = 0 To ParLst.SelectedItems.Count - 1
                'Get Parcel Data & Do Not Create Parcel
                Dim ParNam As String = ParLst.SelectedItems(ParIdx)
                StaLab.Text = "Evaluating Parcel (" & ParNam & ") ... "
                ' Lets the status label repaint before the parcel is evaluated.
                GenSystem.DoEvents()

                'Get Parcel Object (Not .ParObj)
                Dim ParDat As Parcels.ParcelInfo = Parcels.GetData(ParNam, False)
                Dim ParPln As Polyline = ParDat.PlnObj

                'Get Clockwise / CounterClockwise
                Dim IsCw As Boolean = SupExtPolyline.Clockwise(ParPln)

                'Get Parcel Vertices & Midpoints
                Dim MidLst As List(Of Point3d) = SupExtCurve.MidPoints(ParPln)
                ' MidLst holds one midpoint per segment, indexed from 0, and is used later to tell
                ' which side of the chord an arc bulges; VtxLst and BlgLst are filled by GetData.
                Dim VtxLst As List(Of Point3d) = Nothing
                Dim BlgLst As List(Of Double) = Nothing
                SupExtPolyline.GetData(ParPln, VtxLst, BlgLst)

                'Calculate Traverse & Ratio
                Dim CloDic As New Dictionary(Of String, String)
                ' CloFld collects the computed traverse coordinates and SmyFld the label text for
                ' each vertex; CloDic and DimDic hold the closure and alignment values that the
                ' field loop looks up later.
                Dim CloFld As String = ""
                Dim SmyFld As String = ""
                Dim DimDic As New Dictionary(Of String, String)
                If CloFlg Then
                    'Collect Station & Deltas At Each Vertex
                    Dim IsSup As Boolean = False
                    Dim VtxDic As New Dictionary(Of Integer, String)
                    For Each CurLab As SupExtEditor.PntLabType In LabLst
                        ' Segment returns the polyline parameter under the label, or a negative
                        ' value when the label is not on this parcel. Fix plus one turns it into
                        ' the 1-based number of the segment, so a label at parameter 2.4 lands on
                        ' 3.
                        Dim CurSeg As Double = SupExtCurve.Segment(ParPln, CurLab.PntLoc)
                        If CurSeg > -1.0 Then
                            Dim VtxIdx As Integer = CInt(Fix(CurSeg) + 1)
                            ' The text for one segment keeps the bearing first. A new label goes
                            ' after text that starts with N or S and in front of anything else, so
                            ' a distance 100.00' and a bearing N45E give N45E 100.00' in either
                            ' order.
                            If Not VtxDic.ContainsKey(VtxIdx) Then
                                VtxDic.Add(VtxIdx, CurLab.LabStr.ToUpper)
                            ElseIf VtxDic(VtxIdx).StartsWith("N") Or VtxDic(VtxIdx).StartsWith("S") Then
                                VtxDic(VtxIdx) = VtxDic(VtxIdx).Trim & " " & CurLab.LabStr.ToUpper.Trim
                            Else
                                VtxDic(VtxIdx) = CurLab.LabStr.ToUpper.Trim & " " & VtxDic(VtxIdx).Trim
                            End If
                        End If
                    Next

                    'Create Compass Rule Summary Of Field Notes
                    For I As Integer = 1 To ParPln.NumberOfVertices
                        ' Each line reads (n) followed by the labels of segment n. A segment with
                        ' no label, or with a single token and no space, sets IsSup, and the
                        ' traverse below is then skipped.
                        SmyFld &= IIf(SmyFld.Length > 0, vbCrLf, "")
                        If VtxDic.ContainsKey(I) Then
                            SmyFld &= "(" & Format(I, "") & ") " & VtxDic(I)
                            If Not VtxDic(I).Contains(" ") Then IsSup = True
                        Else
                            SmyFld &= "(" & Format(I, "") & ")"
                            IsSup = True
                        End If
                    Next

                    'Loop Through Vertices Calculating Drift & Misclose
                    If Not IsSup Then
                        ' The traverse starts at the polyline start point. CurCrd is the previous
                        ' computed point and LinCrd the next one, so each leg adds one trapezoid
                        ' to TotArea.
                        Dim TotArea As Double = 0.0
                        Dim TotDis As Double = 0.0
                        Dim CurCrd As Point3d = ParPln.StartPoint
                        Dim LinCrd As Point3d = ParPln.StartPoint

                        'Add Starting Coordinate
                        CloFld &= "N:" & CurCrd.Y.ToString("0.000") & " E:" & CurCrd.X.ToString("0.000")

                        'Loop Through All Vertices
                        For I As Integer = 1 To ParPln.NumberOfVertices
                            Dim BrgFld As String = ""
                            Dim DisFld As String = ""
                            Dim SlnPnt As Point3d = ParPln.GetPoint3dAt(I - 1)
                            Dim ElnPnt As Point3d = ParPln.GetPoint3dAt(IIf(I < ParPln.NumberOfVertices, I, 0))
                            Dim FldLst As New List(Of String)(VtxDic(I).Split(" "c))
                            ' A label with a token that starts with N or S and ends in E or W,
                            ' plus a numeric token once the foot mark is removed, is a straight
                            ' course; anything else goes to the curve branch.
                            If FldLst.Count > 1 Then
                                For Each CurFld As String In FldLst
                                    If CurFld.StartsWith("N") Or CurFld.StartsWith("S") Then
                                        If CurFld.EndsWith("E") Or CurFld.EndsWith("W") Then BrgFld = CurFld
                                    Else
                                        CurFld = CurFld.Replace("'", "")
                                        If IsNumeric(CurFld) Then DisFld = CurFld
                                    End If
                                Next
                                If BrgFld.Length > 0 AndAlso DisFld.Length > 0 Then
                                    'Found Correct Bearing & Distance !!!
                                    Dim DirBrg As Double = GenConvert.Brg2Az(BrgFld)
                                    ' If the azimuth of the drawn segment differs from the label
                                    ' bearing by 180 within 0.0001, the label runs against the
                                    ' drawing direction. In that case 180 is added before the
                                    ' course is laid out from LinCrd with the labeled distance.
                                    Dim DirDis As Double = CDbl(DisFld)

                                    'Calculate Bearing Between Actual Points !!!
                                    Dim DznAzi As Double = SupExtMath.Azimuth(SlnPnt, ElnPnt)

                                    'Test For Reversed Bearing Direction
                                    If GenDouble.FuzzEqual(Math.Abs(DznAzi - DirBrg), 180, 0.0001) Then DirBrg += 180

                                    'Calculate Actual Coordinate
                                    LinCrd = SupExtMath.PntPolar(LinCrd, DirBrg, DirDis, Double.MinValue)

                                    'Write Coordinate Data
                                    CloFld &= vbCrLf & "N:" & LinCrd.Y.ToString("0.000") & " E:" & LinCrd.X.ToString("0.000")
                                    ' The area is the sum of the trapezoids (x2 - x1) * (y2 + y1)
                                    ' / 2 over all legs. For a 10 by 10 square traced from (0,0)
                                    ' to (10,0), (10,10), (0,10) and back, only the leg to (0,10)
                                    ' adds anything: -10 * 20 * 0.5 = -100. The absolute value,
                                    ' 100, is reported.
                                    TotArea += (LinCrd.X - CurCrd.X) * (LinCrd.Y + CurCrd.Y) * 0.5
                                    TotDis += DirDis
                                    CurCrd = LinCrd
                                Else
                                    'Must Be A Curve !!!
                                    Dim CurLen As Double = -1
                                    Dim CurTan As Double = 0
                                    Dim ChdDis As Double = -1
                                    Dim CurDlt As Double = -1
                                    Dim DegDlt As Double = -1
                                    Dim CurRad As Double = -1
                                    Dim PntChd As Point3d = Nothing
                                    Dim PntMid As Point3d = Nothing
                                    For Each CurFld As String In FldLst
                                        ' D and the Chr(63) prefix give a delta in DMS, which is
                                        ' converted to radians; L gives an arc length and R a
                                        ' radius. A trailing foot mark is stripped first.
                                        If CurFld.Substring(1, 1) = "=" Then
                                            Dim FldTyp As String = CurFld.Substring(0, 1)
                                            Dim FldVal As String = CurFld.Substring(2)
                                            If FldVal.EndsWith("'") Then FldVal = FldVal.Substring(0, FldVal.Length - 1)
                                            Select Case FldTyp
                                                Case "D" : CurDlt = GenMath.Deg2Rad(GenConvert.Dms2DD(FldVal))
                                                Case "L" : CurLen = GenStrings.ToDouble(FldVal)
                                                Case "R" : CurRad = GenStrings.ToDouble(FldVal)
                                                Case Chr(63) : CurDlt = GenMath.Deg2Rad(GenConvert.Dms2DD(FldVal))
                                            End Select
                                        End If
                                    Next

                                    'Default Some Curve Data
                                    If CurTan = 0 Then CurTan = Math.Tan(CurDlt * 0.25)
                                    ' A missing delta comes from L / R and a missing length from
                                    ' delta * R. The chord is 2R sin(delta/2), and CurCrv is the
                                    ' segment area R²(delta - sin delta)/2. With R = 100 and delta
                                    ' = 90°, the chord is 141.42, the length 157.08 and the
                                    ' segment area 2853.98.
                                    If CurDlt < 0 Then CurDlt = CurLen / CurRad
                                    If CurLen < 0 Then CurLen = CurDlt * CurRad
                                    If ChdDis < 0 Then ChdDis = Math.Abs(2.0 * CurRad * Math.Sin(CurDlt * 0.5))
                                    Dim CurCrv As Double = Math.Abs(CurRad * CurRad * (CurDlt - Math.Sin(CurDlt)) * 0.5)
                                    Dim ChdBrg As Double = 0
                                    Dim CurDir As Double = 0

                                    'Calculate Curve Data
                                    DegDlt = GenConvert.Rad2Deg(CurDlt)
                                    ' TanDlt is the base angle of the isosceles triangle formed by
                                    ' the chord and the two radii, that is, the angle at the start
                                    ' point between chord and radius; a delta of 90° gives 45°.
                                    Dim TanDlt As Double = (180.0 - DegDlt) * 0.5
                                    Dim BlnDir As Double = SupExtMath.Azimuth(SlnPnt, ElnPnt)
                                    PntMid = MidLst(I - 1)
                                    ' The side of the chord on which the arc midpoint lies decides
                                    ' which way the radius is turned from the chord. With a chord
                                    ' azimuth of 90 and a delta of 90, a positive side gives
                                    ' ChdBrg 45 and CurDir 135; the other side gives ChdBrg 135
                                    ' and CurDir 45, after 405 is normalised.
                                    If SupExtPoint3d.WhichSide(PntMid, SlnPnt, ElnPnt) > 0 Then
                                        ChdBrg = GenMath.AzimuthNormal(BlnDir - TanDlt)
                                        CurDir = GenMath.AzimuthNormal(ChdBrg + 180.0 - DegDlt)
                                    Else
                                        ChdBrg = GenMath.AzimuthNormal(BlnDir + TanDlt)
                                        CurDir = GenMath.AzimuthNormal(ChdBrg + 180.0 + DegDlt)
                                    End If

                                    'Calculate Actual Coordinate
                                    PntChd = SupExtMath.PntPolar(SlnPnt, ChdBrg, CurRad, Double.MinValue)
                                    LinCrd = SupExtMath.PntPolar(PntChd, CurDir, CurRad, Double.MinValue)

                                    'Update CloFld With Actual Coordinate
                                    CloFld &= vbCrLf & "N:" & LinCrd.Y.ToString("0.000") & " E:" & LinCrd.X.ToString("0.000")

                                    'Update Total Distance
                                    TotDis += IIf(CloChd.Checked, ChdDis, CurLen)

                                    'Update Traverse Area
                                    TotArea += (LinCrd.X - CurCrd.X) * (LinCrd.Y + CurCrd.Y) * 0.5
                                    ' The chord trapezoid is corrected by the segment area between
                                    ' chord and arc: inverted when the arc midpoint lies inside
                                    ' the parcel vertices, added as is otherwise. TotDis above
                                    ' counts the chord when CloChd is checked and the arc length
                                    ' otherwise.
                                    TotArea += IIf(SupExtPoint3d.Encloses(VtxLst, PntMid), GenDouble.Inverted(CurCrv), CurCrv)

                                    'Adjust Current Coordinate Manually
                                    CurCrd = LinCrd
                                End If
                            End If
                        Next

                        'Update Misclose Data
                        Dim DisErr As Double = SupExtMath.Distance(LinCrd, ParPln.StartPoint, False)
                        ' The misclosure is the gap from the last computed point back to the
                        ' start. The ratio is total distance over that gap, so 1000 over 0.05
                        ' gives 20000, shown as 1/20,000 when commas are on. A zero gap makes the
                        ' double division infinite.
                        Dim RatVal As Double = TotDis / DisErr
                        ' The CloDic keys are the six characters after the Clo prefix of the grid
                        ' keys, which is how the field loop finds them.
                        CloDic.Add("TrvAre", CStr(Math.Abs(TotArea)))
                        CloDic.Add("NorDif", Math.Abs(LinCrd.Y - ParPln.StartPoint.Y).ToString("0.00"))
                        CloDic.Add("EasDif", Math.Abs(LinCrd.X - ParPln.StartPoint.X).ToString("0.00"))
                        CloDic.Add("DirAzi", GenFormat.FmtDmsAng(SupExtMath.Azimuth(LinCrd, ParPln.StartPoint), 0))
                        CloDic.Add("DirBrg", GenFormat.FmtBearing(SupExtMath.Azimuth(LinCrd, ParPln.StartPoint), 0, 0))
                        CloDic.Add("DisErr", DisErr.ToString("0.0000"))
                        CloDic.Add("TotDis", TotDis.ToString("0.00"))
                        CloDic.Add("RatVal", "1/" & RatVal.ToString(IIf(UseCom.Checked, "#,0", "0")))
                    End If
                End If
                If DimFlg And AliDic.Count > 0 Then
                    'Find Nearest Alignment
                    Dim MinAli As String = ""
                    ' Every vertex is projected onto every alignment. The alignment with the
                    ' smallest absolute offset at any vertex wins, and that offset becomes MinOfs.
                    Dim MinOfs As Double = Double.MaxValue
                    Dim CurSta As Double
                    Dim CurOfs As Double
                    For Each CurKvp As KeyValuePair(Of String, ObjectId) In AliDic
                        For Each CurPnt As Point3d In VtxLst
                            Alignments.StationOffset(CurKvp.Value, CurPnt.Y, CurPnt.X, CurSta, CurOfs)
                            If Math.Abs(CurOfs) < MinOfs Then MinAli = CurKvp.Key : MinOfs = Math.Abs(CurOfs)
                        Next
                    Next

                    'Check For Min/Max Offset
                    If GenStrings.IsValid(MinAli) Then
                        ' MaxOfs is the largest vertex offset from the chosen alignment. EstDep is
                        ' MaxOfs - MinOfs, so offsets of 12 and 112 give a depth of 100.
                        Dim MaxOfs As Double = Double.MinValue
                        Dim MaxAli As ObjectId = AliDic(MinAli)
                        For Each CurPnt As Point3d In VtxLst
                            Alignments.StationOffset(MaxAli, CurPnt.Y, CurPnt.X, CurSta, CurOfs)
                            Dim OfsAbs As Double = Math.Abs(CurOfs)
                            If OfsAbs > MaxOfs Then MaxOfs = OfsAbs
                        Next

                        'Finish Alignment Dictionary
                        DimDic.Add("AliNam", MinAli.Replace("| ", ""))
                        DimDic.Add("MinOfs", CStr(MinOfs))
                        DimDic.Add("MaxOfs", CStr(MaxOfs))
                        DimDic.Add("EstDep", CStr(MaxOfs - MinOfs))
                        DimDic.Add("AvgWid", CStr(0.0))
                        DimDic.Add("MinWid", CStr(0.0))
                        DimDic.Add("MaxWid", CStr(0.0))
                    End If
                End If

                'Add Data To Row Object
                Dim RepRow As DataRow = RepTbl.Rows.Add()
                RepRow("Name") = ParNam
                TotDic.Add(ParNam, ParPln.Area)

                'Locate Parcel Centroid & Calculate Variance
                Dim ParCen As Point3d = SupExtPoint3d.Centroid(SupExtCurve.Points(ParPln), SupExtPoint3d.CentroidMethod.Standard)
                ' Fields are filled only when GenDouble.Variance on the two area values is within
                ' 1e-8 of zero and the polyline is closed. Otherwise the row keeps only its name
                ' and a message goes to the command line.
                Dim PerAre As Double = GenDouble.Variance(ParPln.Area, ParPln.Area)

                'Process Data To Report
                If GenDouble.FuzzEqual(PerAre, 0, 0.00000001) Then
                    If ParPln.Closed Then
                        For I As Integer = 0 To FldGrd.RowCount - 1
                            If FldGrd(1, I).Value = True Then
                                Dim FldLab As String = FldGrd(0, I).Value
                                Select Case FldLab
                                    Case "ParAddVal:" : RepRow.Item(FldGrd(2, I).Value) = ParDat.AddVal
                                    Case "ParExtDat:"
                                        Dim DatFld As String = ""
                                        Dim DatDic As Dictionary(Of String, String) = Parcels.GetExtended(ParNam)
                                        For Each CurKvp As KeyValuePair(Of String, String) In DatDic
                                            DatFld &= IIf(DatFld.Length > 0, vbCrLf, "")
                                            DatFld &= CurKvp.Key & ": " & CurKvp.Value
                                        Next
                                        RepRow.Item(FldGrd(2, I).Value) = DatFld
                                    Case "ParTotAre:" : RepRow.Item(FldGrd(2, I).Value) = ParPln.Area
                                    Case "ParPerAre" : RepRow.Item(FldGrd(2, I).Value) = 0.0
                                    ' The drawing area is taken as square feet, with 43560 square
                                    ' feet to the acre, so 87120 gives 2.0.
                                    Case "ParTotAcr:" : RepRow.Item(FldGrd(2, I).Value) = ParPln.Area / 43560
                                    Case "ParTotPer:" : RepRow.Item(FldGrd(2, I).Value) = ParPln.Length
                                    Case "ParPntCrd:"
                                        Dim CrdFld As String = ""
                                        For Each CurPnt As Point3d In VtxLst
                                            CrdFld &= IIf(CrdFld.Length > 0, vbCrLf, "")
                                            CrdFld &= "N:" & CurPnt.Y.ToString("0.000") & " E:" & CurPnt.X.ToString("0.000")
                                        Next
                                        RepRow.Item(FldGrd(2, I).Value) = CrdFld
                                    Case "ParNumVal:" : RepRow.Item(FldGrd(2, I).Value) = ParDat.ParNum
                                    ' The end parameter of a closed polyline equals its segment
                                    ' count.
                                    Case "ParNumSeg:" : RepRow.Item(FldGrd(2, I).Value) = GenDouble.ToInteger(ParPln.EndParam)
                                    Case "ParNumVtx:" : RepRow.Item(FldGrd(2, I).Value) = ParPln.NumberOfVertices
                                    Case "ParTaxIdv:" : RepRow.Item(FldGrd(2, I).Value) = ParDat.TaxIdv
                                    Case "ParCenNor:" : RepRow.Item(FldGrd(2, I).Value) = ParCen.Y
                                    Case "ParCenEas:" : RepRow.Item(FldGrd(2, I).Value) = ParCen.X
                                    Case "ParDesTxt:" : RepRow.Item(FldGrd(2, I).Value) = ParDat.DesVal
                                    Case "CloPntCrd:" : RepRow.Item(FldGrd(2, I).Value) = CloFld
                                    Case "CloTrvDat:" : RepRow.Item(FldGrd(2, I).Value) = SmyFld
                                    Case "ParOrgPnt:"
                                        Dim OrgFld As String = ""
                                        OrgFld &= "N:" & VtxLst(0).Y.ToString("0.000") & vbCrLf & "E:" & VtxLst(0).X.ToString("0.000")
                                        RepRow.Item(FldGrd(2, I).Value) = OrgFld
                                    Case Else
                                        ' The remaining Clo and Dim fields are looked up by the
                                        ' six characters after the prefix, so CloDirAzi: becomes
                                        ' DirAzi. DBNull is stored when the parcel has no closure
                                        ' or alignment data, which also keeps the cell out of the
                                        ' totals.
                                        If FldLab.StartsWith("Clo") Then
                                            If CloDic.Count > 0 Then
                                                RepRow.Item(FldGrd(2, I).Value) = CloDic(FldLab.Substring(3, 6))
                                            Else
                                                'No Closure Data Without Labels
                                                RepRow.Item(FldGrd(2, I).Value) = DBNull.Value
                                            End If
                                        ElseIf FldLab.StartsWith("Dim") Then
                                            If DimDic.Count > 0 Then
                                                RepRow.Item(FldGrd(2, I).Value) = DimDic(FldLab.Substring(3, 6))
                                            Else
                                                'No Alignment Data Found
                                                RepRow.Item(FldGrd(2, I).Value) = DBNull.Value
                                            End If
                                        End If
                                End Select
                            End If
                        Next
                    Else
                        EchoString(ActEdt, "DS> Parcel (" & ParDat.ParNam & ") Object Is Open !!!", True)
                    End If
                Else
                    EchoString(ActEdt, "DS> Parcel (" & ParDat.ParNam & ") Area Mismatch, " & PerAre.ToString("0.0000") & "% !!!", True)
                End If
                ' The polyline from GetData is disposed after each parcel, inside the transaction.
                ParPln.Dispose()
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)

            'Update Status Line With Done
            StaLab.Text = "Evaluating Parcels ... Done."
            GenSystem.DoEvents()
        End Using

        'Check For Area Percent Field
        If GenStrings.IsValid(PerFld) Then
            'Find Total Area
            Dim TotAll As Double = 0.0
            ' Each parcel's share is its area over the sum of all selected parcel areas, times
            ' 100; areas of 30000 and 10000 give 75 and 25.
            For Each CurKvp As KeyValuePair(Of String, Double) In TotDic
                TotAll += CurKvp.Value
            Next

            'Calculate Percentages
            For Each CurKvp As KeyValuePair(Of String, Double) In TotDic
                ' Rows are matched to their areas through the Name column.
                For I As Integer = 0 To RepTbl.Rows.Count - 1
                    Dim CurRow As DataRow = RepTbl.Rows(I)
                    Dim CurTxt As String = CurRow("Name")
                    CurRow.Item(PerFld) = TotDic(CurTxt) / TotAll * 100
                Next
            Next
        End If

        'Add Totals Line
        Dim TotRow As DataRow = RepTbl.Rows.Add()
        ' The totals row is added before summing, but its cells are still DBNull, so the IsDBNull
        ' test leaves it out. Only Double columns get a total, and the Name cell of this row stays
        ' empty.
        For Each CurCol As DataColumn In RepTbl.Columns
            If CurCol.DataType.Equals(GetType(Double)) Then
                Dim CurTot As Double = 0.0
                For I As Integer = 0 To RepTbl.Rows.Count - 1
                    If Not IsDBNull(RepTbl.Rows(I).Item(CurCol.ColumnName)) Then CurTot += RepTbl.Rows(I).Item(CurCol.ColumnName)
                Next
                TotRow.Item(CurCol.ColumnName) = CurTot
            End If
        Next

        'Generate Report
        RepTit = "Parcel Summary Report"
        ' The report is written to the browser control before the grid is enabled again.
        ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        FldGrd.Enabled = True
    End Sub
    ''' <summary>
    ''' Once the form is visible, selects every parcel, builds the first report and clears the
    ''' grid's current cell. It then turns on KeyPreview so that Escape closes the dialog.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Fool WebWin Into Displaying Gray Background Panel
        GenSystem.DoEvents()

        'Check All Parcel Selectors
        ParAllNonClick(ParAll, Nothing)

        'Generate Report
        GenReport()

        'Clear Field Grid Selection
        FldGrd.CurrentCell = Nothing
        Me.KeyPreview = True
    End Sub
    Private Sub ParAllNonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParAll.Click, ParNon.Click
        For I As Integer = 0 To ParLst.Items.Count - 1
            ' One handler serves both buttons: items are selected when the sender is ParAll and
            ' cleared when it is ParNon.
            ParLst.SetSelected(I, sender Is ParAll)
        Next
    End Sub
    Private Sub ParGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParGen.Click
        GenReport()
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub WebWin_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebWin.Navigated
        ' Reapplies the dark colors to every document the browser navigates to.
        If DarkTheme(ActEdt) Then WebWin.Document.BackColor = Color.Black : WebWin.Document.ForeColor = Color.White
    End Sub
    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        'Display In Internet Explorer
        SendToBrowser(WebWin)
    End Sub
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        'Place Text On Clipboard
        SendToClipboard(WebWin)
    End Sub
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SendToExcel(WebWin)
    End Sub
    Private Sub TbrExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExp.Click
        'Verify Recent Report Data Exists
        If RepTbl IsNot Nothing Then
            Using CopGrd As New DataGridView
                CopGrd.AllowUserToAddRows = False
                GenDataGrid.FillFromData(CopGrd, RepTbl)
                GenDataGrid.SendToFile(CopGrd)
            End Using
        Else
            MsgBox("No Report Data Generated", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub TbrMtx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMtx.Click
        'Transfer HTML To CAD
        SendToMtext(WebWin)
    End Sub
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        'Save To Disk File
        WebWin.ShowSaveAsDialog()
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        'Hide Parcel Dialog
        FormHide(ActEdt, Me, False)

        ' The dialog is hidden while the table is sent to the drawing and shown again afterwards.
        Using CopGrd As New DataGridView
            GenDataGrid.FillFromData(CopGrd, RepTbl)
            SendToTable(CopGrd)
        End Using

        'Show Dialog Back Again
        FormShow(ActEdt, Me, False)
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        'Send To Word
        SendToWord(WebWin)
    End Sub
    Private Sub HtmBdr_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmBdr.CheckedChanged
        ' Each formatting handler stores the new setting and re-renders the stored title, header
        ' and table without re-evaluating parcels.
        If IsInit Then Exit Sub
        'Alter WebBrowser Settings
        SetReportBorder(WebWin, HtmBdr.Checked)

        'Regenerate Report
        ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
    End Sub
    Private Sub HtmFnt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged
        If IsInit Then Exit Sub
        'Alter WebBrowser Settings
        SetReportFont(WebWin, HtmFnt.Text)

        'Regenerate Report
        ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
    End Sub
    Private Sub HtmPad_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmPad.SelectedIndexChanged
        If IsInit Then Exit Sub
        'Alter WebBrowser Settings
        SetReportPadding(WebWin, CInt(HtmPad.Text))

        'Regenerate Report
        ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
    End Sub
    Private Sub HtmSiz_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged
        ' Only the first character of the size text is parsed as the size value.
        If IsInit Then Exit Sub
        'Alter WebBrowser Settings
        SetReportSize(WebWin, CInt(HtmSiz.Text.Substring(0, 1)))

        'Regenerate Report
        ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
    End Sub
    Private Sub NumDec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If IsInit Then Exit Sub
        'Alter WebBrowser Settings
        SetReportDecimals(WebWin, CInt(NumDec.Text))

        'Regenerate Report
        ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
    End Sub
    Private Sub UseCom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseCom.CheckedChanged
        If IsInit Then Exit Sub
        'Alter WebBrowser Settings
        SetReportCommas(WebWin, UseCom.Checked)

        'Regenerate Report
        ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
    End Sub
End Class
