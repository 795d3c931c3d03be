' Host stand-in: Autodesk.AutoCAD.Geometry, the curve objects (lines, segments, circular arcs) computed for real.
Imports System.Collections.ObjectModel

Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>The base of the geometry objects in space; they are disposable as in the host.</summary>
    Public MustInherit Class Entity3d
        Implements IDisposable

        ''' <summary>
        ''' Dispose here only suppresses finalization and frees nothing, unlike AutoCAD, where
        ''' geometry entities wrap native objects that Dispose releases; the same holds for Entity2d
        ''' below.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    ''' <summary>The base of the geometry objects in the plane; they are disposable as in the host.</summary>
    Public MustInherit Class Entity2d
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    ''' <summary>A curve in the plane.</summary>
    Public MustInherit Class Curve2d
        Inherits Entity2d

        Public MustOverride ReadOnly Property StartPoint As Point2d
        Public MustOverride ReadOnly Property EndPoint As Point2d
        Public MustOverride Function EvaluatePoint(param As Double) As Point2d
        Public MustOverride Function GetParameterOf(point As Point2d) As Double
        Public MustOverride Function GetLength(fromParameter As Double, toParameter As Double) As Double
        Public MustOverride Function GetClosestPointTo(point As Point2d) As PointOnCurve2d

    End Class

    ''' <summary>A curve in space.</summary>
    Public MustInherit Class Curve3d
        Inherits Entity3d

        Public MustOverride ReadOnly Property StartPoint As Point3d
        Public MustOverride ReadOnly Property EndPoint As Point3d
        Public MustOverride Function EvaluatePoint(param As Double) As Point3d
        Public MustOverride Function GetParameterOf(point As Point3d) As Double
        Public MustOverride Function GetLength(fromParameter As Double, toParameter As Double, tolerance As Double) As Double
        Public MustOverride Function GetClosestPointTo(point As Point3d) As PointOnCurve3d

        Public Function GetLength(fromParameter As Double, toParameter As Double) As Double
            Return GetLength(fromParameter, toParameter, Tolerance.Global.EqualPoint)
        End Function

    End Class

    ''' <summary>A point of a curve in the plane with its parameter.</summary>
    Public Class PointOnCurve2d
        Inherits Entity2d
        Private ReadOnly mCurve As Curve2d
        Private ReadOnly mParam As Double

        Public Sub New(curve As Curve2d, param As Double)
            mCurve = curve
            mParam = param
        End Sub

        Public ReadOnly Property Curve As Curve2d
            Get
                Return mCurve
            End Get
        End Property

        Public ReadOnly Property Parameter As Double
            Get
                Return mParam
            End Get
        End Property

        Public ReadOnly Property Point As Point2d
            Get
                Return mCurve.EvaluatePoint(mParam)
            End Get
        End Property
    End Class

    ''' <summary>A point of a curve in space with its parameter.</summary>
    Public Class PointOnCurve3d
        Inherits Entity3d
        Private ReadOnly mCurve As Curve3d
        Private ReadOnly mParam As Double

        Public Sub New(curve As Curve3d, param As Double)
            mCurve = curve
            mParam = param
        End Sub

        Public ReadOnly Property Curve As Curve3d
            Get
                Return mCurve
            End Get
        End Property

        Public ReadOnly Property Parameter As Double
            Get
                Return mParam
            End Get
        End Property

        Public ReadOnly Property Point As Point3d
            Get
                Return mCurve.EvaluatePoint(mParam)
            End Get
        End Property
    End Class

    ''' <summary>A bounded straight segment in the plane; the parameter runs 0 at the start to 1 at the end.</summary>
    Public Class LineSegment2d
        Inherits Curve2d
        Private mStart As Point2d
        Private mEnd As Point2d

        Public Sub New()
            Me.New(Point2d.Origin, New Point2d(1, 0))
        End Sub

        Public Sub New(point1 As Point2d, point2 As Point2d)
            mStart = point1
            mEnd = point2
        End Sub

        Public Overrides ReadOnly Property StartPoint As Point2d
            Get
                Return mStart
            End Get
        End Property

        Public Overrides ReadOnly Property EndPoint As Point2d
            Get
                Return mEnd
            End Get
        End Property

        Public ReadOnly Property Direction As Vector2d
            Get
                Return mStart.GetVectorTo(mEnd).GetNormal()
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return mStart.GetDistanceTo(mEnd)
            End Get
        End Property

        Public ReadOnly Property MidPoint As Point2d
            Get
                Return EvaluatePoint(0.5)
            End Get
        End Property

        Public Overrides Function EvaluatePoint(param As Double) As Point2d
            Return mStart + mStart.GetVectorTo(mEnd) * param
        End Function

        Public Overrides Function GetParameterOf(point As Point2d) As Double
            Dim V As Vector2d = mStart.GetVectorTo(mEnd)
            If V.LengthSqrd = 0 Then Return 0
            Return mStart.GetVectorTo(point).DotProduct(V) / V.LengthSqrd
        End Function

        Public Overrides Function GetLength(fromParameter As Double, toParameter As Double) As Double
            Return Math.Abs(toParameter - fromParameter) * Length
        End Function

        Public Overrides Function GetClosestPointTo(point As Point2d) As PointOnCurve2d
            Return New PointOnCurve2d(Me, Math.Max(0.0, Math.Min(1.0, GetParameterOf(point))))
        End Function
    End Class

    ''' <summary>A list of numbers (knots, weights, bulges, parameters).</summary>
    Public Class DoubleCollection
        Inherits Collection(Of Double)

        Public Sub New()
        End Sub

        Public Sub New(values As Double())
            For Each V As Double In values
                Add(V)
            Next
        End Sub

        Public Function ToArray() As Double()
            Dim A(Count - 1) As Double
            CopyTo(A, 0)
            Return A
        End Function
    End Class

    ''' <summary>A circular arc in the plane: the parameter is the angle from the reference vector,
    ''' counterclockwise, or clockwise when IsClockWise.</summary>
    Public Class CircularArc2d
        Inherits Curve2d
        Private mCenter As Point2d
        Private mRadius As Double
        Private mStartAngle As Double
        Private mEndAngle As Double
        Private mRef As Vector2d
        Private mClockWise As Boolean

        ''' <summary>The unit circle about the origin.</summary>
        Public Sub New()
            Me.New(Point2d.Origin, 1.0)
        End Sub

        Public Sub New(center As Point2d, radius As Double)
            Me.New(center, radius, 0, 2 * Math.PI, Vector2d.XAxis, False)
        End Sub

        Public Sub New(center As Point2d, radius As Double, startAngle As Double, endAngle As Double, referenceVector As Vector2d, isClockWise As Boolean)
            mCenter = center
            mRadius = radius
            mStartAngle = startAngle
            mEndAngle = endAngle
            mRef = referenceVector.GetNormal()
            mClockWise = isClockWise
        End Sub

        ''' <summary>The arc from startPoint through point to endPoint: its reference vector points at the
        ''' start, the start angle is 0 and the end angle the sweep.</summary>
        Public Sub New(startPoint As Point2d, point As Point2d, endPoint As Point2d)
            Dim A3 As New Point3d(startPoint.X, startPoint.Y, 0)
            Dim Arc3 As New CircularArc3d(A3, New Point3d(point.X, point.Y, 0), New Point3d(endPoint.X, endPoint.Y, 0))
            mCenter = New Point2d(Arc3.Center.X, Arc3.Center.Y)
            mRadius = Arc3.Radius
            mStartAngle = 0
            mEndAngle = Arc3.EndAngle
            mRef = mCenter.GetVectorTo(startPoint).GetNormal()
            mClockWise = Arc3.Normal.Z < 0
        End Sub

        Public ReadOnly Property Center As Point2d
            Get
                Return mCenter
            End Get
        End Property

        Public ReadOnly Property Radius As Double
            Get
                Return mRadius
            End Get
        End Property

        Public ReadOnly Property StartAngle As Double
            Get
                Return mStartAngle
            End Get
        End Property

        Public ReadOnly Property EndAngle As Double
            Get
                Return mEndAngle
            End Get
        End Property

        Public ReadOnly Property ReferenceVector As Vector2d
            Get
                Return mRef
            End Get
        End Property

        Public ReadOnly Property IsClockWise As Boolean
            Get
                Return mClockWise
            End Get
        End Property

        Public Overrides ReadOnly Property StartPoint As Point2d
            Get
                Return EvaluatePoint(mStartAngle)
            End Get
        End Property

        Public Overrides ReadOnly Property EndPoint As Point2d
            Get
                Return EvaluatePoint(mEndAngle)
            End Get
        End Property

        Public Overrides Function EvaluatePoint(param As Double) As Point2d
            Dim A As Double = If(mClockWise, -param, param)
            Dim C As Double = Math.Cos(A), S As Double = Math.Sin(A)
            Return mCenter + New Vector2d(mRef.X * C - mRef.Y * S, mRef.X * S + mRef.Y * C) * mRadius
        End Function

        ''' <summary>The angle of the point about the centre, from the reference vector in the arc's sense,
        ''' taken in the turn that begins at the start angle.</summary>
        Public Overrides Function GetParameterOf(point As Point2d) As Double
            Dim V As Vector2d = mCenter.GetVectorTo(point)
            Dim A As Double = Math.Atan2(mRef.X * V.Y - mRef.Y * V.X, mRef.DotProduct(V))
            If mClockWise Then A = -A
            Do While A < mStartAngle - 0.000000000001
                A += 2 * Math.PI
            Loop
            Do While A >= mStartAngle + 2 * Math.PI
                A -= 2 * Math.PI
            Loop
            Return A
        End Function

        Public Overrides Function GetLength(fromParameter As Double, toParameter As Double) As Double
            Return Math.Abs(toParameter - fromParameter) * mRadius
        End Function

        Public Overrides Function GetClosestPointTo(point As Point2d) As PointOnCurve2d
            Dim P As Double = GetParameterOf(point)
            If P > mEndAngle Then
                If EvaluatePoint(mStartAngle).GetDistanceTo(point) < EvaluatePoint(mEndAngle).GetDistanceTo(point) Then P = mStartAngle Else P = mEndAngle
            End If
            Return New PointOnCurve2d(Me, P)
        End Function
    End Class

    ''' <summary>A circular arc in space: the parameter is the angle from the reference vector,
    ''' counterclockwise about the normal.</summary>
    Public Class CircularArc3d
        Inherits Curve3d
        Private mCenter As Point3d
        Private mNormal As Vector3d
        Private mRef As Vector3d
        Private mRadius As Double
        Private mStartAngle As Double
        Private mEndAngle As Double

        ''' <summary>The unit circle about the origin in the XY plane.</summary>
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis, 1.0)
        End Sub

        ''' <summary>A full circle.</summary>
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.New(center, normal, normal.GetPerpendicularVector(), radius, 0, 2 * Math.PI)
        End Sub

        Public Sub New(center As Point3d, normal As Vector3d, referenceVector As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            mCenter = center
            mNormal = normal.GetNormal()
            mRef = referenceVector.OrthoProject(mNormal).GetNormal()
            mRadius = radius
            mStartAngle = startAngle
            mEndAngle = endAngle
        End Sub

        ''' <summary>The arc from startPoint through point to endPoint: its normal follows the points' turn, its
        ''' reference vector points at the start, the start angle is 0 and the end angle the sweep.</summary>
        Public Sub New(startPoint As Point3d, point As Point3d, endPoint As Point3d)
            Dim A As Vector3d = startPoint.GetVectorTo(point)
            Dim B As Vector3d = startPoint.GetVectorTo(endPoint)
            Dim N As Vector3d = A.CrossProduct(B)
            If N.Length <= Tolerance.Global.EqualVector * Math.Max(1.0, A.Length * B.Length) Then
                Throw New ArgumentException("the three points lie on one line")
            End If
            ' Circumcentre: start + (|a|^2 (b x n) + |b|^2 (n x a)) / (2 |n|^2) with n = a x b.
            Dim C As Point3d = startPoint + (B.CrossProduct(N) * A.LengthSqrd + N.CrossProduct(A) * B.LengthSqrd) / (2 * N.LengthSqrd)
            mCenter = C
            mNormal = N.GetNormal()
            mRadius = C.DistanceTo(startPoint)
            mRef = C.GetVectorTo(startPoint).GetNormal()
            mStartAngle = 0
            mEndAngle = 0
            mEndAngle = AngleOf(endPoint)
            If mEndAngle <= 0 Then mEndAngle = 2 * Math.PI
        End Sub

        Private Function AngleOf(point As Point3d) As Double
            Dim V As Vector3d = mCenter.GetVectorTo(point)
            Dim A As Double = Math.Atan2(mNormal.CrossProduct(mRef).DotProduct(V), mRef.DotProduct(V))
            If A < 0 Then A += 2 * Math.PI
            Return A
        End Function

        Public Property Center As Point3d
            Get
                Return mCenter
            End Get
            Set(value As Point3d)
                mCenter = value
            End Set
        End Property

        Public ReadOnly Property Normal As Vector3d
            Get
                Return mNormal
            End Get
        End Property

        Public Property Radius As Double
            Get
                Return mRadius
            End Get
            Set(value As Double)
                mRadius = value
            End Set
        End Property

        Public ReadOnly Property ReferenceVector As Vector3d
            Get
                Return mRef
            End Get
        End Property

        Public ReadOnly Property StartAngle As Double
            Get
                Return mStartAngle
            End Get
        End Property

        Public ReadOnly Property EndAngle As Double
            Get
                Return mEndAngle
            End Get
        End Property

        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return EvaluatePoint(mStartAngle)
            End Get
        End Property

        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return EvaluatePoint(mEndAngle)
            End Get
        End Property

        Public Overrides Function EvaluatePoint(param As Double) As Point3d
            Return mCenter + (mRef * Math.Cos(param) + mNormal.CrossProduct(mRef) * Math.Sin(param)) * mRadius
        End Function

        ''' <summary>The angle of the point about the centre, taken in the turn that begins at the start angle.</summary>
        Public Overrides Function GetParameterOf(point As Point3d) As Double
            Dim A As Double = AngleOf(point)
            Do While A < mStartAngle - 0.000000000001
                A += 2 * Math.PI
            Loop
            Do While A >= mStartAngle + 2 * Math.PI
                A -= 2 * Math.PI
            Loop
            Return A
        End Function

        ''' <summary>
        ''' The tolerance argument is ignored in this stub: the length is always the exact radius
        ''' times the parameter span, for example 2 × π/2 = π for radius 2 over a quarter turn.
        ''' AutoCAD's arcs use this tolerance when computing length.
        ''' </summary>
        Public Overrides Function GetLength(fromParameter As Double, toParameter As Double, tolerance As Double) As Double
            Return Math.Abs(toParameter - fromParameter) * mRadius
        End Function

        Public Overrides Function GetClosestPointTo(point As Point3d) As PointOnCurve3d
            Dim P As Double = GetParameterOf(point)
            If P > mEndAngle Then
                If EvaluatePoint(mStartAngle).DistanceTo(point) < EvaluatePoint(mEndAngle).DistanceTo(point) Then P = mStartAngle Else P = mEndAngle
            End If
            Return New PointOnCurve3d(Me, P)
        End Function

    End Class

    ''' <summary>An elliptical arc in the plane (a hatch loop edge).</summary>
    Public MustInherit Class EllipticalArc2d
        Inherits Curve2d
    End Class

    ''' <summary>A spline in the plane (a hatch loop edge).</summary>
    Public MustInherit Class NurbCurve2d
        Inherits Curve2d
    End Class

    ''' <summary>A list of curves in the plane (the edges of a hatch loop).</summary>
    Public Class Curve2dCollection
        Inherits Collection(Of Curve2d)

        Public Sub New()
        End Sub

        Public Sub New(curves As Curve2d())
            For Each C As Curve2d In curves
                Add(C)
            Next
        End Sub
    End Class

    ''' <summary>The scale factors along X, Y and Z (a block reference's scale).</summary>
    Public Structure Scale3d
        Private ReadOnly mX As Double
        Private ReadOnly mY As Double
        Private ReadOnly mZ As Double

        Public Sub New(factor As Double)
            Me.New(factor, factor, factor)
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            mX = x
            mY = y
            mZ = z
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

        Public Function ToArray() As Double()
            Return New Double() {mX, mY, mZ}
        End Function

        Public Shared Operator =(a As Scale3d, b As Scale3d) As Boolean
            Return a.mX = b.mX AndAlso a.mY = b.mY AndAlso a.mZ = b.mZ
        End Operator

        Public Shared Operator <>(a As Scale3d, b As Scale3d) As Boolean
            Return Not a = b
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Scale3d AndAlso DirectCast(obj, Scale3d) = Me
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1) Xor (mZ.GetHashCode() << 2)
        End Function

        Public Overrides Function ToString() As String
            Return "(" & mX.ToString() & "," & mY.ToString() & "," & mZ.ToString() & ")"
        End Function
    End Structure

    ''' <summary>A list of integers.</summary>
    Public Class IntegerCollection
        Inherits Collection(Of Integer)

        Public Sub New()
        End Sub

        Public Sub New(values As Integer())
            For Each V As Integer In values
                Add(V)
            Next
        End Sub
    End Class

    Public Class Int32Collection
        Inherits IntegerCollection

        Public Sub New()
        End Sub

        Public Sub New(values As Integer())
            MyBase.New(values)
        End Sub
    End Class

End Namespace
