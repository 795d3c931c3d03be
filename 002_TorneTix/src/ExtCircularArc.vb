' Extension functions for AutoCAD's CircularArc2d and CircularArc3d geometry that compute curve
' elements (length, chord, tangent, external distance, middle ordinate, bulge, degree of curve,
' areas, grade), offset arcs, sample points along them, fit an arc to weighted points and build
' Arc database entities. Nearly every formula reads EndAngle as the arc's included angle, so
' results hold when StartAngle is zero. Direction tests pass a start, middle and end triple from
' ArcMidPoint to SupExtPoint3d.Clockwise, and BulgeFactor, Offset and ToArc2D depend on that test.
' Two parsers map a bulge sign or a text code to the direction enums.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

'ExtCircularArc Module
Public Module ExtCircularArc

    Public Enum TurnDirection : Right = 1 : Left = -1 : End Enum
    Public Enum ArcDirection : ClockWise = 1 : CounterClockWise = -1 : End Enum

#Region " Methods : Extension of acad Classes "

    'Methods : Extension of Acad Database Class ' CircularArc2d,CircularArc3d : DotNet ' Arc : Acad
    'NOTE: See Obj.Rel.Extensions.vb for Elevation Dependent Methods

#Region " Methods : Only For CircularArc2d "
    ''' <summary>
    ''' Length is sweep times radius: R = 10 and EndAngle = π/2 give 15.708.
    ''' </summary>
    Public Function ArcLength(ByVal CirArc As CircularArc2d) As Double

        ArcLength = CirArc.EndAngle * CirArc.Radius

    End Function
    Public Function ArcMidPoint(ByVal CirArc As CircularArc2d) As Point2d

        ' Half the sweep lands on the middle of the arc.
        ArcMidPoint = CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)

    End Function
    Public Function BulgeFactor(ByVal CirArc As CircularArc2d) As Double

        ' Bulge is the tangent of a quarter of the sweep, so a semicircle (π) gives tan(π/4) = 1.
        ' When Clockwise reports true, the value goes through Inverted.
        BulgeFactor = Math.Tan(CirArc.EndAngle * 0.25)
        If Clockwise(CirArc) Then BulgeFactor = Inverted(BulgeFactor)

    End Function
    Public Function ChordAzimuth(ByVal CirArc As CircularArc2d) As Double

        ChordAzimuth = Azimuth(CirArc.StartPoint.To3D, CirArc.EndPoint.To3D)

    End Function
    Public Function ChordDistance(ByVal CirArc As CircularArc2d) As Double

        ' Chord is 2R·sin(θ/2): R = 10 and θ = π/2 give 14.142.
        ChordDistance = 2.0# * CirArc.Radius * Math.Sin(CirArc.EndAngle * 0.5)

    End Function
    Public Function Clockwise(ByVal CirArc As CircularArc2d) As Boolean

        ' Lifting the 2D points to 3D lets the same three-point turn test serve both arc kinds.
        Dim PntArr() As Point3d = {CirArc.StartPoint.To3D, ArcMidPoint(CirArc).To3D, CirArc.EndPoint.To3D}
        Clockwise = SupExtPoint3d.Clockwise(New List(Of Point3d)(PntArr))

    End Function
    Public Function CurveDirection(ByVal CirArc As CircularArc2d) As Double

        ' Gives the radial direction from the center to the arc's midpoint, which is the side the
        ' arc bows toward.
        CurveDirection = Azimuth(CirArc.Center.To3D, CirArc.EvaluatePoint(CirArc.EndAngle * 0.5).To3D)

    End Function
    Public Function ExternalDistance(ByVal CirArc As CircularArc2d) As Double

        ' At a half circle, cos(π/2) is zero and the secant below would blow up, so zero is
        ' returned there.
        If FuzzEqual(CirArc.EndAngle, Math.PI, 0.00000001) Then Return 0.0#
        ' R·(sec(θ/2) − 1): R = 10 and θ = π/2 give 10·(1.4142 − 1) = 4.142.
        ExternalDistance = CirArc.Radius * ((1.0# / Math.Cos(CirArc.EndAngle * 0.5)) - 1)

    End Function
    Public Function InteriorAngle(ByVal CirArc As CircularArc2d) As Double

        InteriorAngle = CirArc.EndAngle

    End Function
    Public Function MiddleOrdinate(ByVal CirArc As CircularArc2d) As Double

        ' R·(1 − cos(θ/2)): R = 10 and θ = π/2 give 2.929.
        MiddleOrdinate = CirArc.Radius * (1.0# - Math.Cos(CirArc.EndAngle * 0.5))

    End Function
    Public Function Offset(ByVal CirArc As CircularArc2d, ByVal OfsDis As Double) As CircularArc2d

        ' Keeps the center, angles, reference vector and turn direction, and changes only the
        ' radius. A positive OfsDis moves the arc away from the center.
        Offset = New CircularArc2d(CirArc.Center, _
        CirArc.Radius + OfsDis, CirArc.StartAngle, CirArc.EndAngle, _
        CirArc.ReferenceVector, Clockwise(CirArc))

    End Function
    Public Function TangentLength(ByVal CirArc As CircularArc2d) As Double

        ' Equals |R·tan(θ/2)|: R = 10 and θ = π/2 give 10.
        TangentLength = Math.Abs(Math.Sin(CirArc.EndAngle * 0.5) / Math.Cos(CirArc.EndAngle * 0.5) * CirArc.Radius)

    End Function
    Public Function ToArc(ByVal CirArc As CircularArc2d) As Arc

        ' Copies the start and end angles straight onto the entity. The reference vector and turn
        ' direction are not used.
        ToArc = New Arc(CirArc.Center.To3D, CirArc.Radius, CirArc.StartAngle, CirArc.EndAngle)

    End Function
#End Region

#Region " Methods : Only For CircularArc3d "
    Public Function ArcCotangent(ByVal CirArc As CircularArc3d) As Double

        ' With b = tan(θ/4), (1/b − b)/2 equals cot(θ/2): θ = π/2 gives b = 0.4142 and (2.4142 −
        ' 0.4142)/2 = 1.
        Dim BulVal As Double = Math.Tan(CirArc.EndAngle * 0.25)
        ArcCotangent = (1.0# / BulVal - BulVal) * 0.5

    End Function
    Public Function ArcLength2D(ByVal CirArc As CircularArc3d) As Double

        ' Drops Z from start, middle and end to build a plan-view arc, so the length ignores any
        ' change in elevation. Using disposes the temporary arc.
        Using CirArc2d As New CircularArc2d(CirArc.StartPoint.To2D, ArcMidPoint(CirArc).To2D, CirArc.EndPoint.To2D)
            Dim PtBStr As Double = CirArc2d.GetParameterOf(CirArc2d.StartPoint)
            Dim PtEStr As Double = CirArc2d.GetParameterOf(CirArc2d.EndPoint)
            ArcLength2D = CirArc2d.GetLength(PtBStr, PtEStr)
        End Using

    End Function
    Public Function ArcLength3D(ByVal CirArc As CircularArc3d) As Double

        ' Measures along the curve between the stored angles with a tolerance of 1e-8.
        ArcLength3D = CirArc.GetLength(CirArc.StartAngle, CirArc.EndAngle, 0.00000001)

    End Function
    Public Function ArcMidPoint(ByVal CirArc As CircularArc3d) As Point3d

        ArcMidPoint = CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)

    End Function
    Public Function BeginAzimuth(ByVal CirArc As CircularArc3d) As Double

        BeginAzimuth = Azimuth(CirArc.Center, CirArc.StartPoint)

    End Function
    Public Function BulgeFactor(ByVal CirArc As CircularArc3d) As Double

        BulgeFactor = Math.Tan(CirArc.EndAngle * 0.25)
        If Clockwise(CirArc) Then BulgeFactor = Inverted(BulgeFactor)

    End Function
    Public Function ChordAzimuth(ByVal CirArc As CircularArc3d) As Double

        ChordAzimuth = Azimuth(CirArc.StartPoint, CirArc.EndPoint)

    End Function
    Public Function ChordDistance(ByVal CirArc As CircularArc3d) As Double

        ChordDistance = 2.0# * CirArc.Radius * Math.Sin(CirArc.EndAngle * 0.5)

    End Function
    Public Function ChordMidPoint(ByVal CirArc As CircularArc3d) As Point3d

        ChordMidPoint = HalfWayTo(CirArc.StartPoint, CirArc.EndPoint)

    End Function
    Public Function Clockwise(ByVal CirArc As CircularArc3d) As Boolean

        Dim PntArr() As Point3d = {CirArc.StartPoint, ArcMidPoint(CirArc), CirArc.EndPoint}
        Clockwise = SupExtPoint3d.Clockwise(New List(Of Point3d)(PntArr))

    End Function
    Public Function CurveDirection(ByVal CirArc As CircularArc3d) As Double

        CurveDirection = Azimuth(CirArc.Center, CirArc.EvaluatePoint(CirArc.EndAngle * 0.5))

    End Function
    Public Function DegreeOfCurve(ByVal CirArc As CircularArc3d) As Double

        ' 100 divided by the radius is the angle in radians under a 100-unit arc: R = 1000 gives
        ' 0.1 rad, which Rad2Deg turns into about 5.73.
        DegreeOfCurve = Rad2Deg(100 / CirArc.Radius)

    End Function
    Public Function EndAzimuth(ByVal CirArc As CircularArc3d) As Double

        EndAzimuth = Azimuth(CirArc.Center, CirArc.EndPoint)

    End Function
    Public Function ExternalDistance(ByVal CirArc As CircularArc3d) As Double

        If FuzzEqual(CirArc.EndAngle, Math.PI, 0.00000001) Then Return 0.0#
        ExternalDistance = CirArc.Radius * ((1.0# / Math.Cos(CirArc.EndAngle * 0.5)) - 1)

    End Function
    Public Function InteriorAngle(ByVal CirArc As CircularArc3d) As Double

        InteriorAngle = CirArc.EndAngle

    End Function
    Public Function MiddleOrdinate(ByVal CirArc As CircularArc3d) As Double

        MiddleOrdinate = CirArc.Radius * (1.0# - Math.Cos(CirArc.EndAngle * 0.5))

    End Function
    Public Function Offset(ByVal CirArc As CircularArc3d, ByVal OfsDis As Double) As CircularArc3d

        ' Start, middle and end are each pushed out along their own radial line to R + OfsDis, and
        ' a new arc is built through the three moved points.
        Dim StrPnt As Point3d = PntPolar(CirArc.Center, Azimuth(CirArc.Center, CirArc.StartPoint), CirArc.Radius + OfsDis, Double.MinValue)
        Dim MidPnt As Point3d = PntPolar(CirArc.Center, Azimuth(CirArc.Center, ArcMidPoint(CirArc)), CirArc.Radius + OfsDis, Double.MinValue)
        Dim EndPnt As Point3d = PntPolar(CirArc.Center, Azimuth(CirArc.Center, CirArc.EndPoint), CirArc.Radius + OfsDis, Double.MinValue)
        Offset = New CircularArc3d(StrPnt, MidPnt, EndPnt)

    End Function
    Public Function Point(ByVal CirArc As CircularArc3d, ByVal DisPrm As Double) As Point3d

        ' DisPrm is a fraction of the sweep: 0 gives the start, 0.5 the middle and 1 the end.
        Point = CirArc.EvaluatePoint(CirArc.EndAngle * DisPrm)

    End Function
    Public Function Points(ByVal CirArc As CircularArc3d, Optional ByVal MidOrd As Double = 0.1) As List(Of Point3d)

        Dim Point3dList As New List(Of Point3d)
        Dim PrmInc As Double         'Parameter Increment
        ' SegLen is the arc length of a piece whose middle ordinate equals MidOrd. With R = 100
        ' and MidOrd = 0.1, acos(0.999) = 0.04473 gives 8.945.
        Dim SegLen As Double = CirArc.Radius * 2 * ArcCosine((CirArc.Radius - MidOrd) / CirArc.Radius)         'Segment Length
        ' Fix truncates, so each segment is at least SegLen long.
        PrmInc = CirArc.EndAngle / Fix(ArcLength3D(CirArc) / SegLen)
        ' With θ = π/2 and R = 100, length 157.08 / 8.945 truncates to 17 pieces. Stopping 1e-7
        ' short of EndAngle skips the end, and starting at PrmInc skips the start, so only the 16
        ' interior points are returned.
        For Prm As Double = PrmInc To (CirArc.EndAngle - 0.0000001) Step PrmInc
            Point3dList.Add(CirArc.EvaluatePoint(Prm))
        Next

        Points = Point3dList

    End Function
    Public Function PointOfIntersection(ByVal CirArc As CircularArc3d) As Point3d

        ' Tangents from a half circle or more never meet. Nothing gives the default Point3d.
        If Not (CirArc.EndAngle < Math.PI) Then Return Nothing
        Dim IntDis As Double = CirArc.Radius * ((1.0# / Math.Cos(CirArc.EndAngle * 0.5)) - 1)
        PointOfIntersection = CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)
        ' From the arc midpoint, the point moves outward along the radial line by the external
        ' distance to reach the point where the end tangents cross.
        Return PntPolar(PointOfIntersection, Azimuth(CirArc.Center, PointOfIntersection), IntDis, Double.MinValue)

    End Function
    Public Function SecantArea(ByVal CirArc As CircularArc3d) As Double

        ' Sector area R²θ/2: R = 10 and θ = π/2 give 78.54.
        SecantArea = Math.Abs(CirArc.Radius * CirArc.Radius * CirArc.EndAngle / 2.0#)

    End Function
    Public Function SegmentArea(ByVal CirArc As CircularArc3d) As Double

        ' Area between the arc and its chord, R²(θ − sinθ)/2: R = 10 and θ = π/2 give 28.54.
        SegmentArea = Math.Abs(CirArc.Radius * CirArc.Radius * _
         (CirArc.EndAngle - Math.Sin(CirArc.EndAngle)) / 2.0#)

    End Function
    Public Function Slope(ByVal CirArc As CircularArc3d) As Double

        Dim dEl As Double = (CirArc.EndPoint).Z.Subtract(CirArc.StartPoint.Z)
        ' Grade is the rise over the plan length, so a rise of 2 over 100 gives 0.02. IIf
        ' evaluates both branches, so ArcLength2D runs even when the rise is zero.
        Slope = IIf(dEl.Equals(0.0#), 0.0#, dEl / ArcLength2D(CirArc))

    End Function
    Public Function SetWeighted(ByRef CirArc As CircularArc3d, ByVal PntLst As List(Of Point3d), _
                                ByVal WgtLst As List(Of Double)) As Boolean

        SetWeighted = False
        ' At least four points are needed, giving two or more interior points. On this exit and on
        ' the final fall-through, False is returned and CirArc is left unchanged.
        If Not PntLst.Count > 3 Then Exit Function

        Dim StrPnt As Point3d = PntLst(0)
        Dim EndPnt As Point3d = PntLst(PntLst.Count - 1)

        Dim CirArcLst As New List(Of CircularArc3d)
        For PntInd As Integer = 1 To PntLst.Count - 2
            ' Each candidate arc shares the outer endpoints and passes through one interior point.
            CirArcLst.Add(New CircularArc3d(StrPnt, PntLst(PntInd), EndPnt))
        Next

        Dim RadLst As New List(Of Double)
        Dim YSum As Double = 0.0#
        Dim XSum As Double = 0.0#
        Dim ZSum As Double = 0.0#
        For CirArcInd As Integer = 0 To CirArcLst.Count - 1
            With CirArcLst(CirArcInd)
                ' Weights pair with interior points in order, so WgtLst needs at least
                ' PntLst.Count - 2 entries. The sums are divided by the total of those
                ' weights.
                XSum += .Center.X * WgtLst(CirArcInd)
                YSum += .Center.Y * WgtLst(CirArcInd)
                ZSum += .Center.Z * WgtLst(CirArcInd)
                RadLst.Add(.Radius)
            End With
        Next

        Dim CirFacSum As Double = WgtLst.Take(CirArcLst.Count).Sum

        Dim CenPntYOff As Double = YSum / CirFacSum
        Dim CenPntXOff As Double = XSum / CirFacSum
        Dim CenPntZOff As Double = ZSum / CirFacSum
        Dim CenterPnt As New Point3d(CenPntXOff, CenPntYOff, CenPntZOff)

        ' The fitted radius is the weighted average of the candidate radii.
        Dim RadOfCur As Double = RadLst.Average(WgtLst)

        Dim ChdMidPnt As Point3d

        Dim PntOnAzm As Point3d
        Dim ArcMidPnt As Point3d
        Dim Azm As Double
        Dim CrcPntOne As Point3d
        Dim CrcPntTwo As Point3d

        ' Circles of the fitted radius around both endpoints give the two possible centers. The
        ' one nearer the weighted-average center is kept.
        If PntIntDisDis(StrPnt, RadOfCur, EndPnt, RadOfCur, CrcPntOne, CrcPntTwo) Then
            Dim InrDisOne As Double = Distance(CenterPnt, CrcPntOne, False)
            Dim InrDisTwo As Double = Distance(CenterPnt, CrcPntTwo, False)
            CenterPnt = IIf(InrDisOne < InrDisTwo, CrcPntOne, CrcPntTwo)
            ChdMidPnt = HalfWayTo(StrPnt, EndPnt)
            ' The radial line through the chord midpoint meets the circle at the middle of the arc
            ' on the far side of the chord from the center.
            Azm = Azimuth(CenterPnt, ChdMidPnt)
            PntOnAzm = PntPolar(CenterPnt, Azm, RadOfCur, Double.MinValue)
            ' Elevation for the new midpoint comes from the two input points nearest to it, so the
            ' fitted arc follows the grade of the data.
            PntLst.SortByDist(PntOnAzm)
            PntOnAzm.SetElevOnGrade(PntLst(0), PntLst(1))
            ArcMidPnt = PntOnAzm
            CirArc = New CircularArc3d(StrPnt, ArcMidPnt, EndPnt)
            Return True
        End If
    End Function
    Public Function TangentLength(ByVal CirArc As CircularArc3d) As Double

        TangentLength = Math.Abs(Math.Sin(CirArc.EndAngle * 0.5) / Math.Cos(CirArc.EndAngle * 0.5) * CirArc.Radius)

    End Function
#End Region

#Region " Methods : Convert "
    Public Function To2D(ByVal CirArc As CircularArc3d) As CircularArc2d

        ' Flattens the center and reference vector to XY and always marks the result
        ' counterclockwise.
        Return New CircularArc2d(CirArc.Center.To2D, _
        CirArc.Radius, CirArc.StartAngle, CirArc.EndAngle, _
        New Vector2d(CirArc.ReferenceVector.X, CirArc.ReferenceVector.Y), False)

    End Function
    Public Function ToArc2D(ByVal CirArc As CircularArc3d) As Arc

        Dim Acd2d As Arc = Nothing
        ' StrPnt holds the center, and the angles below are measured from it to the endpoints in
        ' plan.
        Dim StrPnt As Point3d = CirArc.Center
        Dim ArcPnt As Point3d = CirArc.StartPoint
        Dim EndPnt As Point3d = CirArc.EndPoint
        Acd2d = New Arc
        With Acd2d
            .Center = CirArc.Center
            .Radius = CirArc.Radius

            ' An Arc entity sweeps counterclockwise from StartAngle to EndAngle, so for a
            ' clockwise arc the endpoint angles are swapped.
            If Clockwise(CirArc) Then
                .StartAngle = StrPnt.To2D.GetVectorTo(EndPnt.To2D).Angle
                .EndAngle = StrPnt.To2D.GetVectorTo(ArcPnt.To2D).Angle
            Else
                .StartAngle = StrPnt.To2D.GetVectorTo(ArcPnt.To2D).Angle
                .EndAngle = StrPnt.To2D.GetVectorTo(EndPnt.To2D).Angle
            End If
        End With

        ToArc2D = Acd2d
        ToArc2D.Normal = New Vector3d(0, 0, 1)


    End Function
    Public Function ToArc3D(ByVal CirArc As CircularArc3d) As Arc

        ' The reference vector's angle within the arc's own plane is added to both parameter
        ' angles so they are measured from that plane's axis, as the Arc entity expects.
        Dim Rot As Double = CirArc.ReferenceVector.AngleOnPlane(New Plane(CirArc.Center, CirArc.Normal))
        ToArc3D = New Arc(CirArc.Center, CirArc.Normal, CirArc.Radius, (CirArc.StartAngle + Rot), (CirArc.EndAngle + Rot))

    End Function
#End Region

#Region " Method : Parsers "

    Public Function ArcDirFromBulge(ByVal BulVal As Double) As ArcDirection

        ' A zero bulge matches neither test and returns the default value 0, which is neither
        ' member.
        If BulVal < 0.0# Then Return ArcDirection.ClockWise
        If BulVal > 0.0# Then Return ArcDirection.CounterClockWise

    End Function
    Public Function TurnFromString(ByVal TrnDir As String) As TurnDirection

        ' Only the exact strings listed match. Any other string leaves the default 0.
        Select Case TrnDir
            Case "R", "Right"
                TurnFromString = TurnDirection.Right
            Case "L", "Left"
                TurnFromString = TurnDirection.Left
        End Select

    End Function

#End Region

#End Region

End Module
