' Host stand-in: Autodesk.AutoCAD.DatabaseServices.SubDMesh - a subdivision mesh kept as its vertices and faces.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>A mesh of vertices and faces; each face in the face list is its corner count then its vertex indexes.</summary>
    Public Class SubDMesh
        Inherits Entity
        Private _v As New List(Of Point3d)
        Private _f As New List(Of Integer)
        Private _smooth As Integer

        Public Sub SetSubDMesh(vertexArray As Point3dCollection, indexArray As Int32Collection, smoothLevel As Integer)
            Touch()
            Dim V As New List(Of Point3d)
            For Each P As Point3d In vertexArray
                V.Add(P)
            Next
            Dim F As New List(Of Integer)
            For Each I As Integer In indexArray
                F.Add(I)
            Next
            ' each face must name vertices that exist
            Dim K As Integer = 0
            While K < F.Count
                Dim N As Integer = F(K)
                If N < 3 OrElse K + N > F.Count - 1 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
                For J As Integer = 1 To N
                    If F(K + J) < 0 OrElse F(K + J) >= V.Count Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidIndex)
                Next
                K += N + 1
            End While
            _v = V
            _f = F
            _smooth = smoothLevel
        End Sub

        Public ReadOnly Property Vertices As Point3dCollection
            Get
                Return New Point3dCollection(_v.ToArray())
            End Get
        End Property

        Public ReadOnly Property FaceArray As Int32Collection
            Get
                Dim C As New Int32Collection()
                For Each I As Integer In _f
                    C.Add(I)
                Next
                Return C
            End Get
        End Property

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return _v.Count
            End Get
        End Property

        Public ReadOnly Property NumberOfFaces As Integer
            Get
                Dim N As Integer = 0, K As Integer = 0
                While K < _f.Count
                    N += 1
                    K += _f(K) + 1
                End While
                Return N
            End Get
        End Property

        Public ReadOnly Property SmoothLevel As Integer
            Get
                Return _smooth
            End Get
        End Property

        ''' <summary>The corner lists of the faces.</summary>
        Friend Function Faces() As List(Of List(Of Point3d))
            Dim L As New List(Of List(Of Point3d))
            Dim K As Integer = 0
            While K < _f.Count
                Dim N As Integer = _f(K)
                L.Add(Enumerable.Range(1, N).Select(Function(j) _v(_f(K + j))).ToList())
                K += N + 1
            End While
            Return L
        End Function

        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim L As New List(Of Seg)
            For Each F As List(Of Point3d) In Faces()
                For I As Integer = 0 To F.Count - 1
                    L.Add(Seg.Line(F(I), F((I + 1) Mod F.Count), 0, 1))
                Next
            Next
            Return L
        End Function

        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Return ExtentsOf(_v)
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            For I As Integer = 0 To _v.Count - 1
                _v(I) = _v(I).TransformBy(transform)
            Next
        End Sub

        ''' <summary>Its faces as 3d faces (more than four corners fanned into triangles).</summary>
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each F As List(Of Point3d) In Faces()
                Dim Fs As New List(Of Face)
                If F.Count = 4 Then
                    Fs.Add(New Face(F(0), F(1), F(2), F(3), True, True, True, True))
                Else
                    For I As Integer = 1 To F.Count - 2
                        Fs.Add(New Face(F(0), F(I), F(I + 1), F(I + 1), True, True, True, True))
                    Next
                End If
                For Each Fc As Face In Fs
                    Fc.CopyEntityProperties(Me)
                    entitySet.Add(Fc)
                Next
            Next
            Return True
        End Function
    End Class

End Namespace
