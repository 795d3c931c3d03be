' Host stand-in: Autodesk.AutoCAD.Geometry, the points, vectors, tolerance and collections (real geometry).
Imports System.Collections.ObjectModel

Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>The tolerance for comparing points (distance) and vectors (component difference).</summary>
    Public Structure Tolerance
        Private ReadOnly mVec As Double
        Private ReadOnly mPnt As Double
        Private Shared mGlobal As New Tolerance(0.000000000001, 0.0000000001)

        Public Sub New(equalVector As Double, equalPoint As Double)
            mVec = equalVector
            mPnt = equalPoint
        End Sub

        Public ReadOnly Property EqualVector As Double
            Get
                Return mVec
            End Get
        End Property

        Public ReadOnly Property EqualPoint As Double
            Get
                Return mPnt
            End Get
        End Property

        Public Shared Property [Global] As Tolerance
            Get
                Return mGlobal
            End Get
            Set(value As Tolerance)
                mGlobal = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return "(" & mVec.ToString() & "," & mPnt.ToString() & ")"
        End Function
    End Structure

    ''' <summary>A point in the plane.</summary>
    Public Structure Point2d
        Private ReadOnly mX As Double
        Private ReadOnly mY As Double

        Public Sub New(x As Double, y As Double)
            mX = x
            mY = y
        End Sub

        Public Sub New(xy As Double())
            mX = xy(0)
            mY = xy(1)
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Double
            Get
                If index = 0 Then Return mX
                If index = 1 Then Return mY
                Throw New IndexOutOfRangeException()
            End Get
        End Property

        Public Shared ReadOnly Property Origin As Point2d
            Get
                Return New Point2d(0, 0)
            End Get
        End Property

        Public Function GetDistanceTo(point As Point2d) As Double
            Return Math.Sqrt((point.mX - mX) ^ 2 + (point.mY - mY) ^ 2)
        End Function

        Public Function GetVectorTo(point As Point2d) As Vector2d
            Return New Vector2d(point.mX - mX, point.mY - mY)
        End Function

        Public Function IsEqualTo(a As Point2d) As Boolean
            Return IsEqualTo(a, Tolerance.Global)
        End Function

        Public Function IsEqualTo(a As Point2d, tolerance As Tolerance) As Boolean
            Return GetDistanceTo(a) <= tolerance.EqualPoint
        End Function

        Public Function ToArray() As Double()
            Return New Double() {mX, mY}
        End Function

        Public Shared Operator +(p As Point2d, v As Vector2d) As Point2d
            Return New Point2d(p.mX + v.X, p.mY + v.Y)
        End Operator

        Public Shared Operator -(p As Point2d, v As Vector2d) As Point2d
            Return New Point2d(p.mX - v.X, p.mY - v.Y)
        End Operator

        Public Shared Operator -(p As Point2d, q As Point2d) As Vector2d
            Return New Vector2d(p.mX - q.mX, p.mY - q.mY)
        End Operator

        Public Shared Operator *(p As Point2d, value As Double) As Point2d
            Return New Point2d(p.mX * value, p.mY * value)
        End Operator

        Public Shared Operator *(value As Double, p As Point2d) As Point2d
            Return New Point2d(p.mX * value, p.mY * value)
        End Operator

        Public Shared Operator /(p As Point2d, value As Double) As Point2d
            Return New Point2d(p.mX / value, p.mY / value)
        End Operator

        Public Shared Operator =(a As Point2d, b As Point2d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(a As Point2d, b As Point2d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point2d AndAlso DirectCast(obj, Point2d).mX = mX AndAlso DirectCast(obj, Point2d).mY = mY
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1)
        End Function

        Public Overrides Function ToString() As String
            Return ToString(Nothing)
        End Function

        Public Overloads Function ToString(provider As IFormatProvider) As String
            Return "(" & mX.ToString(provider) & "," & mY.ToString(provider) & ")"
        End Function
    End Structure

    ''' <summary>A point in space.</summary>
    Public Structure Point3d
        Private ReadOnly mX As Double
        Private ReadOnly mY As Double
        Private ReadOnly mZ As Double

        Public Sub New(x As Double, y As Double, z As Double)
            mX = x
            mY = y
            mZ = z
        End Sub

        Public Sub New(xyz As Double())
            mX = xyz(0)
            mY = xyz(1)
            mZ = If(xyz.Length > 2, xyz(2), 0.0)
        End Sub

        ''' <summary>The point of a plane given by its coordinates in the plane's system.</summary>
        Public Sub New(plane As PlanarEntity, point As Point2d)
            Dim P As Point3d = plane.PointOnPlane + plane.UAxis * point.X + plane.VAxis * point.Y
            mX = P.mX
            mY = P.mY
            mZ = P.mZ
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return mZ
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Double
            Get
                Select Case index
                    Case 0 : Return mX
                    Case 1 : Return mY
                    Case 2 : Return mZ
                End Select
                Throw New IndexOutOfRangeException()
            End Get
        End Property

        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

        Public Function DistanceTo(point As Point3d) As Double
            Return Math.Sqrt((point.mX - mX) ^ 2 + (point.mY - mY) ^ 2 + (point.mZ - mZ) ^ 2)
        End Function

        Public Function GetVectorTo(point As Point3d) As Vector3d
            Return New Vector3d(point.mX - mX, point.mY - mY, point.mZ - mZ)
        End Function

        Public Function GetAsVector() As Vector3d
            Return New Vector3d(mX, mY, mZ)
        End Function

        Public Function Add(vector As Vector3d) As Point3d
            Return New Point3d(mX + vector.X, mY + vector.Y, mZ + vector.Z)
        End Function

        Public Function Subtract(vector As Vector3d) As Point3d
            Return New Point3d(mX - vector.X, mY - vector.Y, mZ - vector.Z)
        End Function

        Public Function TransformBy(leftSide As Matrix3d) As Point3d
            Return leftSide * Me
        End Function

        Public Function IsEqualTo(a As Point3d) As Boolean
            Return IsEqualTo(a, Tolerance.Global)
        End Function

        Public Function IsEqualTo(a As Point3d, tolerance As Tolerance) As Boolean
            Return DistanceTo(a) <= tolerance.EqualPoint
        End Function

        Public Function ToArray() As Double()
            Return New Double() {mX, mY, mZ}
        End Function

        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.mX + v.X, p.mY + v.Y, p.mZ + v.Z)
        End Operator

        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.mX - v.X, p.mY - v.Y, p.mZ - v.Z)
        End Operator

        Public Shared Operator -(p As Point3d, q As Point3d) As Vector3d
            Return New Vector3d(p.mX - q.mX, p.mY - q.mY, p.mZ - q.mZ)
        End Operator

        Public Shared Operator *(p As Point3d, value As Double) As Point3d
            Return New Point3d(p.mX * value, p.mY * value, p.mZ * value)
        End Operator

        Public Shared Operator *(value As Double, p As Point3d) As Point3d
            Return New Point3d(p.mX * value, p.mY * value, p.mZ * value)
        End Operator

        Public Shared Operator *(mat As Matrix3d, p As Point3d) As Point3d
            Dim W As Double = mat(3, 0) * p.mX + mat(3, 1) * p.mY + mat(3, 2) * p.mZ + mat(3, 3)
            If W = 0 Then W = 1
            Return New Point3d((mat(0, 0) * p.mX + mat(0, 1) * p.mY + mat(0, 2) * p.mZ + mat(0, 3)) / W,
                               (mat(1, 0) * p.mX + mat(1, 1) * p.mY + mat(1, 2) * p.mZ + mat(1, 3)) / W,
                               (mat(2, 0) * p.mX + mat(2, 1) * p.mY + mat(2, 2) * p.mZ + mat(2, 3)) / W)
        End Operator

        Public Shared Operator /(p As Point3d, value As Double) As Point3d
            Return New Point3d(p.mX / value, p.mY / value, p.mZ / value)
        End Operator

        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            If Not TypeOf obj Is Point3d Then Return False
            Dim P As Point3d = DirectCast(obj, Point3d)
            Return P.mX = mX AndAlso P.mY = mY AndAlso P.mZ = mZ
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1) Xor (mZ.GetHashCode() << 2)
        End Function

        Public Overrides Function ToString() As String
            Return ToString(Nothing)
        End Function

        Public Overloads Function ToString(provider As IFormatProvider) As String
            Return "(" & mX.ToString(provider) & "," & mY.ToString(provider) & "," & mZ.ToString(provider) & ")"
        End Function
    End Structure

    ''' <summary>A vector in the plane.</summary>
    Public Structure Vector2d
        Private ReadOnly mX As Double
        Private ReadOnly mY As Double

        Public Sub New(x As Double, y As Double)
            mX = x
            mY = y
        End Sub

        Public Sub New(xy As Double())
            mX = xy(0)
            mY = xy(1)
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Double
            Get
                If index = 0 Then Return mX
                If index = 1 Then Return mY
                Throw New IndexOutOfRangeException()
            End Get
        End Property

        Public Shared ReadOnly Property XAxis As Vector2d
            Get
                Return New Vector2d(1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property YAxis As Vector2d
            Get
                Return New Vector2d(0, 1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(mX * mX + mY * mY)
            End Get
        End Property

        Public ReadOnly Property LengthSqrd As Double
            Get
                Return mX * mX + mY * mY
            End Get
        End Property

        ''' <summary>The angle from the X axis, counterclockwise, 0 to 2 pi.</summary>
        Public ReadOnly Property Angle As Double
            Get
                Dim A As Double = Math.Atan2(mY, mX)
                If A < 0 Then A += 2 * Math.PI
                Return A
            End Get
        End Property

        Public Function GetNormal() As Vector2d
            Return GetNormal(Tolerance.Global)
        End Function

        Public Function GetNormal(tolerance As Tolerance) As Vector2d
            Dim L As Double = Length
            If L <= tolerance.EqualVector Then Return Me
            Return New Vector2d(mX / L, mY / L)
        End Function

        Public Function DotProduct(v As Vector2d) As Double
            Return mX * v.mX + mY * v.mY
        End Function

        Public Function IsEqualTo(v As Vector2d) As Boolean
            Return IsEqualTo(v, Tolerance.Global)
        End Function

        Public Function IsEqualTo(v As Vector2d, tolerance As Tolerance) As Boolean
            Return Math.Sqrt((v.mX - mX) ^ 2 + (v.mY - mY) ^ 2) <= tolerance.EqualVector
        End Function

        Public Function ToArray() As Double()
            Return New Double() {mX, mY}
        End Function

        Public Shared Operator +(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.mX + b.mX, a.mY + b.mY)
        End Operator

        Public Shared Operator -(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.mX - b.mX, a.mY - b.mY)
        End Operator

        Public Shared Operator -(a As Vector2d) As Vector2d
            Return New Vector2d(-a.mX, -a.mY)
        End Operator

        Public Shared Operator *(a As Vector2d, value As Double) As Vector2d
            Return New Vector2d(a.mX * value, a.mY * value)
        End Operator

        Public Shared Operator *(value As Double, a As Vector2d) As Vector2d
            Return New Vector2d(a.mX * value, a.mY * value)
        End Operator

        Public Shared Operator /(a As Vector2d, value As Double) As Vector2d
            Return New Vector2d(a.mX / value, a.mY / value)
        End Operator

        Public Shared Operator =(a As Vector2d, b As Vector2d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(a As Vector2d, b As Vector2d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Vector2d AndAlso DirectCast(obj, Vector2d).mX = mX AndAlso DirectCast(obj, Vector2d).mY = mY
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1)
        End Function

        Public Overrides Function ToString() As String
            Return "(" & mX.ToString() & "," & mY.ToString() & ")"
        End Function
    End Structure

    ''' <summary>A vector in space.</summary>
    Public Structure Vector3d
        Private ReadOnly mX As Double
        Private ReadOnly mY As Double
        Private ReadOnly mZ As Double

        Public Sub New(x As Double, y As Double, z As Double)
            mX = x
            mY = y
            mZ = z
        End Sub

        Public Sub New(xyz As Double())
            mX = xyz(0)
            mY = xyz(1)
            mZ = If(xyz.Length > 2, xyz(2), 0.0)
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return mZ
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Double
            Get
                Select Case index
                    Case 0 : Return mX
                    Case 1 : Return mY
                    Case 2 : Return mZ
                End Select
                Throw New IndexOutOfRangeException()
            End Get
        End Property

        Public Shared ReadOnly Property XAxis As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property

        Public Shared ReadOnly Property YAxis As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(mX * mX + mY * mY + mZ * mZ)
            End Get
        End Property

        Public ReadOnly Property LengthSqrd As Double
            Get
                Return mX * mX + mY * mY + mZ * mZ
            End Get
        End Property

        Public Function GetNormal() As Vector3d
            Return GetNormal(Tolerance.Global)
        End Function

        Public Function GetNormal(tolerance As Tolerance) As Vector3d
            Dim L As Double = Length
            If L <= tolerance.EqualVector Then Return Me
            Return New Vector3d(mX / L, mY / L, mZ / L)
        End Function

        Public Function DotProduct(v As Vector3d) As Double
            Return mX * v.mX + mY * v.mY + mZ * v.mZ
        End Function

        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(mY * v.mZ - mZ * v.mY, mZ * v.mX - mX * v.mZ, mX * v.mY - mY * v.mX)
        End Function

        ''' <summary>The angle of the vector projected on the plane, from the plane's U axis about its normal.</summary>
        Public Function AngleOnPlane(plane As PlanarEntity) As Double
            Dim P As Vector2d = Convert2d(plane)
            Return P.Angle
        End Function

        ''' <summary>Any vector perpendicular to this one (the host's arbitrary axis rule).</summary>
        Public Function GetPerpendicularVector() As Vector3d
            Dim N As Vector3d = GetNormal()
            If Math.Abs(N.mX) < 1 / 64.0 AndAlso Math.Abs(N.mY) < 1 / 64.0 Then
                Return Vector3d.YAxis.CrossProduct(N).GetNormal()
            End If
            Return Vector3d.ZAxis.CrossProduct(N).GetNormal()
        End Function

        Public Function Negate() As Vector3d
            Return New Vector3d(-mX, -mY, -mZ)
        End Function

        Public Function Add(v As Vector3d) As Vector3d
            Return New Vector3d(mX + v.mX, mY + v.mY, mZ + v.mZ)
        End Function

        Public Function Subtract(v As Vector3d) As Vector3d
            Return New Vector3d(mX - v.mX, mY - v.mY, mZ - v.mZ)
        End Function

        Public Function MultiplyBy(value As Double) As Vector3d
            Return New Vector3d(mX * value, mY * value, mZ * value)
        End Function

        Public Function RotateBy(angle As Double, axis As Vector3d) As Vector3d
            Return Matrix3d.Rotation(angle, axis, Point3d.Origin) * Me
        End Function

        Public Function TransformBy(leftSide As Matrix3d) As Vector3d
            Return leftSide * Me
        End Function

        Public Function Mirror(normalToPlane As Vector3d) As Vector3d
            Dim N As Vector3d = normalToPlane.GetNormal()
            Return Me - N * (2 * DotProduct(N))
        End Function

        ''' <summary>The components of the vector in the plane's system (projected on the plane).</summary>
        Public Function Convert2d(plane As PlanarEntity) As Vector2d
            Return New Vector2d(DotProduct(plane.UAxis), DotProduct(plane.VAxis))
        End Function

        Public Function OrthoProject(planeNormal As Vector3d) As Vector3d
            Dim N As Vector3d = planeNormal.GetNormal()
            Return Me - N * DotProduct(N)
        End Function

        Public Function IsZeroLength() As Boolean
            Return IsZeroLength(Tolerance.Global)
        End Function

        Public Function IsZeroLength(tolerance As Tolerance) As Boolean
            Return Length <= tolerance.EqualVector
        End Function

        Public Function IsEqualTo(v As Vector3d) As Boolean
            Return IsEqualTo(v, Tolerance.Global)
        End Function

        Public Function IsEqualTo(v As Vector3d, tolerance As Tolerance) As Boolean
            Return Math.Sqrt((v.mX - mX) ^ 2 + (v.mY - mY) ^ 2 + (v.mZ - mZ) ^ 2) <= tolerance.EqualVector
        End Function

        Public Function ToArray() As Double()
            Return New Double() {mX, mY, mZ}
        End Function

        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.mX + b.mX, a.mY + b.mY, a.mZ + b.mZ)
        End Operator

        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.mX - b.mX, a.mY - b.mY, a.mZ - b.mZ)
        End Operator

        Public Shared Operator -(a As Vector3d) As Vector3d
            Return New Vector3d(-a.mX, -a.mY, -a.mZ)
        End Operator

        Public Shared Operator *(a As Vector3d, value As Double) As Vector3d
            Return New Vector3d(a.mX * value, a.mY * value, a.mZ * value)
        End Operator

        Public Shared Operator *(value As Double, a As Vector3d) As Vector3d
            Return New Vector3d(a.mX * value, a.mY * value, a.mZ * value)
        End Operator

        Public Shared Operator *(mat As Matrix3d, v As Vector3d) As Vector3d
            Return New Vector3d(mat(0, 0) * v.mX + mat(0, 1) * v.mY + mat(0, 2) * v.mZ,
                                mat(1, 0) * v.mX + mat(1, 1) * v.mY + mat(1, 2) * v.mZ,
                                mat(2, 0) * v.mX + mat(2, 1) * v.mY + mat(2, 2) * v.mZ)
        End Operator

        Public Shared Operator /(a As Vector3d, value As Double) As Vector3d
            Return New Vector3d(a.mX / value, a.mY / value, a.mZ / value)
        End Operator

        Public Shared Operator =(a As Vector3d, b As Vector3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(a As Vector3d, b As Vector3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            If Not TypeOf obj Is Vector3d Then Return False
            Dim V As Vector3d = DirectCast(obj, Vector3d)
            Return V.mX = mX AndAlso V.mY = mY AndAlso V.mZ = mZ
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1) Xor (mZ.GetHashCode() << 2)
        End Function

        Public Overrides Function ToString() As String
            Return "(" & mX.ToString() & "," & mY.ToString() & "," & mZ.ToString() & ")"
        End Function
    End Structure

    ''' <summary>A list of points in space.</summary>
    Public Class Point3dCollection
        Inherits Collection(Of Point3d)

        Public Sub New()
        End Sub

        Public Sub New(points As Point3d())
            For Each P As Point3d In points
                Add(P)
            Next
        End Sub

        Public Shadows Function Add(value As Point3d) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function
    End Class

    ''' <summary>A list of points in the plane.</summary>
    Public Class Point2dCollection
        Inherits Collection(Of Point2d)

        Public Sub New()
        End Sub

        Public Sub New(points As Point2d())
            For Each P As Point2d In points
                Add(P)
            Next
        End Sub

        Public Shadows Function Add(value As Point2d) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function
    End Class

End Namespace
