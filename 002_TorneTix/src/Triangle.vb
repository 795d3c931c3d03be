Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Triangle face kept as three points A, B and C with optional vertex indices, where -1 means no
''' index. The order of the points (winding) sets the sign of Normal, Slope, Aspect and Offset.
''' </summary>
Public Class Triangle

#Region "Attributes"

    Private _P1 As Point3d
    Private _P2 As Point3d
    Private _P3 As Point3d
    Private _ID As Integer
    Private _I1 As Integer
    Private _I2 As Integer
    Private _I3 As Integer

    Public Property PointA As Point3d
        Get
            Return _P1
        End Get
        Set(ByVal value As Point3d)
            _P1 = value
        End Set
    End Property

    Public Property PointB As Point3d
        Get
            Return _P2
        End Get
        Set(ByVal value As Point3d)
            _P2 = value
        End Set
    End Property

    Public Property PointC As Point3d
        Get
            Return _P3
        End Get
        Set(ByVal value As Point3d)
            _P3 = value
        End Set
    End Property

#End Region

#Region "Read-Only Properties"

    ' Triangle Area in XY Plane
    ReadOnly Property Area2D As Double
        Get
            Dim LenAB As Double = SupExtMath.Distance(_P1, _P2, False)
            Dim LenBC As Double = SupExtMath.Distance(_P2, _P3, False)
            Dim LenCA As Double = SupExtMath.Distance(_P3, _P1, False)
            Dim perim As Double = (LenAB + LenBC + LenCA) / 2
            ' Heron's formula with the half perimeter; for sides 3, 4 and 5 the half perimeter is
            ' 6 and the area is Sqrt(6*3*2*1) = 6. Math.Sqrt never gives a negative result, so
            ' this value is zero or more.
            Return Math.Sqrt(perim * (perim - LenAB) * (perim - LenBC) * (perim - LenCA))
        End Get
    End Property

    ' Triangle Area in 3D Space
    ReadOnly Property Area3D As Double
        Get
            Dim a As Double = _P2.X - _P1.X
            Dim b As Double = _P2.Y - _P1.Y
            Dim c As Double = _P2.Z - _P1.Z

            Dim d As Double = _P3.X - _P1.X
            Dim e As Double = _P3.Y - _P1.Y
            Dim f As Double = _P3.Z - _P1.Z

            ' Components of the cross product AB x AC; half of its length is the face area in 3D.
            Dim Xdir As Double = b * f - e * c
            Dim Ydir As Double = -1 * (a * f - d * c)
            Dim Zdir As Double = a * e - d * b

            ' Example: (0,0,0), (2,0,0) and (0,2,0) give the cross product (0,0,4) and an area of
            ' 2.
            Return 0.5 * Math.Sqrt(Xdir * Xdir + Ydir * Ydir + Zdir * Zdir)
        End Get
    End Property

    ' Triangle Aspect
    ' Return -1 for a flat triangles
    ReadOnly Property Aspect As Double
        Get

            ' Find Cross Coefficients
            Dim a As Double = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P3.Y - _P1.Y) * (_P2.Z - _P1.Z)
            ' a, b and c are the components of AB x AC, the same as in Normal and Slope. c is
            ' positive when A, B and C run counterclockwise in plan.
            Dim b As Double = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P3.Z - _P1.Z) * (_P2.X - _P1.X)
            Dim c As Double = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (_P2.Y - _P1.Y)

            ' Find normal slope
            Dim NrmSlp As Double = 100 * ((a ^ 2 + b ^ 2) ^ 0.5 / c)

            ' Find normal aspect
            Dim NrmAsp As Double = Math.Atan(b / a)

            ' Calculate face slope
            If NrmSlp = 0 Then

                ' For level triangles
                Return -1

            Else

                ' Convert to degrees
                Dim RepDgs As Double = NrmAsp * 57.296

                ' Calculate polar degrees
                If a = 0 Then
                    ' IIf returns Object and evaluates both branches, hence the CType. A normal
                    ' pointing due north gives 360 here, never 0.
                    Return CType(IIf(b < 0, 180, 360), Double)
                ElseIf a > 0 Then
                    ' Atan(b / a) lies between -90 and 90 degrees, so the a > 0 branch gives 0 to
                    ' 180 and the a < 0 branch gives 180 to 360. The result is a bearing measured
                    ' clockwise from +Y. Example: plane z = 0.5x through (0,0,0), (1,0,0.5) and
                    ' (0,1,0) gives a = -0.5 and b = 0, so the result is 270. Listing the points
                    ' in reverse order flips a and b, which turns the result by 180.
                    Return 90 - RepDgs
                Else
                    Return 270 - RepDgs
                End If

            End If
        End Get
    End Property

    ' Return Audited Triangle
    Public Function Audited() As Triangle

        ' Create Return Variable
        Dim RetTri As Triangle = Me

        ' Check Point Order
        If Clockwise() Then

            ' Store Current Points and Indices
            Dim TmpP1 As Point3d = _P1
            Dim TmpP2 As Point3d = _P2
            Dim TmpP3 As Point3d = _P3
            Dim TmpI1 As Integer = _I1
            Dim TmpI2 As Integer = _I2
            Dim TmpI3 As Integer = _I3

            ' Swap First and Last Points
            _P1 = TmpP3
            ' Only A and C trade places, with their indices, so this instance is reordered too.
            ' The returned copy is built without indices, so they are -1.
            _I1 = TmpI3
            _P3 = TmpP1
            _I3 = TmpI1

            ' Create New Triangle
            RetTri = New Triangle(_P1, _P2, _P3)

        End If

        ' Pass Back
        Return RetTri

    End Function

    ' Triangle Centroid
    ReadOnly Property Centroid(Optional ByVal RndDec As Integer = -1) As Point3d
        Get
            Dim AvgX As Double = (_P1.X + _P2.X + _P3.X) / 3
            Dim AvgY As Double = (_P1.Y + _P2.Y + _P3.Y) / 3
            Dim AvgZ As Double = (_P1.Z + _P2.Z + _P3.Z) / 3

            ' Add Rounding by Request
            If RndDec > -1 Then
                ' An RndDec of -1 or less means no rounding. An RndDec of 0 rounds each coordinate
                ' to a whole number.
                Return New Point3d(GenDouble.RoundTo(AvgX, RndDec), GenDouble.RoundTo(AvgY, RndDec), GenDouble.RoundTo(AvgZ, RndDec))
            Else
                Return New Point3d(AvgX, AvgY, AvgZ)
            End If
        End Get
    End Property

    ' Calculated Clockwise Condition
    Public Function Clockwise() As Boolean

        ' Pass to Determine
        Return SupExtPoint3d.Clockwise(Points)

    End Function

    ' Copy of Triangle
    Public Function Clone() As Triangle
        ' The copy keeps only the points; indices and ID are not carried over.
        Return New Triangle(_P1, _P2, _P3)
    End Function

    ' Contour Segments of Triangle at Contour Interval
    Public Function Contours(ByVal ConInt As Double) As List(Of Segment)

        ' Create Return Variable
        Dim RetSegLst As New List(Of Segment)

        ' Evaluate Elevation Range
        Dim MinZ As Double = Double.MaxValue
        Dim MaxZ As Double = Double.MinValue
        MinZ = Math.Min(_P1.Z, MinZ)
        MaxZ = Math.Max(_P1.Z, MaxZ)
        MinZ = Math.Min(_P2.Z, MinZ)
        MaxZ = Math.Max(_P2.Z, MaxZ)
        MinZ = Math.Min(_P3.Z, MinZ)
        MaxZ = Math.Max(_P3.Z, MaxZ)

        ' Round Range to Contour Interval
        Dim BegElv As Double = GenDouble.RoundBy(MinZ, ConInt)
        ' ConInt must be greater than zero. A For loop with a Step of 0 never ends.
        Dim EndElv As Double = GenDouble.RoundBy(MaxZ, -ConInt)

        ' Loop Through Each Contour Elevation
        For Elv As Double = BegElv To EndElv Step ConInt

            ' Obtain Elevation Differences
            Dim D1 As Double = _P1.Z - Elv
            ' D values are each vertex's height above the contour level. The two tests below skip
            ' levels the face does not cross, including a level that only touches a vertex.
            Dim D2 As Double = _P2.Z - Elv
            Dim D3 As Double = _P3.Z - Elv

            ' Skip Triangles Entirely Above or Below
            If D1 >= 0 AndAlso D2 >= 0 AndAlso D3 >= 0 Then Continue For
            If D1 <= 0 AndAlso D2 <= 0 AndAlso D3 <= 0 Then Continue For

            ' Find Crossed Sides
            If (D1 > 0) <> (D2 > 0) AndAlso (D1 > 0) <> (D3 > 0) Then
                ' The lone vertex on its side of the level (a vertex on it counts as below) owns
                ' both crossed sides, and each end is interpolated along one of them. Example:
                ' D1 = -2 and D3 = 2 give X1 = P1.X + (P3.X - P1.X) / 2, the midpoint of side CA.
                Dim X1 As Double = _P1.X - D1 * (_P3.X - _P1.X) / (D3 - D1)
                Dim Y1 As Double = _P1.Y - D1 * (_P3.Y - _P1.Y) / (D3 - D1)
                Dim X2 As Double = _P1.X - D1 * (_P2.X - _P1.X) / (D2 - D1)
                Dim Y2 As Double = _P1.Y - D1 * (_P2.Y - _P1.Y) / (D2 - D1)
                RetSegLst.Add(New Segment(X1, Y1, Elv, X2, Y2, Elv))
            ElseIf (D2 > 0) <> (D1 > 0) AndAlso (D2 > 0) <> (D3 > 0) Then
                Dim X1 As Double = _P2.X - D2 * (_P3.X - _P2.X) / (D3 - D2)
                Dim Y1 As Double = _P2.Y - D2 * (_P3.Y - _P2.Y) / (D3 - D2)
                Dim X2 As Double = _P2.X - D2 * (_P1.X - _P2.X) / (D1 - D2)
                Dim Y2 As Double = _P2.Y - D2 * (_P1.Y - _P2.Y) / (D1 - D2)
                RetSegLst.Add(New Segment(X1, Y1, Elv, X2, Y2, Elv))
            ElseIf (D3 > 0) <> (D1 > 0) AndAlso (D3 > 0) <> (D2 > 0) Then
                Dim X1 As Double = _P3.X - D3 * (_P1.X - _P3.X) / (D1 - D3)
                Dim Y1 As Double = _P3.Y - D3 * (_P1.Y - _P3.Y) / (D1 - D3)
                Dim X2 As Double = _P3.X - D3 * (_P2.X - _P3.X) / (D2 - D3)
                Dim Y2 As Double = _P3.Y - D3 * (_P2.Y - _P3.Y) / (D2 - D3)
                RetSegLst.Add(New Segment(X1, Y1, Elv, X2, Y2, Elv))
            End If

        Next

        ' Pass Back
        Return RetSegLst

    End Function

    ' Calculate Normal of Plane
    ReadOnly Property Normal As Vector3d
        Get

            ' Find Cross Coefficients
            Dim a As Double = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P3.Y - _P1.Y) * (_P2.Z - _P1.Z)
            Dim b As Double = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P3.Z - _P1.Z) * (_P2.X - _P1.X)
            Dim c As Double = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (_P2.Y - _P1.Y)

            ' A face whose points are collinear or coincide has a length of 0, and dividing by it
            ' gives NaN components.
            Dim LenVec As Double = (a ^ 2 + b ^ 2 + c ^ 2) ^ 0.5
            a /= LenVec
            b /= LenVec
            c /= LenVec

            ' Return Normal
            Return New Vector3d(a, b, c)

        End Get
    End Property

    ' Calculate Triangle OrthoCenter
    Public Function OrthoCenter() As Point3d

        ' Create Return Variable
        OrthoCenter = New Point3d

        ' Test This Triangle as Reversed
        If Clockwise() Then
            ' This reverses the instance itself, so calling OrthoCenter can swap B and C on this
            ' triangle.
            Reverse()
        End If

        ' Triangle Sides
        Dim LenAB As Double = SupExtMath.Distance(_P1, _P2, False) * 0.5
        Dim LenBC As Double = SupExtMath.Distance(_P2, _P3, False) * 0.5
        Dim LenCA As Double = SupExtMath.Distance(_P3, _P1, False) * 0.5

        ' Triangle Midpoint Ofset
        Dim MptOfsAB1 As Point3d = SupExtPoint3d.PointLeft(_P1, _P2, LenAB, 1)
        Dim MptOfsAB2 As Point3d = SupExtPoint3d.PointRight(_P1, _P2, LenAB, 1)

        Dim MptOfsBC1 As Point3d = SupExtPoint3d.PointLeft(_P2, _P3, LenBC, 1)
        Dim MptOfsBC2 As Point3d = SupExtPoint3d.PointRight(_P2, _P3, LenBC, 1)

        Dim MptOfsCA1 As Point3d = SupExtPoint3d.PointLeft(_P3, _P1, LenCA, 1)
        Dim MptOfsCA2 As Point3d = SupExtPoint3d.PointRight(_P3, _P1, LenCA, 1)

        ' Test Triangle Reversed
        Dim IntPntAB As Point3d : Dim ErrInt1 As Integer = SupExtMath.PntIntDirDir(MptOfsAB2, MptOfsAB1, MptOfsBC2, MptOfsBC1, IntPntAB)
        Dim IntPntBC As Point3d : Dim ErrInt2 As Integer = SupExtMath.PntIntDirDir(MptOfsBC2, MptOfsBC1, MptOfsCA2, MptOfsCA1, IntPntBC)
        ' The result stays at the origin unless all three pairwise intersections agree under
        ' FuzzEquals.
        Dim IntPntCA As Point3d : Dim ErrInt3 As Integer = SupExtMath.PntIntDirDir(MptOfsCA2, MptOfsCA1, MptOfsAB2, MptOfsAB1, IntPntCA)

        ' Test Intersection Matching
        If SupExtPoint3d.FuzzEquals(IntPntAB, IntPntBC, True) AndAlso SupExtPoint3d.FuzzEquals(IntPntBC, IntPntCA, True) Then OrthoCenter = IntPntAB

    End Function

