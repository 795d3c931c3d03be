' Poly2String turns the segments of a polyline into a legal description, one template sentence per
' segment, with placeholder tags filled from the geometry. Each straight segment uses the LinSeg
' template. Each arc is measured through ExtCurveX and gets a tangent, compound, reverse or
' non-tangent template, chosen by comparing it with the segment before. The text is then tidied
' and returned. When PriBnd is set, the same pass also builds a raw traverse record (copied to the
' clipboard or written to an RW5 file). It re-runs the traverse from the printed bearings and
' distances and passes the closure figures to ClosureFill.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports DotNetSupp
Imports SupExtEditor
Imports SupExtMath
Imports MapAec


Imports System
Imports System.IO
Imports System.Math
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.Text

Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

#Region "Methods"
    ''' <summary>
    ''' PrcPln supplies the vertices and bulges, and PriBnd turns on the traverse output and closure
    ''' check. The method also reads and writes form state: VarDic templates and options, AliLst,
    ''' TolVal, DesCol, CloLyo and the PrcClo flag. The returned string is the assembled
    ''' description.
    ''' </summary>
    Private Function Poly2String(ByVal PrcPln As Polyline, Optional ByVal PriBnd As Boolean = False) As String

        Dim Cnt, Brk As Integer
        Dim PntPrv, PntCur, PntNxt As Point3d
        Dim Blg, Blgprv As Double
        Dim CrvInd As Boolean

        Dim PntNor0, PntTrv As Point3d
        Dim PrcFull As String = "", PrcStar As String = "", PrcHead As String
        Dim LenNow As Double
        Dim PriPnts As List(Of String)
        Dim PrcBnd As String

        Dim TotCen As Point3d
        Dim TerCen As Boolean

        Dim PriStr As String
        Dim PntDes As String
        Dim PriArr As List(Of String)
        Dim TotPer, TotlNo As Double
        Dim PntOr1, PntNow, PntOld As Point3d

        ' Brk is the loop bound. For an open polyline the loop runs segments 1 to
        ' NumberOfVertices-1. For a closed one it is raised by one below, so the closing segment
        ' back to vertex 0 is also written.
        Brk = PrcPln.NumberOfVertices
        If PrcPln.Closed Then

            ' On a closed polyline the last vertex counts as the point before the first one. If
            ' the closing segment is an arc, its centre is stored, so the first segment can be
            ' tested for tangency against it.
            PntPrv = PrcPln.GetPoint3dAt(Brk - 1)
            Blg = PrcPln.GetBulgeAt(Brk - 1)

            If Blg <> 0 Then
                PntCur = PrcPln.GetPoint3dAt(Brk - 1)
                PntNxt = PrcPln.GetPoint3dAt(0)
                ' This term is half the chord's centre-offset factor, derived from the bulge. The
                ' centre lies on the chord's perpendicular bisector. Example: from (0,0) to (2,0)
                ' with bulge 1 (a half circle), the factor is (1-1)/2 = 0, so the centre is the
                ' midpoint (1,0).
                Dim bulge = (1 / Blg - Blg) * 0.5
                Dim CenX As Double = (PntCur.X + PntNxt.X - (PntNxt.Y - PntCur.Y) * bulge) / 2
                Dim CenY As Double = (PntCur.Y + PntNxt.Y + (PntNxt.X - PntCur.X) * bulge) / 2
                TotCen = New Point3d(CenX, CenY, 0)
                Blgprv = Blg
                CrvInd = True
            End If
            ' The extra pass covers the closing segment. Inside the loop, that last pass takes
            ' vertex 0 as its end point.
            Brk = Brk + 1

        Else

            ' This sentinel means there is no previous point. The arc branch tests for it to tell
            ' that an open polyline starts with a curve, which cannot be called tangent to
            ' anything.
            PntPrv = New Point3d(-999999999, -999999999, 0)
            CrvInd = False

        End If

        Dim clA, clB, clC, work, clD As String
        Dim brA As String()
        Dim DA, DAs As Double
        Dim Ang, AngS As Double

        PriStr = ""
        ' The opening sentence comes from the BegTpl template. Its tags are filled from the first
        ' vertex.
        work = CStr(VarDic.Item("BegTpl"))

        PntOr1 = PrcPln.GetPoint3dAt(0)
        ' The point description is looked up only when the template asks for it. The lookup
        ' searches within the DesRad radius around the point, and DesCas sets the letter case.
        If InStr(work, "[PntDesc]") > 0 Then
            PntDes = ""
            PntDes = GetPointDes(PntOr1.Y, PntOr1.X, CDbl(VarDic.Item("DesRad")))
            work = work.Replace("[PntDesc]", GenStrings.ToCase(PntDes, CInt(VarDic.Item("DesCas"))))
        End If
        work = work.Replace("[PntNorth]", SpecFormat(PntOr1.Y, CrdMsk, CBool(VarDic.Item("WrdCrd"))))
        work = work.Replace("[PntEast]", SpecFormat(PntOr1.X, CrdMsk, CBool(VarDic.Item("WrdCrd"))))

        ' Alignment tags are filled only when an alignment is selected in AliLst and StationOffset
        ' can project the point onto it.
        If AliLst.SelectedIndex > -1 Then
            Dim TopAli = Alignments.GetObjectId(AliLst.Text)
            Dim Station As Double
            Dim OffSet As Double
            If Alignments.StationOffset(TopAli, PntOr1.Y, PntOr1.X, Station, OffSet) Then
                ' With TolVal.Value above 0, a point whose offset exceeds that value is not
                ' described by station. Example: TolVal 10 and offset 12 gives CanUse False. A
                ' TolVal of 0 accepts any offset.
                Dim CanUse = CBool(IIf(System.Convert.ToDouble(TolVal.Value) > 0 AndAlso OffSet > System.Convert.ToDouble(TolVal.Value), False, True))
                If CanUse Then
                    ' The list text may carry a prefix before "|". Only the text two characters
                    ' after the bar is used. Example: "Road | Main" gives "Main".
                    work = work.Replace("[AliName]", CStr(IIf(AliLst.Text.Contains("|"), AliLst.Text.Substring(AliLst.Text.IndexOf("|") + 2), AliLst.Text)))
                    work = work.Replace("[AliSide]", CStr(IIf(OffSet < 0, "left", "right")))
                    work = work.Replace("[AliStation]", Station.ToString(MapDefault.AliStaFmt))
                    work = work.Replace("[AliOffset]", Format(OffSet, DisMsk))
                    ' The braces mark the optional alignment clause. When it is usable, only the
                    ' braces are removed and the clause stays.
                    work = work.Replace("{", "").Replace("}", "")
                Else
                    ' The offset is out of tolerance, so the braced part is handed to
                    ' GenStrings.Extract. This happens only when both brace characters are
                    ' present.
                    If work.Contains("{") AndAlso work.Contains("}") Then
                        work = GenStrings.Extract(work, "{", "}")
                    End If
                End If
            End If
        End If

        PriStr += work
        ' PntOld is always the start of the current segment. It moves forward at the bottom of
        ' each pass.
        PntOld = PntOr1

        ' The SP record opens the raw traverse at the first vertex with elevation 0. PntTrv is the
        ' recomputed traverse position, and it starts at the same point.
        If PriBnd Then
            brA = New String() {"SP,PN1,N ", Format(PntOr1.Y, "0.0000"), ",E ", Format(PntOr1.X, "0.0000"), ",EL0,--POB"}
            PrcFull = String.Concat(brA)
            TotPer = 0
            PntNor0 = PntOr1
            PntTrv = PntNor0
        End If

        ' Segment Cnt runs from vertex Cnt-1 to vertex Cnt. Its shape comes from the bulge stored
        ' on vertex Cnt-1.
        For Cnt = 1 To Brk - 1

            Blg = PrcPln.GetBulgeAt(Cnt - 1)
            ' On a closed polyline the final pass has no vertex at index Cnt, so it ends back at
            ' the first vertex.
            If PrcPln.Closed And Cnt = Brk - 1 Then
                PntNow = PntOr1
            Else
                PntNow = PrcPln.GetPoint3dAt(Cnt)
            End If

            ' A bulge of zero marks a straight segment. Any other value marks an arc, and its sign
            ' gives the turning direction.
            If Blg = 0 Then

                work = CStr(VarDic.Item("LinSeg"))

                ' Every azimuth here runs from the segment start to the segment end. The same
                ' azimuth is written as a north or south angle, a bearing, and major or minor
                ' cardinal words, each at the PrcAng precision.
                work = work.Replace("[NorAzi]", SpecDmsAng(SupExtMath.Azimuth(PntOld, PntNow), CType(VarDic.Item("PrcAng"), Integer)))
                work = work.Replace("[SouAzi]", SpecDmsAng(GenMath.AzimuthSouth(SupExtMath.Azimuth(PntOld, PntNow)), CInt(VarDic.Item("PrcAng"))))
                work = work.Replace("[Bearing]", SpecBearing(SupExtMath.Azimuth(PntOld, PntNow), CInt(VarDic.Item("PrcAng"))))
                work = work.Replace("[CallNum]", Format(Cnt, "0"))
                work = work.Replace("[CardMaj]", Cardinal(SupExtMath.Azimuth(PntOld, PntNow), False))
                work = work.Replace("[CardMin]", Cardinal(SupExtMath.Azimuth(PntOld, PntNow), True))
                ' [DistanceW] always uses the word form, whatever WrdDis is set to.
                work = work.Replace("[Distance]", SpecFormat(SupExtMath.Distance(PntOld, PntNow, False), DisMsk, CBool(VarDic.Item("WrdDis"))))
                work = work.Replace("[DistanceW]", SpecFormat(SupExtMath.Distance(PntOld, PntNow, False), DisMsk, True))
                ' The F and M variants scale the same distance by one constant in opposite
                ' directions.
                work = work.Replace("[DistanceF]", SpecFormat(SupExtMath.Distance(PntOld, PntNow, False) * 3.280839895013123, DisMsk, CBool(VarDic.Item("WrdDis"))))
                work = work.Replace("[DistanceM]", SpecFormat(SupExtMath.Distance(PntOld, PntNow, False) / 3.280839895013123, DisMsk, CBool(VarDic.Item("WrdDis"))))

                ' [PassPnts] lists the described points the segment passes through before its end,
                ' in order of distance from its start.
                If work.Contains("[PassPnts]") Then
                    clD = ""
                    clB = CStr(VarDic.Item("PasStr"))
                    Ang = SupExtMath.Azimuth(PntOld, PntNow)
                    DA = SupExtMath.Distance(PntOld, PntNow, False)
                    ' SortedDictionary keeps the points in order of distance along the segment, so
                    ' the listing reads in travel order.
                    Dim pnts = New SortedDictionary(Of Double, String)
                    For Cnt2 As Integer = 0 To DesCol.Count - 1
                        Dim DesRec = DesCol(Cnt2)
                        Dim pntD = New Point3d(DesRec.LocEas, DesRec.LocNor, 0)

                        AngS = SupExtMath.Azimuth(PntOld, pntD)
                        DAs = SupExtMath.Distance(PntOld, pntD, False)
                        ' A point counts as on the segment when its azimuth from the start matches
                        ' the segment azimuth within 1e-8 and it lies nearer than the segment end.
                        ' Points behind the start have the reverse azimuth, so they fail the test.
                        If GenDouble.FuzzEqual(AngS, Ang, 0.00000001) Then
                            If DAs < DA Then
                                ' Two points at the same distance would collide as keys. The
                                ' distance is nudged by 1e-8 until it is unique, so both points
                                ' stay listed.
                                While pnts.ContainsKey(DAs)
                                    DAs += 0.00000001
                                End While
                                pnts.Add(DAs, DesCol(Cnt2).DesStr)
                            End If
                        End If
                    Next

                    ' PasStr is split at " a ". The text before it is the lead-in, written once.
                    ' The rest, with ")" removed, is the per-point template holding {Distance} and
                    ' {PntDesc}.
                    Dim b1 = clB.IndexOf(" a ")
                    clC = clB.Substring(0, b1).Trim
                    clA = clB.Substring(b1).Trim.Replace(")", "")

                    ' With no points passed, clD stays empty and the tag is removed from the
                    ' sentence.
                    If pnts.Count > 0 Then
                        clD = clC
                        Dim jj = 0
                        For Each pn In pnts
                            Dim work2 = clA
                            work2 = work2.Replace("{Distance}", SpecFormat(pn.Key, DisMsk, CBool(VarDic.Item("WrdDis"))))
                            work2 = work2.Replace("{PntDesc}", pn.Value)
                            clD += " " & work2

                            ' Every entry except the last is followed by a comma. Example: with
                            ' three points, commas follow the first and second.
                            If pnts.Count > 1 And jj < pnts.Count - 1 Then
                                clD += ","
                            End If
                            jj += 1
                        Next

                        ' The closing parenthesis was removed from the per-point template, so it
                        ' is added once after the whole list.
                        If clB.EndsWith(")") Then
                            clD += ")"
                        End If
                    End If

                    ' This replacement runs even when no points were found, so the tag never
                    ' reaches the output.
                    work = work.Replace("[PassPnts]", clD)

                End If

                ' A TR record gives the occupied point Cnt and the foresight point Cnt+1, so the
                ' points are numbered in step with the segments.
                If PriBnd Then
                    'TR,OP1,FP2,BR125D50'00,VA0,HD525.00,--Line Call
                    brA = New String() {"TR,OP", Format(Cnt, "0"), ",FP", Format(Cnt + 1, "0"), ",BR", GenFormat.FmtBearing(SupExtMath.Azimuth(PntOld, PntNow), 0, 1), ",VA0,HD", Format(SupExtMath.Distance(PntOld, PntNow, False), DisMsk), ",--Line Call"}
                    PrcHead = String.Concat(brA)
                    PrcFull = PrcFull & vbNewLine & PrcHead

                    PrcStar = GenFormat.FmtBearing(SupExtMath.Azimuth(PntOld, PntNow), 0, 0)
                    ' The distance is formatted with DisMsk and parsed back before it is summed.
                    ' This makes the perimeter and the traverse use the rounded values that are
                    ' printed.
                    PrcBnd = Format(SupExtMath.Distance(PntOld, PntNow, False), DisMsk)
                    LenNow = GenStrings.ToDouble(PrcBnd)
                    TotPer = TotPer + LenNow
                    ' The traverse is advanced with the printed bearing turned back into an
                    ' azimuth. Any misclosure therefore reflects the rounding of the published
                    ' figures.
                    PntTrv = SupExtMath.PntPolar(PntTrv, GenConvert.Brg2Az(PrcStar), LenNow, Double.MinValue)
                End If

                ' A straight segment resets the curve state, so the next arc is tested against
                ' this line rather than an earlier arc.
                Blgprv = 0
                CrvInd = False


            Else
                ' ExtCurveX derives every arc element used below from the two end points and the
                ' bulge. It includes the centre, the intersection point, radius, chord, arc
                ' length, tangent, external distance and middle ordinate.
                Using CurArc As New ExtCurveX(PntOld, PntNow, Blg)
                    With CurArc

                        Dim DegTol As Boolean = CBool(VarDic.Item("PoiChk"))
                        ' TanTol is divided by 3600 to match the degree values that AngleInt
                        ' returns in these tests.
                        Dim AngTol As Double = CDbl(VarDic.Item("TanTol") / 3600.0)

                        ' There is no previous point, so the arc starts an open polyline. The
                        ' tangent template is used with its word "tangent" replaced by a bold
                        ' placeholder.
                        If PntPrv.Y = -999999999 And PntPrv.X = -999999999 Then
                            work = VarDic.Item("CrvTan").Replace("tangent", "<b>???????</b>")
                        Else
                            TerCen = False
                            ' When the previous segment was also an arc, the angle at the shared
                            ' point between the old centre and the new centre is checked. A
                            ' multiple of 90° (0 through 360) within tolerance means both radii
                            ' lie on one line, so the arc counts as tangent.
                            If CrvInd Then
                                Dim TopTol As Double = Abs(SupExtMath.AngleInt(PntOld, TotCen, .CenPnt))
                                Dim tt = 0.0
                                ' tt takes the values 0, 90, 180, 270 and 360 before the loop
                                ' stops.
                                Do
                                    If GenDouble.FuzzEqual(TopTol, tt, AngTol) Then
                                        TerCen = True
                                    End If
                                    tt += 90
                                Loop Until tt > 360
                            Else
                                ' When PoiChk is on, the previous point, the shared point and the
                                ' arc's intersection point must lie in a straight line, within
                                ' tolerance, for the arc to be tangent to the preceding line.
                                If DegTol = True Then 'Tangent Point on Curve Test
                                    Dim TopTol As Double = Abs(SupExtMath.AngleInt(PntOld, PntPrv, .IntPnt))
                                    If GenDouble.FuzzEqual(TopTol, 180, AngTol) Then
                                        TerCen = True
                                    End If
                                End If
                                ' In this fallback the radius at the start of the arc must be
                                ' square to the preceding line. The angle is checked against 90 or
                                ' 270.
                                If TerCen = False Then 'Curve Begin = Radius Ray Test
                                    Dim TopTol As Double = Abs(SupExtMath.AngleInt(PntOld, PntPrv, .CenPnt))
                                    If GenDouble.FuzzEqual(TopTol, 90, AngTol) Then
                                        TerCen = True
                                    End If
                                    If GenDouble.FuzzEqual(TopTol, 270, AngTol) Then
                                        TerCen = True
                                    End If
                                End If
                            End If

                            If TerCen Then
                                ' A tangent arc whose bulge sign differs from the previous one
                                ' turns the other way, so it takes the reverse-curve template.
                                If GenMath.SignCompare(Blg, Blgprv) = False Then
                                    work = CStr(VarDic.Item("CrvRev"))
                                Else
                                    ' Tangent arcs after an arc become compound curves. Tangent
                                    ' arcs after a line use the plain tangent template.
                                    If CrvInd AndAlso TerCen Then
                                        work = CStr(VarDic.Item("CrvCom"))
                                    Else
                                        work = CStr(VarDic.Item("CrvTan"))
                                    End If
                                End If
                            Else
                                work = CStr(VarDic.Item("CrvNon"))
                            End If

                        End If

                        ' These tags are filled whichever curve template was chosen. A template
                        ' that lacks a tag simply ignores it.
                        work = work.Replace("[CallNum]", Format(Cnt, "0"))
                        work = work.Replace("[CardMaj]", Cardinal(.ChdAzi, False))
                        work = work.Replace("[CardMin]", Cardinal(.ChdAzi, True))
                        work = work.Replace("[CenNorth]", SpecFormat(.CenPnt.Y, CrdMsk, CBool(VarDic.Item("WrdCrd"))))
                        work = work.Replace("[CenEast]", SpecFormat(.CenPnt.X, CrdMsk, CBool(VarDic.Item("WrdCrd"))))
                        work = work.Replace("[IntNorth]", SpecFormat(.IntPnt.Y, CrdMsk, CBool(VarDic.Item("WrdCrd"))))
                        work = work.Replace("[IntEast]", SpecFormat(.IntPnt.X, CrdMsk, CBool(VarDic.Item("WrdCrd"))))

                        work = work.Replace("[ArcLength]", SpecFormat(.ArcLen, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[ArcLengthF]", SpecFormat(.ArcLen * 3.280839895013123, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[ArcLengthM]", SpecFormat(.ArcLen / 3.280839895013123, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[ArcLengthW]", SpecFormat(.ArcLen, DisMsk, True))

                        work = work.Replace("[BrgBegInt]", SpecBearing(SupExtMath.Azimuth(.BegPnt, .IntPnt), CInt(VarDic.Item("PrcAng"))))
                        work = work.Replace("[BrgIntEnd]", SpecBearing(SupExtMath.Azimuth(.IntPnt, .EndPnt), CInt(VarDic.Item("PrcAng"))))

                        work = work.Replace("[BrgCenBeg]", SpecBearing(SupExtMath.Azimuth(.CenPnt, PntOld), CInt(VarDic.Item("PrcAng"))))
                        work = work.Replace("[BrgBegCen]", SpecBearing(SupExtMath.Azimuth(PntOld, .CenPnt), CInt(VarDic.Item("PrcAng"))))
                        work = work.Replace("[BrgCenEnd]", SpecBearing(SupExtMath.Azimuth(.CenPnt, PntNow), CInt(VarDic.Item("PrcAng"))))

                        work = work.Replace("[ChordBrg]", SpecBearing(.ChdAzi, CInt(VarDic.Item("PrcAng"))))
                        work = work.Replace("[ChordDis]", SpecFormat(.ChdDis, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[ChordDisF]", SpecFormat(.ChdDis * 3.280839895013123, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[ChordDisM]", SpecFormat(.ChdDis / 3.280839895013123, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[ChordNor]", SpecDmsAng(.ChdAzi, CInt(VarDic.Item("PrcAng"))))
                        work = work.Replace("[ChordSou]", SpecDmsAng(GenMath.AzimuthSouth(.ChdAzi), CInt(VarDic.Item("PrcAng"))))

                        work = work.Replace("[ConcDir]", SpecBearing(SupExtMath.Azimuth(.ArcMid, .CenPnt), CInt(VarDic.Item("PrcAng"))))
                        work = work.Replace("[ConcCardMaj]", Cardinal(SupExtMath.Azimuth(.ArcMid, .CenPnt), False))
                        work = work.Replace("[ConcCardMin]", Cardinal(SupExtMath.Azimuth(.ArcMid, .CenPnt), True))

                        work = work.Replace("[External]", SpecFormat(.ExtDis, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[IntAngle]", SpecDmsAng(GenConvert.Rad2Deg(.IntAng), CInt(VarDic.Item("PrcAng"))))
                        work = work.Replace("[MidOrd]", SpecFormat(.MidOrd, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[NorBegCen]", SpecDmsAng(SupExtMath.Azimuth(PntOld, .CenPnt), CInt(VarDic.Item("PrcAng"))))
                        work = work.Replace("[NorCenEnd]", SpecDmsAng(SupExtMath.Azimuth(.CenPnt, PntNow), CInt(VarDic.Item("PrcAng"))))

                        work = work.Replace("[Radius]", SpecFormat(.Radius, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[RadiusF]", SpecFormat(.Radius * 3.280839895013123, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[RadiusM]", SpecFormat(.Radius / 3.280839895013123, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        work = work.Replace("[RadiusW]", SpecFormat(.Radius, DisMsk, True))

                        ' [RevNon] reads "reverse" only when the bulge sign has changed from the
                        ' previous segment.
                        work = work.Replace("[RevNon]", CStr(IIf(GenMath.SignCompare(Blg, Blgprv), "", "reverse")))
                        work = work.Replace("[SouBegCen]", SpecDmsAng(GenMath.AzimuthSouth(SupExtMath.Azimuth(PntOld, .CenPnt)), CInt(VarDic.Item("PrcAng"))))
                        work = work.Replace("[SouCenEnd]", SpecDmsAng(GenMath.AzimuthSouth(SupExtMath.Azimuth(.CenPnt, PntNow)), CInt(VarDic.Item("PrcAng"))))
                        work = work.Replace("[Tangent]", SpecFormat(.TanLen, DisMsk, CBool(VarDic.Item("WrdDis"))))
                        ' A negative bulge gives a clockwise arc, which turns right in the
                        ' direction of travel.
                        work = work.Replace("[TurningLR]", CStr(IIf(Blg < 0, "right", "left")))

                        ' Arcs go into the raw traverse as chord calls, using the chord bearing
                        ' and length. The closure computation therefore follows the chords.
                        If (PriBnd) Then
                            'TR,OP5,FP1,BR225D00'00,VA0,HD470.00000000,--Chord Call
                            brA = New String() {"TR,OP", Format(Cnt, "0"), ",FP", Format(Cnt + 1, "0"), ",BR", GenFormat.FmtBearing(SupExtMath.Azimuth(PntOld, PntNow), 0, 1), ",VA0,HD", Format(SupExtMath.Distance(PntOld, PntNow, False), DisMsk), ",--Chord Call"}
                            PrcHead = String.Concat(brA)
                            PrcFull = PrcFull & vbNewLine & PrcHead

                            PrcStar = GenFormat.FmtBearing(SupExtMath.Azimuth(PntOld, PntNow), 0, 0)
                            PrcBnd = Format(SupExtMath.Distance(PntOld, PntNow, False), DisMsk)
                            LenNow = GenStrings.ToDouble(PrcBnd)
                            TotPer = TotPer + GenStrings.ToDouble(PrcBnd)
                            PntTrv = SupExtMath.PntPolar(PntTrv, GenConvert.Brg2Az(PrcStar), LenNow, Double.MinValue)
                        End If

                        ' The arc's centre and bulge are kept so the next segment can be tested
                        ' for compound or reverse curvature.
                        TotCen = .CenPnt
                        Blgprv = Blg
                        CrvInd = True

                    End With
                End Using
            End If
            ' PntPrv trails PntOld by one vertex. The next pass uses it for its tangency tests.
            PntPrv = PntOld
            PntOld = PntNow

            ' The closing call of a closed polyline ends at the point of beginning. EndStr
            ' finishes the sentence instead of a coordinate or point description.
            If Cnt = Brk - 1 And PrcPln.Closed Then
                If GenStrings.IsValid(VarDic.Item("EndStr").ToString) Then
                    If InStr(work, "[PntDesc]") > 0 Then
                        work = work.Replace("[PntDesc]", CStr(VarDic.Item("EndStr")))
                        ' Once EndStr replaces a point description, "to a" is cut to "to" so the
                        ' article does not come before the closing phrase.
                        work = work.Replace("to a", "to")
                    Else
                        ' A trailing semicolon is swapped for the closing phrase. " to " is added
                        ' only when EndStr does not already start with "to".
                        If work.EndsWith(";") Then
                            If VarDic.Item("EndStr").ToUpper.Trim.StartsWith("TO") Then
                                work = Mid(work, 1, Len(work) - 1) & " " & VarDic.Item("EndStr")
                            Else
                                work = Mid(work, 1, Len(work) - 1) & " to " & VarDic.Item("EndStr")
                            End If
                        Else
                            work = work & " to " & VarDic.Item("EndStr")
                        End If
                    End If
                    ' With an alignment selected, everything after EndStr is cut off, which drops
                    ' the trailing station text from the closing call.
                    If AliLst.SelectedIndex > -1 Then
                        Dim b2 As Integer = work.IndexOf(VarDic.Item("EndStr"))
                        If b2 > 0 Then
                            b2 += VarDic.Item("EndStr").Length
                            work = work.Substring(0, b2)
                        End If
                    End If
                End If

            Else
                ' Every other segment's end vertex supplies the coordinate, description and
                ' alignment tags. The same rules as the opening point apply.
                Dim PntNow3d As Point3d = PrcPln.GetPoint3dAt(Cnt)
                work = work.Replace("[PntNorth]", SpecFormat(PntNow3d.Y, CrdMsk, CBool(VarDic.Item("WrdCrd"))))
                work = work.Replace("[PntEast]", SpecFormat(PntNow3d.X, CrdMsk, CBool(VarDic.Item("WrdCrd"))))
                If InStr(work, "[PntDesc]") > 0 Then
                    Dim strTmp = GetPointDes(PntNow3d.Y, PntNow3d.X, CDbl(VarDic.Item("DesRad")))
                    work = work.Replace("[PntDesc]", GenStrings.ToCase(strTmp, CInt(VarDic.Item("DesCas"))))
                End If

                If AliLst.SelectedIndex > -1 Then
                    Dim TopAli = Alignments.GetObjectId(AliLst.Text)
                    Dim Station As Double
                    Dim OffSet As Double
                    If Alignments.StationOffset(TopAli, PntNow3d.Y, PntNow3d.X, Station, OffSet) Then
                        Dim CanUse = CBool(IIf(System.Convert.ToDouble(TolVal.Value) > 0 AndAlso OffSet > System.Convert.ToDouble(TolVal.Value), False, True))
                        If CanUse Then
                            work = work.Replace("[AliName]", CStr(IIf(AliLst.Text.Contains("|"), AliLst.Text.Substring(AliLst.Text.IndexOf("|") + 2), AliLst.Text)))
                            work = work.Replace("[AliSide]", CStr(IIf(OffSet < 0, "left", "right")))
                            work = work.Replace("[AliStation]", Format(Station, MapDefault.AliStaFmt))
                            work = work.Replace("[AliOffset]", Format(OffSet, DisMsk))
                            work = work.Replace("{", "").Replace("}", "")
                        Else
                            If work.Contains("{") AndAlso work.Contains("}") Then
                                work = GenStrings.Extract(work, "{", "}")
                            End If
                        End If
                    End If
                End If


            End If

            ' A positive LinBrk places each call on its own line, after that many HTML breaks.
            ' Otherwise the calls are joined with a single space.
            If VarDic.Item("LinBrk") > 0 Then
                For Brk2 As Int16 = 1 To CType(VarDic.Item("LinBrk"), Int16)
                    PriStr += "<br>"
                Next
                PriStr += work
            Else
                PriStr = PriStr & " " & work
            End If

        Next

        ' The raw traverse is sent out only after all segments are done, so PrcFull holds every
        ' record.
        If PriBnd Then

            ' RawOpt 1 copies the record to the clipboard. RawOpt 2 writes it next to the drawing
            ' with an RW5 extension, replacing any earlier file. Other values send out nothing.
            Select Case VarDic.Item("RawOpt")

                Case 1

                    PrcFull = PrcFull & vbNewLine
                    My.Computer.Clipboard.SetText(PrcFull)

                Case 2

                    Dim RawNam = Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt()), ".RW5")
                    Using SW = New StreamWriter(RawNam, False, Encoding.Default)
                        SW.WriteLine(PrcFull)
                        SW.Close()
                    End Using

            End Select

            ' The closure figures, in the order ClosureFill reads them, are: northing and easting
            ' misclosure, misclosure azimuth, misclosure distance, perimeter, and precision ratio.
            If PrcClo Then
                PriPnts = New List(Of String)
                PriPnts.Add(Abs(PntTrv.Y - PntNor0.Y).ToString("0.000000"))
                PriPnts.Add(Abs(PntTrv.X - PntNor0.X).ToString("0.000000"))
                PriPnts.Add(GenFormat.FmtDmsAng(SupExtMath.Azimuth(PntTrv, PntNor0), CInt(VarDic.Item("PrcAng"))))
                Dim TotTmp = SupExtMath.Distance(PntTrv, PntNor0, False)
                PriPnts.Add(TotTmp.ToString("0.000000"))
                PriPnts.Add(TotPer.ToString("0.000"))
                ' The precision is perimeter divided by misclosure. Example: a perimeter of 1000
                ' with a misclosure of 0.05 gives "1/20000". A zero misclosure keeps "1/Infinity",
                ' and ratios over a million are capped as "1/1000000+".
                Dim PermInc As String = "1/Infinity"
                If TotTmp > 0 Then
                    TotlNo = TotPer / TotTmp
                    If TotlNo > 1000000 Then
                        PermInc = "1/1000000+"
                    Else
                        PermInc = "1/" & TotlNo.ToString("0")
                    End If
                End If
                PriPnts.Add(PermInc)

                ClosureFill(PriPnts)
                CloLyo.ResumeLayout()
            End If

        End If

        ' The parcel name and description tags may appear in any template, so they are replaced
        ' once across the whole text.
        PriStr = PriStr.Replace("[ParName]", ParNam)
        PriStr = PriStr.Replace("[ParDesc]", ParDes)

        ' Non-breaking space entities become plain spaces before doubled spaces are reduced.
        PriStr = PriStr.Replace("&nbsp;", " ")
        PriStr = PriStr.Replace("  ", " ")

        PriArr = GenStrings.CharList(PriStr, True)

        ' A positive DesCas recases the whole description, not just the point descriptions.
        If VarDic.Item("DesCas") > 0 Then
            PriStr = GenStrings.ToCase(PriStr, CInt(VarDic.Item("DesCas")))
        End If

        PriArr = GenStrings.CharList(PriStr, True)

        ' The closure layout is enabled only when PrcClo is set.
        CloLyo.Enabled = PrcClo

        ' DoEvents lets the form repaint after the closure panel and clipboard updates, before
        ' control returns.
        GenSystem.DoEvents()

        Return PriStr

    End Function
#End Region
End Class
