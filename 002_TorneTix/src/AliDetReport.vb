' Builds an HTML report for one alignment in an AutoCAD-hosted form. The report lists each
' polyline vertex's station and coordinates, then the bearing, distance, curve and grade figures
' between each vertex and the next, followed by an optional table of points by station and offset.
' At load the form restores saved settings, collects all survey points and fills the alignment
' list. Choosing an alignment reads its vertices into WrkDat, copies elevations from matching
' survey points, fills and sorts OfsPts, and then GenReport writes the HTML into WebWin. While
' IsInit is True, control changes rebuild nothing; after load, each formatting control stores its
' value on WebWin and rebuilds the report.
Imports TorneTix.SupExtender
Imports DotNetSupp
Imports Alignments
Imports DS6
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Text

Public Class AliDetReport
    ''' <summary>
    ''' One row of the points table, filled in AliLst_SelectedIndexChanged and put in order by
    ''' CompNode.
    ''' </summary>
    Private Structure CenPntType
        Dim PntNam As String
        Dim StaVal As Double
        Dim ElvVal As Double
        Dim OfsVal As Double
        Dim DesStr As String
    End Structure

    ''' <summary>
    ''' Stays True until the end of MainForm_Load, so restoring saved control values there does not
    ''' start a rebuild or a reload.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Vertices of the selected alignment's horizontal polyline in polyline order; GenReport pairs
    ''' each one with the next.
    ''' </summary>
    Private WrkDat As List(Of Vertex3d) = New List(Of Vertex3d)
    ''' <summary>
    ''' Rows for the points table, rebuilt on every alignment selection and kept sorted by station,
    ''' then offset.
    ''' </summary>
    Private OfsPts As List(Of CenPntType) = New List(Of CenPntType)
    Private AliInf As AlignInfo = Nothing
    Private ObjKey As String = "AliDetRep"
    ''' <summary>
    ''' Every survey point in the drawing, collected once at load; when there are none, the points
    ''' table uses the alignment's vertices instead.
    ''' </summary>
    Private WrkPts As List(Of SurveyPoint) = New List(Of SurveyPoint)

    ''' <summary>
    ''' Reloads vertex and point data for the named alignment and then rebuilds the report;
    ''' IncPts_CheckedChanged also calls it directly when points are switched back on.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged

        Using AliTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            AliInf = GetInfo(AliLst.Text)
            ' WrkDat is replaced each time, so elevations set below apply only to the current
            ' alignment.
            WrkDat = GenFigures.GetData(GetPolyLine(AliInf.HorOid))

            Dim PntIdx As Integer = -1

            For CurVrt As Integer = 0 To WrkDat.Count - 1
                ' A vertex whose plan position matches a survey point takes that point's
                ' elevation, which later decides IsFlat and the grade figures; an index of -1
                ' means no match and the vertex is left as it is.
                PntIdx = PointList.IndexOf(WrkPts, WrkDat(CurVrt).Point)
                If PntIdx > -1 Then
                    With WrkDat(CurVrt)
                        SetElevAbsolute(.Point, WrkPts(PntIdx).Elevation)
                    End With
                End If
            Next CurVrt

            ' Cleared even when IncPts is unchecked, so rows from a previously selected alignment
            ' never carry over.
            OfsPts.Clear()
            If IncPts.Checked Then
                If WrkPts.Count = 0 Then
                    'Vertex Data Based
                    For Each CurVrt As Vertex3d In WrkDat
                        Dim TmpDat As CenPntType = Nothing
                        ' StationOffset takes northing (Y) before easting (X); a point it reports
                        ' False for is left out of the table entirely.
                        If StationOffset(AliInf.HorOid, CurVrt.Point.Y, CurVrt.Point.X, TmpDat.StaVal, TmpDat.OfsVal) Then
                            TmpDat.PntNam = "None"
                            TmpDat.ElvVal = CurVrt.Point.Z
                            TmpDat.DesStr = "Alignment Vertex"
                            OfsPts.Add(TmpDat)
                        End If
                    Next CurVrt
                    ' Sorting by station, then offset, puts rows in travel order along the
                    ' alignment whatever order the input came in.
                    OfsPts.Sort(AddressOf CompNode)
                ElseIf WrkPts.Count > 0 Then
                    'Survey Point Based
                    For Each CurPnt As SurveyPoint In WrkPts
                        Dim TmpDat As CenPntType = Nothing
                        ' PntNam, ElvVal and DesStr come from the survey point itself, not from
                        ' the alignment.
                        If StationOffset(AliInf.HorOid, CurPnt.Northing, CurPnt.Easting, TmpDat.StaVal, TmpDat.OfsVal) Then
                            TmpDat.PntNam = CurPnt.Point
                            TmpDat.ElvVal = CurPnt.Elevation
                            TmpDat.DesStr = CurPnt.RawDescription
                            OfsPts.Add(TmpDat)
                        End If
                    Next CurPnt
                    OfsPts.Sort(AddressOf CompNode)
                End If
            End If
        End Using
        ' Runs after the transaction has closed, because the report only reads WrkDat, OfsPts and
        ' AliInf already held in memory.
        GenReport()
    End Sub
    ''' <summary>
    ''' Lets the user pick an alignment in the drawing; a cancelled or failed pick exits before any
    ''' transaction opens.
    ''' </summary>
    Private Sub AliPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliPik.Click
        Dim EntOpt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub
        Dim ObjOid As ObjectId = EntRes.ObjectId
        Using ACTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            AliInf = GetInfo(ObjOid)
            ' Only a valid horizontal object id updates the list text and echoes the name with its
            ' begin and end stations to two decimals.
            If AliInf.HorOid.IsValid() Then
                AliLst.Text = AliInf.AliNam
                EchoString(ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)
            End If
        End Using
    End Sub

    Private Sub GenRep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenRep.Click
        GenReport()
    End Sub

    Private Sub IncPts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncPts.CheckedChanged
        IncLbl.Enabled = IncPts.Checked
        IncLim.Enabled = IncPts.Checked
        ' Reloading is needed because OfsPts is filled only while IncPts is checked; unchecking
        ' just disables the limit controls and leaves the report as it is until the next rebuild.
        If IncPts.Checked AndAlso Not IsInit AndAlso AliLst.SelectedIndex > -1 Then AliLst_SelectedIndexChanged(AliLst, EventArgs.Empty)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Saved under the same key that MainForm_Load reads, so the splitter width, both section
        ' switches and the offset limit carry over between sessions.
        RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
        RegPutValue("MapWorks", ObjKey, "IncPth", IncPth.Checked)
        RegPutValue("MapWorks", ObjKey, "IncPts", IncPts.Checked)
        RegPutValue("MapWorks", ObjKey, "IncLim", IncLim.Text)
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Works even when a child control has focus, because MainForm_Load turns on KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        ' The title prefix is added only when no debugger is attached.
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        For Each CurFam As System.Drawing.FontFamily In FontFamily.Families
            HtmFnt.Items.Add(CurFam.Name)
        Next CurFam

        ' Each value falls back to the given default when nothing is stored: the current panel
        ' width, both sections on, and an offset limit of 100.
        SplCon.SplitterDistance = CInt(RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width))
        IncPth.Checked = CBool(RegGetValue("MapWorks", ObjKey, "IncPth", True))
        IncPts.Checked = CBool(RegGetValue("MapWorks", ObjKey, "IncPts", True))
        IncLim.Text = CStr(RegGetValue("MapWorks", ObjKey, "IncLim", "100"))

        ' Report formatting is read from WebWin; size and padding are stored one-based and
        ' converted to zero-based list indexes, while the decimals value is used as an index
        ' directly.
        HtmBdr.Checked = ReportBorder(WebWin)
        HtmFnt.Text = ReportFont(WebWin)
        HtmSiz.SelectedIndex = ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = ReportPadding(WebWin) - 1
        NumDec.SelectedIndex = ReportDecimals(WebWin)
        UseCom.Checked = ReportCommas(WebWin)

        Using ACTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            EchoString(ActEdt, "DS> Collecting Points ... ", False)
            ' Collected once here; alignment selections reuse this list instead of querying the
            ' drawing again.
            WrkPts = Points.GetAll
            EchoString(ActEdt, "DS> Collecting Points ... Done.", True)

            Dim ListAli As List(Of String) = Alignments.GetList()
            If ListAli.Count > 0 Then AliLst.Items.AddRange(ListAli.ToArray)
        End Using

        Me.KeyPreview = True
        ' Cleared before the first selection, so setting index 0 triggers a full load and the
        ' first report; with no alignments, nothing is shown.
        IsInit = False
        If AliLst.Items.Count > 0 Then AliLst.SelectedIndex = 0

    End Sub
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SendToClipboard(WebWin)
    End Sub
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SendToExcel(WebWin)
    End Sub
    Private Sub TbrHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SendToBrowser(WebWin)
    End Sub
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SendToWord(WebWin)
    End Sub

    ''' <summary>
    ''' Orders rows by station and breaks ties by offset, e.g. (10, -2) before (10, 3) before (12,
    ''' -5).
    ''' </summary>
    Private Function CompNode(ByVal RecOne As CenPntType, ByVal RecTwo As CenPntType) As Integer
        If Not RecOne.StaVal = RecTwo.StaVal Then
            If RecOne.StaVal > RecTwo.StaVal Then
                Return 1
            ElseIf RecOne.StaVal < RecTwo.StaVal Then
                Return -1
            Else
                Return 0
            End If
        Else
            If RecOne.OfsVal > RecTwo.OfsVal Then
                Return 1
            ElseIf RecOne.OfsVal < RecTwo.OfsVal Then
                Return -1
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the whole report as one HTML string: a title table, the vertex table with its summary
    ''' when IncPth is checked, and the points table when IncPts is checked and has rows.
    ''' </summary>
    Private Sub GenReport()
        If IsInit Then Exit Sub 'Prevent Event on Init

        If Not (IncPth.Checked Or IncPts.Checked) Then MsgBox("Nothing To Do", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub

        Dim DocNam As String = ""
        ' When every vertex counts as flat, the Elev column, the rise and grade text, and the
        ' maximum-grade line are all left out.
        Dim IsFlat As Boolean = SupExtPoint3d.IsFlat(Vertex3dList.Points(WrkDat), -1)
        ' One numeric format, taken from the decimals and commas choices, serves coordinates,
        ' distances, offsets and elevations; stations use MapDefault.AliStaFmt instead.
        Dim VrtFmt As String = FormatStr(NumDec.Text, UseCom.Checked)
        ' Prefix for the curve's In and Out directions, matching whether azimuths or bearings are
        ' shown.
        Dim BrgStr As String = IIf(GenUseAzi, "Azi", "Brg")

        ' Only the first character of the size text is used as the HTML font size.
        Dim FmtBeg As String = "<font face='" & HtmFnt.Text & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>"
        Dim FmtEnd As String = "</font>"
        Dim ThBeg As String = "<th>" & FmtBeg & "&nbsp;"
        Dim ThEnd As String = "&nbsp;" & FmtEnd & "</th>"
        Dim TxBeg As String = "<td>" & FmtBeg & "&nbsp;"
        Dim TxEnd As String = "&nbsp;" & FmtEnd & "</td>"

        Dim SrcRep As StringBuilder = Nothing
        SrcRep = New StringBuilder(100000)

        SrcRep.Append("<title>" & AliInf.AliNam & " - Alignment Report</title>")
        SrcRep.Append("<html><body>")
        SrcRep.Append("<font face='" & HtmFnt.Text & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>")
        ' CInt(True) is -1 in VB, so Math.Abs gives border 1 when checked and 0 when not.
        SrcRep.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBdr.Checked)) & " ' bordercolor='#000000' cellpadding='" & HtmPad.Text & "'>")

        'Titles
        SrcRep.Append("<tr>")
        SrcRep.Append("<td>" & FmtBeg & "Alignment:" & FmtEnd & "</td>")
        SrcRep.Append("<td>" & FmtBeg & "<b>" & AliInf.AliNam & "</b>" & FmtEnd & "</td>")
        SrcRep.Append("</tr>")
        SrcRep.Append("<tr>")
        SrcRep.Append("<td>" & FmtBeg & "Drawing:" & FmtEnd & "</td>")
        SrcRep.Append("<td>" & FmtBeg & "<b>" & DwgFull(ActEdt) & "</b>" & FmtEnd & "</td>")
        SrcRep.Append("</tr>")
        SrcRep.Append("<tr>")
        SrcRep.Append("<td>" & FmtBeg & "Date/Time:" & FmtEnd & "</td>")
        SrcRep.Append("<td>" & FmtBeg & "<b>" & Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "</b>" & FmtEnd & "</td>")
        SrcRep.Append("</tr>")
        SrcRep.Append("</table>")

        'Start Detail
        SrcRep.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBdr.Checked)) & " ' bordercolor='#000000' cellpadding='" & HtmPad.Text & "'>") 'Detail Start

        SrcRep.Append("<tr>")
        ' Headers and data cells must agree on the Elev column, so both test IsFlat in the same
        ' way.
        If IncPth.Checked Then
            SrcRep.Append(ThBeg & "Station" & ThEnd)
            SrcRep.Append(ThBeg & "Northing" & ThEnd)
            SrcRep.Append(ThBeg & "Easting" & ThEnd)
            If Not IsFlat Then SrcRep.Append(ThBeg & "Elev" & ThEnd)
            SrcRep.Append(ThBeg & IIf(GenUseAzi, "Azimith", "Bearing") & ThEnd)
            SrcRep.Append(ThBeg & "Dist" & ThEnd)
            SrcRep.Append(ThBeg & "Additional&nbsp;Data" & ThEnd)
            SrcRep.Append("</tr>")
            SrcRep.Append("<br>")

            Dim TmpCmp As String = ""
            ' Running station, starting at the alignment's begin station and moved forward by each
            ' segment's arc or chord length.
            Dim PlnStr As Double = AliInf.BegSta
            ' Signed steepest grade and the station range of its segment, reported in the summary.
            Dim ElvMaxG As Double = 0.0
            Dim StaMaxGB As Double = 0.0
            Dim StaMaxGE As Double = 0.0
            '------------------------------------------------------------------------
            'Begin Pline
            '------------------------------------------------------------------------
            For CurVer As Integer = 0 To WrkDat.Count - 1
                ' Main row for this vertex: station, coordinates, and empty direction, distance
                ' and data cells.
                SrcRep.Append("<tr>")
                'Main Data
                SrcRep.Append(TxBeg.Replace("<td>", "<td valign='top' align='right'>") & PlnStr.ToString(MapDefault.AliStaFmt) & TxEnd)
                SrcRep.Append(TxBeg & Format(WrkDat(CurVer).Point.Y, VrtFmt) & TxEnd)
                SrcRep.Append(TxBeg & Format(WrkDat(CurVer).Point.X, VrtFmt) & TxEnd)
                If Not IsFlat Then SrcRep.Append(TxBeg & Format(WrkDat(CurVer).Point.Z, VrtFmt) & TxEnd)
                SrcRep.Append("<td>&nbsp;</td>") 'Brg
                SrcRep.Append("<td>&nbsp;</td>") 'Dist
                SrcRep.Append("<td>&nbsp;</td>") 'Data
                SrcRep.Append("</tr>")
                SrcRep.AppendLine()
                'Derived Data
                If CurVer < WrkDat.Count - 1 Then
                    SrcRep.Append("<td>&nbsp;</td>") 'Station
                    SrcRep.Append("<td>&nbsp;</td>") 'Northing
                    SrcRep.Append("<td>&nbsp;</td>") 'Easting
                    If Not IsFlat Then SrcRep.Append("<td>&nbsp;</td>") 'Elevation
                    Dim BrgVal As Double = Azimuth(WrkDat(CurVer).Point, WrkDat(CurVer + 1).Point)
                    ' Straight-line (chord) distance to the next vertex, even on curved segments.
                    Dim DisVal As Double = Distance(WrkDat(CurVer).Point, WrkDat(CurVer + 1).Point, False)
                    Dim BrgTxt As String = CStr(IIf(GenUseAzi, FmtDmsAng(BrgVal, 0), FmtBearing(BrgVal, 0, 0)))
                    Dim DisTxt As String = Format(DisVal, VrtFmt)
                    SrcRep.Append(TxBeg.Replace("<td>", "<td valign='top' nowrap>") & BrgTxt.Replace(" ", "&nbsp;") & TxEnd)
                    SrcRep.Append(TxBeg.Replace("<td>", "<td valign='top' align='right'>") & DisTxt & TxEnd)
                    TmpCmp = ""
                    Dim BegEnd As Double = 0.0 'Arc Length
                    ' A nonzero bulge marks an arc; ExtCurveX solves it from the bulge, the chord
                    ' and both end points to give the centre, directions, delta, radius and
                    ' tangent.
                    If Not WrkDat(CurVer).Bulge = 0 Then
                        Using RecCrv As New ExtCurveX("BC", WrkDat(CurVer).Bulge, DisVal)
                            RecCrv.BegPnt = WrkDat(CurVer + 0).Point
                            RecCrv.EndPnt = WrkDat(CurVer + 1).Point
                            RecCrv.SolvePoints()
                            ' On an arc the run is the arc length, not the chord, so stations
                            ' follow the curve.
                            BegEnd = RecCrv.ArcLen
                            TmpCmp &= "Center:&nbsp;N:" & Format(RecCrv.CenPnt.Y, VrtFmt) & "&nbsp;E:" & Format(RecCrv.CenPnt.X, VrtFmt)
                            TmpCmp &= " "
                            Dim BegBrg As String = "" : Dim EndBrg As String = ""
                            If GenUseAzi Then BegBrg = FmtDmsAng(RecCrv.BegCen, 0) Else BegBrg = FmtBearing(RecCrv.BegCen, 0, 0)
                            If GenUseAzi Then EndBrg = FmtDmsAng(RecCrv.CenEnd, 0) Else EndBrg = FmtBearing(RecCrv.CenEnd, 0, 0)
                            TmpCmp &= BrgStr & "In:&nbsp;" & BegBrg.Replace(" ", "&nbsp;")
                            TmpCmp &= " "
                            TmpCmp &= BrgStr & "Out:&nbsp;" & EndBrg.Replace(" ", "&nbsp;")
                            TmpCmp &= " "
                            TmpCmp &= "ArcLen:&nbsp;" & Format(RecCrv.ArcLen, VrtFmt)
                            TmpCmp &= " "
                            TmpCmp &= "Delta:&nbsp;" & FmtDmsAng(RecCrv.TotDeg, 0)
                            TmpCmp &= " "
                            TmpCmp &= "Radius:&nbsp;" & Format(RecCrv.Radius, VrtFmt)
                            TmpCmp &= " "
                            TmpCmp &= "Tangent:&nbsp;" & Format(RecCrv.TanLen, VrtFmt)
                        End Using
                    Else
                        ' On a straight segment the run equals the chord distance.
                        BegEnd = DisVal
                    End If
                    If Not IsFlat Then
                        ' Rise between the two vertices, despite the variable's name.
                        Dim ChgBrg As Double = WrkDat(CurVer + 1).Point.Z - WrkDat(CurVer).Point.Z
                        Dim TruDis As Double = Math.Sqrt((BegEnd ^ 2) + (ChgBrg ^ 2))
                        ' IIf evaluates both branches, but Double division by zero gives Infinity
                        ' or NaN without throwing, so a zero run yields 0; e.g. run 100 and rise 5
                        ' give slope 100.12, grade 5.0%, degree 2.9° and ratio 20:1.
                        Dim Percent As Double = IIf((BegEnd > 0), (ChgBrg / BegEnd * 100), 0)
                        Dim DegAtan As Double = IIf((BegEnd > 0), GenConvert.Rad2Deg(Math.Atan(ChgBrg / BegEnd)), 0)
                        Dim TmpRat As Double = IIf(Not ChgBrg = 0, Math.Abs(BegEnd) / Math.Abs(ChgBrg), 0)
                        ' Compared by size but stored with its sign, so -6% beats 4% and prints as
                        ' -6.0%.
                        If Math.Abs(Percent) > Math.Abs(ElvMaxG) Then
                            ElvMaxG = Percent
                            StaMaxGB = PlnStr
                            StaMaxGE = PlnStr + BegEnd
                        End If
                        TmpCmp = TmpCmp & IIf(TmpCmp.Length > 0, " ", "")
                        TmpCmp &= "Rise:&nbsp;" & Format(ChgBrg, VrtFmt)
                        TmpCmp &= " "
                        TmpCmp &= "Run:&nbsp;" & Format(BegEnd, VrtFmt)
                        TmpCmp &= " "
                        TmpCmp &= "Slope:&nbsp;" & Format(TruDis, VrtFmt)
                        TmpCmp &= " "
                        TmpCmp &= "Grade:&nbsp;" & Format(Percent, "0.0") & "%"
                        TmpCmp &= " "
                        TmpCmp &= "Degree:&nbsp;" & Format(DegAtan, "0.0") & "°"
                        TmpCmp &= " "
                        TmpCmp &= "Ratio:&nbsp;" & Format(TmpRat, "0") & ":1"
                    End If

                    If TmpCmp.Length > 0 Then
                        ' The padding &nbsp; is stripped from this cell. Items inside TmpCmp use
                        ' &nbsp; and are separated by plain spaces, so long curve and grade text
                        ' wraps only between items.
                        SrcRep.Append(TxBeg.Replace("&nbsp;", "") & TmpCmp & TxEnd.Replace("&nbsp;", ""))
                    Else
                        SrcRep.Append("<td>&nbsp;</td>")
                    End If
                    ' The station advances after the derived row is written, so the next main row
                    ' shows the station at the end of this segment.
                    PlnStr += BegEnd
                    SrcRep.AppendLine()
                End If
            Next CurVer
            '------------------------------------------------------------------------
            'End Pline
            '------------------------------------------------------------------------
            SrcRep.Append("</table>")
            SrcRep.Append("<br>")

            '------------------------------------------------------------------------
            'Smry
            '------------------------------------------------------------------------
            Dim TotDst As Double = AliInf.EndSta - AliInf.BegSta
            ' Total distance comes from the alignment's begin and end stations, not from the sum
            ' of the segment runs above.
            SrcRep.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBdr.Checked)) & " ' bordercolor='#000000' cellpadding='" & HtmPad.Text & "'>") 'Detail Start
            SrcRep.Append("<tr>")
            SrcRep.Append(TxBeg & "Total Distance:" & TxEnd)
            SrcRep.Append(TxBeg & Format(TotDst, VrtFmt) & TxEnd)
            SrcRep.Append("</tr>")
            If Not IsFlat Then
                SrcRep.Append("<tr>")
                SrcRep.Append(TxBeg & "Maximum Grade:" & TxEnd)
                ' Shows the station range of the steepest segment; with no rise anywhere it stays
                ' 0.0% between two zero stations.
                SrcRep.Append(TxBeg & Format(ElvMaxG, "0.0") & "% (" & StaMaxGB.ToString(MapDefault.AliStaFmt) & " to " & StaMaxGE.ToString(MapDefault.AliStaFmt) & ")" & TxEnd)
                SrcRep.Append("</tr>")
            End If

            SrcRep.Append("</table>")
        End If
        '------------------------------------------------------------------------
        'IncPts
        '------------------------------------------------------------------------
        If IncPts.Checked AndAlso OfsPts.Count > 0 Then
            ' Placed after the vertex section, or alone when IncPth is unchecked.
            SrcRep.Append("<hr>")
            SrcRep.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBdr.Checked)) & " ' bordercolor='#000000' cellpadding='" & HtmPad.Text & "'>") 'Detail Start
            SrcRep.Append("<tr>")
            SrcRep.Append(ThBeg & "Point" & ThEnd)
            SrcRep.Append(ThBeg & "Station" & ThEnd)
            SrcRep.Append(ThBeg & "Offset" & ThEnd)
            SrcRep.Append(ThBeg & "Elev" & ThEnd)
            SrcRep.Append(ThBeg & "Description" & ThEnd)
            SrcRep.Append("</tr>")
            ' A limit of 0 turns off filtering; otherwise, with limit 100, an offset of -99.5 is
            ' kept and 100.01 is dropped.
            Dim OfsLim As Double = GenStrings.ToDouble(IncLim.Text)
            For Each CurPnt As CenPntType In OfsPts
                Dim IncLin As Boolean = True
                If Not OfsLim.Equals(0) Then IncLin = Math.Abs(CurPnt.OfsVal) <= OfsLim
                If IncLin Then
                    SrcRep.Append("<tr>")
                    ' Names and descriptions are HTML-encoded because they come from point data
                    ' and may contain markup characters.
                    SrcRep.Append(TxBeg & System.Net.WebUtility.HtmlEncode(CurPnt.PntNam) & TxEnd)
                    SrcRep.Append(TxBeg.Replace("<td>", "<td valign='top' align='right'>") & Format(CurPnt.StaVal, MapDefault.AliStaFmt) & TxEnd)
                    SrcRep.Append(TxBeg.Replace("<td>", "<td valign='top' align='right'>") & Format(CurPnt.OfsVal, VrtFmt) & TxEnd)
                    SrcRep.Append(TxBeg.Replace("<td>", "<td valign='top' align='right'>") & Format(CurPnt.ElvVal, VrtFmt) & TxEnd)
                    SrcRep.Append(TxBeg & System.Net.WebUtility.HtmlEncode(CurPnt.DesStr) & TxEnd)
                    SrcRep.Append("</tr>")
                End If
            Next CurPnt
            SrcRep.Append("</table>") 'Detail End
        End If

        SrcRep.Append("</body></html>")
        ' The finished HTML is stored before display, so the copy and export buttons send exactly
        ' what is shown.
        DocNam = SrcRep.ToString
        ' Kept for the copy and export buttons, which send the report out.
        SupExtWebBrowser.ReportKeep(WebWin, DocNam)

        WebWin.SuspendLayout()
        ' Assigning DocumentText starts an asynchronous load; the loop that follows waits for it.
        WebWin.DocumentText = SrcRep.ToString
        ' Pumps messages until the browser has finished loading the new document. A browser with
        ' no document (Mono's, which has no engine) never finishes; .NET's is not busy then.
        Do While WebWin.IsBusy AndAlso WebWin.Document IsNot Nothing : GenSystem.DoEvents() : Loop
        WebWin.ResumeLayout()
        ' One more message pump after layout resumes, so the new page paints before the handler
        ' returns.
        GenSystem.DoEvents()

    End Sub

    ''' <summary>
    ''' Each formatting handler follows the same pattern: skip while loading, store the new value on
    ''' WebWin so the next load restores it, then rebuild the whole report.
    ''' </summary>
    Private Sub HtmBdr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmBdr.CheckedChanged
        If IsInit Then Exit Sub
        SetReportBorder(WebWin, HtmBdr.Checked)
        GenReport()
    End Sub

    Private Sub HtmFnt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged
        If IsInit Then Exit Sub
        SetReportFont(WebWin, HtmFnt.Text)
        GenReport()
    End Sub

    Private Sub HtmPad_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmPad.SelectedIndexChanged
        If IsInit Then Exit Sub
        SetReportPadding(WebWin, CInt(HtmPad.Text))
        GenReport()
    End Sub

    Private Sub HtmSiz_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged
        If IsInit Then Exit Sub
        ' As when the report is built, only the first character of the size text is read as the
        ' number.
        SetReportSize(WebWin, CInt(HtmSiz.Text.Substring(0, 1)))
        GenReport()
    End Sub

    Private Sub NumDec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If IsInit Then Exit Sub
        ' The decimals text is stored as an integer; GenReport then derives the numeric format
        ' from this text.
        SetReportDecimals(WebWin, CInt(NumDec.Text))
        GenReport()
    End Sub

    Private Sub UseCom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCom.CheckedChanged
        If IsInit Then Exit Sub
        SetReportCommas(WebWin, UseCom.Checked)
        GenReport()
    End Sub

End Class