#End Region

#Region "Read-Write Properties"

    ' Triangle Segments
    ReadOnly Property Segments As List(Of Segment)
        Get

            ' Create Return Variable
            Dim RetSegLst As New List(Of Segment)

            ' Add Segments
            RetSegLst.Add(New Segment(_P1, _P2, _I1, _I2))
            ' Each side keeps the index pair of its end points, in the order A to B, B to C, C to
            ' A.
            RetSegLst.Add(New Segment(_P2, _P3, _I2, _I3))
            RetSegLst.Add(New Segment(_P3, _P1, _I3, _I1))

            ' Pass Back
            Return RetSegLst
        End Get
    End Property

    ' Triangle Side AB
    ReadOnly Property SideAB As Double
        Get
            Return SupExtMath.Distance(_P1, _P2, False)
        End Get
    End Property

    ' Triangle Side BC
    ReadOnly Property SideBC As Double
        Get
            Return SupExtMath.Distance(_P2, _P3, False)
        End Get
    End Property

    ' Triangle Side CA
    ReadOnly Property SideCA As Double
        Get
            Return SupExtMath.Distance(_P3, _P1, False)
        End Get
    End Property

    ' Triangle Slope
    ReadOnly Property Slope As Double
        Get

            ' Find Cross Coefficients
            Dim a As Double = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P3.Y - _P1.Y) * (_P2.Z - _P1.Z)
            ' Percent grade: horizontal length of the normal over its vertical part, times 100.
            ' Example: plane z = 0.5x gives a = -0.5, b = 0 and c = 1, so the grade is 50. A
            ' clockwise face gives a negative value. A face that is vertical in plan has c = 0,
            ' and the division returns infinity or NaN instead of raising an error.
            Dim b As Double = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P3.Z - _P1.Z) * (_P2.X - _P1.X)
            Dim c As Double = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (_P2.Y - _P1.Y)

            ' Find normal slope
            Return 100 * ((a ^ 2 + b ^ 2) ^ 0.5 / c)
        End Get
    End Property

    ' Triangle Points
    ReadOnly Property Points As List(Of Point3d)
        Get

            ' Add Points
            Dim RetPtsLst As New List(Of Point3d)(New Point3d() {_P1, _P2, _P3})

            ' Pass Back
            Return RetPtsLst
        End Get
    End Property

    Public Sub Reverse()
        ' The points B and C are swapped, with their indices.
        GenSystem.SwapWith(_P2, _P3)
        GenSystem.SwapWith(_I2, _I3)
    End Sub

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Indices keep their Integer default of 0 here, not -1 as the other constructors set.
    ''' </summary>
    Public Sub New()
        '
        ' Not Defined Three Points
        '
        Me._ID = -1
    End Sub

    ''' <summary>
    ''' The ID argument is not stored; _ID is always -1 after this constructor.
    ''' </summary>
    Public Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, _
                   Optional ByVal ID As Integer = Nothing)
        '
        ' Defined by Three Points
        '
        Me._P1 = P1
        Me._P2 = P2
        Me._P3 = P3
        '
        Me._I1 = -1
        Me._I2 = -1
        Me._I3 = -1
        '
        Me._ID = -1
    End Sub

    Public Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, _
                   ByVal I1 As Integer, ByVal I2 As Integer, ByVal I3 As Integer)
        '
        ' Defined by Three Points and Indices
        '
        Me._P1 = P1
        Me._P2 = P2
        Me._P3 = P3
        '
        Me._I1 = I1
        Me._I2 = I2
        Me._I3 = I3
        '
        Me._ID = -1
    End Sub

    Public Sub New(ByVal PntLst As List(Of Point3d))
        ' With any count other than 3 the points stay at the origin and no error is raised. PntLst
        ' must not be Nothing.
        If PntLst.Count = 3 Then
            Me._P1 = PntLst(0)
            Me._P2 = PntLst(1)
            Me._P3 = PntLst(2)
            Me._ID = -1
        End If
    End Sub

