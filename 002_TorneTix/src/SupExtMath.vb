Imports System.Math

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports DotNetSupp
Imports Projections

Partial Public Module SupExtMath

    '   Returns the Angle defined by three 3d Points
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Angle3P(ByVal HubPnt As Point3d, ByVal AngPt1 As Point3d, ByVal AngPt2 As Point3d,
            ByVal ClkWis As Boolean) As Double

        ' Angles are swept between azimuths in degrees, giving a result in [0, 360). Example:
        ' azimuths 350 and 10 give 20 clockwise and 340 counterclockwise.
        Dim AziVa1 As Double = SupExtMath.Azimuth(HubPnt, AngPt1)
        Dim AziVa2 As Double = SupExtMath.Azimuth(HubPnt, AngPt2)

        If ClkWis Then
            If AziVa2 < AziVa1 Then AziVa2 += 360
            Angle3P = AziVa2 - AziVa1
        Else
            If AziVa2 > AziVa1 Then AziVa1 += 360
            Angle3P = AziVa1 - AziVa2
        End If

    End Function

    '   Returns the Interior Angle defined by three 3d Points
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AngleInt(ByVal HubPnt As Point3d, ByVal AngPt1 As Point3d, ByVal AngPt2 As Point3d) As Double

        Dim RadVal As Double = 0

        '   to mid point
        Dim TemAdj As Double = SupExtMath.Distance(HubPnt, AngPt2)
        ' The angle at HubPnt lies opposite the side between the two outer points, so the result
        ' runs from 0 to 180 degrees. Example: sides 3 and 4 with 5 opposite give 90.
        Dim TemOpp As Double = SupExtMath.Distance(AngPt1, AngPt2)
        '   to end point
        Dim TemHyp As Double = SupExtMath.Distance(HubPnt, AngPt1)

        '   Law of Cosines
        RadVal = GenMath.ArcCosine((TemOpp ^ 2 - TemAdj ^ 2 - TemHyp ^ 2) / (-2 * TemAdj * TemHyp))

        AngleInt = RadVal.ToDegrees()

    End Function

    ''' <summary>
    ''' Radians counterclockwise from +X, in [0, 2π). Coincident points fall into the vertical
    ''' branch and return 3π/2. Example: (0,0) to (-1,-1) gives π/4 + π = 5π/4.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AngleMath(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double

        '   Returns the Angle of the Line
        If BegPnt.X = EndPnt.X Then
            If (BegPnt.Y < EndPnt.Y) Then
                AngleMath = PI / 2
            Else
                AngleMath = 3 * PI / 2
            End If
        Else
            AngleMath = Atan((EndPnt.Y - BegPnt.Y) / (EndPnt.X - BegPnt.X))
            If BegPnt.X > EndPnt.X Then
                AngleMath += PI
            Else
                If AngleMath < 0 Then AngleMath += 2 * PI
            End If
        End If

    End Function

    ''' <summary>
    ''' Same rule as the Point3d overload, taking raw coordinates.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AngleMath(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double

        '   Returns the Angle of the Line

        AngleMath = 0

        If X1 = X2 Then
            If (Y1 < Y2) Then
                AngleMath = PI / 2
            Else
                AngleMath = 3 * PI / 2
            End If
        Else
            AngleMath = Atan((Y2 - Y1) / (X2 - X1))
            If X1 > X2 Then
                AngleMath += PI
            Else
                If AngleMath < 0 Then AngleMath += 2 * PI
            End If
        End If

    End Function

    ''' <summary>
    ''' Degrees clockwise from north (+Y), in [0, 360); coincident points return 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Azimuth(ByVal Point1 As Point3d, ByVal Point2 As Point3d) As Double

        Azimuth = 0

        Dim DifX As Double = 0, DifY As Double = 0

        DifX = Point2.X - Point1.X
        DifY = Point2.Y - Point1.Y

        If DifY <> 0 AndAlso DifX <> 0 Then

            ' Example: DifX -1 and DifY 1 give 90 - (-45) = 135, and the west-side shift makes it
            ' 315.
            Azimuth = 90 - Math.Atan(DifY / DifX) * (180 / Math.PI)

            ' Adjust from azimuth quadrant
            If DifX < 0 Then Azimuth = Azimuth + 180

        Else

            If DifY > 0 AndAlso DifX = 0 Then
                Azimuth = 0
            ElseIf DifY < 0 AndAlso DifX = 0 Then
                Azimuth = 180
            ElseIf DifY = 0 AndAlso DifX < 0 Then
                Azimuth = 270
            ElseIf DifY = 0 AndAlso DifX > 0 Then
                Azimuth = 90
            End If

        End If

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function AzimuthMiddle(ByVal HubPnt As Point3d, ByVal BakPnt As Point3d, ByVal ForPnt As Point3d,
            ByVal ClkWis As Boolean) As Double

        AzimuthMiddle = -1

        Dim AziBak As Double = SupExtMath.Azimuth(HubPnt, BakPnt)
        Dim AziFor As Double = SupExtMath.Azimuth(HubPnt, ForPnt)

        ' HalAng is the whole angle swept in the opposite sense and is halved below. Example:
        ' clockwise, back at 0 and forward at 90 give HalAng 270 and a middle of 90 + 135 = 225.
        Dim HalAng As Double = Angle3P(HubPnt, BakPnt, ForPnt, Not ClkWis)

        If ClkWis Then
            AzimuthMiddle = GenMath.AzimuthNormal(GenDouble.Add(AziFor, GenDouble.DivideBy(HalAng, 2)))
        Else
            AzimuthMiddle = GenMath.AzimuthNormal(GenDouble.Add(AziBak, GenDouble.DivideBy(HalAng, 2)))
        End If

    End Function

    ''' <summary>
    ''' Horizontal by default; Use3D adds the Z difference. Passing a Double as the third argument
    ''' selects the bulge overload instead.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Distance(ByVal Point1 As Point3d, ByVal Point2 As Point3d, Optional Use3D As Boolean = False) _
            As Double

        Dim SquareY As Double = 0.0
        Dim SquareX As Double = 0.0
        Dim RootSum As Double = 0.0
        Dim Rise As Double = 0.0
        Dim Runn As Double = 0.0

        Runn = Point2.X - Point1.X
        Rise = Point2.Y - Point1.Y

        If Use3D = False Then

            SquareY = Rise * Rise
            SquareX = Runn * Runn

            RootSum = System.Math.Sqrt(SquareY + SquareX)

            Return RootSum

        Else

            Dim SquareZ As Double = 0.0
            Dim ThreeD As Double = 0.0

            ThreeD = Point2.Z - Point1.Z


            SquareY = Rise * Rise
            SquareX = Runn * Runn
            SquareZ = ThreeD * ThreeD

            RootSum = System.Math.Sqrt(SquareY + SquareX + SquareZ)

            Return RootSum

        End If

    End Function

    ''' <summary>
    ''' Arc length from chord and bulge: the included angle is 4·atan|b| and the radius is half the
    ''' chord over sin of half that angle. Example: chord 10 with bulge 1 gives angle π, radius 5
    ''' and length ≈15.708. A bulge of 0 returns the chord.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Distance(ByVal Point1 As Point3d, ByVal Point2 As Point3d, ByVal BulFac As Double) As Double

        '   Returns the Horizontal Distance with a Bulge Factor
        Dim ZerVal As Double = Point2.X - Point1.X
        Dim OneVal As Double = Point2.Y - Point1.Y
        Distance = Sqrt(OneVal * OneVal + ZerVal * ZerVal)

        If Not BulFac = 0 Then

            '   Included Angle
            Dim ArcLen As Double = Math.Atan(Math.Abs(BulFac)) * 4
            '   Radius
            Dim ArcRad As Double = Math.Abs(Distance * 0.5 / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2))

            Distance = Math.Abs(ArcLen * ArcRad)

        End If

    End Function

    ''' <summary>
    ''' Rise over horizontal run, times 100. Example: a rise of 2 over 50 gives 4. Points coincident
    ''' in plan give 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GradePerc(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double

        '   Returns the Grade % of the Line
        GradePerc = 0.0
        '   Elevation Difference
        Dim TemAdj As Double = EndPnt.Z - BegPnt.Z
        '   Horizontal Distance
        Dim TemHyp As Double = SupExtMath.Distance(BegPnt, EndPnt)
        If TemHyp <> 0 Then
            GradePerc = (TemAdj / TemHyp) * 100
        Else
            GradePerc = 0
        End If

    End Function

    ''' <summary>
    ''' Each axis must differ by strictly less than ErrDis, so the tolerance region is a box rather
    ''' than a sphere. Z is checked only when ConElv is set.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function PntEqual(ByVal ChkPt1 As Point3d, ByVal ChkPt2 As Point3d, ByVal ConElv As Boolean,
            Optional ByVal ErrDis As Double = 0.00000001) As Boolean

        Dim RetPnt As Boolean

        If System.Math.Abs(ChkPt1.X - ChkPt2.X) < ErrDis Then

            If System.Math.Abs(ChkPt1.Y - ChkPt2.Y) < ErrDis Then

                If ConElv Then

                    If System.Math.Abs(ChkPt1.Z - ChkPt2.Z) < ErrDis Then
                        RetPnt = True
                    End If

                Else
                    RetPnt = True

                End If

            End If

        End If

        Return RetPnt

    End Function

    ''' <summary>
    ''' Crossing-number test: a ray to the right of ChkPnt that crosses the boundary an odd number
    ''' of times means inside. Points outside BndExt are rejected before any edge is tested.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function PntInPoly(ByVal ChkPnt As Point3d, ByVal BndExt As Extents3d, ByVal PntLst As List(Of Point3d),
            Optional CntEdg As Boolean = False) As Boolean

        Dim IntPnt As New Point3d
        Dim HrzPnt As New Point3d

        Dim IntCnt As UInteger
        Dim IncCnt As UInteger

        PntInPoly = False

        '   Encompasses the following:  NE, NW, SE, and SW
        If SupExtExtents3d.Encloses(BndExt, ChkPnt, True) Then

            IntCnt = 0
            IncCnt = 0

            '   Create a New List of Points to work with and verify that the last point = first point
            Dim TemLst As New List(Of Point3d)

            ' The points are copied so that closing the ring leaves the caller's list untouched.
            TemLst.AddRange(PntLst)

            TemLst = SupExtPoint3d.Closed(TemLst, True, 0.00000001)

            '   Extend the Horizontal Points to the Outside of the Boundry to Ensure a Proper Intersection
            HrzPnt = New Point3d(BndExt.MaxPoint.X + 10, ChkPnt.Y, 0)

            For PntNum As UInteger = 0 To TemLst.Count - 2

                '   Point can be either IntNone, IntTrue, Parallel, Collinear
                IncCnt = CUInt(SupExtMath.PntIntDirDir(ChkPnt, HrzPnt, TemLst(PntNum),
                    TemLst(PntNum + 1), IntPnt))
                ' A collinear edge counts as one crossing, the same as a proper intersection.
                If IncCnt = IntCodes.IntTrue Or IncCnt = IntCodes.Collinear Then IntCnt += 1
            Next

            If IntCnt Mod 2 = 1 Then

                PntInPoly = True

            ElseIf CntEdg Then

                For Each PntVal As Point3d In TemLst

                    If SupExtMath.PntEqual(ChkPnt, PntVal, False) Then
                        PntInPoly = True
                        Exit Function
                    End If

                Next

                If Not PntInPoly Then

                    For LinNum As UInteger = 0 To TemLst.Count - 2

                        If SupExtMath.PntIsOnLine(TemLst(LinNum), TemLst(LinNum + 1), ChkPnt) Then
                            PntInPoly = True
                            Exit Function
                        End If

                    Next


                End If

            End If

        End If

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function PntIsOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ChkPnt As Point3d,
            Optional ByVal AngFuz As Double = 0.01) As Boolean


        ' On the line means the azimuth from BegPnt is within AngFuz degrees and the horizontal
        ' distance is at most the line's length. Otherwise the default False is returned.
        If GenDouble.FuzzEqual(SupExtMath.Azimuth(BegPnt, EndPnt), SupExtMath.Azimuth(BegPnt, ChkPnt), AngFuz) Then
            '   Point is on the Same Azimuth.  Next check to see if it's horizontal distance is less than the start 
            '   to end point
            If SupExtMath.Distance(BegPnt, ChkPnt) <= SupExtMath.Distance(BegPnt, EndPnt) Then
                '   Now has to be contained within the start to end point limits.  Could have an issue with 
                '   vertical lines.
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Example: (0,0,100) to (30,40,110) with HorDis 25 gives (15,20,105).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function PntOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal HorDis As Double) As Point3d

        '   Returns a point at  'horizontal distance' along from the 'first point'
        '   Can be negative to obtain a point prior to the start point.

        If Not SupExtMath.PntEqual(BegPnt, EndPnt, False) Then

            Dim LinAzm As Double = SupExtMath.Azimuth(BegPnt, EndPnt)
            Dim TerDis As Double = SupExtMath.Distance(BegPnt, EndPnt)

            Dim TemPnt As Point3d = SupExtMath.PntPolar(BegPnt, LinAzm, HorDis)

            Dim dtot As Double = SupExtMath.Distance(BegPnt, EndPnt)

            Return New Point3d(TemPnt.X, TemPnt.Y, BegPnt.Z + ((HorDis / dtot) * (EndPnt.Z - BegPnt.Z)))

        Else

            ' With no horizontal run, the move is vertical by HorDis, upward only when EndPnt is
            ' higher.
            Return New Point3d(BegPnt.X, BegPnt.Y, BegPnt.Z + IIf(EndPnt.Z > BegPnt.Z, HorDis, -HorDis))

        End If

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function PntPolar(ByVal BegPnt As Point3d, ByVal UseAzi As Double, ByVal UseDis As Double,
            Optional ByVal SetElv As Double = Double.MinValue) As Point3d

        '    -----------------------------------------------------------
        '    PURPOSE:  To return a NEW polar coordinate point, given the
        '              start point, direction, and distance.
        '
        '    PARAMETERS:  Start Point
        '                 Direction for polar shot, in degrees from north
        '                 Polar distance
        '                 Optional elevation for new polar point
        '    RETURNS:  New Polar Coordinate
        '    --------------------------------------------------------

        Dim DezY As Double = BegPnt.Y + (UseDis * Math.Cos(UseAzi * (PI / 180)))
        ' The azimuth is measured clockwise from north, so X takes the sine and Y the cosine.
        ' Example: azimuth 90 and distance 10 add 10 to X.
        Dim DezX As Double = BegPnt.X + (UseDis * Math.Sin(UseAzi * (PI / 180)))

        ' Double.MinValue means keep BegPnt's elevation, so that exact value can never be set as
        ' an elevation.
        Dim DezZ As Double = IIf(SetElv > Double.MinValue, SetElv, BegPnt.Z)

        PntPolar = New Point3d(DezX, DezY, DezZ)

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function PntPerpendicular(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal PrjPnt As Point3d) As Point3d

        Dim LinVal As Double = SupExtMath.Distance(BegPnt, EndPnt)
        Dim LinLen As Double = ((PrjPnt.X - BegPnt.X) * (EndPnt.X - BegPnt.X) +
                        (PrjPnt.Y - BegPnt.Y) * (EndPnt.Y - BegPnt.Y)) / LinVal
        ' Elevation is interpolated by the distance from BegPnt to the perpendicular foot of
        ' PrjPnt over the line's horizontal length.
        Dim TemZ As Double = BegPnt.Z + ((LinLen / LinVal) * (EndPnt.Z - BegPnt.Z))

        Dim XNumber As Double = ((EndPnt.Y - BegPnt.Y) * (PrjPnt.X - BegPnt.X) -
                        (EndPnt.X - BegPnt.X) * (PrjPnt.Y - BegPnt.Y))
        Dim YNumber As Double = ((EndPnt.Y - BegPnt.Y) ^ 2 + (EndPnt.X - BegPnt.X) ^ 2)

        ' Same perpendicular-foot formula as SnapPoint; a zero-length line gives NaN.
        Dim DerVar As Double = XNumber / YNumber

        Dim TemX As Double = PrjPnt.X - DerVar * (EndPnt.Y - BegPnt.Y)
        Dim TemY As Double = PrjPnt.Y + DerVar * (EndPnt.X - BegPnt.X)

        Return New Point3d(TemX, TemY, TemZ)

    End Function

    ''' <summary>The lowest and highest coordinates of the points, each axis on its own.</summary>
    Public Sub PntExtents(ByVal PntLst As IEnumerable(Of Point3d), ByRef MinPnt As Point3d, ByRef MaxPnt As Point3d)

        Dim MinX As Double = Double.MaxValue, MinY As Double = Double.MaxValue, MinZ As Double = Double.MaxValue
        Dim MaxX As Double = Double.MinValue, MaxY As Double = Double.MinValue, MaxZ As Double = Double.MinValue
        For Each UsePnt As Point3d In PntLst
            MinX = Min(MinX, UsePnt.X) : MinY = Min(MinY, UsePnt.Y) : MinZ = Min(MinZ, UsePnt.Z)
            MaxX = Max(MaxX, UsePnt.X) : MaxY = Max(MaxY, UsePnt.Y) : MaxZ = Max(MaxZ, UsePnt.Z)
        Next
        MinPnt = New Point3d(MinX, MinY, MinZ)
        MaxPnt = New Point3d(MaxX, MaxY, MaxZ)

    End Sub

    ''' <summary>
    ''' The crossing in plan of the line through BegOne and EndOne with the line through BegTwo and
    ''' EndTwo (both taken as endless), its elevation along the first line. The result is an
    ''' IntCodes value: IntTrue when the crossing lies inside both segments, IntEndOne or IntEndTwo
    ''' when it lies on both at an end of the first or the second, IntNone when it lies beyond
    ''' either, Parallel or Collinear (IntPnt left as it was) when the lines do not cross.
    ''' </summary>
    Public Function PntIntDirDir(ByVal BegOne As Point3d, ByVal EndOne As Point3d, ByVal BegTwo As Point3d, ByVal EndTwo As Point3d,
            ByRef IntPnt As Point3d) As Integer

        Dim DirOneX As Double = EndOne.X - BegOne.X, DirOneY As Double = EndOne.Y - BegOne.Y
        Dim DirTwoX As Double = EndTwo.X - BegTwo.X, DirTwoY As Double = EndTwo.Y - BegTwo.Y
        Dim DenVal As Double = DirOneX * DirTwoY - DirOneY * DirTwoX
        If Abs(DenVal) < 0.000000000001 Then
            ' Parallel lines are one line when the second's start lies on the first.
            Dim OfsCrs As Double = (BegTwo.X - BegOne.X) * DirOneY - (BegTwo.Y - BegOne.Y) * DirOneX
            Return IIf(Abs(OfsCrs) < 0.000000001, CInt(IntCodes.Collinear), CInt(IntCodes.Parallel))
        End If
        Dim ParOne As Double = ((BegTwo.X - BegOne.X) * DirTwoY - (BegTwo.Y - BegOne.Y) * DirTwoX) / DenVal
        Dim ParTwo As Double = ((BegTwo.X - BegOne.X) * DirOneY - (BegTwo.Y - BegOne.Y) * DirOneX) / DenVal
        IntPnt = New Point3d(BegOne.X + DirOneX * ParOne, BegOne.Y + DirOneY * ParOne, BegOne.Z + (EndOne.Z - BegOne.Z) * ParOne)
        Const EdgTol As Double = 0.000000001
        If ParOne < -EdgTol OrElse ParOne > 1 + EdgTol OrElse ParTwo < -EdgTol OrElse ParTwo > 1 + EdgTol Then Return CInt(IntCodes.IntNone)
        If Abs(ParOne) <= EdgTol OrElse Abs(ParOne - 1) <= EdgTol Then Return CInt(IntCodes.IntEndOne)
        If Abs(ParTwo) <= EdgTol OrElse Abs(ParTwo - 1) <= EdgTol Then Return CInt(IntCodes.IntEndTwo)
        Return CInt(IntCodes.IntTrue)

    End Function

    ''' <summary>
    ''' Where the line through RayBeg and RayEnd (endless both ways) meets the triangle Tri1-Tri2-Tri3:
    ''' 1 when it passes through the triangle (edges included), IntPnt then the point; 0 when it
    ''' misses or runs parallel to its plane; 2 when it lies in that plane; -1 for a triangle
    ''' without area or a line without length.
    ''' </summary>
    Public Function RayPlaneIntersect(ByVal RayBeg As Point3d, ByVal RayEnd As Point3d, ByVal Tri1 As Point3d, ByVal Tri2 As Point3d,
            ByVal Tri3 As Point3d, ByRef IntPnt As Point3d) As Integer

        Const SmlVal As Double = 0.00000001
        Dim EdgU As Vector3d = Tri2 - Tri1
        Dim EdgV As Vector3d = Tri3 - Tri1
        Dim NrmVec As Vector3d = EdgU.CrossProduct(EdgV)
        Dim RayDir As Vector3d = RayEnd - RayBeg
        If NrmVec.Length < SmlVal OrElse RayDir.Length < SmlVal Then Return -1
        Dim NumVal As Double = -NrmVec.DotProduct(RayBeg - Tri1)
        Dim DenVal As Double = NrmVec.DotProduct(RayDir)
        If Abs(DenVal) < SmlVal Then Return IIf(Abs(NumVal) < SmlVal, 2, 0)
        Dim HitPnt As Point3d = RayBeg + RayDir * (NumVal / DenVal)
        ' Barycentric test of the hit against the triangle.
        Dim UU As Double = EdgU.DotProduct(EdgU), UV As Double = EdgU.DotProduct(EdgV), VV As Double = EdgV.DotProduct(EdgV)
        Dim HitVec As Vector3d = HitPnt - Tri1
        Dim WU As Double = HitVec.DotProduct(EdgU), WV As Double = HitVec.DotProduct(EdgV)
        Dim DetVal As Double = UV * UV - UU * VV
        Dim ParS As Double = (UV * WV - VV * WU) / DetVal
        Dim ParT As Double = (UV * WU - UU * WV) / DetVal
        If ParS < -SmlVal OrElse ParT < -SmlVal OrElse ParS + ParT > 1 + SmlVal Then Return 0
        IntPnt = HitPnt
        Return 1

    End Function

    ''' <summary>
    ''' The crossings in plan of the circle about CenOne of radius RadOne with the circle about
    ''' CenTwo of radius RadTwo (elevation of CenOne). False, and both left as they were, when the
    ''' circles do not meet or share their centre.
    ''' </summary>
    Public Function PntIntDisDis(ByVal CenOne As Point3d, ByVal RadOne As Double, ByVal CenTwo As Point3d, ByVal RadTwo As Double,
            ByRef IntOne As Point3d, ByRef IntTwo As Point3d) As Boolean

        Dim CenDst As Double = SupExtMath.Distance(CenOne, CenTwo, False)
        If CenDst = 0 OrElse CenDst > RadOne + RadTwo OrElse CenDst < Abs(RadOne - RadTwo) Then Return False
        ' Along the centre line to the chord, then half the chord to each side.
        Dim AloDst As Double = (RadOne ^ 2 - RadTwo ^ 2 + CenDst ^ 2) / (2 * CenDst)
        Dim HafChd As Double = Sqrt(Max(0, RadOne ^ 2 - AloDst ^ 2))
        Dim UnX As Double = (CenTwo.X - CenOne.X) / CenDst, UnY As Double = (CenTwo.Y - CenOne.Y) / CenDst
        Dim MidX As Double = CenOne.X + UnX * AloDst, MidY As Double = CenOne.Y + UnY * AloDst
        IntOne = New Point3d(MidX - UnY * HafChd, MidY + UnX * HafChd, CenOne.Z)
        IntTwo = New Point3d(MidX + UnY * HafChd, MidY - UnX * HafChd, CenOne.Z)
        Return True

    End Function

    ''' <summary>
    ''' The crossings in plan of the line through BegPnt and EndPnt (endless) with the circle about
    ''' CenPnt of radius CirRad: their number (0, 1 for a tangent, 2), set in IntOne and IntTwo in
    ''' the line's direction (elevation of BegPnt).
    ''' </summary>
    Public Function PntIntDirDis(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal CenPnt As Point3d, ByVal CirRad As Double,
            ByRef IntOne As Point3d, ByRef IntTwo As Point3d) As Integer

        Dim LinLen As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
        If LinLen = 0 Then Return 0
        Dim UnX As Double = (EndPnt.X - BegPnt.X) / LinLen, UnY As Double = (EndPnt.Y - BegPnt.Y) / LinLen
        ' The foot of the centre on the line, and half the chord the circle cuts from it.
        Dim FotPar As Double = (CenPnt.X - BegPnt.X) * UnX + (CenPnt.Y - BegPnt.Y) * UnY
        Dim FotX As Double = BegPnt.X + UnX * FotPar, FotY As Double = BegPnt.Y + UnY * FotPar
        Dim CenOfs As Double = SupExtMath.Distance(New Point3d(FotX, FotY, 0), New Point3d(CenPnt.X, CenPnt.Y, 0), False)
        If CenOfs > CirRad + 0.000000001 Then Return 0
        Dim HafChd As Double = Sqrt(Max(0, CirRad ^ 2 - CenOfs ^ 2))
        IntOne = New Point3d(FotX - UnX * HafChd, FotY - UnY * HafChd, BegPnt.Z)
        IntTwo = New Point3d(FotX + UnX * HafChd, FotY + UnY * HafChd, BegPnt.Z)
        Return IIf(HafChd <= 0.000000001, 1, 2)

    End Function

    ''' <summary>True when the points are equal in plan (each axis within 1e-8); as PntEqual with ConElv False.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function PntEqual(ByVal ChkPt1 As Point3d, ByVal ChkPt2 As Point3d) As Boolean

        Return PntEqual(ChkPt1, ChkPt2, False)

    End Function

End Module
