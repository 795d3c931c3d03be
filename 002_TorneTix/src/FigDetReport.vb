' Lets the user pick a line, 2D polyline or 3D polyline in the drawing and shows an HTML report of
' its vertices and the courses between them in an embedded browser control. FigSel_Click reads the
' picked entity into the shared FigDat vertex list and a flattened copy FltCrv, then calls
' GenReport; the option controls' handlers call GenReport again to rebuild the whole page from
' those same fields. GenReport walks the vertices once, writing a row per vertex and a row per
' segment with direction, distance, curve and slope figures. During that walk it also accumulates
' station, length-weighted grade totals and a re-plotted traverse that feeds the closure footer.
' Display options are restored from the registry on Load and written back on FormClosing, and
' IsInit keeps the font and slope-toggle handlers from rebuilding while Load is still setting
' control values.
Imports System.Text
Imports System.Math
Imports Autodesk.AutoCAD.Geometry

Public Class FigDetReport

#Region "Do Form Stuff"
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Declarations"
    '../Declarations
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Set after the first successful pick; the decimal-places handler rebuilds only once this is
    ''' True.
    ''' </summary>
    Dim FigPik As Boolean = False
    ''' <summary>
    ''' Flattened copy of the picked curve, created and owned by this form and used only to measure
    ''' stations.
    ''' </summary>
    Dim FltCrv As Autodesk.AutoCAD.DatabaseServices.Curve = Nothing
    ''' <summary>
    ''' Picked curve as read from the drawing; kept so it can be disposed when the form closes.
    ''' </summary>
    Dim FigCrv As Autodesk.AutoCAD.DatabaseServices.Curve = Nothing
    ''' <summary>
    ''' Vertices of the picked figure in order, each with a point and the bulge of the segment that
    ''' starts at it; Nothing until the first pick, and GenReport does nothing while it is Nothing.
    ''' </summary>
    Dim FigDat As List(Of Vertex3d)
    ''' <summary>
    ''' Help topic key passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "FigDetRep"

#End Region

#Region "Do Figure Stuff"
    ''' <summary>
    ''' Hides the form during the prompt and shows it again whether or not the pick succeeds; a good
    ''' pick replaces the figure data, rebuilds the report and sets FigPik.
    ''' </summary>
    Private Sub FigSel_Click(sender As System.Object, e As System.EventArgs) Handles FigSel.Click

        '../Add Objects Form
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        '../Prompt for Object
        Dim EntOpt = New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Figure: ")
        EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True as the exact-match flag rejects subclasses, so only these three entity
        ' types can be picked.
        EntOpt.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Line), True)
        EntOpt.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline), True)
        EntOpt.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline3d), True)
        ' Figures on locked layers can be picked because the entity is only read.
        EntOpt.AllowObjectOnLockedLayer = True
        Dim EntRes As Autodesk.AutoCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOpt)
        ' On cancel or a rejected pick the earlier figure and report stay as they were.
        If (EntRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then

            '../User Selected a Good Entity
            Dim GivId = EntRes.ObjectId

            '../Generate the Cogo Figure
            Using TransActionManager As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                '../Open it for Read
                Dim AcEnt = CType(TransActionManager.GetObject(GivId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                ' The cast holds for all three allowed types since each derives from Curve.
                FigCrv = CType(AcEnt, Autodesk.AutoCAD.DatabaseServices.Curve)
                ' The copy from an earlier pick is disposed before being replaced, and the last
                ' one is disposed on close.
                If FltCrv IsNot Nothing Then FltCrv.Dispose()
                ' GenReport measures stations along this flattened copy, flattening each vertex
                ' the same way so GetParameterAtPoint can find it on the curve.
                FltCrv = SupExtCurve.Flattened(FigCrv)

                '../Parse the Crv into a List of Cogo Data
                FigDat = GenFigures.GetData(AcEnt)
                ' For a closed entity the first vertex is appended again, so the segment loop also
                ' reports the closing course back to the start and the Vertices footer counts that
                ' repeated vertex.
                If SupExtEntity.IsClosed(AcEnt) Then
                    FigDat.Add(FigDat.Item(0))
                End If

                '../Generate the Report
                GenReport()

                '../Figure Picked
                FigPik = True

            End Using

        End If

        '../Send Back
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

        '../Reinstate Key Events
        Me.KeyPreview = True

    End Sub

    ''' <summary>
    ''' Rebuilds the whole HTML report from FigDat, FltCrv and the current option controls and loads
    ''' it into WebWin. Header, vertex and segment rows must append cells in the same order and
    ''' under the same conditions: Northing, Easting, Station, Elevation, direction, distance, curve
    ''' data, then the slope group.
    ''' </summary>
    Private Sub GenReport()

        ' Totals for this call only: OnSta sums segment arc lengths for the closure ratio, AvgArc
        ' sums slope lengths, and AvgPcn, AvgDeg and AvgRat are length-weighted sums that the
        ' footer divides by AvgLen.
        Dim OnSta As Double
        Dim AvgPcn As Double
        Dim AvgRat As Double
        Dim AvgDeg As Double
        Dim AvgArc As Double
        Dim AvgLen As Double

        If FigDat IsNot Nothing Then

            '../Do Conversions First
            Dim HasBLG As Boolean = Vertex3dList.HasBulges(FigDat)
            ' StrNum is the number format used for most values, built from the decimal-places
            ' choice and the thousands-separator option; ratio, gap and closure values use fixed
            ' formats instead.
            Dim StrNum As String = DotNetSupp.GenFormat.FormatStr(NumDec.Text, UseCom.Checked)
            Dim MsgBrgAzi As String = IIf(MapDefault.GenUseAzi, "Azi", "Brg")
            Dim FigNam As String = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("DWGPREFIX") & _
            Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("DWGNAME")

            '../Get Font Stuff
            Dim HldCel1 As String = "<font face='" & FntNam.Text & "' size='" & FntSiz.Text.Substring(0, 1) & "'>"
            Dim HldCel2 As String = "</font>"

            ' HldCel1 takes only the first character of the size text as the HTML font size, so
            ' the default "2 (10 pt)" gives size='2'; an empty size text makes Substring throw.
            Dim ColBeg As String = "<th>" & HldCel1 & "&nbsp;"
            Dim ColEnd As String = "&nbsp;" & HldCel2 & "</th>"

            '../Send Down Table Cells
            Dim CelBeg As String = "<td>" & HldCel1 & "&nbsp;"
            ' The direction, distance and curve cells rewrite these wrappers by replacing the
            ' exact "<td>" and "&nbsp;" text, so those substrings must stay as they are.
            Dim CelEnd As String = "&nbsp;" & HldCel2 & "</td>"

            '../Collect All Output Dump
            '../This one is pretty big, so use a StringBuilder INSTEAD OF BIG CONCAT STRING
            Dim HtmlTxt As New System.Text.StringBuilder(100000)

            '../Enclose in HTML
            HtmlTxt.Append("<html><body>")
            HtmlTxt.Append("<title>" & FigNam & "</title>")

            '../Formatted Title
            HtmlTxt.Append(HldCel1 & "<b>Figure Detail Report</b>" & HldCel2 & "<br>")
            HtmlTxt.Append(HldCel1 & "<b>" & FigNam & "</b>" & HldCel2 & "<br>")
            HtmlTxt.Append(HldCel1 & Format(Now(), "Long Date") & "  " & Format(Now(), "Long Time") & HldCel2 & "<br>")

            '../Table Stuff
            HtmlTxt.Append("<table style='border-collapse: collapse' border='0' bordercolor='#000000' cellpadding='0'>")

            '../Column Headers
            HtmlTxt.Append("<tr>")
            ' Header cells follow the same order and conditions as the data cells below; changing
            ' one without the other shifts every later column.
            If ShoCrd.Checked Then
                HtmlTxt.Append(ColBeg & "Northing" & ColEnd)
                HtmlTxt.Append(ColBeg & "Easting" & ColEnd)
            End If
            If ShoSta.Checked Then
                HtmlTxt.Append(ColBeg & "Station" & ColEnd)
            End If
            If ShoElv.Checked Then
                HtmlTxt.Append(ColBeg & "Elevation" & ColEnd)
            End If
            If ShoBrg.Checked Then
                HtmlTxt.Append(ColBeg & IIf(MapDefault.GenUseAzi, "Azimith", "Bearing") & ColEnd)
            End If
            If ShoDis.Checked Then
                HtmlTxt.Append(ColBeg & "Distance" & ColEnd)
            End If
            ' The curve column appears only when some vertex has a bulge, and then each segment
            ' row fills it, with a blank cell for straight segments.
            If HasBLG Then
                HtmlTxt.Append(ColBeg & "Curve&nbsp;Data" & ColEnd)
            End If
            ' Slope columns need the elevation option as well as their own toggle; the segment
            ' rows apply the same pair of conditions.
            If ShoElv.Checked Then
                If SlpTog.Checked Then
                    HtmlTxt.Append(ColBeg & "Slope" & ColEnd)
                End If
                If VerTog.Checked Then
                    HtmlTxt.Append(ColBeg & "Vert" & ColEnd)
                End If
                If GrdTog.Checked Then
                    HtmlTxt.Append(ColBeg & "Grade" & ColEnd)
                End If
                If DegTog.Checked Then
                    HtmlTxt.Append(ColBeg & "Degree" & ColEnd)
                End If
                If RatTog.Checked Then
                    HtmlTxt.Append(ColBeg & "Ratio" & ColEnd)
                End If
            End If
            HtmlTxt.Append("</tr>")
            HtmlTxt.Append("<br>")

            '../Seed for Closure with Start Point
            Dim PntFrm As Point3d = FigDat.Item(0).Point
            Dim PntTov As Point3d = PntFrm
            Dim IndVer As Integer
            ' Each pass writes the vertex row and then, for every vertex but the last and when any
            ' segment column is on, a row for the course to the next vertex.
            For IndVer = 0 To FigDat.Count - 1

                '../Get the Stuff
                If ShoCrd.Checked Or ShoSta.Checked Or ShoElv.Checked Then
                    ' Vertex rows exist only when a coordinate, station or elevation column is on;
                    ' Northing is Y and Easting is X.
                    HtmlTxt.Append("<tr>")
                    If ShoCrd.Checked Then
                        HtmlTxt.Append(CelBeg & Format(FigDat.Item(IndVer).Point.Y, StrNum) & CelEnd)
                        HtmlTxt.Append(CelBeg & Format(FigDat.Item(IndVer).Point.X, StrNum) & CelEnd)
                    End If
                    If ShoSta.Checked Then
                        ' Station is the distance along the flattened curve to this vertex: the
                        ' flattened point is turned into a curve parameter and then into a
                        ' distance from the curve start.
                        Dim TmpPnt As Point3d = SupExtPoint3d.Flattened(FigDat.Item(IndVer).Point, 0)
                        Dim TmpPrm As Double = FltCrv.GetParameterAtPoint(TmpPnt)
                        Dim TmpSta As Double = FltCrv.GetDistanceAtParameter(TmpPrm)
                        HtmlTxt.Append(CelBeg & TmpSta.ToString(StrNum) & CelEnd)
                    End If
                    If ShoElv.Checked Then
                        HtmlTxt.Append(CelBeg & Format(FigDat.Item(IndVer).Point.Z, StrNum) & CelEnd)
                    End If
                    HtmlTxt.Append("</tr>")
                    HtmlTxt.AppendLine()
                End If

                '../ascending points that are not last ( one less )
                If IndVer < FigDat.Count - 1 AndAlso (ShoBrg.Checked Or ShoDis.Checked Or HasBLG Or SlpTog.Checked Or VerTog.Checked Or GrdTog.Checked Or DegTog.Checked Or RatTog.Checked) Then

                    ' Segment rows start with blank cells under whichever Northing, Easting,
                    ' Station and Elevation columns are shown, so course values line up under
                    ' their own headers.
                    HtmlTxt.Append("<tr>")
                    If ShoCrd.Checked Then
                        HtmlTxt.Append("<td>&nbsp;</td>")
                        HtmlTxt.Append("<td>&nbsp;</td>")
                    End If
                    If ShoSta.Checked Then
                        HtmlTxt.Append("<td>&nbsp;</td>")
                    End If
                    If ShoElv.Checked Then
                        HtmlTxt.Append("<td>&nbsp;</td>")
                    End If

                    '../Get Dir and Dis 
                    '../Get the Bearing and Distance to the Next Vertex
                    Dim Pnt1 = FigDat.Item(IndVer + 0).Point
                    ' The bulge on Pnt1's vertex describes this segment from Pnt1 to Pnt2.
                    Dim Pnt2 = FigDat.Item(IndVer + 1).Point
                    Dim PntMid = SupExtPoint3d.HalfWayTo(Pnt1, Pnt2)
                    Dim TmpAzm As Double = SupExtMath.Azimuth(Pnt1, Pnt2)
                    ' Direction text is an azimuth or a bearing according to MapDefault.GenUseAzi;
                    ' this text, not TmpAzm, is what the traverse below converts back to an
                    ' azimuth.
                    Dim TmpBrg As String = IIf(MapDefault.GenUseAzi, DotNetSupp.GenFormat.FmtDmsAng(TmpAzm, 0), DotNetSupp.GenFormat.FmtBearing(TmpAzm, 0, 0))
                    ' TmpD2D is the chord between the two vertices, used as the chord when solving
                    ' a curve and as the segment length when there is no bulge.
                    Dim TmpD2D As Double = SupExtMath.Distance(Pnt1, Pnt2, False)
                    Dim TmpDis As String = Format(TmpD2D, StrNum)
                    ' TmpMid starts as the chord midpoint and becomes the arc midpoint for solved
                    ' curves, giving the three points of the arc built in the slope section. The
                    ' next statement advances PntTov by the displayed direction and distance text,
                    ' so closure error and ratio reflect the rounded values shown in the report.
                    Dim TmpMid = SupExtPoint3d.HalfWayTo(Pnt1, Pnt2)

                    '../Next Seed
                    PntTov = SupExtMath.PntPolar(PntTov, DotNetSupp.GenConvert.Brg2Az(TmpBrg), DotNetSupp.GenStrings.ToDouble(TmpDis), Double.MinValue)

                    '../Show the Results
                    If ShoBrg.Checked Then
                        ' nowrap and the space-to-nbsp swap keep multi-part direction text on one
                        ' line.
                        HtmlTxt.Append(CelBeg.Replace("<td>", "<td valign='top' nowrap>") & TmpBrg.Replace(" ", "&nbsp;") & CelEnd)
                    End If
                    If ShoDis.Checked Then
                        HtmlTxt.Append(CelBeg.Replace("<td>", "<td valign='top' align='right'>") & TmpDis & CelEnd)
                    End If

                    '../Get the ArcLen
                    Dim ArcLen As Double = 0
                    ' ArcLen is what gets added to OnSta: the solved arc length for curves and the
                    ' chord otherwise. If a curve cannot be solved the cell stays empty and ArcLen
                    ' stays 0, so that segment adds nothing to the station total.
                    If HasBLG Then
                        If FigDat(IndVer).Bulge <> 0 Then
                            Dim CrvTxt As String = ""
                            ' The curve is solved from the bulge and chord length alone; the end
                            ' points are set afterwards so SolvePoints can place the arc midpoint
                            ' in drawing coordinates.
                            Dim CrvDat As New ExtCurveX("BC", FigDat(IndVer).Bulge, TmpD2D)
                            If CrvDat.CrvSol Then
                                '../Calc using Parameters
                                CrvDat.BegPnt = Pnt1
                                CrvDat.EndPnt = Pnt2
                                CrvDat.SolvePoints()
                                TmpMid = CrvDat.ArcMid
                                ArcLen = CrvDat.ArcLen
                                Dim CntPnt As Point3d
                                ' The center lies off the chord midpoint, perpendicular to the
                                ' chord, at Radius minus MidOrd, with the bulge sign picking the
                                ' side: +270 degrees for positive bulges, +90 for negative. A
                                ' radius of 100 and a MidOrd of 10 put it 90 from the chord
                                ' midpoint.
                                If FigDat(IndVer).Bulge > 0 Then
                                    CntPnt = SupExtMath.PntPolar(PntMid, SupExtMath.Azimuth(Pnt1, Pnt2) + 270, CrvDat.Radius - CrvDat.MidOrd, Double.MinValue)
                                Else
                                    CntPnt = SupExtMath.PntPolar(PntMid, SupExtMath.Azimuth(Pnt1, Pnt2) + 90, CrvDat.Radius - CrvDat.MidOrd, Double.MinValue)
                                End If
                                If ShoCrd.Checked Then
                                    CrvTxt = CrvTxt & "Center:&nbsp;N:" & Format(CntPnt.Y, StrNum) & "&nbsp;E:" & Format(CntPnt.X, StrNum) & " "
                                End If

                                '../Get Brg/Azi In-Out
                                Dim InnAzm As Double = SupExtMath.Azimuth(Pnt1, CntPnt)
                                ' InnAzm runs from the start vertex to the center and OutAzm from
                                ' the center to the end vertex, each formatted like the segment
                                ' direction.
                                Dim OutAzm As Double = SupExtMath.Azimuth(CntPnt, Pnt2)
                                Dim InnTxt As String
                                Dim OutTxt As String
                                If MapDefault.GenUseAzi Then
                                    InnTxt = DotNetSupp.GenFormat.FmtDmsAng(InnAzm, 0)
                                    OutTxt = DotNetSupp.GenFormat.FmtDmsAng(OutAzm, 0)
                                Else
                                    InnTxt = DotNetSupp.GenFormat.FmtBearing(InnAzm, 0, 0)
                                    OutTxt = DotNetSupp.GenFormat.FmtBearing(OutAzm, 0, 0)
                                End If
                                ' The curve cell joins optional center coordinates, in and out
                                ' directions, arc and chord lengths, delta, radius and tangent
                                ' into one space-separated line; nbsp inside each label keeps a
                                ' label with its value when the cell wraps.
                                CrvTxt = CrvTxt & MsgBrgAzi & "In:&nbsp;" & InnTxt.Replace(" ", "&nbsp;") & " "
                                CrvTxt = CrvTxt & MsgBrgAzi & "Out:&nbsp;" & OutTxt.Replace(" ", "&nbsp;") & " "
                                CrvTxt = CrvTxt & "ArcLen:&nbsp;" & Format(CrvDat.ArcLen, StrNum) & " "
                                CrvTxt = CrvTxt & "ChdLen:&nbsp;" & Format(CrvDat.ChdDis, StrNum) & " "
                                CrvTxt = CrvTxt & "Delta:&nbsp;" & DotNetSupp.GenFormat.FmtDmsAng(CrvDat.TotDeg, 0) & " "
                                CrvTxt = CrvTxt & "Radius:&nbsp;" & Format(CrvDat.Radius, StrNum) & " "
                                CrvTxt = CrvTxt & "Tangent:&nbsp;" & Format(CrvDat.TanLen, StrNum)
                            End If
                            ' The padding nbsp is stripped from this cell's wrappers, so only the
                            ' spaces between items can wrap.
                            HtmlTxt.Append(CelBeg.Replace("&nbsp;", "") & CrvTxt & CelEnd.Replace("&nbsp;", ""))
                        Else
                            ' A straight segment in a figure with curves gets a blank curve cell
                            ' and counts its chord toward station.
                            HtmlTxt.Append("<td>&nbsp;</td>")
                            ArcLen = TmpD2D
                        End If
                    Else
                        ArcLen = TmpD2D
                    End If

                    '------------------
                    'Update Station (Use Arc Length)
                    '------------------
                    OnSta += ArcLen

                    '------------------
                    'Do Remaining Extras
                    '------------------
                    If ShoElv.Checked Then
                        Dim ElvCrd As String = ""
                        Dim PrmLen As Double
                        Dim SlpLen As Double
                        ' Curved segments measure an arc through start, arc midpoint and end with
                        ' the ExtCircularArc helpers; straight ones use the distance helper with
                        ' its flag False for PrmLen and True for SlpLen.
                        If FigDat.Item(IndVer).Bulge <> 0 Then
                            ' The arc is disposed in Finally, so it is released even if a length
                            ' call throws.
                            Dim ArcCrv As New Autodesk.AutoCAD.Geometry.CircularArc3d(Pnt1, TmpMid, Pnt2)
                            Try
                                '../Call the ArcLength Extensions
                                PrmLen = ExtCircularArc.ArcLength2D(ArcCrv)
                                SlpLen = ExtCircularArc.ArcLength3D(ArcCrv)
                            Finally
                                ArcCrv.Dispose()
                            End Try
                        Else
                            '../Straight Segment
                            PrmLen = SupExtMath.Distance(Pnt1, Pnt2, False)
                            SlpLen = SupExtMath.Distance(Pnt1, Pnt2, True)
                        End If
                        ' AvgArc is a plain sum, not an average, and is shown as the Slope Dist
                        ' footer.
                        AvgArc += SlpLen

                        '------------------
                        'Calc Some Numbers to Display
                        '------------------
                        'regardless of slope distance type
                        Dim TotElv As Double = Pnt2.Z - Pnt1.Z
                        ' A rise of 2.0 over a PrmLen of 100.0 gives a grade of 2.0%, about 1.146
                        ' degrees and a ratio of 50 (run over rise, signs dropped). IIf evaluates
                        ' both branches, but Double division by zero yields Infinity or NaN
                        ' without throwing, and the zero branch is the one kept.
                        Dim TotPcn As Double = IIf(PrmLen > 0, TotElv / PrmLen * 100, 0)
                        Dim TotDeg As Double = IIf(PrmLen > 0, DotNetSupp.GenConvert.Rad2Deg(Atan(TotElv / PrmLen)), 0)
                        Dim TotRat As Double = IIf(TotElv <> 0, Abs(PrmLen) / Abs(TotElv), 0)

                        '------------------
                        'Determine whether OK for Weighted Updates
                        '------------------
                        Dim OkPcn As Boolean = True
                        ' Outlier filter on grade percent: with the default limits of -45 and 45 a
                        ' segment at 60% is still listed but left out of the weighted sums; a
                        ' limit box whose text fails IsValid sets no limit on that side.
                        If DotNetSupp.GenStrings.IsValid(OutMin.Text) Then
                            If TotPcn < DotNetSupp.GenStrings.ToDouble(OutMin.Text) Then OkPcn = False
                        End If
                        If DotNetSupp.GenStrings.IsValid(OutMax.Text) Then
                            If TotPcn > DotNetSupp.GenStrings.ToDouble(OutMax.Text) Then OkPcn = False
                        End If
                        ' Each kept segment adds its value times its plan length, so the footer
                        ' divides by the total kept plan length: 100 at 2% plus 50 at -4% gives
                        ' (200 - 200) / 150 = 0%.
                        If OkPcn = True Then
                            '../Ave by Prm
                            AvgDeg += (TotDeg * PrmLen)
                            AvgPcn += (TotPcn * PrmLen)
                            AvgRat += (TotRat * PrmLen)
                            AvgLen += PrmLen
                        End If

                        ' These cells follow the same order as the Slope, Vert, Grade, Degree and
                        ' Ratio headers.
                        If SlpTog.Checked Then
                            HtmlTxt.Append(CelBeg & SlpLen.ToString(StrNum) & CelEnd)
                        End If
                        If VerTog.Checked Then
                            HtmlTxt.Append(CelBeg & TotElv.ToString(StrNum) & CelEnd)
                        End If
                        If GrdTog.Checked Then
                            HtmlTxt.Append(CelBeg & TotPcn.ToString(StrNum) & CelEnd)
                        End If
                        If DegTog.Checked Then
                            HtmlTxt.Append(CelBeg & TotDeg.ToString(StrNum) & CelEnd)
                        End If
                        If RatTog.Checked Then
                            HtmlTxt.Append(CelBeg & TotRat.ToString(StrNum) & CelEnd)
                        End If
                    End If
                    HtmlTxt.Append("</tr>")
                    HtmlTxt.AppendLine()

                End If
            Next IndVer
            ' The totals go in a separate table, so their two-column layout does not depend on how
            ' many report columns are shown.
            HtmlTxt.Append("</table>")

            '=========================
            'SEPARATE FOOTER TABLE STUFF
            '=========================
            HtmlTxt.Append("<table style='border-collapse: collapse' border='0' bordercolor='#000000' cellpadding='0'>")

            '=========================
            'FOOTER LINES
            '=========================
            HtmlTxt.Append("<tr>")
            ' For a closed figure this count includes the first vertex repeated at the end.
            HtmlTxt.Append(CelBeg & "Vertices:" & CelEnd)
            HtmlTxt.Append(CelBeg & FigDat.Count.ToString() & CelEnd)
            HtmlTxt.Append("</tr>")

            '=========================
            'CLOSED DO AREA
            '=========================
            If Vertex3dList.IsClosed(FigDat) Then
                HtmlTxt.Append("<tr>")
                HtmlTxt.Append(CelBeg & "Area:" & CelEnd)
                HtmlTxt.Append(CelBeg & Vertex3dList.Area(FigDat).ToString(StrNum) & CelEnd)
                HtmlTxt.Append("</tr>")
                Dim InsUnit As String = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("INSUNITS").ToString
                ' INSUNITS 2 is feet, so square feet divided by 43560 gives acres: 87120 square
                ' feet shows 2.000 at three decimals. Other units show no acreage line.
                If DotNetSupp.GenStrings.ToInteger(InsUnit) = 2 Then
                    HtmlTxt.Append("<tr>")
                    HtmlTxt.Append(CelBeg & "Acres:" & CelEnd)
                    HtmlTxt.Append(CelBeg & DotNetSupp.GenDouble.DivideBy(Vertex3dList.Area(FigDat), 43560).ToString(StrNum) & CelEnd)
                    HtmlTxt.Append("</tr>")
                End If
            End If
            '=========================
            'PERIMETER
            '=========================
            HtmlTxt.Append("<tr>")
            HtmlTxt.Append(CelBeg & "Perimeter:" & CelEnd)
            ' Perimeter comes from Vertex3dList.Length over FigDat, separately from the OnSta
            ' total used for the closure ratio.
            HtmlTxt.Append(CelBeg & Vertex3dList.Length(FigDat).ToString(StrNum) & CelEnd)
            HtmlTxt.Append("</tr>")

            If ShoElv.Checked Then

                '=========================
                'SLOPE DISTANCE
                '=========================
                If SlpTog.Checked Then
                    HtmlTxt.Append("<tr>")
                    HtmlTxt.Append(CelBeg & "Slope Dist:" & CelEnd)
                    HtmlTxt.Append(CelBeg & AvgArc.ToString(StrNum) & CelEnd)
                    HtmlTxt.Append("</tr>")
                End If

                '=========================
                'GRADE
                '=========================
                If GrdTog.Checked Then
                    HtmlTxt.Append("<tr>")
                    HtmlTxt.Append(CelBeg & "Weighted (Grd):" & CelEnd)
                    ' AvgLen is 0 when every segment was filtered out, and the shown value then
                    ' depends on GenDouble.DivideBy.
                    HtmlTxt.Append(CelBeg & DotNetSupp.GenDouble.DivideBy(AvgPcn, AvgLen).ToString(StrNum) & "%" & CelEnd)
                    HtmlTxt.Append("</tr>")
                End If

                '=========================
                'DEGREES
                '=========================
                If DegTog.Checked Then
                    HtmlTxt.Append("<tr>")
                    HtmlTxt.Append(CelBeg & "Weighted (Deg):" & CelEnd)
                    HtmlTxt.Append(CelBeg & DotNetSupp.GenDouble.DivideBy(AvgDeg, AvgLen).ToString(StrNum) & "°" & CelEnd)
                    HtmlTxt.Append("</tr>")
                End If

                '=========================
                'RATIO
                '=========================
                If RatTog.Checked Then
                    HtmlTxt.Append("<tr>")
                    HtmlTxt.Append(CelBeg & "Weighted (Rat):" & CelEnd)
                    ' The ratio is rounded to a whole number and shown as run to one, such as
                    ' 50:1.
                    HtmlTxt.Append(CelBeg & DotNetSupp.GenDouble.DivideBy(AvgRat, AvgLen).ToString("F0") & ":1" & CelEnd)
                    HtmlTxt.Append("</tr>")
                End If
            End If

            '=========================
            'DO THESE AFTER WTD AVE
            '=========================
            HtmlTxt.Append("<tr>")
            ' An open figure reports the straight distance from its last vertex to its first; a
            ' closed one reports closure from the re-plotted traverse instead.
            If Not Vertex3dList.IsClosed(FigDat) Then
                '=========================
                'OPEN DO GAP
                '=========================
                Dim OpnGap As Double = SupExtMath.Distance(FigDat.Item(FigDat.Count - 1).Point, FigDat.Item(0).Point, False)
                HtmlTxt.Append("<tr>")
                HtmlTxt.Append(CelBeg & "Open Gap:" & CelEnd)
                HtmlTxt.Append(CelBeg & OpnGap.ToString("F4") & CelEnd)
                HtmlTxt.Append("</tr>")
            Else
                '=========================
                'CLOSED DO CLOSURE INFO
                '=========================
                HtmlTxt.Append("<tr>")
                HtmlTxt.Append(CelBeg & "Closing Direction:" & CelEnd)
                ' This direction runs from the traverse end back to the start and is always
                ' formatted as a bearing, whatever the azimuth setting.
                HtmlTxt.Append(CelBeg & DotNetSupp.GenFormat.FmtBearing(SupExtMath.Azimuth(PntTov, PntFrm), 0, 0) & CelEnd)
                HtmlTxt.Append("</tr>")

                '=========================
                'CLOSED DO CLOSURE ERROR
                '=========================
                HtmlTxt.Append("<tr>")
                HtmlTxt.Append(CelBeg & "Closure Error:" & CelEnd)
                HtmlTxt.Append(CelBeg & SupExtMath.Distance(PntTov, PntFrm, False).ToString("0.000") & CelEnd)
                HtmlTxt.Append("</tr>")

                '=========================
                'CLOSED DO RATIO
                '=========================
                Dim CldDis As Double = SupExtMath.Distance(PntTov, PntFrm, False)
                ' The closure ratio is total station length over closure distance: 1000.0 of
                ' travel with a 0.05 miss gives 1/20000. A zero miss shows 1/Infinity, and
                ' anything above one million shows as 1/1000000+.
                Dim CldRat As String = "1/Infinity"
                If CldDis > 0 Then
                    Dim RatNum = OnSta / CldDis
                    If RatNum > 1000000 Then
                        CldRat = "1/1000000+"
                    Else
                        CldRat = "1/" & RatNum.ToString("0")
                    End If
                End If
                HtmlTxt.Append("<tr>")
                HtmlTxt.Append(CelBeg & "Closure Ratio:" & CelEnd)
                HtmlTxt.Append(CelBeg & CldRat & CelEnd)
                HtmlTxt.Append("</tr>")
            End If
            HtmlTxt.Append("</tr>")
            HtmlTxt.Append("<br>")
            HtmlTxt.Append("</table>")
            HtmlTxt.Append("</body></html>")

            '../Show the Results - stop the Background writer
            WebWin.SuspendLayout()
            ' The HTML goes to SupExtWebBrowser.ReportKeep before it is displayed; the toolbar
            ' handlers later work from WebWin.
            SupExtWebBrowser.ReportKeep(WebWin, HtmlTxt.ToString)
            WebWin.DocumentText = HtmlTxt.ToString
            ' Messages are pumped until the new document finishes loading. A browser with no
            ' document (Mono's, which has no engine) never finishes; .NET's is not busy then.
            While WebWin.IsBusy AndAlso WebWin.Document IsNot Nothing
                DotNetSupp.GenSystem.DoEvents()
            End While
            WebWin.ResumeLayout()
            WebWin.Focus()
            DotNetSupp.GenSystem.DoEvents()

        End If

    End Sub

    ''' <summary>
    ''' Saves each display option under the same registry section that Load reads, so the next
    ''' session starts with these choices, then disposes the two curves this form holds.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        '../Write to the Registry
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "ShoBrg", ShoBrg.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "ShoCrd", ShoCrd.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "ShoDis", ShoDis.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "ShoElv", ShoElv.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "ShoSta", ShoSta.Checked)

        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "FntNam", FntNam.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "FntSiz", FntSiz.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "NumDec", NumDec.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "UseCom", UseCom.Checked)

        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "SlpTog", SlpTog.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "VerTog", VerTog.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "GrdTog", GrdTog.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "DegTog", DegTog.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "RatTog", RatTog.Checked)

        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "OutMin", OutMin.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "OutMax", OutMax.Text)

        '../Make sure they are gone for good
        If FigCrv IsNot Nothing Then FigCrv.Dispose()
        If FltCrv IsNot Nothing Then FltCrv.Dispose()

    End Sub

    ''' <summary>
    ''' Escape closes the form; this depends on KeyPreview being True, which Load and FigSel_Click
    ''' set so the form sees keys before its controls do.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

#End Region

#Region "Do The Form Load"

    ''' <summary>
    ''' Applies the dark theme when the editor uses one, fills the font list and restores options
    ''' with their defaults; IsInit is cleared only at the end, so change events raised by these
    ''' assignments do not build a report.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        '../Check Dark
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        '../Diagnose
        If Not System.Diagnostics.Debugger.IsAttached Then
            ' The title gets its prefix only when no debugger is attached.
            Me.Text = "MapWorks " & Me.Text
        End If

        '../Fill the Font Name 
        For Each AcFamily In System.Drawing.FontFamily.Families
            ' The font list is filled before the saved font name is put into its text.
            FntNam.Items.Add(AcFamily.Name)
        Next

        '../Read from Registry        
        ShoBrg.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "ShoBrg", True)
        ShoCrd.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "ShoCrd", False)
        ShoDis.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "ShoDis", True)
        ShoElv.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "ShoElv", False)
        ShoSta.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "ShoSta", False)
        FntNam.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "FntNam", "Arial")
        ' The size default starts with the digit that GenReport reads as the HTML font size.
        FntSiz.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "FntSiz", "2 (10 pt)")
        NumDec.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "NumDec", "3")
        UseCom.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "UseCom", False)
        SlpTog.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "SlpTog", True)
        VerTog.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "VerTog", True)
        GrdTog.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "GrdTog", True)
        DegTog.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "DegTog", False)
        RatTog.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "RatTog", False)
        OutMin.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "OutMin", "-45.0")
        OutMax.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppGenSet", "OutMax", "45.0")
        ' LowBar follows the elevation option, here and again in ShoTog_Click.
        LowBar.Visible = ShoElv.Checked

        '../Reset Key Events
        Me.KeyPreview = True

        '../Initialization Done
        Me.IsInit = False

    End Sub

#End Region

#Region "Miscellaneous Events"

    ''' <summary>
    ''' Font changes rebuild only after Load has finished; GenReport itself does nothing until a
    ''' figure has been picked.
    ''' </summary>
    Private Sub FntNam_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FntNam.SelectedIndexChanged
        If IsInit = False Then
            GenReport()
        End If
    End Sub

    Private Sub FntSiz_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FntSiz.SelectedIndexChanged
        If IsInit = False Then
            GenReport()
        End If
    End Sub

    ''' <summary>
    ''' The decimal-places list is gated on FigPik instead of IsInit, since there is nothing to
    ''' report before a pick.
    ''' </summary>
    Private Sub NumDec_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If FigPik Then GenReport()
    End Sub

    ''' <summary>
    ''' One handler serves all five column toggles; it keeps LowBar in step with the elevation
    ''' option and rebuilds with no IsInit check, since Click comes from user clicks rather than
    ''' from Load's Checked assignments.
    ''' </summary>
    Private Sub ShoTog_Click(sender As System.Object, e As System.EventArgs) Handles ShoBrg.Click, ShoDis.Click, ShoSta.Click, ShoCrd.Click, ShoElv.Click
        LowBar.Visible = ShoElv.Checked
        GenReport()
    End Sub

    ''' <summary>
    ''' The toolbar buttons hand the loaded browser control to SupExtWebBrowser helpers that open,
    ''' copy or export the current report.
    ''' </summary>
    Private Sub TbrBro_Click(sender As System.Object, e As System.EventArgs) Handles TbrBro.Click
        SupExtWebBrowser.SendToBrowser(Me.WebWin)
    End Sub

    Private Sub TbrCpy_Click(sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click
        SupExtWebBrowser.SendToClipboard(Me.WebWin)
    End Sub

    Private Sub TbrExl_Click(sender As System.Object, e As System.EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(Me.WebWin)
    End Sub

    Private Sub TbrHlp_Click(sender As System.Object, e As System.EventArgs) Handles TbrHlp.Click
        ' ObjKey selects this form's help topic.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub TbrSav_Click(sender As System.Object, e As System.EventArgs) Handles TbrSav.Click
        Me.WebWin.ShowSaveAsDialog()
    End Sub

    Private Sub TbrWrd_Click(sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(Me.WebWin)
    End Sub

    Private Sub UseCom_Click(sender As System.Object, e As System.EventArgs) Handles UseCom.Click
        GenReport()
    End Sub

#End Region

#Region "Misc Code"

    ''' <summary>
    ''' The slope-group toggles rebuild the report once Load has finished.
    ''' </summary>
    Private Sub SlpTog_Click(sender As System.Object, e As System.EventArgs) Handles SlpTog.Click
        If Not IsInit Then GenReport()
    End Sub

    Private Sub VerTog_Click(sender As Object, e As System.EventArgs) Handles VerTog.Click
        If Not IsInit Then GenReport()
    End Sub

    Private Sub GrdTog_Click(sender As System.Object, e As System.EventArgs) Handles GrdTog.Click
        If Not IsInit Then GenReport()
    End Sub

    Private Sub DegTog_Click(sender As System.Object, e As System.EventArgs) Handles DegTog.Click
        If Not IsInit Then GenReport()
    End Sub

    Private Sub RatTog_Click(sender As System.Object, e As System.EventArgs) Handles RatTog.Click
        If Not IsInit Then GenReport()
    End Sub

#End Region

End Class
