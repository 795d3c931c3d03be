' Host stand-in: Autodesk.AutoCAD.DatabaseServices faces, meshes, 2d solids, regions and 3d solids.
' No modelling kernel: regions keep their boundary loops, 3d solids a triangle mesh.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>A 3d face: three or four corners, each edge shown or hidden.</summary>
    Public Class Face
        Inherits Entity
        Private _p(3) As Point3d
        Private _hidden(3) As Boolean
        Public Sub New()
        End Sub
        Public Sub New(pt0 As Point3d, pt1 As Point3d, pt2 As Point3d, pt3 As Point3d, edge1Visibility As Boolean, edge2Visibility As Boolean, edge3Visibility As Boolean, edge4Visibility As Boolean)
            _p = {pt0, pt1, pt2, pt3}
            _hidden = {Not edge1Visibility, Not edge2Visibility, Not edge3Visibility, Not edge4Visibility}
        End Sub
        ''' <summary>A triangular face: the fourth corner is the third.</summary>
        Public Sub New(pt0 As Point3d, pt1 As Point3d, pt2 As Point3d, edge1Visibility As Boolean, edge2Visibility As Boolean, edge3Visibility As Boolean, edge4Visibility As Boolean)
            Me.New(pt0, pt1, pt2, pt2, edge1Visibility, edge2Visibility, edge3Visibility, edge4Visibility)
        End Sub
        Public Function GetVertexAt(index As Short) As Point3d
            If index < 0 OrElse index > 3 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidIndex)
            Return _p(index)
        End Function
        Public Sub SetVertexAt(index As Short, point As Point3d)
            If index < 0 OrElse index > 3 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidIndex)
            Touch()
            _p(index) = point
        End Sub
        Public Function IsEdgeVisibleAt(index As Short) As Boolean
            Return Not _hidden(index)
        End Function
        Public Sub MakeEdgeVisibleAt(index As Short)
            Touch()
            _hidden(index) = False
        End Sub
        Public Sub MakeEdgeInvisibleAt(index As Short)
            Touch()
            _hidden(index) = True
        End Sub
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim L As New List(Of Seg)
            For I As Integer = 0 To 3
                Dim A As Point3d = _p(I), B As Point3d = _p((I + 1) Mod 4)
                If Not A.IsEqualTo(B) Then L.Add(Seg.Line(A, B, I, I + 1))
            Next
            If L.Count = 0 Then L.Add(Seg.Line(_p(0), _p(0), 0, 0))
            Return L
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            For I As Integer = 0 To 3
                _p(I) = _p(I).TransformBy(transform)
            Next
        End Sub
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>A filled 2d solid of three or four corners (the third and fourth crossed, as the host keeps them).</summary>
    Public Class Solid
        Inherits Entity
        Private _p(3) As Point3d
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d, pointer3 As Point3d)
            _p = {pointer1, pointer2, pointer3, pointer3}
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d, pointer3 As Point3d, pointer4 As Point3d)
            _p = {pointer1, pointer2, pointer3, pointer4}
        End Sub
        Public Property Thickness As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Function GetPointAt(index As Short) As Point3d
            If index < 0 OrElse index > 3 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidIndex)
            Return _p(index)
        End Function
        Public Sub SetPointAt(index As Short, pointValue As Point3d)
            If index < 0 OrElse index > 3 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidIndex)
            Touch()
            _p(index) = pointValue
        End Sub
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            ' drawn round as 0-1-3-2
            Dim Order As Integer() = {0, 1, 3, 2}
            Dim L As New List(Of Seg)
            For I As Integer = 0 To 3
                Dim A As Point3d = _p(Order(I)), B As Point3d = _p(Order((I + 1) Mod 4))
                If Not A.IsEqualTo(B) Then L.Add(Seg.Line(A, B, I, I + 1))
            Next
            If L.Count = 0 Then L.Add(Seg.Line(_p(0), _p(0), 0, 0))
            Return L
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            For I As Integer = 0 To 3
                _p(I) = _p(I).TransformBy(transform)
            Next
        End Sub
    End Class

    ' ---- meshes ----

    Public Class PolyFaceMeshVertex
        Inherits Vertex
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
        Public Property Position As Point3d
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Position = Position.TransformBy(transform)
        End Sub
    End Class

    ''' <summary>One face of a polyface mesh: up to four vertex numbers (1-based, negative for a hidden edge).</summary>
    Public Class FaceRecord
        Inherits Vertex
        Private _i(3) As Short
        Public Sub New()
        End Sub
        Public Sub New(vertexIndex1 As Short, vertexIndex2 As Short, vertexIndex3 As Short, vertexIndex4 As Short)
            _i = {vertexIndex1, vertexIndex2, vertexIndex3, vertexIndex4}
        End Sub
        Public Function GetVertexAt(faceIndex As Short) As Short
            Return _i(faceIndex)
        End Function
        Public Sub SetVertexAt(faceIndex As Short, vertexIndex As Short)
            Touch()
            _i(faceIndex) = vertexIndex
        End Sub
        Public Function IsEdgeVisibleAt(faceIndex As Short) As Boolean
            Return _i(faceIndex) > 0
        End Function
        Public Sub MakeEdgeVisibleAt(faceIndex As Short)
            Touch()
            _i(faceIndex) = Math.Abs(_i(faceIndex))
        End Sub
        Public Sub MakeEdgeInvisibleAt(faceIndex As Short)
            Touch()
            _i(faceIndex) = -Math.Abs(_i(faceIndex))
        End Sub
        Public Overrides Sub TransformBy(transform As Matrix3d)
        End Sub
    End Class

    ''' <summary>A mesh of numbered vertices and faces that list them.</summary>
    Public Class PolyFaceMesh
        Inherits VertexPolyline
        Public Function AppendVertex(vertexToAppend As PolyFaceMeshVertex) As ObjectId
            AddVertexObject(vertexToAppend)
            Return vertexToAppend.ObjectId
        End Function
        Public Function AppendFaceRecord(faceRecord As FaceRecord) As ObjectId
            AddVertexObject(faceRecord)
            Return faceRecord.ObjectId
        End Function
        Public ReadOnly Property NumVertices As Short
            Get
                Return CShort(LiveVerts().OfType(Of PolyFaceMeshVertex)().Count())
            End Get
        End Property
        Public ReadOnly Property NumFaces As Short
            Get
                Return CShort(LiveVerts().OfType(Of FaceRecord)().Count())
            End Get
        End Property
        Friend Overrides Function Segs() As List(Of Seg)
            Dim Pts As List(Of Point3d) = LiveVerts().OfType(Of PolyFaceMeshVertex)().Select(Function(v) v.Position).ToList()
            Dim L As New List(Of Seg)
            For Each F As FaceRecord In LiveVerts().OfType(Of FaceRecord)()
                Dim Idx As New List(Of Integer)
                For K As Short = 0 To 3
                    Dim I As Integer = Math.Abs(F.GetVertexAt(K))
                    If I > 0 AndAlso I <= Pts.Count Then Idx.Add(I - 1)
                Next
                For K As Integer = 0 To Idx.Count - 1
                    L.Add(Seg.Line(Pts(Idx(K)), Pts(Idx((K + 1) Mod Idx.Count)), L.Count, L.Count + 1))
                Next
            Next
            Return L
        End Function
        ''' <summary>One 3d face for each face record.</summary>
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            Dim Pts As List(Of Point3d) = LiveVerts().OfType(Of PolyFaceMeshVertex)().Select(Function(v) v.Position).ToList()
            For Each F As FaceRecord In LiveVerts().OfType(Of FaceRecord)()
                Dim P(3) As Point3d
                Dim Vis(3) As Boolean
                For K As Short = 0 To 3
                    Dim I As Integer = Math.Abs(F.GetVertexAt(K))
                    P(K) = If(I > 0 AndAlso I <= Pts.Count, Pts(I - 1), P(Math.Max(0, K - 1)))
                    Vis(K) = F.GetVertexAt(K) >= 0
                Next
                Dim Fc As New Face(P(0), P(1), P(2), P(3), Vis(0), Vis(1), Vis(2), Vis(3))
                Fc.CopyEntityProperties(Me)
                entitySet.Add(Fc)
            Next
            Return True
        End Function
    End Class

    Public Enum PolyMeshType
        SimpleMesh = 0
        QuadSurfaceMesh = 5
        CubicSurfaceMesh = 6
        BezierSurfaceMesh = 8
    End Enum

    Public Class PolygonMeshVertex
        Inherits Vertex
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
        Public Property Position As Point3d
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Position = Position.TransformBy(transform)
        End Sub
    End Class

    ''' <summary>A grid of M by N vertices.</summary>
    Public Class PolygonMesh
        Inherits VertexPolyline
        Public Sub New()
        End Sub
        Public Sub New(meshType As PolyMeshType, mSize As Short, nSize As Short, vertices As Point3dCollection, isMClosed As Boolean, isNClosed As Boolean)
            PolyMeshType = meshType
            Me.MSize = mSize
            Me.NSize = nSize
            Me.IsMClosed = isMClosed
            Me.IsNClosed = isNClosed
            For Each P As Point3d In vertices
                Verts.Add(New PolygonMeshVertex(P))
            Next
        End Sub
        Public Property PolyMeshType As PolyMeshType
        Public Property MSize As Short
        Public Property NSize As Short
        Public Property IsMClosed As Boolean
        Public Property IsNClosed As Boolean
        Public Function AppendVertex(vertexToAppend As PolygonMeshVertex) As ObjectId
            AddVertexObject(vertexToAppend)
            Return vertexToAppend.ObjectId
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Dim P As List(Of Point3d) = LiveVerts().OfType(Of PolygonMeshVertex)().Select(Function(v) v.Position).ToList()
            Dim L As New List(Of Seg)
            If MSize * NSize > P.Count OrElse MSize = 0 OrElse NSize = 0 Then Return L
            For M As Integer = 0 To MSize - 1
                For N As Integer = 0 To NSize - 1
                    Dim Here As Point3d = P(M * NSize + N)
                    If N < NSize - 1 OrElse IsNClosed Then L.Add(Seg.Line(Here, P(M * NSize + (N + 1) Mod NSize), L.Count, L.Count + 1))
                    If M < MSize - 1 OrElse IsMClosed Then L.Add(Seg.Line(Here, P(((M + 1) Mod MSize) * NSize + N), L.Count, L.Count + 1))
                Next
            Next
            Return L
        End Function
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            Dim P As List(Of Point3d) = LiveVerts().OfType(Of PolygonMeshVertex)().Select(Function(v) v.Position).ToList()
            For M As Integer = 0 To MSize - If(IsMClosed, 1, 2)
                For N As Integer = 0 To NSize - If(IsNClosed, 1, 2)
                    Dim M1 As Integer = (M + 1) Mod MSize, N1 As Integer = (N + 1) Mod NSize
                    Dim F As New Face(P(M * NSize + N), P(M * NSize + N1), P(M1 * NSize + N1), P(M1 * NSize + N), True, True, True, True)
                    F.CopyEntityProperties(Me)
                    entitySet.Add(F)
                Next
            Next
            Return True
        End Function
    End Class

    ' ---- regions ----

    Public Enum BooleanOperationType
        BoolUnite = 0
        BoolIntersect = 1
        BoolSubtract = 2
    End Enum

    ''' <summary>A flat area bounded by closed loops (outer loops counter-clockwise, holes clockwise).</summary>
    Public Class Region
        Inherits Entity
        Friend Loops As New List(Of List(Of Seg))
        Public Property Normal As Vector3d = Vector3d.ZAxis

        ''' <summary>One region for each closed curve, and for each chain of open curves that closes.</summary>
        Public Shared Function CreateFromCurves(curveSegments As DBObjectCollection) As DBObjectCollection
            Dim Result As New DBObjectCollection()
            Dim Open As New List(Of List(Of Seg))
            For Each O As DBObject In curveSegments
                Dim C As Curve = TryCast(O, Curve)
                If C Is Nothing Then Continue For
                Dim S As List(Of Seg) = C.Segs()
                If S.Count = 0 Then Continue For
                If C.Closed OrElse S(0).P0.IsEqualTo(S(S.Count - 1).P1) Then
                    Result.Add(FromLoop(S, C))
                Else
                    Open.Add(S)
                End If
            Next
            ' chain open curves end to end
            While Open.Count > 0
                Dim Chain As New List(Of Seg)(Open(0))
                Open.RemoveAt(0)
                Dim Grew As Boolean = True
                While Grew AndAlso Not Chain(0).P0.IsEqualTo(Chain(Chain.Count - 1).P1)
                    Grew = False
                    For I As Integer = 0 To Open.Count - 1
                        Dim S As List(Of Seg) = Open(I)
                        Dim Tail As Point3d = Chain(Chain.Count - 1).P1
                        If S(0).P0.IsEqualTo(Tail) Then
                            Chain.AddRange(S)
                        ElseIf S(S.Count - 1).P1.IsEqualTo(Tail) Then
                            Chain.AddRange(Enumerable.Reverse(S).Select(Function(x) x.Reversed()))
                        Else
                            Continue For
                        End If
                        Open.RemoveAt(I)
                        Grew = True
                        Exit For
                    Next
                End While
                If Chain(0).P0.IsEqualTo(Chain(Chain.Count - 1).P1) Then Result.Add(FromLoop(Chain, Nothing))
            End While
            If Result.Count = 0 AndAlso curveSegments.Count > 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
            Return Result
        End Function

        Private Shared Function FromLoop(s As List(Of Seg), source As Entity) As Region
            Dim R As New Region()
            If source IsNot Nothing Then R.CopyEntityProperties(source)
            R.Normal = Curve.PlaneNormal(s)
            R.Loops.Add(Oriented(s, True))
            Return R
        End Function

        ''' <summary>The loop turned counter-clockwise (or clockwise).</summary>
        Friend Shared Function Oriented(s As List(Of Seg), ccw As Boolean) As List(Of Seg)
            If (Curve.SignedArea(s) >= 0) = ccw Then Return s
            Return Enumerable.Reverse(s).Select(Function(x) x.Reversed()).ToList()
        End Function

        Public ReadOnly Property Area As Double
            Get
                Return Math.Abs(Loops.Sum(Function(l) Curve.SignedArea(l)))
            End Get
        End Property
        Public ReadOnly Property Perimeter As Double
            Get
                Return Loops.Sum(Function(l) Curve.TotalLength(l))
            End Get
        End Property

        ''' <summary>Unite merges the areas (through Clipper2); subtract adds the other's loops as holes;
        ''' intersect keeps the loops common to both.</summary>
        Public Sub BooleanOperation(operation As BooleanOperationType, otherRegion As Region)
            Touch()
            Select Case operation
                Case BooleanOperationType.BoolUnite
                    ' Only the unite case merges areas. Arcs enter as quarter-degree chords (a
                    ' full circle becomes 1440 points), and the outline comes back as straight
                    ' lines only, whereas AutoCAD's union keeps arcs as arcs.
                    Loops = Unite(Loops.Concat(otherRegion.Loops).ToList())
                Case BooleanOperationType.BoolSubtract
                    ' Subtract only adds the other region's loops, turned clockwise, as holes,
                    ' then removes edge pairs that exactly retrace each other. Nothing is clipped,
                    ' so a partly overlapping region is not cut away as it would be by AutoCAD's
                    ' subtract.
                    For Each L As List(Of Seg) In otherRegion.Loops
                        Loops.Add(Oriented(L, False))
                    Next
                    Loops = JoinLoops(CancelShared(Loops.SelectMany(Function(l) l).ToList()))
                Case BooleanOperationType.BoolIntersect
                    Dim Keep As New List(Of List(Of Seg))
                    ' A loop survives intersect only if the other region has a loop with the same
                    ' count of edges and matching endpoints. Overlapping but unequal regions give
                    ' an empty region, unlike AutoCAD, which returns their common area.
                    For Each L As List(Of Seg) In Loops
                        If otherRegion.Loops.Any(Function(o) SameLoop(o, L)) Then Keep.Add(L)
                    Next
                    Loops = Keep
            End Select
            otherRegion.Loops = New List(Of List(Of Seg))
        End Sub

        ''' <summary>
        ''' The union of the loops (outer ones counter-clockwise about the normal, holes clockwise),
        ''' worked out by Clipper2 in the region's plane: arcs go in as chords of a quarter degree and
        ''' the outline comes back as lines.
        ''' </summary>
        Private Function Unite(all As List(Of List(Of Seg))) As List(Of List(Of Seg))
            If all.Count = 0 Then Return all
            Dim O As Point3d = all(0)(0).P0
            Dim Ax As Vector3d = OcsXAxis(Normal), Ay As Vector3d = Normal.CrossProduct(Ax)
            Dim Paths As New Clipper2Lib.PathsD()
            For Each L As List(Of Seg) In all
                Dim P As New Clipper2Lib.PathD()
                For Each X As Seg In L
                    Dim K As Integer = If(X.IsArc, Math.Max(4, CInt(Math.Ceiling(Math.Abs(X.Sw) / (Math.PI / 720)))), 1)
                    For I As Integer = 0 To K - 1
                        Dim V As Vector3d = X.At(I / K) - O
                        P.Add(New Clipper2Lib.PointD(V.DotProduct(Ax), V.DotProduct(Ay)))
                    Next
                Next
                Paths.Add(P)
            Next
            Dim Result As New List(Of List(Of Seg))
            For Each P As Clipper2Lib.PathD In Clipper2Lib.Clipper.Union(Paths, New Clipper2Lib.PathsD(), Clipper2Lib.FillRule.NonZero, 6)
                Dim Pts As List(Of Point3d) = P.Select(Function(q) O + Ax * q.x + Ay * q.y).ToList()
                Result.Add(Enumerable.Range(0, Pts.Count).Select(Function(i) Seg.Line(Pts(i), Pts((i + 1) Mod Pts.Count), i, i + 1)).ToList())
            Next
            Return Result
        End Function

        Private Shared Function SameLoop(a As List(Of Seg), b As List(Of Seg)) As Boolean
            Return a.Count = b.Count AndAlso a.All(Function(x) b.Any(Function(y) y.P0.IsEqualTo(x.P0) AndAlso y.P1.IsEqualTo(x.P1)))
        End Function

        ''' <summary>Drops each edge that another edge runs back along.</summary>
        Private Shared Function CancelShared(all As List(Of Seg)) As List(Of Seg)
            Dim Gone(all.Count - 1) As Boolean
            For I As Integer = 0 To all.Count - 1
                If Gone(I) Then Continue For
                For J As Integer = I + 1 To all.Count - 1
                    If Gone(J) Then Continue For
                    If all(I).P0.IsEqualTo(all(J).P1) AndAlso all(I).P1.IsEqualTo(all(J).P0) AndAlso all(I).IsArc = all(J).IsArc AndAlso
                       (Not all(I).IsArc OrElse all(I).C.IsEqualTo(all(J).C)) Then
                        Gone(I) = True
                        Gone(J) = True
                        Exit For
                    End If
                Next
            Next
            Return Enumerable.Range(0, all.Count).Where(Function(i) Not Gone(i)).Select(Function(i) all(i)).ToList()
        End Function

        Private Shared Function JoinLoops(edges As List(Of Seg)) As List(Of List(Of Seg))
            Dim Left As New List(Of Seg)(edges)
            Dim Result As New List(Of List(Of Seg))
            While Left.Count > 0
                Dim L As New List(Of Seg) From {Left(0)}
                Left.RemoveAt(0)
                Do
                    Dim Tail As Point3d = L(L.Count - 1).P1
                    If Tail.IsEqualTo(L(0).P0) Then Exit Do
                    Dim Nx As Integer = Left.FindIndex(Function(x) x.P0.IsEqualTo(Tail))
                    If Nx < 0 Then Exit Do
                    L.Add(Left(Nx))
                    Left.RemoveAt(Nx)
                Loop
                Result.Add(L)
            End While
            Return Result
        End Function

        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Return Loops.SelectMany(Function(l) l).ToList()
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Loops = Loops.Select(Function(l) l.Select(Function(x) x.Transformed(transform)).ToList()).ToList()
            Normal = Normal.TransformBy(transform).GetNormal()
        End Sub
        ''' <summary>The boundary as lines and arcs.</summary>
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each X As Seg In EdgeSegs()
                Dim E As Entity
                If X.IsArc Then
                    Dim Sx As Seg = If(X.Sw >= 0, X, X.Reversed())
                    If Math.Abs(Math.Abs(Sx.Sw) - 2 * Math.PI) < 0.000000001 Then
                        E = New Circle(Sx.C, Sx.Nrm, Sx.R)
                    Else
                        E = New Arc(Sx.C, Sx.Nrm, Sx.R, NormalizeAngle(Sx.AngleOf(Sx.P0)), NormalizeAngle(Sx.AngleOf(Sx.P1)))
                    End If
                Else
                    E = New Line(X.P0, X.P1)
                End If
                E.CopyEntityProperties(Me)
                entitySet.Add(E)
            Next
            Return True
        End Function
    End Class

    ' ---- 3d solids ----

    ''' <summary>A 3d solid kept as a closed triangle mesh (no modelling kernel).</summary>
    Public Class Solid3d
        Inherits Entity
        Friend Tris As New List(Of Point3d())
        Public Property RecordHistory As Boolean = True

        ''' <summary>A cone frustum (a cylinder when the radii agree) about Z, centred on the origin.</summary>
        Public Sub CreateFrustum(height As Double, xRadius As Double, yRadius As Double, topXRadius As Double)
            Touch()
            Tris.Clear()
            ' The side is built from only 48 flat facets, where AutoCAD keeps a true cone or
            ' cylinder surface, so measurements differ slightly. For a cylinder the mesh volume is
            ' 48·sin(7.5°)/2 ≈ 3.1326 times r²h in place of π ≈ 3.1416 times r²h, about 0.3% less.
            Const N As Integer = 48
            Dim TopY As Double = If(xRadius = 0, topXRadius, yRadius * topXRadius / xRadius)
            Dim Bot As New List(Of Point3d), Top As New List(Of Point3d)
            For I As Integer = 0 To N - 1
                Dim A As Double = 2 * Math.PI * I / N
                Bot.Add(New Point3d(xRadius * Math.Cos(A), yRadius * Math.Sin(A), -height / 2))
                Top.Add(New Point3d(topXRadius * Math.Cos(A), TopY * Math.Sin(A), height / 2))
            Next
            Dim Cb As New Point3d(0, 0, -height / 2), Ct As New Point3d(0, 0, height / 2)
            For I As Integer = 0 To N - 1
                Dim J As Integer = (I + 1) Mod N
                Tris.Add({Cb, Bot(J), Bot(I)})
                Tris.Add({Ct, Top(I), Top(J)})
                Tris.Add({Bot(I), Bot(J), Top(J)})
                Tris.Add({Bot(I), Top(J), Top(I)})
            Next
        End Sub

        ''' <summary>The region swept along its normal by the height (taper ignored).</summary>
        Public Sub Extrude(region As Region, height As Double, taperAngle As Double)
            ' taperAngle is ignored here, so the sides always run straight along the normal.
            ' AutoCAD's Extrude narrows or widens the sides by the taper angle.
            Touch()
            Tris.Clear()
            Dim Dir As Vector3d = region.Normal.GetNormal() * height
            For Each Lp As List(Of Seg) In region.Loops
                Dim Pts As New List(Of Point3d)
                For Each X As Seg In Lp
                    If X.IsArc Then
                        ' Arcs are cut into chords of at most 7.5 degrees (π/24), so a full circle
                        ' gives 48 points and curved sides come out faceted. AutoCAD keeps them as
                        ' exact curved faces.
                        Dim K As Integer = Math.Max(4, CInt(Math.Ceiling(Math.Abs(X.Sw) / (Math.PI / 24))))
                        For I As Integer = 0 To K - 1
                            Pts.Add(X.At(I / K))
                        Next
                    Else
                        Pts.Add(X.P0)
                    End If
                Next
                AddPrism(Pts, Dir)
            Next
        End Sub

        Private Sub AddPrism(bottom As List(Of Point3d), dir As Vector3d)
            Dim N As Integer = bottom.Count
            For Each T As Integer() In EarClip(bottom, dir)
                Tris.Add({bottom(T(0)), bottom(T(2)), bottom(T(1))})
                Tris.Add({bottom(T(0)) + dir, bottom(T(1)) + dir, bottom(T(2)) + dir})
            Next
            For I As Integer = 0 To N - 1
                Dim A As Point3d = bottom(I), B As Point3d = bottom((I + 1) Mod N)
                Tris.Add({A, B, B + dir})
                Tris.Add({A, B + dir, A + dir})
            Next
        End Sub

        ''' <summary>Triangles of a simple polygon (indices), seen from the direction.</summary>
        Private Shared Function EarClip(poly As List(Of Point3d), dir As Vector3d) As List(Of Integer())
            Dim N As Vector3d = dir.GetNormal()
            Dim Ax As Vector3d = OcsXAxis(N), Ay As Vector3d = N.CrossProduct(OcsXAxis(N))
            Dim P As List(Of Point2d) = poly.Select(Function(q) New Point2d((q - Point3d.Origin).DotProduct(Ax), (q - Point3d.Origin).DotProduct(Ay))).ToList()
            Dim Idx As New List(Of Integer)(Enumerable.Range(0, P.Count))
            Dim A2 As Double = 0
            For I As Integer = 0 To P.Count - 1
                Dim J As Integer = (I + 1) Mod P.Count
                A2 += P(I).X * P(J).Y - P(J).X * P(I).Y
            Next
            If A2 < 0 Then Idx.Reverse()
            Dim Out As New List(Of Integer())
            Dim Guard As Integer = 0
            While Idx.Count > 3 AndAlso Guard < 10000
                Guard += 1
                Dim Cut As Boolean = False
                For K As Integer = 0 To Idx.Count - 1
                    Dim I0 As Integer = Idx((K + Idx.Count - 1) Mod Idx.Count), I1 As Integer = Idx(K), I2 As Integer = Idx((K + 1) Mod Idx.Count)
                    Dim Cr As Double = (P(I1).X - P(I0).X) * (P(I2).Y - P(I0).Y) - (P(I1).Y - P(I0).Y) * (P(I2).X - P(I0).X)
                    If Cr <= 0 Then Continue For
                    Dim Inside As Boolean = False
                    For Each M As Integer In Idx
                        If M = I0 OrElse M = I1 OrElse M = I2 Then Continue For
                        If InTri(P(M), P(I0), P(I1), P(I2)) Then Inside = True : Exit For
                    Next
                    If Inside Then Continue For
                    Out.Add({I0, I1, I2})
                    Idx.RemoveAt(K)
                    Cut = True
                    Exit For
                Next
                If Not Cut Then Exit While
            End While
            If Idx.Count = 3 Then Out.Add({Idx(0), Idx(1), Idx(2)})
            If A2 < 0 Then Out = Out.Select(Function(t) New Integer() {t(0), t(2), t(1)}).ToList()
            Return Out
        End Function

        Private Shared Function InTri(p As Point2d, a As Point2d, b As Point2d, c As Point2d) As Boolean
            Dim D1 As Double = (b.X - a.X) * (p.Y - a.Y) - (b.Y - a.Y) * (p.X - a.X)
            Dim D2 As Double = (c.X - b.X) * (p.Y - b.Y) - (c.Y - b.Y) * (p.X - b.X)
            Dim D3 As Double = (a.X - c.X) * (p.Y - c.Y) - (a.Y - c.Y) * (p.X - c.X)
            Return D1 >= 0 AndAlso D2 >= 0 AndAlso D3 >= 0
        End Function

        ''' <summary>Volume of the closed mesh.</summary>
        Friend ReadOnly Property Volume As Double
            Get
                Dim V As Double = 0
                For Each T As Point3d() In Tris
                    V += (T(0) - Point3d.Origin).DotProduct((T(1) - Point3d.Origin).CrossProduct(T(2) - Point3d.Origin)) / 6
                Next
                Return Math.Abs(V)
            End Get
        End Property

        ''' <summary>Writes the mesh as STL (binary unless asked for text).</summary>
        Public Sub StlOut(fileName As String, asciiFormat As Boolean)
            If asciiFormat Then
                Using W As New IO.StreamWriter(fileName)
                    W.WriteLine("solid stand-in")
                    For Each T As Point3d() In Tris
                        Dim N As Vector3d = (T(1) - T(0)).CrossProduct(T(2) - T(0))
                        If N.Length > 0 Then N = N.GetNormal()
                        W.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "facet normal {0} {1} {2}", N.X, N.Y, N.Z))
                        W.WriteLine("outer loop")
                        For Each P As Point3d In T
                            W.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "vertex {0} {1} {2}", P.X, P.Y, P.Z))
                        Next
                        W.WriteLine("endloop")
                        W.WriteLine("endfacet")
                    Next
                    W.WriteLine("endsolid stand-in")
                End Using
                Return
            End If
            Using W As New IO.BinaryWriter(IO.File.Create(fileName))
                W.Write(New Byte(79) {})
                W.Write(Tris.Count)
                For Each T As Point3d() In Tris
                    Dim N As Vector3d = (T(1) - T(0)).CrossProduct(T(2) - T(0))
                    If N.Length > 0 Then N = N.GetNormal()
                    W.Write(CSng(N.X)) : W.Write(CSng(N.Y)) : W.Write(CSng(N.Z))
                    For Each P As Point3d In T
                        W.Write(CSng(P.X)) : W.Write(CSng(P.Y)) : W.Write(CSng(P.Z))
                    Next
                    W.Write(CShort(0))
                Next
            End Using
        End Sub

        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Return ExtentsOf(Tris.SelectMany(Function(t) t))
        End Function
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim L As New List(Of Seg)
            For Each T As Point3d() In Tris
                For I As Integer = 0 To 2
                    L.Add(Seg.Line(T(I), T((I + 1) Mod 3), 0, 1))
                Next
            Next
            Return L
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Tris = Tris.Select(Function(t) t.Select(Function(p) p.TransformBy(transform)).ToArray()).ToList()
        End Sub
        ''' <summary>Its triangles as 3d faces.</summary>
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each T As Point3d() In Tris
                Dim F As New Face(T(0), T(1), T(2), T(2), True, True, True, True)
                F.CopyEntityProperties(Me)
                entitySet.Add(F)
            Next
            Return True
        End Function
    End Class

End Namespace
