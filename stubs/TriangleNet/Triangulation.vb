' Stand-in for the outside library Triangle.NET (TriangleNet): Delaunay triangulation of 2D points (Bowyer-Watson, swept along X).

Namespace TriangleNet.Geometry

  ''' <summary>An input point. ID is its position in the list given to the mesher.</summary>
  Public Class Vertex
    Friend ReadOnly X As Double
    Friend ReadOnly Y As Double
    Friend ReadOnly Label As Integer
    Friend _ID As Integer

    Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Mark As Integer)
      Me.X = X : Me.Y = Y : Label = Mark
    End Sub

    Public ReadOnly Property ID As Integer
      Get
        Return _ID
      End Get
    End Property
  End Class

End Namespace

Namespace TriangleNet.Topology

  ''' <summary>A triangle of the mesh, its vertices counterclockwise.</summary>
  Public Class Triangle
    Private ReadOnly _Vtx As Geometry.Vertex()

    Friend Sub New(ByVal A As Geometry.Vertex, ByVal B As Geometry.Vertex, ByVal C As Geometry.Vertex)
      _Vtx = {A, B, C}
    End Sub

    Public Function GetVertex(ByVal Index As Integer) As Geometry.Vertex
      Return _Vtx(Index)
    End Function
  End Class

End Namespace

Namespace TriangleNet.Meshing

  Public Interface IMesh
    ReadOnly Property Triangles As ICollection(Of Topology.Triangle)
  End Interface

  Friend Class Mesh
    Implements IMesh
    Friend ReadOnly List As New List(Of Topology.Triangle)
    Public ReadOnly Property Triangles As ICollection(Of Topology.Triangle) Implements IMesh.Triangles
      Get
        Return List
      End Get
    End Property
  End Class

  Public Class GenericMesher

    ' A triangle being built: vertex indices into the working point array and its circumcircle.
    Private Class Work
      Friend A, B, C As Integer
      Friend Cx, Cy, R2 As Double
    End Class

    ''' <summary>
    ''' Delaunay triangulation of the points. Each vertex gets its index in Points as ID; a point
    ''' at the same place as an earlier one is left out, as the library does with duplicates.
    ''' </summary>
    Public Function Triangulate(ByVal Points As IList(Of Geometry.Vertex)) As IMesh
      Dim Res As New Mesh
      For I As Integer = 0 To Points.Count - 1
        Points(I)._ID = I
      Next
      ' Sweep order: by X, then Y; repeated points dropped.
      Dim Ord As List(Of Geometry.Vertex) = Points.OrderBy(Function(V) V.X).ThenBy(Function(V) V.Y).ToList
      Dim Pts As New List(Of Geometry.Vertex)
      For Each V As Geometry.Vertex In Ord
        If Pts.Count = 0 OrElse Pts(Pts.Count - 1).X <> V.X OrElse Pts(Pts.Count - 1).Y <> V.Y Then Pts.Add(V)
      Next
      Dim N As Integer = Pts.Count
      If N < 3 Then Return Res

      ' Working coordinates relative to the centre, with a super triangle's corners at N, N+1, N+2.
      Dim MinX As Double = Pts.Min(Function(V) V.X), MaxX As Double = Pts.Max(Function(V) V.X)
      Dim MinY As Double = Pts.Min(Function(V) V.Y), MaxY As Double = Pts.Max(Function(V) V.Y)
      Dim MidX As Double = (MinX + MaxX) / 2, MidY As Double = (MinY + MaxY) / 2
      Dim Span As Double = Math.Max(Math.Max(MaxX - MinX, MaxY - MinY), 1.0)
      Dim Px(N + 2) As Double, Py(N + 2) As Double
      For I As Integer = 0 To N - 1
        Px(I) = Pts(I).X - MidX : Py(I) = Pts(I).Y - MidY
      Next
      Px(N) = -2000 * Span : Py(N) = -1000 * Span
      Px(N + 1) = 2000 * Span : Py(N + 1) = -1000 * Span
      Px(N + 2) = 0 : Py(N + 2) = 2000 * Span

      Dim Open As New List(Of Work) From {Make(N, N + 1, N + 2, Px, Py)}
      Dim Done As New List(Of Work)
      Dim Edges As New Dictionary(Of Long, Integer())
      For P As Integer = 0 To N - 1
        Edges.Clear()
        Dim Keep As New List(Of Work)(Open.Count)
        For Each T As Work In Open
          Dim Dx As Double = Px(P) - T.Cx
          If Dx > 0 AndAlso Dx * Dx > T.R2 Then
            ' Points come in X order, so no later point can fall in this circle.
            Done.Add(T)
          ElseIf Dx * Dx + (Py(P) - T.Cy) ^ 2 <= T.R2 * (1 + 0.000000000001) Then
            AddEdge(Edges, T.A, T.B) : AddEdge(Edges, T.B, T.C) : AddEdge(Edges, T.C, T.A)
          Else
            Keep.Add(T)
          End If
        Next
        For Each E As Integer() In Edges.Values
          Keep.Add(Make(E(0), E(1), P, Px, Py))
        Next
        Open = Keep
      Next
      Done.AddRange(Open)

      For Each T As Work In Done
        If T.A >= N OrElse T.B >= N OrElse T.C >= N Then Continue For
        ' Counterclockwise order.
        Dim Crs As Double = (Px(T.B) - Px(T.A)) * (Py(T.C) - Py(T.A)) - (Py(T.B) - Py(T.A)) * (Px(T.C) - Px(T.A))
        If Crs = 0 Then Continue For
        If Crs > 0 Then
          Res.List.Add(New Topology.Triangle(Pts(T.A), Pts(T.B), Pts(T.C)))
        Else
          Res.List.Add(New Topology.Triangle(Pts(T.A), Pts(T.C), Pts(T.B)))
        End If
      Next
      Return Res
    End Function

    ' An edge met twice borders two removed triangles and is dropped; one met once bounds the hole.
    Private Shared Sub AddEdge(ByVal Edges As Dictionary(Of Long, Integer()), ByVal A As Integer, ByVal B As Integer)
      Dim Key As Long = CLng(Math.Min(A, B)) * &H100000000L + Math.Max(A, B)
      If Edges.ContainsKey(Key) Then Edges.Remove(Key) Else Edges.Add(Key, {A, B})
    End Sub

    Private Shared Function Make(ByVal A As Integer, ByVal B As Integer, ByVal C As Integer, ByVal Px As Double(), ByVal Py As Double()) As Work
      Dim T As New Work With {.A = A, .B = B, .C = C}
      Dim Ax As Double = Px(A), Ay As Double = Py(A)
      Dim Bx As Double = Px(B) - Ax, By As Double = Py(B) - Ay
      Dim Cx As Double = Px(C) - Ax, Cy As Double = Py(C) - Ay
      Dim D As Double = 2 * (Bx * Cy - By * Cx)
      If D = 0 Then
        ' Collinear: a circle so large that it holds every later point until one breaks the line.
        T.Cx = Ax : T.Cy = Ay : T.R2 = Double.MaxValue
      Else
        Dim B2 As Double = Bx * Bx + By * By, C2 As Double = Cx * Cx + Cy * Cy
        Dim Ux As Double = (Cy * B2 - By * C2) / D, Uy As Double = (Bx * C2 - Cx * B2) / D
        T.Cx = Ax + Ux : T.Cy = Ay + Uy : T.R2 = Ux * Ux + Uy * Uy
      End If
      Return T
    End Function

  End Class

End Namespace