#End Region

#Region "Shared Functions"

    ' Offset Triangle by Offset Value
    Public Function Offset(ByVal OfsVal As Double) As Triangle

        ' Get Normal
        Dim NrmVec As Vector3d = Normal

        ' Offset Points
        Dim p1 As New Point3d(_P1.X + NrmVec.X * OfsVal, _P1.Y + NrmVec.Y * OfsVal, _P1.Z + NrmVec.Z * OfsVal)
        ' Each vertex moves by OfsVal along the unit normal. Example: a counterclockwise flat face
        ' at z = 0 with OfsVal = 2 ends at z = 2. A negative value or a clockwise face moves it
        ' down.
        Dim p2 As New Point3d(_P2.X + NrmVec.X * OfsVal, _P2.Y + NrmVec.Y * OfsVal, _P2.Z + NrmVec.Z * OfsVal)
        Dim p3 As New Point3d(_P3.X + NrmVec.X * OfsVal, _P3.Y + NrmVec.Y * OfsVal, _P3.Z + NrmVec.Z * OfsVal)

        ' Reconstitute Triangle
        Return New Triangle(p1, p2, p3)

    End Function
#End Region

#Region "Code Tests"

    ' Obtain Triangle Elevation at Point
    ReadOnly Property ElevationAt(ByVal ChkPnt As Point3d) As Double
        Get

            ' Obtain Cross Coefficients
            Dim a As Double = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P2.Z - _P1.Z) * (_P3.Y - _P1.Y)
            Dim b As Double = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P2.X - _P1.X) * (_P3.Z - _P1.Z)
            Dim c As Double = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P2.Y - _P1.Y) * (_P3.X - _P1.X)

            ' Normalize
            Dim d As Double = (a ^ 2 + b ^ 2 + c ^ 2) ^ 0.5
            a /= d
            b /= d
            c /= d

            ' Compute Absolute Normal Constant
            Dim e As Double = -a * _P1.X - b * _P1.Y - c * _P1.Z

            ' Return Elevation at Checkpoint
            Return -(e + a * ChkPnt.X + b * ChkPnt.Y + c) / c + 1

        End Get
    End Property

    ' Segment A Elevation
    ReadOnly Property ElevationA As Double
        Get
            Return _P1.Z
        End Get
    End Property

    ' Segment B Elevation
    ReadOnly Property ElevationB As Double
        Get
            Return _P2.Z
        End Get
    End Property

    ' Segment C Elevation
    ReadOnly Property ElevationC As Double
        Get
            Return _P3.Z
        End Get
    End Property

    ' Test Point Enclosed By Triangle
    Public Function Encloses(ByVal ChkPnt As Point3d, Optional ByVal IncEdg As Boolean = False) As Boolean

        ' Create Return Variable
        Dim Rst As Boolean = False

        ' Obtain Segment Tests
        Dim d1 As Double = (ChkPnt.X - _P2.X) * (_P1.Y - _P2.Y) - (_P1.X - _P2.X) * (ChkPnt.Y - _P2.Y)
        ' Each d is the cross product sign of the point against one side, using X and Y only. The
        ' point counts as inside when no two signs are opposite, so either winding works and a
        ' zero on a side counts as inside.
        Dim d2 As Double = (ChkPnt.X - _P3.X) * (_P2.Y - _P3.Y) - (_P2.X - _P3.X) * (ChkPnt.Y - _P3.Y)
        Dim d3 As Double = (ChkPnt.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (ChkPnt.Y - _P1.Y)

        ' Determine Negative Signs 
        Dim neg As Boolean = d1 < 0 OrElse d2 < 0 OrElse d3 < 0

        ' Determine Positive Signs 
        Dim pos As Boolean = d1 > 0 OrElse d2 > 0 OrElse d3 > 0

        ' Check if Sign Conistant
        Rst = Not (neg AndAlso pos)

        ' Check Option to Return Edge Point
        If IncEdg Then
            ' IncEdg can only turn False into True; it never rejects a point the sign test
            ' accepted.
            If SupExtMath.PntIsOnLine(SupExtPoint3d.Rounded(_P1, 5), SupExtPoint3d.Rounded(_P2, 5), SupExtPoint3d.Rounded(ChkPnt, 5), 0.01) Then
                Rst = True
            ElseIf SupExtMath.PntIsOnLine(SupExtPoint3d.Rounded(_P2, 5), SupExtPoint3d.Rounded(_P3, 5), SupExtPoint3d.Rounded(ChkPnt, 5), 0.01) Then
                Rst = True
            ElseIf SupExtMath.PntIsOnLine(SupExtPoint3d.Rounded(_P3, 5), SupExtPoint3d.Rounded(_P1, 5), SupExtPoint3d.Rounded(ChkPnt, 5), 0.01) Then
                Rst = True
            End If
        End If

        ' Return Result
        Return Rst

    End Function

#End Region

#Region "Additional Functions"

    ' Obtain Exit Points of a Traingle 
    ' Intended to Extrapolate
    Public Function ExitPoints(ByVal IntPnt As Point3d, ByVal ExtGrd As Double, Optional ByVal DecMth As Integer = 2) As List(Of Point3d)

        ' Create Returnd Variable
        Dim RetPntLst As New List(Of Point3d)

        ' Create Return Variable
        Dim TmpPntLst As New List(Of Point3d)

        ' Loop Through Each Segmemt
        Dim Bpnt As New Point3d
        Dim Grd As Double = 0
        ' Segments builds new Segment objects on every call, so reversing one below leaves this
        ' triangle unchanged.
        For Each Seg As Segment In Segments

            ' Get Segment Length
            Dim Rse As Double = Seg.Length2D

            ' Check Segment Flatness
            If Not Seg.IsFlat Then

                ' Check Segment Elevation Condition
                Dim SegEvnCnt As Integer = 0

                ' Ensure Segment is Ascending
                If Not Seg.IsUphill Then
                    ' Running each side uphill is meant to make the grade from IntPnt grow with
                    ' the parameter, which the bisection below depends on.
                    Seg.Reverse()
                End If

                '
                ' Method One: Performs Better on Horizontal Triangles/ Degenerates on Edges
                '
                ' Integrated Search Function
                Dim Lb As Double = 0 : Dim Ub As Double = 1
                Dim Mpt As Double = 0.5
                ' Bisection on the side parameter from 0 to 1. The loop stops once Ub and Lb agree
                ' within 1e-8, which takes about 27 halvings. A point is accepted only when the
                ' grade rounded to DecMth places equals ExtGrd exactly. Example: with DecMth = 2,
                ' a grade of 4.996 rounds to 5 and matches an ExtGrd of 5.
                While Lb < Ub

                    ' Upate Middle Point
                    Mpt = (Lb + Ub) * 0.5

                    ' Obtain Point on Segment 
                    Bpnt = SupExtMath.PntOnLine(Seg.BegPnt, Seg.EndPnt, Rse * Mpt)

                    ' Obtain Grade Between Points
                    Grd = SupExtMath.GradePerc(IntPnt, Bpnt)

                    ' Test Prime Solution
                    If GenDouble.FuzzEqual(Ub, Lb, 0.00000001) Then Exit While

                    ' Create Rounded Variable
                    Dim PrbGrd As Double = GenDouble.RoundTo(Grd, DecMth)

                    ' Perform Comparison
                    If PrbGrd.Equals(ExtGrd) Then

                        ' Add Intersection Point 
                        RetPntLst.Add(Bpnt)

                        ' Increment Condition
                        SegEvnCnt += 1

                        ' Exit Loop
                        Exit While

                    ElseIf Grd < ExtGrd Then
                        Lb = Mpt
                    Else
                        Ub = Mpt
                    End If

                End While

                ' Check for Triangle Boundary Degeneration
                If SegEvnCnt = 0 Then

                    ' Recycle Search Function
                    Lb = 0 : Ub = 1
                    Mpt = 0.5
                    While Lb < Ub

                        ' Upate Middle Point
                        Mpt = (Lb + Ub) * 0.5

                        ' Obtain Point on Segment 
                        Bpnt = SupExtMath.PntOnLine(Seg.BegPnt, Seg.EndPnt, Rse * Mpt)

                        ' Obtain Grade Between Points
                        Grd = SupExtMath.GradePerc(IntPnt, Bpnt)

                        ' Test Prime Solution
                        If GenDouble.FuzzEqual(Ub, Lb, 0.00000001) Then Exit While

                        ' Create Rounded Variable
                        Dim PrbGrd As Double = GenDouble.RoundTo(Grd, DecMth)

                        ' Perform Comparison
                        If PrbGrd.Equals(ExtGrd) Then

                            ' Add Intersection Point 
                            RetPntLst.Add(Bpnt)

                            ' Exit Loop
                            Exit While

                        ElseIf Math.Abs(Grd) < Math.Abs(ExtGrd) Then
                            ' The second pass compares absolute grades, so a falling target can
                            ' still be found where the signed test above failed.
                            Lb = Mpt
                        Else
                            Ub = Mpt
                        End If

                    End While

                End If

            Else

                '
                ' Method Two for Flat Segments: Does not Encounter Degeneracy
                '

                ' Interogate Segment
                Dim LstGrd As New List(Of Double)
                Dim SegPnts As New List(Of Point3d)
                ' Samples 32000 steps along a level side. A side with a 2D length of 0 gives a
                ' Step of 0, and the loop never ends.
                Dim SegInx As Double = Rse / 32000
                For Seg1 As Double = 0 To Rse Step SegInx

                    ' Obtain Point on Segment 
                    Bpnt = SupExtMath.PntOnLine(Seg.BegPnt, Seg.EndPnt, Seg1)

                    ' Obtain Grade Between Points
                    Grd = SupExtMath.GradePerc(IntPnt, Bpnt)

                    ' Add Data
                    SegPnts.Add(Bpnt)
                    LstGrd.Add(Grd)

                Next

                '
                ' Obtain Isoses Grade
                '
                Dim ChkVal As Double = GenDouble.Closest(LstGrd, ExtGrd, False)
                ' IndexOf returns the first sample with this grade, so among equal grades the one
                ' nearest the segment start wins.
                If GenDouble.RoundTo(ChkVal, DecMth) = ExtGrd Then

                    ' Obtain Point
                    Dim EstPntInx As Integer = LstGrd.IndexOf(ChkVal)

                    ' Add Point Conditionally
                    RetPntLst.Add(SegPnts(EstPntInx))

                End If

            End If

        Next

        '
        ' Clean Up
        '
        ' Remove Points Coinciding With the Intersection Point
        '
        For Each CurPnt As Point3d In RetPntLst
            ' Hits within 0.0001 of IntPnt are dropped, so the start point itself is never
            ' returned as an exit.
            If SupExtMath.Distance(IntPnt, CurPnt, False) > 0.0001 Then
                TmpPntLst.Add(CurPnt)
            End If
        Next

        '
        ' Return Final Filtered Points
        '
        Return TmpPntLst


    End Function

    ' Return List of Triangle Slopes for Current Checkpoint
    Public Function GradeRange(ByVal ChkPnt As Point3d, ByVal ExtGrd As Double) As List(Of Double)

        ' Create Return Variable
        Dim RetVar As New List(Of Double)

        '
        ' Inerpolation Method
        '

        ' Create Return Grade Variables
        Dim MinGrd As Double = Double.MaxValue
        Dim MaxGrd As Double = Double.MinValue

        ' Obtain Intrapolated Grades
        Dim Bpnt As Point3d
        Dim Grd As Double
        ' Each side is sampled at steps of 0.05 of its 2D length. The result always holds two
        ' entries: the minimum grade, then the maximum.
        For Each Seg As Segment In Segments

            ' Initialize Variables
            Bpnt = New Point3d
            Grd = 0

            ' Obtain Segment Length
            Dim MinRse As Double = Seg.Length2D

            ' Obtain Segment Grades
            For Seg1 As Double = 0 To 1 Step 0.05

                ' Obtain Point on Segment 
                Bpnt = SupExtMath.PntOnLine(Seg.BegPnt, Seg.EndPnt, MinRse * Seg1)

                ' Obtain Grade Between Points
                Grd = SupExtMath.GradePerc(ChkPnt, Bpnt)

                ' Evaluate Minimum Grade
                MinGrd = Math.Min(MinGrd, Grd)

                ' Evaluate Maximum Grade
                MaxGrd = Math.Max(MaxGrd, Grd)

            Next

        Next

        ' Add Grades to Return Variable
        RetVar.Add(MinGrd)
        RetVar.Add(MaxGrd)

        ' Return List of Grades
        Return RetVar

    End Function

    ' Determine If Test Ed Triangle Intersects With Line Segment
    ' This is using a Plane - Ray Intersection Method
    Public Function Intersect(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Point3d

        ' Obtain Intersect Data
        Dim IntPnt As New Point3d
        Dim IntRst As Integer = SupExtMath.RayPlaneIntersect(BegPnt, EndPnt, _P1, _P2, _P3, IntPnt)
        ' The origin is returned when there is no hit, so a real hit at the origin cannot be told
        ' apart from a miss.
        If IntRst = 1 Then Return IntPnt

        ' Code Emergency
        Return New Point3d

    End Function

    ' Determine If Test Ed Triangle Intersects With Secondary Triangle
    Public Function Intersections(ByVal SecTri As Triangle) As List(Of Point3d)

        ' Create Return Variable
        Dim RetPnts As New List(Of Point3d)

        '
        ' Obtain Intersection With Face Entity (ACAD Needed)
        '
        Using FceEntPri As New Autodesk.AutoCAD.DatabaseServices.Face _
            (_P1, _P2, _P3, True, True, True, True)

            ' ... and again for the second triangle
            Using FceEntSec As New Autodesk.AutoCAD.DatabaseServices.Face _
            (SecTri.PointA, SecTri.PointB, SecTri.PointC, True, True, True, True)

                ' Create Intesection Point
                Dim IntPnts As New Autodesk.AutoCAD.Geometry.Point3dCollection

                ' Bounce triangles off of eachother
                FceEntPri.IntersectWith(FceEntSec, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands, IntPnts, IntPtr.Zero, IntPtr.Zero)

                ' Store Intersection Point
                RetPnts = SupExtPntCollection.ToList3D(IntPnts)

            End Using

        End Using

        ' Return Intersect Point
        Return RetPnts

    End Function

    ' Return Maximum Elevation of Face
    Public Function MaxElev() As Double

        ' Create Return Variable
        Dim RetVal As Double = Double.MinValue

        ' Evaluate Maximum Elevation
        RetVal = Math.Max(_P1.Z, RetVal)
        ' Double.MinValue is only a seed; any vertex elevation replaces it.
        RetVal = Math.Max(_P2.Z, RetVal)
        RetVal = Math.Max(_P3.Z, RetVal)

        ' Return Value
        Return RetVal

    End Function

    ' Return Minimum Elevation of Face
    Public Function MinElev() As Double

        ' Create Return Variable
        Dim RetVal As Double = Double.MaxValue

        ' Evaluate Minimum Elevation
        RetVal = Math.Min(_P1.Z, RetVal)
        RetVal = Math.Min(_P2.Z, RetVal)
        RetVal = Math.Min(_P3.Z, RetVal)

        ' Return Value
        Return RetVal

    End Function

#End Region

End Class
