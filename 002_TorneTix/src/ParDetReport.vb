' Builds an HTML parcel report inside an AutoCAD form. For the chosen parcel polyline it writes
' one table row per vertex and one per side, with optional alignment station and offset, matching
' survey point number and description, and curve geometry for bulged sides. Load restores the
' field grid, splitter positions and tolerance from the registry, fills the parcel, alignment and
' survey point lists, and Shown selects the first parcel, which drives GenReport. Field grid
' edits, row moves and parcel changes rebuild the report, while the formatting controls only
' rerender the last stored title, header, table and footer. Closing writes the grid layout back to
' the registry.
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcadCol = Autodesk.AutoCAD.Colors
Imports AcadDbx = Autodesk.AutoCAD.DatabaseServices
Imports AcadEdt = Autodesk.AutoCAD.EditorInput
Imports AcadGeo = Autodesk.AutoCAD.Geometry
Imports AcadRtm = Autodesk.AutoCAD.Runtime
Imports AcadWin = Autodesk.AutoCAD.Windows
Imports DotNetSupp

Public Class ParDetReport

    ''' <summary>
    ''' Stays True until the end of MainForm_Load. Load sets the formatting controls from stored
    ''' values, which raises their change events; this flag stops those handlers from writing
    ''' settings back or rendering a report that has not been built yet.
    ''' </summary>
    Private IsInit As Boolean = True
    Private AliDic As New Dictionary(Of String, AcadDbx.ObjectId)
    ''' <summary>
    ''' Title, header, table and footer from the last GenReport run, kept so the formatting handlers
    ''' can call ReportGenerate again without recomputing the parcel.
    ''' </summary>
    Private RepTit As String = ""
    Private RepHdr As Dictionary(Of String, String)
    Private RepTbl As DataTable
    Private RepFtr As Dictionary(Of String, String)
    ''' <summary>
    ''' Survey points loaded once in MainForm_Load; GenReport matches parcel vertices against them
    ''' for point number and description.
    ''' </summary>
    Private SvyLst As New List(Of SurveyPoint)
    ''' <summary>
    ''' When True, GenReport appends the parcel's extended data to the report header.
    ''' </summary>
    Private IncExt As Boolean = MapDefault.ParIncExt
    ''' <summary>
    ''' Serves as the registry key for this form's settings and as the help topic passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "ParDetRep"

    ''' <summary>
    ''' The four move buttons reorder the selected field rows. GenReport adds table columns in grid
    ''' order, so the report is rebuilt to show the new column order, but only when a parcel is
    ''' selected.
    ''' </summary>
    Private Sub FldBot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldBot.Click

        GenDataGrid.MoveRowsToBottom(FldGrd)
        If ParLst.SelectedIndex > -1 Then GenReport()

    End Sub

    Private Sub FldDnn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldDnn.Click

        GenDataGrid.MoveRowsDown(FldGrd)
        If ParLst.SelectedIndex > -1 Then GenReport()

    End Sub

    Private Sub FldTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldTop.Click

        GenDataGrid.MoveRowsToTop(FldGrd)
        If ParLst.SelectedIndex > -1 Then GenReport()

    End Sub

    Private Sub FldUpp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldUpp.Click

        GenDataGrid.MoveRowsUp(FldGrd)
        If ParLst.SelectedIndex > -1 Then GenReport()

    End Sub

    ''' <summary>
    ''' Commits a checkbox or caption edit as soon as the cell turns dirty, so the Include flag read
    ''' by GenReport is current and the report updates without the user leaving the cell.
    ''' </summary>
    Private Sub FldGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged

        If FldGrd.IsCurrentCellDirty Then
            FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            If ParLst.SelectedIndex > -1 Then GenReport()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the report for the parcel named in ParLst. Grid column 0 holds the field key,
    ''' column 1 the Include flag and column 2 the caption, which becomes the DataTable column name;
    ''' every cell write below goes through that caption, so captions of included rows must be
    ''' distinct, since a DataTable rejects a duplicate column name.
    ''' </summary>
    Private Sub GenReport()

        Dim parNam As String = ParLst.Text
        Dim parDat As ParcelInfo
        Dim parAli As AlignInfo

        Using traTrn As AcadDbx.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' Stays empty when no alignment is picked; its HorOid is only read when AliLst has a
            ' selection.
            parAli = New AlignInfo
            RepHdr = New Dictionary(Of String, String)
            RepHdr.Add("Parcel:", ParLst.Text)

            If AliLst.SelectedIndex > -1 Then
                RepHdr.Add("Alignment:", AliLst.Text)
                parAli = Alignments.GetInfo(AliLst.Text)
            End If

            RepHdr.Add("Drawing:", SupExtEditor.DwgFull(SupExtEditor.ActEdt))
            RepHdr.Add("Date/Time:", Format([Now], "Long Date") & "  " & Format([Now], "Long Time"))

            ' Extended data keys get a colon appended to match the built-in header labels.
            If IncExt Then
                Dim parExt As Dictionary(Of String, String) = Parcels.GetExtended(parNam)
                For Each parRow As KeyValuePair(Of String, String) In parExt
                    RepHdr.Add(parRow.Key & ":", parRow.Value)
                Next
            End If

            RepTbl = New DataTable
            RepFtr = New Dictionary(Of String, String)

            ' Keys whose values are formatted text (bearings, angles, station, names, point
            ' number, description) get String columns; every other included field gets a Double
            ' column, so the values assigned below must convert to that column's type.
            Dim hdrLst As New List(Of String)(New String() _
            {"SegBrgVal:", "AliFndSta:", "AliSelNam:", "PntFndNum:", _
             "PntFndDes:", "CrvBegCen:", "CrvCenEnd:", "CrvChdBrg:", _
             "SegAziVal:", "CrvIntAng:", "CrvDirBrg:"})

            Dim rowInd As Integer
            For rowInd = 0 To FldGrd.RowCount - 1
                If FldGrd(1, rowInd).Value = True Then
                    If hdrLst.Contains(FldGrd(0, rowInd).Value) Then
                        RepTbl.Columns.Add(FldGrd(2, rowInd).Value, GetType(String))
                    Else
                        RepTbl.Columns.Add(FldGrd(2, rowInd).Value, GetType(Double))
                    End If
                End If
            Next

            parDat = Parcels.GetData(parNam, False)

            ' When ValPar is False, the browser is blanked and a message shown, but execution
            ' still reaches ReportGenerate after the transaction with the header and an empty
            ' table and footer.
            If parDat.ValPar Then

                Dim parPly As AcadDbx.Polyline = parDat.PlnObj

                'Extended Data
                RepFtr.Add("Area:", CStr(parDat.AreVal))
                RepFtr.Add("Perimeter:", CStr(parDat.PerVal))
                RepFtr.Add("Direction:", IIf(parDat.ClkWis, "Clockwise", "CounterClockwise"))

                'Points
                Dim parMids As List(Of AcadGeo.Point3d) = SupExtCurve.MidPoints(parPly)
                Dim parVrts As List(Of AcadGeo.Point3d) = Nothing
                Dim parBuls As List(Of Double) = Nothing
                SupExtPolyline.GetData(parPly, parVrts, parBuls)
                ' Vertices and bulges come back through the ByRef arguments. Repeating the first
                ' vertex closes the boundary. A parcel with 4 vertices gets 5 entries, so the rows
                ' alternate point, side, point, side for the 4 sides, and the fifth point row
                ' repeats the start with no side after it.
                parVrts.Add(parVrts(0))

                'Find Points
                For pntInd = 0 To parVrts.Count - 1

                    Dim parPnt As AcadGeo.Point3d = parVrts(pntInd)
                    Dim aliPnt As Boolean = False

                    Dim offDis As Double
                    Dim staPos As Double

                    'Alignment
                    If AliLst.SelectedIndex > -1 Then
                        ' StationOffset takes northing before easting (Y, X). The vertex counts as
                        ' on the alignment only when the lookup succeeds and the absolute offset
                        ' is within the tolerance. With the default 250.0, an offset of -180
                        ' qualifies and 260 does not. Otherwise the three alignment columns stay
                        ' blank.
                        If Alignments.StationOffset(parAli.HorOid, parPnt.Y, parPnt.X, staPos, offDis) Then
                            If Math.Abs(offDis) <= System.Convert.ToDouble(TolVal.Value) Then
                                aliPnt = True
                            End If
                        End If
                    End If

                    ' Each vertex gets its own row; cells for excluded or unmatched fields stay
                    ' DBNull.
                    Dim parRow As DataRow = RepTbl.Rows.Add()

                    For hdrInd = 0 To FldGrd.RowCount - 1
                        If FldGrd(1, hdrInd).Value = True Then
                            Select Case FldGrd(0, hdrInd).Value
                                Case "PntFndNum:", "PntFndDes:"
                                    For Each svyPnt As SurveyPoint In SvyLst
                                        ' The first survey point within 0.00000001 of the vertex
                                        ' supplies the value. Exit For stops at that match, so
                                        ' when two survey points share a location the earlier one
                                        ' in SvyLst wins.
                                        If SupExtMath.PntEqual(svyPnt.Location, parPnt, False, 0.00000001) Then
                                            If FldGrd(0, hdrInd).Value = "PntFndNum:" Then
                                                parRow.Item(FldGrd(2, hdrInd).Value) = svyPnt.Point
                                            Else
                                                parRow.Item(FldGrd(2, hdrInd).Value) = svyPnt.RawDescription
                                            End If
                                            Exit For
                                        End If
                                    Next
                                Case "ParPntNor:"
                                    parRow.Item(FldGrd(2, hdrInd).Value) = parPnt.Y
                                Case "ParPntEas:"
                                    parRow.Item(FldGrd(2, hdrInd).Value) = parPnt.X
                                Case "ParPntElv:"
                                    parRow.Item(FldGrd(2, hdrInd).Value) = parPnt.Z
                                Case "AliFndSta:"
                                    ' Station is written as text through AliStaFmt, which is why
                                    ' AliFndSta is in the string-typed key list.
                                    If aliPnt Then parRow.Item(FldGrd(2, hdrInd).Value) = staPos.ToString(AliStaFmt)
                                Case "AliFndOfs:"
                                    If aliPnt Then parRow.Item(FldGrd(2, hdrInd).Value) = offDis
                                Case "AliSelNam:"
                                    If aliPnt Then parRow.Item(FldGrd(2, hdrInd).Value) = AliLst.Text
                            End Select
                        End If
                    Next

                    ' The repeated closing vertex has no following side, so this block runs only
                    ' for the real sides.
                    If pntInd < parVrts.Count - 1 Then

                        'Segment Points
                        Dim segBeg As AcadGeo.Point3d = parPnt
                        Dim segEnd As AcadGeo.Point3d = parVrts(pntInd + 1)
                        ' parBuls is indexed by the side's starting vertex; a bulge of 0 marks a
                        ' straight side and skips the curve block.
                        Dim segBul As Double = parBuls(pntInd)

                        ' The side's row sits between its two vertex rows; the curve values below
                        ' go into this same row.
                        Dim segRow As DataRow = RepTbl.Rows.Add()

                        For hdrInd = 0 To FldGrd.RowCount - 1
                            If FldGrd(1, hdrInd).Value = True Then

                                ' Azimuth and distance are measured straight from begin to end, so
                                ' on a curved side they describe the chord line, not the arc.
                                Dim segAzi As Double = SupExtMath.Azimuth(segBeg, segEnd)
                                Dim segDis As Double = SupExtMath.Distance(segBeg, segEnd, False)

                                Select Case FldGrd(0, hdrInd).Value
                                    Case "SegAziVal:"
                                        segRow.Item(FldGrd(2, hdrInd).Value) = _
                                            GenFormat.FmtDmsAng(segAzi, 0)
                                    Case "SegBrgVal:"
                                        segRow.Item(FldGrd(2, hdrInd).Value) = _
                                            GenFormat.FmtBearing(segAzi, 0, 0)
                                    Case "SegHorDis:"
                                        segRow.Item(FldGrd(2, hdrInd).Value) = segDis
                                End Select
                            End If
                        Next

                        ' For a bulged side, the arc is rebuilt through the start, parMids(pntInd)
                        ' as the midpoint of the side starting at this vertex, and the end; three
                        ' points fix one circle.
                        If segBul <> 0 Then

                            'Curve Points
                            Using parArc As New AcadGeo.CircularArc2d( _
                                SupExtPoint3d.To2D(segBeg), _
                                SupExtPoint3d.To2D(parMids(pntInd)), _
                                SupExtPoint3d.To2D(segEnd))

                                For hdrInd = 0 To FldGrd.RowCount - 1
                                    If FldGrd(1, hdrInd).Value = True Then

                                        Select Case FldGrd(0, hdrInd).Value
                                            Case "CrvArcLen:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    ExtCircularArc.ArcLength(parArc)
                                            ' Bearing In runs from the start point to the arc
                                            ' centre and Bearing Out (CrvCenEnd) from the centre
                                            ' to the end point; the 2D centre is lifted to 3D so
                                            ' the same Azimuth helper applies.
                                            Case "CrvBegCen:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    GenFormat.FmtBearing(SupExtMath.Azimuth(segBeg, SupExtPoint2d.To3D(parArc.Center)), 0, 0)
                                            Case "CrvBulFac:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    ExtCircularArc.BulgeFactor(parArc)
                                            Case "CrvCenEas:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    parArc.Center.X
                                            Case "CrvCenNor:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    parArc.Center.Y
                                            Case "CrvChdBrg:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    GenFormat.FmtBearing(ExtCircularArc.ChordAzimuth(parArc), 0, 0)
                                            Case "CrvDirBrg:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    GenFormat.FmtBearing(ExtCircularArc.CurveDirection(parArc), 0, 0)
                                            Case "CrvChdDis:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    ExtCircularArc.ChordDistance(parArc)
                                            Case "CrvExtVal:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    ExtCircularArc.ExternalDistance(parArc)
                                            Case "CrvIntAng:"
                                                ' InteriorAngle comes back in radians and is
                                                ' converted to degrees before DMS formatting.
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    GenFormat.FmtDmsAng(GenConvert.Rad2Deg(ExtCircularArc.InteriorAngle(parArc)), 0)
                                            Case "CrvMidOrd:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    ExtCircularArc.MiddleOrdinate(parArc)
                                            Case "CrvRadVal:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    parArc.Radius
                                            Case "CrvTanVal:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    ExtCircularArc.TangentLength(parArc)
                                            Case "CrvCenEnd:"
                                                segRow.Item(FldGrd(2, hdrInd).Value) = _
                                                    GenFormat.FmtBearing(SupExtMath.Azimuth(SupExtPoint2d.To3D(parArc.Center), segEnd), 0, 0)
                                        End Select

                                    End If
                                Next

                            End Using

                        End If

                        parPly.Dispose()

                    End If
                Next

            Else
                WebWin.Navigate("about:blank")
                MsgBox("Parcel Data Error", _
                       vbExclamation, Me.Text)
            End If

        End Using

        Dim rptTit = "Parcel: " & ParLst.Text
        ' The title is kept in RepTit so formatting changes rerender the same report.
        RepTit = rptTit
        ReportGenerate(WebWin, rptTit, RepHdr, RepTbl, RepFtr)

    End Sub

    ''' <summary>
    ''' Saves splitter widths, tolerance and the field grid. Each row is stored as Fld000, Fld001
    ''' and so on in grid order, as the key without its colon, the flag and the caption joined by ¦.
    ''' CInt(True) is -1 in VB, and Math.Abs turns it into 1, so a checked Northing row becomes
    ''' "ParPntNor¦1¦Northing".
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        RegPutValue("MapWorks", ObjKey, "HorSpl", HorSpl.Panel1.Width)
        RegPutValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)

        RegPutValue("MapWorks", ObjKey, "TolVal", TolVal.Value)

        RegPutValue("MapWorks", ObjKey, "FldCnt", FldGrd.RowCount)

        For rowInd As Integer = 0 To FldGrd.RowCount - 1
            Dim netFil As String = "Fld" & Format(rowInd, "000")
            Dim netVal As String = FldGrd(0, rowInd).Value.ToString.Replace(":", "") & _
                                   "¦" & CStr(Math.Abs(CInt(FldGrd(1, rowInd).Value))) & "¦"
            netVal &= FldGrd(2, rowInd).Value
            RegPutValue("MapWorks", ObjKey, netFil, netVal)
        Next

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Reached from child controls because Shown turns on KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    ''' <summary>
    ''' The order of steps matters. Registry values and grid rows come first, the lists are filled
    ''' inside a transaction, and the HTML controls are set from the stored report settings. Only
    ''' then is IsInit cleared.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        If Not System.Diagnostics.Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If

        For Each hdlFnt As Drawing.FontFamily In System.Drawing.FontFamily.Families
            HtmFnt.Items.Add(hdlFnt.Name)
        Next

        HorSpl.SplitterDistance = RegGetValue("MapWorks", ObjKey, "HorSpl", HorSpl.Panel1.Width)
        VerSpl.SplitterDistance = RegGetValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)

        ' The tolerance defaults to 250.0 when nothing is stored.
        TolVal.Value = RegGetValue("MapWorks", ObjKey, "TolVal", 250.0)

        Dim fldDic As New Dictionary(Of String, String)
        Dim fldCnt As Integer = RegGetValue("MapWorks", ObjKey, "FldCnt", 0)
        For rowInd As Integer = 0 To fldCnt - 1
            Dim netFil As String = "Fld" & Format(rowInd, "000")
            Dim netVal As String = CStr(RegGetValue("MapWorks", ObjKey, netFil, ""))
            ' A saved entry must split into three parts and its key must not repeat, because
            ' bldLst(2) and Dictionary.Add would otherwise throw.
            Dim bldLst As New List(Of String)(netVal.Split(CChar("¦")))
            fldDic.Add(bldLst(0), bldLst(1) & "¦" & bldLst(2))
        Next

        ' The default fields are written as key¦include¦caption. Any default key missing from the
        ' saved set is added after the saved ones. A saved layout that lacks a field still shows
        ' it, with its default flag and caption.
        Dim repLst As New List(Of String)(New String() _
        {"PntFndNum¦0¦Point", "ParPntNor¦1¦Northing", _
         "ParPntEas¦1¦Easting", "ParPntElv¦0¦Elevation", _
         "AliFndSta¦0¦Station", "AliFndOfs¦0¦Offset", _
         "AliSelNam¦0¦Alignment", "SegAziVal¦0¦Azimuth", _
         "SegBrgVal¦1¦Bearing", "SegHorDis¦1¦Distance", _
         "CrvBegCen¦0¦Bearing In", "CrvCenEnd¦0¦Bearing Out", _
         "CrvCenEas¦0¦CenterX", "CrvCenNor¦0¦CenterY", _
         "CrvChdBrg¦0¦Chord Dir", "CrvChdDis¦0¦Chord Dis", _
         "CrvDirBrg¦0¦Curve Dir", "CrvBulFac¦0¦Bulge", _
         "CrvExtVal¦0¦External", "CrvIntAng¦0¦IntAngle", _
         "CrvArcLen¦0¦Length", "CrvMidOrd¦0¦MidOrd", _
         "CrvRadVal¦0¦Radius", "CrvTanVal¦0¦Tangent", _
         "PntFndDes¦0¦Description"})

        For Each repStp As String In repLst
            Dim bldLst As New List(Of String)(repStp.Split(CChar("¦")))
            If Not fldDic.ContainsKey(bldLst(0)) Then
                fldDic.Add(bldLst(0), bldLst(1) & "¦" & bldLst(2))
            End If
        Next

        ' Rows come from enumerating fldDic, which received the saved entries first. The colon is
        ' put back on each key to match the Select Case keys in GenReport, and CBool turns "0" or
        ' "1" into the Include checkbox state.
        For Each fldRow As KeyValuePair(Of String, String) In fldDic
            Dim bldLst As New List(Of String)(fldRow.Value.Split(CChar("¦")))
            FldGrd.Rows.Add(fldRow.Key & ":", _
                            CBool(bldLst(0)), _
                            bldLst(1))
        Next

        Dim docDbx As AcadDbx.Database = AcadApp.DocumentManager.MdiActiveDocument.Database
        Using docTrn As AcadDbx.Transaction = docDbx.TransactionManager.StartTransaction

            ' The alignment, parcel and survey point lists are read inside one transaction on the
            ' active drawing's database.
            Dim aliNams As List(Of String) = Alignments.GetList()
            If aliNams.Count > 0 Then
                AliLst.Items.AddRange(aliNams.ToArray)
            End If

            Dim parNams As List(Of String) = Parcels.List()
            If parNams.Count > 0 Then
                ParLst.Items.AddRange(parNams.ToArray)
            End If

            SvyLst = Points.GetAll

        End Using

        ' Setting these controls fires their change handlers, which IsInit suppresses. Size and
        ' padding are 1-based settings mapped to 0-based list indexes, so a stored size of 3
        ' selects index 2. NumDec's index is set directly from the stored decimal count.
        HtmBdr.Checked = ReportBorder(WebWin)
        HtmFnt.Text = ReportFont(WebWin)
        HtmSiz.SelectedIndex = ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = ReportPadding(WebWin) - 1
        NumDec.SelectedIndex = ReportDecimals(WebWin)
        UseCom.Checked = ReportCommas(WebWin)

        IsInit = False

    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Pending window messages run before the first parcel is selected. Setting SelectedIndex
        ' fires ParLst_SelectedIndexChanged, which builds the first report.
        GenSystem.DoEvents()

        If ParLst.Items.Count > 0 Then ParLst.SelectedIndex = 0

        ' Clearing the current cell leaves no grid row selected. KeyPreview lets Escape reach
        ' MainForm_KeyDown from any control.
        FldGrd.CurrentCell = Nothing
        Me.KeyPreview = True

    End Sub

    Private Sub ParLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParLst.SelectedIndexChanged

        GenReport()

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' The toolbar exports act on the report currently rendered in WebWin, not on the stored table.
    ''' </summary>
    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click

        SendToBrowser(WebWin)

    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click

        SendToClipboard(WebWin)

    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        SendToExcel(WebWin)

    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click

        WebWin.ShowSaveAsDialog()

    End Sub

    Private Sub TbrMtx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMtx.Click

        SendToMtext(WebWin)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        SendToWord(WebWin)

    End Sub

    ''' <summary>
    ''' Each formatting handler stores the new setting and then rerenders the stored report; the
    ''' parcel data itself is not recomputed.
    ''' </summary>
    Private Sub HtmBdr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmBdr.CheckedChanged

        If Not IsInit Then
            SetReportBorder(WebWin, HtmBdr.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

    Private Sub HtmFnt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged

        If Not IsInit Then
            SetReportFont(WebWin, HtmFnt.Text)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

    Private Sub HtmPad_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmPad.SelectedIndexChanged

        If Not IsInit Then
            ' The padding item text is parsed directly as an integer.
            SetReportPadding(WebWin, CInt(HtmPad.Text))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

    Private Sub HtmSiz_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged

        If Not IsInit Then
            ' Only the first character of the size text is parsed, so each size item must start
            ' with its single-digit value.
            SetReportSize(WebWin, CInt(HtmSiz.Text.Substring(0, 1)))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

    Private Sub NumDec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged

        If Not IsInit Then
            ' The decimals item text is parsed as the number of decimal places.
            SetReportDecimals(WebWin, CInt(NumDec.Text))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

    Private Sub UseCom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCom.CheckedChanged

        If Not IsInit Then
            SetReportCommas(WebWin, UseCom.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

End Class
