' Host stand-in: Autodesk.AutoCAD.Geometry, the matrices, coordinate systems and planes (real geometry).
Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>A 4x4 transformation matrix in space (points are columns: p' = M * p).</summary>
    Public Structure Matrix3d
        Private ReadOnly mA As Double()

        ''' <summary>The 16 entries, row by row.</summary>
        Public Sub New(data As Double())
            If data Is Nothing OrElse data.Length <> 16 Then Throw New ArgumentException("a matrix needs 16 values")
            mA = CType(data.Clone(), Double())
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Double
            Get
                If row < 0 OrElse row > 3 OrElse column < 0 OrElse column > 3 Then Throw New IndexOutOfRangeException()
                If mA Is Nothing Then Return 0
                Return mA(row * 4 + column)
            End Get
        End Property

        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d(New Double() {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property

        Private Shared Function FromAxes(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d, zAxis As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {xAxis.X, yAxis.X, zAxis.X, origin.X,
                                              xAxis.Y, yAxis.Y, zAxis.Y, origin.Y,
                                              xAxis.Z, yAxis.Z, zAxis.Z, origin.Z,
                                              0, 0, 0, 1})
        End Function

        Public Shared Function Displacement(vector As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {1, 0, 0, vector.X, 0, 1, 0, vector.Y, 0, 0, 1, vector.Z, 0, 0, 0, 1})
        End Function

        ''' <summary>A rotation by angle (radians, counterclockwise seen against the axis) about an axis through center.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim U As Vector3d = axis.GetNormal()
            Dim C As Double = Math.Cos(angle), S As Double = Math.Sin(angle), T As Double = 1 - C
            Dim X As Double = U.X, Y As Double = U.Y, Z As Double = U.Z
            Dim R As Double() = {T * X * X + C, T * X * Y - S * Z, T * X * Z + S * Y,
                                 T * X * Y + S * Z, T * Y * Y + C, T * Y * Z - S * X,
                                 T * X * Z - S * Y, T * Y * Z + S * X, T * Z * Z + C}
            Return Linear(R, center)
        End Function

        ''' <summary>A uniform scaling about center.</summary>
        Public Shared Function Scaling(scaleAll As Double, center As Point3d) As Matrix3d
            Return Linear(New Double() {scaleAll, 0, 0, 0, scaleAll, 0, 0, 0, scaleAll}, center)
        End Function

        Private Shared Function Linear(r As Double(), center As Point3d) As Matrix3d
            ' p' = R (p - c) + c
            Dim Tx As Double = center.X - (r(0) * center.X + r(1) * center.Y + r(2) * center.Z)
            Dim Ty As Double = center.Y - (r(3) * center.X + r(4) * center.Y + r(5) * center.Z)
            Dim Tz As Double = center.Z - (r(6) * center.X + r(7) * center.Y + r(8) * center.Z)
            Return New Matrix3d(New Double() {r(0), r(1), r(2), Tx, r(3), r(4), r(5), Ty, r(6), r(7), r(8), Tz, 0, 0, 0, 1})
        End Function

        ''' <summary>Maps the first coordinate system onto the second.</summary>
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromXAxis As Vector3d, fromYAxis As Vector3d, fromZAxis As Vector3d,
                                                     toOrigin As Point3d, toXAxis As Vector3d, toYAxis As Vector3d, toZAxis As Vector3d) As Matrix3d
            Return FromAxes(toOrigin, toXAxis, toYAxis, toZAxis) * FromAxes(fromOrigin, fromXAxis, fromYAxis, fromZAxis).Inverse()
        End Function

        ''' <summary>Maps the plane's own coordinates (U, V, normal) to the world.</summary>
        Public Shared Function PlaneToWorld(plane As Plane) As Matrix3d
            Return FromAxes(plane.PointOnPlane, plane.UAxis, plane.VAxis, plane.Normal)
        End Function

        ''' <summary>Maps the coordinates of the plane through the origin with this normal (arbitrary axis rule) to the world.</summary>
        Public Shared Function PlaneToWorld(normal As Vector3d) As Matrix3d
            Return PlaneToWorld(New Plane(Point3d.Origin, normal))
        End Function

        ''' <summary>The factor the matrix scales lengths by (its largest axis scale).</summary>
        Friend Function GetScale() As Double
            Dim S As Double = 0
            For C As Integer = 0 To 2
                S = Math.Max(S, New Vector3d(Item(0, C), Item(1, C), Item(2, C)).Length)
            Next
            Return S
        End Function

        Private Function ToArray2() As Double(,)
            Dim M(3, 3) As Double
            For R As Integer = 0 To 3
                For C As Integer = 0 To 3
                    M(R, C) = Item(R, C)
                Next
            Next
            Return M
        End Function

        Public Function Inverse() As Matrix3d
            Dim A(,) As Double = ToArray2()
            Dim B(3, 3) As Double
            For I As Integer = 0 To 3
                B(I, I) = 1
            Next
            For C As Integer = 0 To 3
                Dim P As Integer = C
                For R As Integer = C + 1 To 3
                    If Math.Abs(A(R, C)) > Math.Abs(A(P, C)) Then P = R
                Next
                If Math.Abs(A(P, C)) < 1.0E-300 Then Throw New InvalidOperationException("eNotInvertible")
                For K As Integer = 0 To 3
                    Dim T As Double = A(C, K) : A(C, K) = A(P, K) : A(P, K) = T
                    T = B(C, K) : B(C, K) = B(P, K) : B(P, K) = T
                Next
                Dim D As Double = A(C, C)
                For K As Integer = 0 To 3
                    A(C, K) /= D
                    B(C, K) /= D
                Next
                For R As Integer = 0 To 3
                    If R <> C AndAlso A(R, C) <> 0 Then
                        Dim F As Double = A(R, C)
                        For K As Integer = 0 To 3
                            A(R, K) -= F * A(C, K)
                            B(R, K) -= F * B(C, K)
                        Next
                    End If
                Next
            Next
            Dim Out(15) As Double
            For R As Integer = 0 To 3
                For C As Integer = 0 To 3
                    Out(R * 4 + C) = B(R, C)
                Next
            Next
            Return New Matrix3d(Out)
        End Function

        ''' <summary>left * Me: left is applied after.</summary>
        Public Function PreMultiplyBy(leftSide As Matrix3d) As Matrix3d
            Return leftSide * Me
        End Function

        Public Function IsEqualTo(m As Matrix3d) As Boolean
            Return IsEqualTo(m, Tolerance.Global)
        End Function

        Public Function IsEqualTo(m As Matrix3d, tolerance As Tolerance) As Boolean
            For R As Integer = 0 To 3
                For C As Integer = 0 To 3
                    If Math.Abs(Item(R, C) - m(R, C)) > tolerance.EqualVector Then Return False
                Next
            Next
            Return True
        End Function

        Public Function ToArray() As Double()
            Dim Out(15) As Double
            For R As Integer = 0 To 3
                For C As Integer = 0 To 3
                    Out(R * 4 + C) = Item(R, C)
                Next
            Next
            Return Out
        End Function

        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim Out(15) As Double
            For R As Integer = 0 To 3
                For C As Integer = 0 To 3
                    Dim S As Double = 0
                    For K As Integer = 0 To 3
                        S += a(R, K) * b(K, C)
                    Next
                    Out(R * 4 + C) = S
                Next
            Next
            Return New Matrix3d(Out)
        End Operator

        Public Shared Operator =(a As Matrix3d, b As Matrix3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(a As Matrix3d, b As Matrix3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Matrix3d AndAlso IsEqualTo(DirectCast(obj, Matrix3d), New Tolerance(0, 0))
        End Function

        Public Overrides Function GetHashCode() As Integer
            Dim H As Integer = 0
            For Each V As Double In ToArray()
                H = (H * 31) Xor V.GetHashCode()
            Next
            Return H
        End Function

        Public Overrides Function ToString() As String
            Dim Rows As New List(Of String)
            For R As Integer = 0 To 3
                Rows.Add("(" & Item(R, 0) & "," & Item(R, 1) & "," & Item(R, 2) & "," & Item(R, 3) & ")")
            Next
            Return "(" & String.Join(",", Rows) & ")"
        End Function
    End Structure

    ''' <summary>A coordinate system: origin and three axes.</summary>
    Public Structure CoordinateSystem3d
        ''' <summary>
        ''' Only the origin and the X and Y axes are kept, and no Z axis is exposed, unlike
        ''' AutoCAD's CoordinateSystem3d, which also has a Zaxis property.
        ''' </summary>
        Private ReadOnly mOrigin As Point3d
        Private ReadOnly mX As Vector3d
        Private ReadOnly mY As Vector3d

        Public Sub New(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            mOrigin = origin
            mX = xAxis
            mY = yAxis
        End Sub

        Public ReadOnly Property Origin As Point3d
            Get
                Return mOrigin
            End Get
        End Property

        Public ReadOnly Property Xaxis As Vector3d
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Yaxis As Vector3d
            Get
                Return mY
            End Get
        End Property

    End Structure

    ''' <summary>A plane: a point on it, U and V axes in it, and its normal.</summary>
    Public MustInherit Class PlanarEntity
        Inherits Entity3d

        Private mOrigin As Point3d
        Private mU As Vector3d
        Private mV As Vector3d
        Private mN As Vector3d

        Protected Sub SetNormal(origin As Point3d, normal As Vector3d)
            mOrigin = origin
            mN = normal.GetNormal()
            If Math.Abs(mN.X) < 1 / 64.0 AndAlso Math.Abs(mN.Y) < 1 / 64.0 Then
                mU = Vector3d.YAxis.CrossProduct(mN).GetNormal()
            Else
                mU = Vector3d.ZAxis.CrossProduct(mN).GetNormal()
            End If
            mV = mN.CrossProduct(mU).GetNormal()
        End Sub

        Public ReadOnly Property Normal As Vector3d
            Get
                Return mN
            End Get
        End Property

        Public ReadOnly Property PointOnPlane As Point3d
            Get
                Return mOrigin
            End Get
        End Property

        Friend ReadOnly Property UAxis As Vector3d
            Get
                Return mU
            End Get
        End Property

        Friend ReadOnly Property VAxis As Vector3d
            Get
                Return mV
            End Get
        End Property

    End Class

    ''' <summary>An unbounded plane.</summary>
    Public Class Plane
        Inherits PlanarEntity

        ''' <summary>The world XY plane.</summary>
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis)
        End Sub

        ''' <summary>The plane through origin with this normal; its axes follow the arbitrary axis rule.</summary>
        Public Sub New(origin As Point3d, normal As Vector3d)
            SetNormal(origin, normal)
        End Sub

    End Class

End Namespace
