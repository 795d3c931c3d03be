Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers for curves (lines, arcs, polylines, splines): their points, plan lengths, stations
''' and offsets. Azimuths are degrees clockwise from north. Called as SupExtCurve.Member; the
''' forms called unqualified or as extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtCurve

    Private Sub New()
    End Sub

    ''' <summary>The DXF names of the curve entities, for a selection filter.</summary>
    Public Const CurveSelect As String = "ARC,CIRCLE,ELLIPSE,LINE,LWPOLYLINE,POLYLINE,SPLINE"

    ''' <summary>The vertices of the curve (ends for a line or an arc, fit or control points for a spline).</summary>
    Public Shared Function Points(ByVal CrvObj As Curve) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        If TypeOf CrvObj Is Polyline Then
            Dim PlnObj As Polyline = CType(CrvObj, Polyline)
            For VtxIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
                RetLst.Add(PlnObj.GetPoint3dAt(VtxIdx))
            Next
        ElseIf TypeOf CrvObj Is Polyline3d OrElse TypeOf CrvObj Is Polyline2d Then
            ' The vertices are read at the whole parameters, which a simple polyline has at each vertex.
            For VtxPar As Integer = 0 To CInt(Floor(CrvObj.EndParam + 0.000001))
                RetLst.Add(CrvObj.GetPointAtParameter(VtxPar))
            Next
            If CrvObj.Closed AndAlso RetLst.Count > 1 AndAlso RetLst(0).IsEqualTo(RetLst(RetLst.Count - 1)) Then RetLst.RemoveAt(RetLst.Count - 1)
        ElseIf TypeOf CrvObj Is Spline Then
            Dim SplObj As Spline = CType(CrvObj, Spline)
            If SplObj.NumFitPoints > 0 Then
                For FitIdx As Integer = 0 To SplObj.NumFitPoints - 1
                    RetLst.Add(SplObj.GetFitPointAt(FitIdx))
                Next
            Else
                For CtlIdx As Integer = 0 To SplObj.NumControlPoints - 1
                    RetLst.Add(SplObj.GetControlPointAt(CtlIdx))
                Next
            End If
        Else
            RetLst.Add(CrvObj.StartPoint)
            If Not CrvObj.EndPoint.IsEqualTo(CrvObj.StartPoint) Then RetLst.Add(CrvObj.EndPoint)
        End If
        Return RetLst
    End Function

    ''' <summary>The middle point of each segment of the curve (of the whole curve when it has one).</summary>
    Public Shared Function MidPoints(ByVal CrvObj As Curve) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        If TypeOf CrvObj Is Polyline OrElse TypeOf CrvObj Is Polyline3d OrElse TypeOf CrvObj Is Polyline2d Then
            Dim SegCnt As Integer = CInt(Floor(CrvObj.EndParam + 0.000001))
            For SegIdx As Integer = 0 To SegCnt - 1
                Dim BegDst As Double = CrvObj.GetDistanceAtParameter(SegIdx)
                Dim EndDst As Double = CrvObj.GetDistanceAtParameter(SegIdx + 1)
                RetLst.Add(CrvObj.GetPointAtDist((BegDst + EndDst) / 2))
            Next
        Else
            RetLst.Add(CrvObj.GetPointAtDist(CrvObj.GetDistanceAtParameter(CrvObj.EndParam) / 2))
        End If
        Return RetLst
    End Function

    ''' <summary>
    ''' Points along the curve no further apart than StpDst, the vertices included.
    ''' </summary>
    Public Shared Function Densified(ByVal CrvObj As Curve, ByVal StpDst As Double) As List(Of Point3d)
        Dim DstLst As New SortedSet(Of Double)
        Dim CrvLen As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
        For Each VtxPnt As Point3d In Points(CrvObj)
            DstLst.Add(Round(CrvObj.GetDistAtPoint(CrvObj.GetClosestPointTo(VtxPnt, False)), 9))
        Next
        DstLst.Add(0) : DstLst.Add(Round(CrvLen, 9))
        Dim VtxDst As List(Of Double) = DstLst.ToList
        Dim RetLst As New List(Of Point3d)
        For DstIdx As Integer = 0 To VtxDst.Count - 1
            RetLst.Add(CrvObj.GetPointAtDist(Min(VtxDst(DstIdx), CrvLen)))
            If DstIdx = VtxDst.Count - 1 OrElse StpDst <= 0 Then Continue For
            Dim GapLen As Double = VtxDst(DstIdx + 1) - VtxDst(DstIdx)
            Dim StpCnt As Integer = CInt(Ceiling(GapLen / StpDst))
            For StpIdx As Integer = 1 To StpCnt - 1
                RetLst.Add(CrvObj.GetPointAtDist(VtxDst(DstIdx) + GapLen * StpIdx / StpCnt))
            Next
        Next
        Return RetLst
    End Function

    ''' <summary>A copy of the curve laid flat at elevation 0 (not in a drawing).</summary>
    Public Shared Function Flattened(ByVal CrvObj As Curve) As Curve
        If TypeOf CrvObj Is Line Then
            Dim LinObj As Line = CType(CrvObj, Line)
            Return New Line(SupExtPoint3d.Flattened(LinObj.StartPoint, 0), SupExtPoint3d.Flattened(LinObj.EndPoint, 0))
        ElseIf TypeOf CrvObj Is Polyline Then
            Dim PlnObj As Polyline = CType(CType(CrvObj, Polyline).Clone, Polyline)
            PlnObj.Elevation = 0
            Return PlnObj
        ElseIf TypeOf CrvObj Is Polyline3d OrElse TypeOf CrvObj Is Polyline2d Then
            ' A 3d polyline's segments are straight, so its vertices make the flat polyline.
            Dim PlnObj As New Polyline
            Dim VtxLst As List(Of Point3d) = Points(CrvObj)
            For VtxIdx As Integer = 0 To VtxLst.Count - 1
                Dim BlgVal As Double = 0
                If TypeOf CrvObj Is Polyline2d Then BlgVal = BulgeAt(CType(CrvObj, Polyline2d), VtxIdx)
                PlnObj.AddVertexAt(VtxIdx, SupExtPoint3d.To2D(VtxLst(VtxIdx)), BlgVal, 0, 0)
            Next
            PlnObj.Closed = CrvObj.Closed
            Return PlnObj
        ElseIf TypeOf CrvObj Is Arc Then
            Dim ArcObj As Arc = CType(CrvObj, Arc)
            Return New Arc(SupExtPoint3d.Flattened(ArcObj.Center, 0), ArcObj.Radius, ArcObj.StartAngle, ArcObj.EndAngle)
        ElseIf TypeOf CrvObj Is Circle Then
            Dim CirObj As Circle = CType(CrvObj, Circle)
            Return New Circle(SupExtPoint3d.Flattened(CirObj.Center, 0), Vector3d.ZAxis, CirObj.Radius)
        End If
        Return CrvObj.GetOrthoProjectedCurve(New Plane(Point3d.Origin, Vector3d.ZAxis))
    End Function

    Private Shared Function BulgeAt(ByVal PlnObj As Polyline2d, ByVal VtxIdx As Integer) As Double
        Dim CurIdx As Integer = 0
        For Each VtxOid As ObjectId In PlnObj
            If CurIdx = VtxIdx Then Return CType(VtxOid.GetObject(OpenMode.ForRead), Vertex2d).Bulge
            CurIdx += 1
        Next
        Return 0
    End Function

    ''' <summary>The length of the curve in plan.</summary>
    Public Shared Function Length2D(ByVal CrvObj As Curve) As Double
        Using FlaCrv As Curve = Flattened(CrvObj)
            Return FlaCrv.GetDistanceAtParameter(FlaCrv.EndParam)
        End Using
    End Function

    ''' <summary>The length of the curve in space.</summary>
    Public Shared Function Length3D(ByVal CrvObj As Curve) As Double
        Return CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
    End Function

    ''' <summary>The area the closed curve encloses in plan (0 when it is open).</summary>
    Public Shared Function Area2D(ByVal CrvObj As Curve) As Double
        If Not CrvObj.Closed AndAlso Not CrvObj.StartPoint.IsEqualTo(CrvObj.EndPoint) Then Return 0
        Using FlaCrv As Curve = Flattened(CrvObj)
            Return Abs(FlaCrv.Area)
        End Using
    End Function

    ''' <summary>
    ''' The point at a distance along the curve; a distance beyond an end is carried on along the
    ''' end's tangent when Extend, otherwise held at the end.
    ''' </summary>
    Public Shared Function PointAtDist(ByVal CrvObj As Curve, ByVal DstVal As Double, ByVal Extend As Boolean) As Point3d
        Dim CrvLen As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
        If DstVal < 0 Then
            If Not Extend Then Return CrvObj.StartPoint
            Return CrvObj.StartPoint + CrvObj.GetFirstDerivative(CrvObj.StartParam).GetNormal * DstVal
        ElseIf DstVal > CrvLen Then
            If Not Extend Then Return CrvObj.EndPoint
            Return CrvObj.EndPoint + CrvObj.GetFirstDerivative(CrvObj.EndParam).GetNormal * (DstVal - CrvLen)
        End If
        Return CrvObj.GetPointAtDist(DstVal)
    End Function

    ''' <summary>
    ''' The azimuth (degrees from north) of the curve's direction at the point, or NaN when the
    ''' point is further than TolDst from the curve in plan.
    ''' </summary>
    Public Shared Function DirectionAtPoint(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d, ByVal TolDst As Double) As Double
        Dim CloPnt As Point3d = CrvObj.GetClosestPointTo(ChkPnt, Vector3d.ZAxis, False)
        If SupExtMath.Distance(CloPnt, ChkPnt, False) > TolDst Then Return Double.NaN
        Dim DirVec As Vector3d = CrvObj.GetFirstDerivative(CloPnt)
        Return SupExtMath.Azimuth(CloPnt, CloPnt + DirVec)
    End Function

    ''' <summary>The elevation of the curve at the point nearest in plan.</summary>
    Public Shared Function ElevationAtPoint(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d) As Double
        Return CrvObj.GetClosestPointTo(ChkPnt, Vector3d.ZAxis, False).Z
    End Function

    ''' <summary>
    ''' The station (plan distance along the curve) of the point's foot on the curve, and its
    ''' offset from the curve: negative on the left, positive on the right. True when the point
    ''' lies square to the curve there (False when it lies beyond an end).
    ''' </summary>
    Public Shared Function PointDistOffset(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d, ByRef StaDst As Double, ByRef OfsDst As Double) As Boolean
        Using FlaCrv As Curve = Flattened(CrvObj)
            Dim FlaPnt As Point3d = SupExtPoint3d.Flattened(ChkPnt, 0)
            Dim CloPnt As Point3d = FlaCrv.GetClosestPointTo(FlaPnt, False)
            StaDst = FlaCrv.GetDistAtPoint(CloPnt)
            Dim DirVec As Vector3d = FlaCrv.GetFirstDerivative(CloPnt)
            Dim SidVal As Integer = SupExtPoint3d.WhichSide(FlaPnt, CloPnt, CloPnt + DirVec)
            OfsDst = SupExtMath.Distance(CloPnt, FlaPnt, False) * IIf(SidVal > 0, -1, 1)
            Dim OfsVec As Vector3d = FlaPnt - CloPnt
            If OfsVec.Length < 0.000001 OrElse DirVec.Length = 0 Then Return True
            Return Math.Abs(OfsVec.GetNormal.DotProduct(DirVec.GetNormal)) < 0.0001
        End Using
    End Function

    ''' <summary>
    ''' The curve parameter at the point when it lies on the curve in plan (within 1e-4), otherwise
    ''' -1: its place between the vertices, a line being the one segment from 0 to 1.
    ''' </summary>
    Public Shared Function Segment(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d) As Double
        Dim CloPnt As Point3d = CrvObj.GetClosestPointTo(ChkPnt, Vector3d.ZAxis, False)
        If SupExtMath.Distance(CloPnt, ChkPnt, False) > 0.0001 Then Return -1.0
        If TypeOf CrvObj Is Line Then Return CrvObj.GetParameterAtPoint(CloPnt) / CrvObj.EndParam
        Return CrvObj.GetParameterAtPoint(CloPnt)
    End Function

    ''' <summary>
    ''' The vertex indexes around the segment nearest the point: the vertex before the segment,
    ''' its two ends, and the vertex after (wrapping round on a closed curve).
    ''' </summary>
    Public Shared Function SegmentKeys(ByVal CrvObj As Curve, ByVal PikPnt As Point3d) As List(Of Integer)
        Dim VtxCnt As Integer = Points(CrvObj).Count
        Dim CloPnt As Point3d = CrvObj.GetClosestPointTo(PikPnt, Vector3d.ZAxis, False)
        Dim SegIdx As Integer = CInt(Floor(CrvObj.GetParameterAtPoint(CloPnt)))
        If SegIdx >= VtxCnt - 1 AndAlso Not CrvObj.Closed Then SegIdx = VtxCnt - 2
        Dim RetLst As New List(Of Integer)
        For KeyOfs As Integer = -1 To 2
            Dim KeyIdx As Integer = SegIdx + KeyOfs
            If CrvObj.Closed Then
                RetLst.Add(((KeyIdx Mod VtxCnt) + VtxCnt) Mod VtxCnt)
            ElseIf KeyIdx >= 0 AndAlso KeyIdx < VtxCnt Then
                RetLst.Add(KeyIdx)
            End If
        Next
        Return RetLst
    End Function

    ''' <summary>True when the closed curve EncCrv holds every vertex of ChkCrv inside it (in plan).</summary>
    Public Shared Function Encloses(ByVal EncCrv As Curve, ByVal ChkCrv As Curve) As Boolean
        Dim BndPts As List(Of Point3d) = SupExtEntity.Points(EncCrv, 0)
        If BndPts.Count < 3 Then Return False
        For Each ChkPnt As Point3d In SupExtEntity.Points(ChkCrv, 0)
            If Not SupExtPoint3d.Encloses(BndPts, ChkPnt, True) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Offsets the curve (in the space that holds it) by OfsDst to the right ("N") or the left
    ''' ("R"), or to both sides ("B"/"Both"), and raises the new curves by ElvDif. The new
    ''' curves' ids.
    ''' </summary>
    Public Shared Function Offsets(ByVal CrvObj As Curve, ByVal OfsSid As String, ByVal OfsDst As Double, ByVal ElvDif As Double) As List(Of ObjectId)
        Dim RetLst As New List(Of ObjectId)
        Dim SidLst As New List(Of Double)
        Select Case OfsSid.Trim.ToUpper
            Case "R", "REVERSE", "LEFT", "L" : SidLst.Add(-OfsDst)
            Case "B", "BOTH" : SidLst.Add(OfsDst) : SidLst.Add(-OfsDst)
            Case Else : SidLst.Add(OfsDst)
        End Select
        Dim Trn As Transaction = CrvObj.Database.TransactionManager.TopTransaction
        Dim OwnRec As BlockTableRecord = CType(Trn.GetObject(CrvObj.OwnerId, OpenMode.ForWrite), BlockTableRecord)
        For Each SidDst As Double In SidLst
            ' GetOffsetCurves picks the side from the sign of the distance.
            For Each OfsObj As DBObject In CrvObj.GetOffsetCurves(SidDst)
                Dim OfsEnt As Entity = CType(OfsObj, Entity)
                If ElvDif <> 0 Then OfsEnt.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, ElvDif)))
                RetLst.Add(OwnRec.AppendEntity(OfsEnt))
                Trn.AddNewlyCreatedDBObject(OfsEnt, True)
            Next
        Next
        Return RetLst
    End Function

End Class
