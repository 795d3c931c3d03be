' Builds AutoCAD CircularArc3d objects from common arc inputs (chord, delta, radius, arc length,
' tangent length, bulge) by reducing each case to three points the arc passes through: start,
' middle and end. Most builders first solve for the missing radius or central angle in degrees.
' They then pass a start point, a back point that fixes the incoming tangent direction, the angle,
' the radius and a turn direction to CalcCommon, which places the centre and rotates the start
' about it. CenterEnds, ChordBulge and ChordTangent keep the given chord ends and work out only
' the middle point themselves.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Module CircularArcBy
    Public Function CenterEnds(ByVal BegPnt As Point3d, ByVal CenPnt As Point3d, ByVal EndPnt As Point3d) As CircularArc3d
        Dim MidPnt As Point3d
        Dim TmpLst As New List(Of Double)

        TmpLst.Add(Distance(CenPnt, BegPnt, False))
        TmpLst.Add(Distance(CenPnt, EndPnt, False))

        ' The ends are kept as given and only the middle point is derived. It lies on the ray from
        ' the centre through the chord midpoint, at the mean of the two centre-to-end distances,
        ' so ends slightly off a common radius still give an arc through both.
        MidPnt = HalfWayTo(BegPnt, EndPnt)
        MidPnt = PntPolar(CenPnt, Azimuth(CenPnt, MidPnt), GenDouble.Average(TmpLst), Double.MinValue)

        Return New CircularArc3d(BegPnt, MidPnt, EndPnt)
    End Function

    ''' <summary>
    ''' The bulge is the tangent of a quarter of the central angle, so the angle is 4·atan|bulge|
    ''' and the radius is chord / (2·sin(angle/2)); bulge 1 gives 180° and a radius of half the
    ''' chord. The bulge's sign is dropped, so the side comes only from TrnDir, and a bulge of 0
    ''' makes the sine zero in the divisor.
    ''' </summary>
    Public Function BulgeChord(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal BulFac As Double, ByVal ChdDis As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        Dim IntAng As Double
        Dim ArcRad As Double = Math.Abs(ChdDis / 2 / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2))
        Dim PntArr As List(Of Point3d)

        IntAng = Rad2Deg(Math.Atan(Math.Abs(BulFac)) * 4)
        PntArr = CalcCommon(BegPnt, BakPnt, IntAng, ArcRad, TrnDir)

        Return New CircularArc3d(PntArr(0), PntArr(1), PntArr(2))
    End Function

    ''' <summary>
    ''' The ends are fixed and the middle point is offset from the chord midpoint by the middle
    ''' ordinate R·(1 − cos(Δ/2)). The offset goes to the +90° side of the chord bearing for
    ''' counter-clockwise and the +270° side for clockwise. Chord 10 with bulge 1 gives Δ 180°, R 5
    ''' and an offset of 5. A zero bulge returns Nothing.
    ''' </summary>
    Public Function ChordBulge(ByVal ChdBeg As Point3d, ByVal ChdEnd As Point3d, ByVal BulFac As Double, ByVal ArcDir As ExtCircularArc.ArcDirection) As CircularArc3d
        Dim Radius As Double
        Dim DelAngR As Double
        Dim CircCHord As Double
        Dim TmpAzm As Double
        Dim MidPnt As Point3d
        Dim NewPnt As Point3d
        Dim MidOrd As Double

        If BulFac <> 0 Then
            TmpAzm = Azimuth(ChdBeg, ChdEnd)
            CircCHord = Distance(ChdBeg, ChdEnd, False)
            MidPnt = HalfWayTo(ChdBeg, ChdEnd)
            DelAngR = Math.Atan(Math.Abs(BulFac)) * 4
            Radius = CircCHord / (2 * Math.Sin(DelAngR / 2))
            MidOrd = Radius * (1 - Math.Cos(DelAngR / 2))
            NewPnt = Nothing
            If ArcDir = ExtCircularArc.ArcDirection.CounterClockWise Then
                NewPnt = PntPolar(MidPnt, Azimuth(ChdBeg, ChdEnd) + 90, MidOrd, Double.MinValue)
            ElseIf ArcDir = ExtCircularArc.ArcDirection.ClockWise Then
                NewPnt = PntPolar(MidPnt, Azimuth(ChdBeg, ChdEnd) + 270, MidOrd, Double.MinValue)
            End If
            Return New CircularArc3d(ChdBeg, NewPnt, ChdEnd)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The radius comes from chord and delta in degrees as R = c / (2·sin(Δ/2)); chord 10 with Δ
    ''' 60° gives R 10.
    ''' </summary>
    Public Function ChordDelta(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal ChdDis As Double, ByVal IntAng As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        Dim ArcRad As Double
        Dim PntArr As List(Of Point3d)

        ArcRad = ChdDis / (2 * Math.Sin(Deg2Rad(IntAng) / 2))
        PntArr = CalcCommon(BegPnt, BakPnt, IntAng, ArcRad, TrnDir)

        Return New CircularArc3d(PntArr(0), PntArr(1), PntArr(2))
    End Function

    Public Function ChordRadius(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal ChdDis As Double, ByVal RadVal As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        Dim IntDeg As Double
        Dim PntArr As List(Of Point3d)
        Dim ArcDis As Double
        Dim BrgCom As Double = IIf(TrnDir = ExtCircularArc.TurnDirection.Right, 90, 270)

        ' The central angle comes from chord and radius as arc length 2R·asin(c/2R) divided by R,
        ' which is 2·asin(c/2R); chord 10 with radius 10 gives 60°. A chord longer than the
        ' diameter puts the asin argument above 1.
        ArcDis = 2 * RadVal * ArcSin(ChdDis / (2 * RadVal))
        IntDeg = DivideBy(ArcDis, RadVal).ToDegrees
        PntArr = CalcCommon(BegPnt, BakPnt, IntDeg, RadVal, TrnDir)

        Return New CircularArc3d(PntArr(0), PntArr(1), PntArr(2))
    End Function

    ''' <summary>
    ''' The arc is fixed by its chord plus TanPnt, a point on the tangent line through one end;
    ''' BegEnd "B" picks the start and any other text picks the end.
    ''' </summary>
    Public Function ChordTangent(ByVal ChdBeg As Point3d, ByVal ChdEnd As Point3d, ByVal TanPnt As Point3d, ByVal BegEnd As String) As CircularArc3d
        Dim MidPnt As Point3d
        Dim Radius As Double
        Dim DelAngR As Double
        Dim CircCHord As Double
        Dim TmpAzm As Double
        Dim IntPnt As Point3d
        Dim CirCen As Point3d
        Dim IntCnt As Integer
        Dim ComAng As Double
        Dim MidOrd As Double
        Dim StaPnt As Point3d
        Dim BndPnt As Point3d

        TmpAzm = Azimuth(ChdBeg, ChdEnd)
        CircCHord = Distance(ChdBeg, ChdEnd, False)
        MidPnt = HalfWayTo(ChdBeg, ChdEnd)
        ' CirCen here is only a point one unit off the midpoint, so MidPnt→CirCen traces the
        ' chord's perpendicular bisector. That bisector is intersected with the tangent line from
        ' TanPnt to the chosen end.
        CirCen = PntPolar(MidPnt, TmpAzm + 90, 1, Double.MinValue)
        StaPnt = IIf(BegEnd = "B", ChdBeg, ChdEnd)
        IntCnt = PntIntDirDir(MidPnt, CirCen, TanPnt, StaPnt, IntPnt)

        ' With no intersection the method returns Nothing. Otherwise the middle point is placed
        ' from the chord midpoint toward the intersection, at the middle ordinate for the
        ' resulting delta.
        If IntCnt > 0 Then
            ComAng = Angle3P(IntPnt, ChdBeg, ChdEnd, True)
            ' The angle Angle3P reports is folded into the central angle: values above 180 lose
            ' 180, and others are subtracted from 180.
            ComAng = IIf(ComAng > 180, ComAng - 180, 180 - ComAng)
            DelAngR = ComAng.ToRadians
            Radius = CircCHord / (2 * Math.Sin(DelAngR / 2))
            MidOrd = Radius * (1 - Math.Cos(DelAngR / 2))
            BndPnt = PntPolar(MidPnt, Azimuth(MidPnt, IntPnt), MidOrd, Double.MinValue)
            Return New CircularArc3d(ChdBeg, BndPnt, ChdEnd)
        Else
            Return Nothing
        End If
    End Function

    Public Function DeltaLength(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal IntAng As Double, ByVal ArcLen As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        Dim RadVal As Double
        Dim PntArr As List(Of Point3d)

        ' R = L / Δ in radians; a 90° delta with length 15.708 gives R 10.
        RadVal = ArcLen / Deg2Rad(IntAng)
        PntArr = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)

        Return New CircularArc3d(PntArr(0), PntArr(1), PntArr(2))
    End Function

    Public Function DeltaRadius(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal IntAng As Double, ByVal RadVal As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        Dim PntArr As List(Of Point3d)

        PntArr = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)

        Return New CircularArc3d(PntArr(0), PntArr(1), PntArr(2))
    End Function

    Public Function DeltaTangent(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal IntAng As Double, ByVal TanLen As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        Dim RadVal As Double
        Dim PntArr As List(Of Point3d)

        ' The tangent length is R·tan(Δ/2), so R = T / tan(Δ/2), written as sine over cosine; 90°
        ' with T 10 gives R 10.
        RadVal = TanLen / (Math.Sin(Deg2Rad(IntAng) / 2) / Math.Cos(Deg2Rad(IntAng) / 2))
        PntArr = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)

        Return New CircularArc3d(PntArr(0), PntArr(1), PntArr(2))
    End Function

    Public Function LengthRadius(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal ArcLen As Double, ByVal RadVal As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        ' Δ = L / R in radians, converted to degrees for CalcCommon; L 15.708 with R 10 gives 90°.
        Dim IntAng As Double = Rad2Deg(ArcLen / RadVal)
        Dim PntArr As List(Of Point3d)

        PntArr = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)

        Return New CircularArc3d(PntArr(0), PntArr(1), PntArr(2))
    End Function

    Public Function RadiusTangent(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal RadVal As Double, ByVal TanLen As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        ' Δ = 2·atan(T/R) in degrees; T 10 with R 10 gives 90°.
        Dim IntDeg As Double = Rad2Deg(2 * Math.Atan(TanLen / RadVal))
        Dim PntArr As List(Of Point3d)

        PntArr = CalcCommon(BegPnt, BakPnt, IntDeg, RadVal, TrnDir)

        Return New CircularArc3d(PntArr(0), PntArr(1), PntArr(2))
    End Function

    '######################################################################################################################################
    '##########  Common Calculations.  No need for exposure so these are mark at Private 
    '######################################################################################################################################
    Private Function CalcCommon(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal IntAng As Double, ByVal RadVal As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As List(Of Point3d)
        ' The centre sits one radius from BegPnt, at right angles to the incoming tangent
        ' BakPnt→BegPnt: at +90° for Right and +270° for Left.
        Dim CirBeg As Double = IIf(TrnDir = ExtCircularArc.TurnDirection.Right, 90, 270)
        Dim CirCen As Point3d = PntPolar(BegPnt, Azimuth(BakPnt, BegPnt) + CirBeg, RadVal, Double.MinValue)
        Dim ArcLen As Double = IntAng.ToRadians * RadVal
        Dim MidPnt As Point3d
        Dim EndPnt As Point3d
        Dim CirAzm As Double = Azimuth(CirCen, BegPnt)

        ' Seen from the centre, the middle and end points are the start bearing turned by half and
        ' by all of the delta. The turn is added for Right and subtracted for Left, which makes
        ' the arc leave BegPnt along the incoming direction. Any other TrnDir leaves both points
        ' at Point3d's default.
        If TrnDir = ExtCircularArc.TurnDirection.Right Then
            MidPnt = PntPolar(CirCen, CirAzm + (IntAng * 0.5), RadVal, Double.MinValue)
            EndPnt = PntPolar(CirCen, CirAzm + (IntAng * 1.0), RadVal, Double.MinValue)
        ElseIf TrnDir = ExtCircularArc.TurnDirection.Left Then
            MidPnt = PntPolar(CirCen, CirAzm - (IntAng * 0.5), RadVal, Double.MinValue)
            EndPnt = PntPolar(CirCen, CirAzm - (IntAng * 1.0), RadVal, Double.MinValue)
        End If

        ' The order start, middle, end is what every caller relies on when passing items 0, 1 and
        ' 2 straight to the CircularArc3d constructor.
        Dim ReturnArr(2) As Point3d
        ReturnArr(0) = BegPnt
        ReturnArr(1) = MidPnt
        ReturnArr(2) = EndPnt

        Return New List(Of Point3d)(ReturnArr)
    End Function
End Module
