' Reads and rewrites the vertices of AutoCAD figures (arcs, lines, faces, multilines, lightweight,
' 2D and 3D polylines, and splines) through one list of Vertex3d items, each holding a point, a
' bulge and, for 3D polylines, a vertex flag. GetData turns an entity into that list and SetData
' writes a list back, both branching on the runtime type name. The editing routines for re-origin,
' reversing and straightening read with GetData, reshape the list, then call SetData, and FigClose
' does the same when it adds a closing vertex. GetProperties derives length, grade, slope and
' elevation figures from the same list, and the gap and segment searches return the nearest or
' farthest point pairs. 3D polylines keep their bulges as extended data under the Bulge
' application, which SetData writes and GetData reads back. Several routines use the database's
' top transaction or ObjectId.GetObject, so callers need an open transaction.
Option Strict Off

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module GenFigures

    ''' <summary>
    ''' Registered application name for the extended data that holds 3D polyline bulges. SetData
    ''' writes a marker on the polyline and one real value per vertex under it, and GetData reads
    ''' them back.
    ''' </summary>
    Private Const BulApp As String = "Bulge"
    ''' <summary>
    ''' Comma-separated names of the entity kinds, held in one string. The routines below branch on
    ''' .NET type names such as Polyline3d, not on this list.
    ''' </summary>
    Public Const FigSupObj As String = "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"

    '------------------------------------------------------------------------------------------------------------------------------------------

    Public Function GetData(ByVal PrcEnt As Entity) As List(Of Vertex3d)

        ' Each Case matches the exact runtime type name, so any other type falls through and
        ' returns an empty list. An arc gives two vertices: the start carries the arc's bulge and
        ' the end carries none.
        Dim VtxLst As New List(Of Vertex3d)
        Select Case PrcEnt.GetType.Name

            Case "Arc"
                Dim PrcArc As Arc = PrcEnt
                VtxLst.Add(New Vertex3d(PrcArc.StartPoint, SupExtArc.Bulge(PrcArc)))
                VtxLst.Add(New Vertex3d(PrcArc.EndPoint))

            Case "Face"
                Dim PrcFac As Face = PrcEnt
                ' Face corners come through SupExtFace.UniquePoints, so a face with a repeated
                ' corner yields fewer than four vertices. SetElevList relies on this same order.
                For Each VtxPnt As Point3d In SupExtFace.UniquePoints(PrcFac)
                    VtxLst.Add(New Vertex3d(VtxPnt))
                Next

            Case "Mline"
                Dim PrcMli As Mline = PrcEnt
                For VtxItr As Integer = 0 To PrcMli.NumberOfVertices - 1
                    VtxLst.Add(New Vertex3d(PrcMli.VertexAt(VtxItr)))
                Next

            Case "Line"
                Dim PrcLin As Line = PrcEnt
                VtxLst.Add(New Vertex3d(PrcLin.StartPoint))
                VtxLst.Add(New Vertex3d(PrcLin.EndPoint))

            Case "Polyline"
                Dim PrcPoly As Polyline = PrcEnt
                For VtxItr As Integer = 0 To PrcPoly.NumberOfVertices - 1
                    ' Each lightweight polyline bulge is stored on the vertex that starts its
                    ' segment, and the rest of the module follows that convention.
                    VtxLst.Add(New Vertex3d(PrcPoly.GetPoint3dAt(VtxItr), PrcPoly.GetBulgeAt(VtxItr)))
                Next

            Case "Polyline2d"
                Dim PrcPolyLin As Polyline2d = PrcEnt

                ' Vertex ids are opened with ObjectId.GetObject, which needs an active
                ' transaction. Erased vertices are skipped.
                For Each VtxOid As ObjectId In PrcPolyLin
                    If VtxOid.IsErased = False Then
                        Dim PlyVtx As Vertex2d = VtxOid.GetObject(OpenMode.ForRead)
                        VtxLst.Add(New Vertex3d(PlyVtx.Position))
                    End If
                Next

            Case "Polyline3d"
                ' A non-empty Bulge xdata on the polyline marks that SetData stored per-vertex
                ' bulges, so the vertex objects must be opened to recover them.
                Dim BulFlg As Boolean = False
                Dim Poly3d As Polyline3d = PrcEnt
                If SupExtEntity.XdataNames(Poly3d).Contains(BulApp) Then _
                    BulFlg = Poly3d.GetXDataForApplication(BulApp).AsArray.Length > 0

                ' Simple, bulge-free polylines are sampled at each whole parameter, and each of
                ' those falls on a vertex. Example: an open polyline with three vertices has
                ' EndParam 2, giving 0, 1 and 2. A closed one with three vertices has EndParam 3,
                ' and the loop stops at 2 so the first vertex is not repeated.
                If Poly3d.PolyType = Poly3dType.SimplePoly AndAlso BulFlg = False Then
                    For ParItr As Double = 0 To CDbl(IIf(Poly3d.Closed, Poly3d.EndParam - 1, Poly3d.EndParam))

                        Dim ParVal As Double = ParItr
                        ' The first and last parameters are nudged 1e-8 inward, so 0 becomes
                        ' 0.00000001 and 2 becomes 1.99999999. This keeps the lookup inside the
                        ' curve's parameter range, and the points move by a negligible amount.
                        If ParVal.Equals(0.0#) Then
                            ParVal += 0.00000001
                        ElseIf ParVal.Equals(Poly3d.EndParam) Then
                            ParVal -= 0.00000001
                        End If

                        VtxLst.Add(New Vertex3d(Poly3d.GetPointAtParameter(ParVal)))

                    Next
                Else
                    ' Uses the caller's top transaction when there is one. Otherwise it starts a
                    ' local transaction and disposes it in the Finally block, so this read pass
                    ' commits nothing.
                    Dim TrsFlg As Boolean = False
                    Dim LocTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.TopTransaction
                    If LocTrn Is Nothing Then
                        LocTrn = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                        TrsFlg = True
                    End If

                    Try
                    For Each VtxOid As ObjectId In Poly3d
                        If VtxOid.IsErased = False Then
                            Dim BulVal As Double = 0.0#
                            Dim PlyVtx As PolylineVertex3d = LocTrn.GetObject(VtxOid, OpenMode.ForRead)
                            ' Flag 0 marks control vertices and 1 marks any other vertex type; it
                            ' is passed as the third Vertex3d argument.
                            Dim VtxFlg As Integer = IIf(PlyVtx.VertexType = Vertex3dType.ControlVertex, 0, 1)
                            If BulFlg = True Then
                                ' Vertex xdata is the app name followed by the bulge that SetData
                                ' writes with group code 1040, so index 1 holds the bulge.
                                Dim BulArr As System.Array = PlyVtx.GetXDataForApplication(BulApp).AsArray
                                BulVal = CType(BulArr(1), TypedValue).Value
                            End If
                            VtxLst.Add(New Vertex3d(PlyVtx.Position, BulVal, VtxFlg))
                        End If
                    Next
                    Finally
                    If TrsFlg = True Then LocTrn.Dispose()
                    End Try
                End If

            Case "Spline"
                Dim PrcSpl As Spline = PrcEnt

                ' Fit points lie on the curve, so they are used when present; otherwise the
                ' control points become the vertices.
                If PrcSpl.HasFitData Then
                    For VtxItr As Integer = 0 To PrcSpl.NumFitPoints - 1
                        VtxLst.Add(New Vertex3d(PrcSpl.GetFitPointAt(VtxItr)))
                    Next
                Else
                    For VtxItr As Integer = 0 To PrcSpl.NumControlPoints - 1
                        VtxLst.Add(New Vertex3d(PrcSpl.GetControlPointAt(VtxItr)))
                    Next
                End If

                ' Estimates a bulge for each span by treating it as a circular arc. The sagitta
                ' (the gap between the chord midpoint and the spline point at the mid parameter)
                ' is divided by half the chord. Example: a chord of 10 with the spline 2.5 off its
                ' midpoint gives 2.5 / 5 = 0.5. The last vertex keeps bulge 0.
                For SegItr As Integer = 0 To VtxLst.Count - 2

                    Dim BegPnt As Point3d = VtxLst(SegItr + 0).Point
                    Dim BegPar As Double = PrcSpl.GetParameterAtPoint(BegPnt)
                    Dim EndPnt As Point3d = VtxLst(SegItr + 1).Point
                    Dim EndPar As Double = PrcSpl.GetParameterAtPoint(EndPnt)
                    Dim MidPar As Double = (BegPar + EndPar) * 0.5
                    Dim IniMid As Point3d = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
                    Dim SplMid As Point3d = PrcSpl.GetPointAtParameter(MidPar)

                    Dim SegLen As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
                    Dim SagLen As Double = SupExtMath.Distance(IniMid, SplMid, False)
                    Dim BulVal As Double = SagLen / (SegLen * 0.5)
                    ' When SupExtPoint3d.WhichSide puts the spline midpoint on the negative side
                    ' of the chord, the value goes through GenDouble.Inverted to record the other
                    ' side.
                    If SupExtPoint3d.WhichSide(SplMid, BegPnt, EndPnt) < 0 Then
                        BulVal = DotNetSupp.GenDouble.Inverted(BulVal)
                    End If
                    VtxLst(SegItr).Bulge = BulVal

                Next

        End Select

        Return VtxLst

    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------

    '''----------------------------------------------------------------------------
    ''' <summary>
    ''' gets name and description if any, of extended data
    ''' </summary>
    '''----------------------------------------------------------------------------
    Public Function GetNameDesc(ByVal ChkEnt As Entity) As DotNetSupp.GenStrings.StringPair
        ' Starts with the handle in hexadecimal as the name and an empty description. Either is
        ' replaced only when the DSMW_XDATA extended data has a NAME or DESC key.
        Dim NamDes As New DotNetSupp.GenStrings.StringPair(ChkEnt.ObjectId.Handle.Value.ToString("X"), "")
        Dim FigXdt As Dictionary(Of String, String)
        With ChkEnt
            Dim ObjTyp As String = .ObjectId.ObjectClass.Name
            FigXdt = SupExtEntity.GetExtended(ChkEnt, "DSMW_XDATA")
            If FigXdt.ContainsKey("NAME") Then NamDes.Item1 = FigXdt("NAME")
            If FigXdt.ContainsKey("DESC") Then NamDes.Item2 = FigXdt("DESC")
            Return NamDes
        End With
    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------

    Public Function GetProperties(ByVal PrcEnt As Entity) _
                       As Dictionary(Of String, Object)

        ' Builds a keyed set of figure measures from GetData's vertex list. In one pass over the
        ' segments it accumulates plan length, sloped length, rise, grade, slope angle and
        ' run-to-rise ratio, then adds the summary values under short keys.
        Dim FigPrp As New Dictionary(Of String, Object)

        Dim VtxLst As List(Of Vertex3d) = GetData(PrcEnt)

        Dim FigLen As Double
        Dim GrdVal As Double
        Dim GrdWgt As Double
        Dim LenSum As Double
        Dim LenTot As Double
        Dim LenVrt As Double
        Dim LenXY As Double
        Dim RatVal As Double
        Dim RatWgt As Double
        Dim SlpArc As Double
        Dim SlpDeg As Double

        Dim GrdLst As New List(Of Double)
        ' Curved segments are rebuilt from begin, middle and end points, so MidLst entry i must be
        ' the midpoint of segment i, in the same order as the vertices.
        Dim MidLst As List(Of Point3d) = SupExtCurve.MidPoints(PrcEnt)
        Dim RatLst As New List(Of Double)
        Dim SlpLst As New List(Of Double)

        '------------------------------------------------------------------------------------------------------------------------------------------

        For SegItr As Integer = 0 To VtxLst.Count - 2

            Dim BegPnt As Point3d = VtxLst(SegItr + 0).Point
            Dim EndPnt As Point3d = VtxLst(SegItr + 1).Point

            ' A non-zero bulge marks a curved segment. Straight segments use point distances,
            ' where the False flag gives the plan length and True the sloped length.
            If VtxLst(SegItr).Bulge <> 0 Then
                Using SegArc As New CircularArc3d(BegPnt, MidLst(SegItr), EndPnt)
                    LenXY = ExtCircularArc.ArcLength2D(SegArc)
                    LenTot = ExtCircularArc.ArcLength3D(SegArc)
                End Using
            Else
                LenXY = SupExtMath.Distance(BegPnt, EndPnt, False)
                LenTot = SupExtMath.Distance(BegPnt, EndPnt, True)
            End If

            LenSum += LenXY
            FigLen += LenTot

            LenVrt = EndPnt.Z - BegPnt.Z

            ' Grade is rise over plan run in percent and slope is the arctangent of the same ratio
            ' in degrees; the ratio is run over rise. Zero run gives 0 grade and slope, and zero
            ' rise gives 0 ratio. Example: run 50 and rise 2 give grade 4, slope about 2.29
            ' degrees and ratio 25.
            GrdVal = CDbl(IIf(LenXY > 0.0#, (LenVrt / LenXY) * 100.0#, 0.0#))
            SlpDeg = CDbl(IIf(LenXY > 0.0#, DotNetSupp.GenConvert.Rad2Deg(Math.Atan(LenVrt / LenXY)), 0.0#))
            RatVal = CDbl(IIf(LenVrt <> 0, Math.Abs(LenXY) / Math.Abs(LenVrt), 0.0#))
            ' Each value is also summed times its plan run, so dividing by LenSum later gives
            ' run-weighted averages in which longer segments count more.
            GrdWgt += (GrdVal * LenXY)
            RatWgt += (RatVal * LenXY)
            SlpArc += (SlpDeg * LenXY)

            GrdLst.Add(GrdVal)
            RatLst.Add(RatVal)
            SlpLst.Add(SlpDeg)

        Next SegItr

        Dim NamDes As DotNetSupp.GenStrings.StringPair = GetNameDesc(PrcEnt)

        '------------------------------------------------------------------------------------------------------------------------------------------

        Dim LstPnt As Point3d = VtxLst(VtxLst.Count - 1).Point
        ' LenVrt is reused for the overall rise from the first vertex to the last, which needs at
        ' least one vertex in the list. The overall grade, ratio and slope below divide this rise
        ' by the total plan run.
        LenVrt = LstPnt.Z - VtxLst(0).Point.Z
        ' Area, flat and sloped length, and closure come from entity helpers. Vertex count,
        ' elevations and clockwise sense come from the vertex list.
        FigPrp.Add("AreFlt", SupExtEntity.Area2D(PrcEnt))
        FigPrp.Add("ElvAvg", DotNetSupp.GenDouble.Average(Vertex3dList.Elevations(VtxLst)))
        FigPrp.Add("ElvMax", DotNetSupp.GenDouble.Maximum(Vertex3dList.Elevations(VtxLst)))
        FigPrp.Add("ElvMin", DotNetSupp.GenDouble.Minimum(Vertex3dList.Elevations(VtxLst)))
        FigPrp.Add("ElvMed", DotNetSupp.GenDouble.Median(Vertex3dList.Elevations(VtxLst)))
        FigPrp.Add("FigCls", SupExtEntity.IsClosed(PrcEnt))
        FigPrp.Add("FigDes", NamDes.Item2)
        FigPrp.Add("FigNam", NamDes.Item1)
        FigPrp.Add("GrdAvg", DotNetSupp.GenDouble.Average(GrdLst))
        FigPrp.Add("GrdMax", DotNetSupp.GenDouble.Maximum(GrdLst))
        FigPrp.Add("GrdMin", DotNetSupp.GenDouble.Minimum(GrdLst))
        FigPrp.Add("GrdOvr", IIf(LenSum > 0.0#, (LenVrt / LenSum) * 100.0#, 0.0#))
        FigPrp.Add("GrdWgt", DotNetSupp.GenDouble.DivideBy(GrdWgt, LenSum))
        FigPrp.Add("LenFlt", SupExtCurve.Length2D(PrcEnt))
        FigPrp.Add("LenSlp", SupExtCurve.Length3D(PrcEnt))
        FigPrp.Add("RatAvg", DotNetSupp.GenDouble.Average(RatLst))
        FigPrp.Add("RatMax", DotNetSupp.GenDouble.Maximum(RatLst))
        FigPrp.Add("RatMin", DotNetSupp.GenDouble.Minimum(RatLst))
        FigPrp.Add("RatOvr", IIf(LenVrt <> 0, Math.Abs(LenSum) / Math.Abs(LenVrt), 0.0#))
        FigPrp.Add("RatWgt", DotNetSupp.GenDouble.DivideBy(RatWgt, LenSum))
        FigPrp.Add("SlpAvg", DotNetSupp.GenDouble.Average(SlpLst))
        FigPrp.Add("SlpMax", DotNetSupp.GenDouble.Maximum(SlpLst))
        FigPrp.Add("SlpMin", DotNetSupp.GenDouble.Minimum(SlpLst))
        FigPrp.Add("SlpOvr", IIf(LenSum > 0.0#, DotNetSupp.GenConvert.Rad2Deg(Math.Atan(LenVrt / LenSum)), 0.0#))
        FigPrp.Add("SlpWgt", DotNetSupp.GenDouble.DivideBy(SlpArc, LenSum))
        FigPrp.Add("VtxCnt", VtxLst.Count)
        FigPrp.Add("VtxClk", SupExtPoint3d.Clockwise(Vertex3dList.Points(VtxLst)))

        '------------------------------------------------------------------------------------------------------------------------------------------

        Return FigPrp

    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------

    Public Function SetData(ByVal PrcEnt As Entity, ByVal VtxLst As List(Of Vertex3d)) _
                        As Boolean

        ' Only the Polyline3d branch uses this transaction, to register its new vertices, so that
        ' branch needs one running. The entity is upgraded to write first, so callers may pass it
        ' open for read.
        Dim LocTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.TopTransaction
        Dim UpdFlg As Boolean = False
        If PrcEnt.IsWriteEnabled = False Then PrcEnt.UpgradeOpen()

        Select Case PrcEnt.GetType.Name

            Case "Arc"
                Dim PrcArc As Arc = PrcEnt
                ' The arc keeps passing through its current midpoint while its ends move to the
                ' first two list points. The three-point arc is converted by
                ' ExtCircularArc.ToArc2D, and only centre, radius and angles are copied, so the
                ' entity keeps its other properties.
                Using NewArc As New CircularArc3d(VtxLst(0).Point, SupExtArc.MidPoint(PrcArc), VtxLst(1).Point)
                    Using ConArc As Arc = ExtCircularArc.ToArc2D(NewArc)
                        PrcArc.Center = ConArc.Center
                        PrcArc.Radius = ConArc.Radius
                        PrcArc.StartAngle = ConArc.StartAngle
                        PrcArc.EndAngle = ConArc.EndAngle
                    End Using
                End Using

            Case "Line"
                Dim PrcLin As Line = PrcEnt
                PrcLin.StartPoint = VtxLst(0).Point
                PrcLin.EndPoint = VtxLst(1).Point

            Case "Mline"
                Dim PrcMli As Mline = PrcEnt
                ' The vertex count is matched to the list first. A positive difference drops
                ' trailing segments and a negative one appends segments at the origin. The loop
                ' after that moves every vertex to its list position.
                Dim VtxDif As Integer = PrcMli.NumberOfVertices - VtxLst.Count
                If VtxDif <> 0 Then
                    For CntDif As Integer = 1 To Math.Abs(VtxDif)
                        If VtxDif > 0 Then
                            PrcMli.RemoveLastSegment(PrcMli.VertexAt(PrcMli.NumberOfVertices - 1))
                        ElseIf VtxDif < 0 Then
                            PrcMli.AppendSegment(Nothing)
                        End If
                    Next CntDif
                End If
                For VtxItr As Integer = 0 To PrcMli.NumberOfVertices - 1
                    PrcMli.MoveVertexAt(VtxItr, VtxLst(VtxItr).Point)
                Next
                SupExtEntity.Update(PrcMli)

            Case "Polyline"
                Dim PrcPoly As Polyline = PrcEnt
                Dim VtxDif As Integer = PrcPoly.NumberOfVertices - VtxLst.Count
                If VtxDif <> 0 Then
                    For CntDif As Integer = 1 To Math.Abs(VtxDif)
                        If VtxDif > 0 Then
                            PrcPoly.RemoveVertexAt(PrcPoly.NumberOfVertices - 1)
                        ElseIf VtxDif < 0 Then
                            ' Missing vertices are inserted at index 0 at the origin, with zero
                            ' bulge and widths. Their position does not matter because every point
                            ' and bulge is overwritten below. Points lose Z through To2D, and the
                            ' polyline keeps its single elevation.
                            PrcPoly.AddVertexAt(0, Nothing, 0.0#, 0.0#, 0.0#)
                        End If
                    Next CntDif
                End If
                For VtxItr As Integer = 0 To VtxLst.Count - 1
                    PrcPoly.SetPointAt(VtxItr, SupExtPoint3d.To2D(VtxLst(VtxItr).Point))
                    PrcPoly.SetBulgeAt(VtxItr, VtxLst(VtxItr).Bulge)
                Next

            Case "Polyline3d"
                Dim PrcPly3d As Polyline3d = PrcEnt

                ' When any vertex has a bulge, the Bulge app is registered and the polyline gets a
                ' marker string under it. Otherwise an existing Bulge entry is replaced by the app
                ' name alone, which in AutoCAD removes that application's data.
                If Vertex3dList.HasBulges(VtxLst) Then
                    SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs(), BulApp)
                    Dim PlyRsb As New ResultBuffer
                    PlyRsb.Add(New TypedValue(1001, BulApp))
                    PlyRsb.Add(New TypedValue(1000, "1.0"))
                    PrcPly3d.XData = PlyRsb
                ElseIf SupExtEntity.XdataNames(PrcPly3d).Contains(BulApp) Then
                    PrcPly3d.XData = New ResultBuffer(New TypedValue(1001, BulApp))
                End If

                ' Every live vertex is erased and one new vertex is appended per list entry, so
                ' the vertex count follows the list.
                For Each VtxOid As ObjectId In PrcPly3d
                    If VtxOid.IsErased = False Then
                        Using PlyVtx As PolylineVertex3d = VtxOid.GetObject(OpenMode.ForWrite)
                            PlyVtx.Erase()
                        End Using
                    End If
                Next

                For Each VtxNew As Vertex3d In VtxLst
                    Using PlyVtx As New PolylineVertex3d()
                        PlyVtx.Position = VtxNew.Point
                        ' Each new vertex takes the polyline's colour. When bulges exist, it also
                        ' gets its own xdata with the bulge second, under group 1040, which is the
                        ' layout GetData reads back. Each vertex is added to the transaction after
                        ' AppendVertex.
                        PlyVtx.Color = PrcPly3d.Color
                        If Vertex3dList.HasBulges(VtxLst) Then
                            Dim PlyRsb As New ResultBuffer
                            PlyRsb.Add(New TypedValue(1001, BulApp))
                            PlyRsb.Add(New TypedValue(1040, VtxNew.Bulge))
                            PlyVtx.XData = PlyRsb
                        End If
                        PrcPly3d.AppendVertex(PlyVtx)
                        LocTrn.AddNewlyCreatedDBObject(PlyVtx, True)
                    End Using
                Next

            Case "Spline"

                Dim PrcSpl As Spline = PrcEnt

                ' Splines change only when the list has exactly as many points as the spline has
                ' fit points. Control-point splines and count changes are left as they are, and
                ' bulges are not written.
                If PrcSpl.NumFitPoints = VtxLst.Count Then
                    For VtxItr As Integer = 0 To PrcSpl.NumFitPoints - 1
                        PrcSpl.SetFitPointAt(VtxItr, VtxLst(VtxItr).Point)
                    Next
                End If

        End Select

        Return UpdFlg

    End Function

    Public Function SetElevList(ByVal PrcEnt As Entity, ByVal ElvLst As List(Of Double)) _
                        As Boolean
        ' Applies one elevation per vertex, in the order GetData yields them, after upgrading the
        ' entity to write.
        Dim UpdFlg As Boolean = False
        If PrcEnt.IsWriteEnabled = False Then PrcEnt.UpgradeOpen()

        Select Case PrcEnt.GetType.Name

            Case "Face"
                Dim Face3d As Face = PrcEnt
                ' One elevation per distinct corner, in the order GetData reads them.
                Dim UniPnt As List(Of Point3d) = SupExtFace.UniquePoints(Face3d)
                ' Each of the four stored corners finds its point among the unique corners and
                ' takes the elevation at that index, so the repeated corners of a triangular face
                ' get the same height.
                For VtxItr As Short = 0 To 3
                    Dim FacPnt As Point3d = Face3d.GetVertexAt(VtxItr)
                    Face3d.SetVertexAt(VtxItr, SupExtPoint3d.Flattened(FacPnt, ElvLst(UniPnt.FindIndex(Function(P) P.IsEqualTo(FacPnt)))))
                Next
            Case "Line"
                Dim PrcLin As Line = PrcEnt
                SupExtPoint3d.SetElevAbsolute(PrcLin.StartPoint, ElvLst(0))
                SupExtPoint3d.SetElevAbsolute(PrcLin.EndPoint, ElvLst(1))

            Case "Mline"
                Dim PrcMli As Mline = PrcEnt
                ' Each multiline vertex takes the list value at its own index, so the list needs
                ' at least as many entries as there are vertices.
                For VtxItr As Integer = 0 To PrcMli.NumberOfVertices - 1
                    Dim MliPnt As Point3d = PrcMli.VertexAt(VtxItr)
                    SupExtPoint3d.SetElevAbsolute(MliPnt, ElvLst(VtxItr))
                    PrcMli.MoveVertexAt(VtxItr, MliPnt)

                Next

            Case "Polyline"
                Dim PrcPoly As Polyline = PrcEnt
                ' A lightweight polyline has a single elevation, so the list average is used.
                PrcPoly.Elevation = DotNetSupp.GenDouble.Average(ElvLst)

            Case "Polyline3d"
                ' VtxItr counts only live vertices, which keeps the list index aligned with
                ' GetData's output because GetData also skips erased ones.
                Dim VtxItr As Integer = 0

                Dim PrcPly3d As Polyline3d = PrcEnt

                For Each VtxOid As ObjectId In PrcPly3d
                    If VtxOid.IsErased = False Then
                        Dim PlyVtx As PolylineVertex3d = VtxOid.GetObject(OpenMode.ForWrite)
                        SupExtPoint3d.SetElevAbsolute(PlyVtx.Position, ElvLst(VtxItr))
                        VtxItr += 1
                    End If
                Next

            Case "Spline"
                Dim PrcSpl As Spline = PrcEnt

                ' As in SetData, fit points change only when their count equals the list length.
                If PrcSpl.NumFitPoints = ElvLst.Count Then
                    For VtxItr As Integer = 0 To PrcSpl.NumFitPoints - 1
                        Dim PntVal As Point3d = PrcSpl.GetFitPointAt(VtxItr)
                        SupExtPoint3d.SetElevAbsolute(PntVal, ElvLst(VtxItr))
                        PrcSpl.SetFitPointAt(VtxItr, PntVal)
                    Next
                End If

        End Select

        Return UpdFlg

    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------

    Public Sub FigClose(ByVal FigOid As ObjectId, Optional ByVal BldCls As Boolean = False)
        ' Opens the figure for write from the top transaction, so a transaction must already be
        ' running. Figures that are already closed are left untouched.
        Dim LocTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.TopTransaction
        Dim FigEnt As Entity = LocTrn.GetObject(FigOid, OpenMode.ForWrite)

        If SupExtEntity.IsClosed(FigEnt) = False Then
            If BldCls = True Then

                ' With BldCls set, SupExtPolyline.PolyBldgClose computes an extra point from the
                ' vertices. If that point is valid, it is appended as the last vertex before the
                ' figure is closed; if not, the figure stays open.
                Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)
                Dim ClsBld As Point3d = SupExtPolyline.PolyBldgClose(Vertex3dList.Points(VtxLst))
                If SupExtPoint3d.IsValid(ClsBld) = True Then
                    Select Case FigEnt.GetType.Name
                        Case "Mline"
                            Dim FigMli As Mline = FigEnt
                            FigMli.AppendSegment(ClsBld)
                            FigMli.IsClosed = True

                        Case "Polyline"
                            Dim FigPoly As Polyline = FigEnt
                            FigPoly.AddVertexAt(FigPoly.NumberOfVertices, SupExtPoint3d.To2D(ClsBld), 0.0#, 0.0#, 0.0#)
                            FigPoly.Closed = True

                        Case "Polyline2d"
                            Dim FigLin2 As Polyline2d = FigEnt
                            ' New 2D and 3D vertices copy the polyline's common properties through
                            ' SetPropertiesFrom, and each is added to the transaction after it is
                            ' appended.
                            Using Ver2d As New Autodesk.AutoCAD.DatabaseServices.Vertex2d
                                Ver2d.SetPropertiesFrom(FigLin2)
                                Ver2d.Position = ClsBld
                                FigLin2.AppendVertex(Ver2d)
                                LocTrn.AddNewlyCreatedDBObject(Ver2d, True)
                            End Using
                            FigLin2.Closed = True

                        Case "Polyline3d"
                            Dim FigLin3 As Polyline3d = FigEnt
                            Using Ver3d As New Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d
                                Ver3d.SetPropertiesFrom(FigLin3)
                                Ver3d.Position = ClsBld
                                FigLin3.AppendVertex(Ver3d)
                                LocTrn.AddNewlyCreatedDBObject(Ver3d, True)
                            End Using
                            FigLin3.Closed = True
                    End Select
                End If

            Else
                ' Without BldCls the figure is closed by its flag alone, so the closing segment
                ' runs straight to the first vertex. Arcs, lines and faces have no case and stay
                ' as they are.
                Select Case FigEnt.GetType.Name
                    Case "Mline"
                        Dim FigMli As Mline = FigEnt
                        FigMli.IsClosed = True
                    Case "Polyline"
                        Dim FigPoly As Polyline = FigEnt
                        FigPoly.Closed = True
                    Case "Polyline2d"
                        Dim FigLin2 As Polyline2d = FigEnt
                        FigLin2.Closed = True
                    Case "Polyline3d"
                        Dim FigLin3 As Polyline3d = FigEnt
                        FigLin3.Closed = True
                    Case "Spline"
                        ' Splines are closed by running SPLINEDIT with its Close option. The
                        ' entity is first set back to read, then passed by id as the command's
                        ' object argument, and an empty string ends the command.
                        FigEnt.DowngradeOpen()
                        Using FigRbf As New ResultBuffer
                            FigRbf.Add(New TypedValue(5005, "_SPLINEDIT"))      'name of the command
                            FigRbf.Add(New TypedValue(5006, FigOid))            'object the command works on
                            FigRbf.Add(New TypedValue(5005, "_C"))              'CLOSE
                            FigRbf.Add(New TypedValue(5005, ""))                'HIT ENTER TO END
                            SupExtEditor.RunCommand(FigRbf)
                        End Using

                End Select
            End If
        End If

    End Sub

    '------------------------------------------------------------------------------------------------------------------------------------------

    Public Sub FigOrigin(ByVal FigOid As ObjectId, ByVal NewOrg As Point3d)
        ' Opens the figure with ObjectId.GetObject, so an active transaction is required. The new
        ' origin must equal a vertex exactly, because List.Contains compares points with Equals
        ' and no tolerance.
        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForWrite)
        Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)

        Dim VtxGrp As List(Of Point3d) = Vertex3dList.Points(VtxLst)
        If VtxGrp.Contains(NewOrg) Then
            If VtxGrp(0).Equals(NewOrg) = False Then
                Dim OrgInx As Integer = VtxGrp.IndexOf(NewOrg)
                Dim NewLst As New List(Of Vertex3d)
                ' Rotates the list so the chosen vertex comes first, and bulges move with their
                ' vertices. Example: A, B, C, D with origin C gives C, D, A, B.
                For VtxItr As Integer = OrgInx To VtxLst.Count - 1
                    NewLst.Add(VtxLst(VtxItr))
                Next VtxItr
                For VtxItr As Integer = 0 To OrgInx - 1
                    NewLst.Add(VtxLst(VtxItr))
                Next VtxItr
                ' For a two-vertex figure the rotation reverses the one segment. The new first
                ' vertex therefore gets the old first bulge through GenDouble.Inverted, and the
                ' new last vertex gets 0.
                If VtxGrp.Count = 2 Then
                    NewLst(0).Bulge = DotNetSupp.GenDouble.Inverted(VtxLst(0).Bulge)
                    NewLst(1).Bulge = 0.0
                End If
                SetData(FigEnt, NewLst)
            End If
        End If

    End Sub

    '------------------------------------------------------------------------------------------------------------------------------------------

    Public Sub FigReverse(ByVal FigOid As ObjectId)
        ' Opens the figure for write through ObjectId.GetObject, which needs an active
        ' transaction.
        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForWrite)

        Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)
        ' A second GetData call builds separate Vertex3d objects, so RevLst can be overwritten
        ' while VtxLst keeps the original order.
        Dim RevLst As List(Of Vertex3d) = GetData(FigEnt)
        For VtxItr As Integer = 0 To VtxLst.Count - 1
            ' Reversed segment i runs from old vertex n-1-i to old vertex n-2-i, which was old
            ' segment n-2-i, so that segment's bulge is taken through GenDouble.Inverted. Example
            ' with three vertices: the new bulges come from old vertex 1, then old vertex 0, then
            ' the last vertex's own.
            RevLst(VtxItr).Point = VtxLst(VtxLst.Count - VtxItr - 1).Point
            If VtxItr < VtxLst.Count - 1 Then
                RevLst(VtxItr).Bulge = DotNetSupp.GenDouble.Inverted(VtxLst(VtxLst.Count - VtxItr - 2).Bulge)
            Else
                RevLst(VtxItr).Bulge = DotNetSupp.GenDouble.Inverted(VtxLst(VtxLst.Count - 1).Bulge)
            End If
        Next VtxItr
        SetData(FigEnt, RevLst)

    End Sub

    '------------------------------------------------------------------------------------------------------------------------------------------

    Public Sub FigStraighten(ByVal FigOid As ObjectId, _
                             ByVal BegPnt As Point3d, _
                             ByVal EndPnt As Point3d)
        ' Both points are looked up in GetData's vertex list and put in ascending index order.
        ' When they are given backwards, the points are swapped along with their indices.
        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForWrite)
        Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)

        Dim BegInx, EndInx As Integer
        BegInx = Vertex3dList.IndexOf(VtxLst, BegPnt)
        EndInx = Vertex3dList.IndexOf(VtxLst, EndPnt)

        If BegInx > EndInx Then
            DotNetSupp.GenSystem.SwapWith(Of Point3d)(BegPnt, EndPnt)
            DotNetSupp.GenSystem.SwapWith(Of Integer)(BegInx, EndInx)
        End If

        ' Removes the vertices strictly between the two, from high index to low so the earlier
        ' indices stay valid. Example: indices 1 and 4 remove 3 and then 2, leaving vertices 0, 1,
        ' 4 and any after. The shortened list goes back through SetData.
        For RemItr As Integer = EndInx - 1 To BegInx + 1 Step -1
            VtxLst.RemoveAt(RemItr)
        Next

        SetData(FigEnt, VtxLst)

    End Sub

    '------------------------------------------------------------------------------------------------------------------------------------------

    Public Function FigGapMinMax( _
                                  ByVal FigOid As ObjectId, _
                                  ByVal MinMax As Integer) _
                                  As SupExtPoint3d.Point3dPair

        ' MinMax -1 searches for the shortest gap and 1 for the longest; any other value leaves
        ' the result at its default. RidGap is the sampling step, in drawing distance, along
        ' curved segments.
        Dim GapDst As Double
        Dim RidGap As Double = 0.25

        Dim BulFlg As Boolean = False
        ' Lightweight polylines report bulges directly. Other figures are read through GetData and
        ' checked with Vertex3dList.HasBulges.
        If FigOid.ObjectClass.Name = "AcDbPolyline" Then
            BulFlg = CType(FigOid.GetObject(OpenMode.ForRead), Polyline).HasBulges
        Else
            Dim FigTst As Entity = FigOid.GetObject(OpenMode.ForWrite)
            Dim VtxTst As List(Of Vertex3d) = GetData(FigTst)
            BulFlg = Vertex3dList.HasBulges(VtxTst)
        End If

        '------------------------------------------------------------------------------------------------------------------------------------------

        Dim FigPar As New List(Of Double)
        Dim FigSeg As Curve = FigOid.GetObject(OpenMode.ForRead)

        ' Collects one parameter per vertex. For the longest-gap search on figures with bulges, it
        ' also adds parameters every RidGap of distance along each segment, starting and ending
        ' about RidGap inside the segment.
        For SegItr As Double = FigSeg.StartParam To FigSeg.EndParam - 1
            FigPar.Add(SegItr)
            If BulFlg AndAlso MinMax > 0 Then
                Dim DstBeg As Double = FigSeg.GetDistanceAtParameter(SegItr + 0.0001)
                Dim DstEnd As Double = FigSeg.GetDistanceAtParameter(SegItr + 0.9999)
                For PntItr As Double = DstBeg + RidGap To DstEnd - RidGap Step RidGap
                    FigPar.Add(FigSeg.GetParameterAtDistance(PntItr))
                Next
            End If
        Next SegItr

        ' Open figures also get the end parameter, so their last vertex is included. On closed
        ' figures that parameter would land back on the start.
        If FigSeg.Closed = False Then FigPar.Add(FigSeg.EndParam)
        FigPar.Sort()

        Dim FigPnt As New List(Of Point3d)
        For Each SegItr As Double In FigPar
            Dim SegPnt As Point3d = FigSeg.GetPointAtParameter(SegItr)
            ' Each sampled point is snapped onto the curve with GetClosestPointTo before the pairs
            ' are compared.
            SegPnt = FigSeg.GetClosestPointTo(SegPnt, False)
            FigPnt.Add(SegPnt)
        Next

        '------------------------------------------------------------------------------------------------------------------------------------------

        Dim PntBeg, PntEnd As Point3d

        GapDst = CDbl(IIf(MinMax = 1, Double.MinValue, Double.MaxValue))

        For BegInx As Integer = 0 To FigPnt.Count - 1
            PntBeg = FigPnt(BegInx)
            For EndInx As Integer = BegInx To FigPnt.Count - 1
                ' Only pairs at least two samples apart are tested, so neighbouring samples, which
                ' the figure itself joins, never count. A pair counts only when
                ' SupExtPoint3d.PntIntersects returns no intersections between the sampled points
                ' and the line joining the pair. Distances are measured in plan.
                If Math.Abs(BegInx - EndInx) > 1 Then
                    PntEnd = FigPnt(EndInx)
                    If SupExtPoint3d.PntIntersects(FigPnt, PntBeg, PntEnd, Nothing).Count = 0 Then
                        Dim PntDst As Double = SupExtMath.Distance(PntBeg, PntEnd, False)
                        ' Comparisons are strict, so among equal distances the first pair found is
                        ' kept. Double.MinValue is the most negative double, so any distance beats
                        ' it in the longest-gap search.
                        If MinMax = -1 AndAlso PntDst < GapDst Then
                            FigGapMinMax = New SupExtPoint3d.Point3dPair(PntBeg, PntEnd)
                            GapDst = PntDst
                        ElseIf MinMax = 1 AndAlso PntDst > GapDst Then
                            FigGapMinMax = New SupExtPoint3d.Point3dPair(PntBeg, PntEnd)
                            GapDst = PntDst
                        End If
                    End If
                End If
            Next EndInx
        Next BegInx

        '------------------------------------------------------------------------------------------------------------------------------------------

    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------

    Public Function FigSegMinMax(ByVal FigOid As ObjectId, _
                                  ByVal MinMax As Integer) _
                                  As SupExtPoint3d.Point3dPair

        ' Only bulge-free figures are searched; otherwise nothing is assigned and the default
        ' value is returned. Each consecutive vertex pair is compared by plan distance, and on
        ' ties the first pair wins.
        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForWrite)
        Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)
        If Vertex3dList.HasBulges(VtxLst) = False Then
            Dim SegDst As Double
            Dim PntBeg, PntEnd As Point3d
            SegDst = CDbl(IIf(MinMax = 1, Double.MinValue, Double.MaxValue))
            For SegItr As Integer = 0 To VtxLst.Count - 2
                PntBeg = VtxLst(SegItr + 0).Point
                PntEnd = VtxLst(SegItr + 1).Point
                Dim ChkDst As Double = SupExtMath.Distance(PntBeg, PntEnd, False)

                If MinMax = -1 AndAlso ChkDst < SegDst Then
                    FigSegMinMax = New SupExtPoint3d.Point3dPair(PntBeg, PntEnd)
                    SegDst = ChkDst
                ElseIf MinMax = 1 AndAlso ChkDst > SegDst Then
                    FigSegMinMax = New SupExtPoint3d.Point3dPair(PntBeg, PntEnd)
                    SegDst = ChkDst
                End If

            Next SegItr

        End If
    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------

End Module
