Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Solves a circular curve and gives all its parts. It is built from two known parts and a code
''' (the curve calculator's choices), from three points on the arc, or from the ends and the bulge.
''' Angles are in degrees and azimuths run clockwise from north. BegAzi and EndAzi are the radial
''' azimuths from the centre to the ends (the start and end angles of the arc), BegCen the radial
''' from the begin point in to the centre and CenEnd the one from the centre out to the end. A
''' clockwise curve has a negative bulge and its centre on the right of the chord. CrvSol is False
''' when the parts given make no curve; the other values are then 0.
''' </summary>
Public Class ExtCurveX
    Implements IDisposable

    Public Property CrvSol As Boolean
    Public Property ClkWis As Boolean
    Public Property Radius As Double
    Public Property TotDeg As Double
    Public Property IntAng As Double
    Public Property ArcLen As Double
    Public Property ChdDis As Double
    Public Property TanLen As Double
    Public Property ExtDis As Double
    Public Property MidOrd As Double
    Public Property SegAre As Double
    Public Property SecAre As Double
    Public Property DegCrv As Double
    Public Property ArcCot As Double
    Public Property BulFac As Double
    Public Property BegPnt As Point3d
    Public Property EndPnt As Point3d
    Public Property CenPnt As Point3d
    Public Property ArcMid As Point3d
    Public Property ChdMid As Point3d
    Public Property IntPnt As Point3d
    Public Property BegAzi As Double
    Public Property EndAzi As Double
    Public Property BegCen As Double
    Public Property CenEnd As Double
    Public Property ChdAzi As Double

    ''' <summary>
    ''' Curve from two of its parts. CrvCod names them in the order given: BC bulge and chord, CD
    ''' chord and delta, DL delta and arc length, DR delta and radius, DT delta and tangent, CR chord
    ''' and radius, LR arc length and radius, RT radius and tangent. A negative part turns the
    ''' curve clockwise. Place it with BegPnt, EndPnt and SolvePoints.
    ''' </summary>
    Public Sub New(ByVal CrvCod As String, ByVal FirVar As Double, ByVal SecVar As Double)
        Dim RadVal As Double = 0.0, DelRad As Double = 0.0
        Dim FirAbs As Double = Math.Abs(FirVar), SecAbs As Double = Math.Abs(SecVar)
        ClkWis = FirVar < 0 OrElse SecVar < 0
        Select Case If(CrvCod, "").ToUpper
            Case "BC"
                DelRad = 4.0 * Math.Atan(FirAbs)
                If DelRad > 0 Then RadVal = SecAbs / (2.0 * Math.Sin(DelRad / 2.0))
            Case "CD"
                DelRad = Deg2Rad(SecAbs)
                If DelRad > 0 Then RadVal = FirAbs / (2.0 * Math.Sin(DelRad / 2.0))
            Case "DL"
                DelRad = Deg2Rad(FirAbs)
                If DelRad > 0 Then RadVal = SecAbs / DelRad
            Case "DR"
                DelRad = Deg2Rad(FirAbs)
                RadVal = SecAbs
            Case "DT"
                DelRad = Deg2Rad(FirAbs)
                If DelRad > 0 Then RadVal = SecAbs / Math.Tan(DelRad / 2.0)
            Case "CR"
                RadVal = SecAbs
                If RadVal > 0 AndAlso FirAbs <= 2.0 * RadVal Then DelRad = 2.0 * Math.Asin(FirAbs / (2.0 * RadVal))
            Case "LR"
                RadVal = SecAbs
                If RadVal > 0 Then DelRad = FirAbs / RadVal
            Case "RT"
                RadVal = FirAbs
                If RadVal > 0 Then DelRad = 2.0 * Math.Atan(SecAbs / RadVal)
        End Select
        SolveParts(RadVal, DelRad)
    End Sub

    ''' <summary>
    ''' Curve through three points of the arc: its begin, any point between and its end.
    ''' </summary>
    Public Sub New(ByVal BegPnt As Point3d, ByVal MidPnt As Point3d, ByVal EndPnt As Point3d)
        ' Centre relative to the begin point, in plan.
        Dim Bx As Double = MidPnt.X - BegPnt.X, By As Double = MidPnt.Y - BegPnt.Y
        Dim Cx As Double = EndPnt.X - BegPnt.X, Cy As Double = EndPnt.Y - BegPnt.Y
        Dim DetVal As Double = 2.0 * (Bx * Cy - By * Cx)
        Dim SizVal As Double = Math.Max(Math.Abs(Bx) + Math.Abs(By), Math.Abs(Cx) + Math.Abs(Cy))
        If SizVal = 0.0 OrElse Math.Abs(DetVal) <= 1.0E-12 * SizVal * SizVal Then Exit Sub
        Dim Ux As Double = (Cy * (Bx * Bx + By * By) - By * (Cx * Cx + Cy * Cy)) / DetVal
        Dim Uy As Double = (Bx * (Cx * Cx + Cy * Cy) - Cx * (Bx * Bx + By * By)) / DetVal
        ' A positive determinant means begin, middle and end turn counter-clockwise.
        ClkWis = DetVal < 0
        Dim BegAng As Double = Math.Atan2(-Uy, -Ux), EndAng As Double = Math.Atan2(Cy - Uy, Cx - Ux)
        Dim DelRad As Double = If(ClkWis, BegAng - EndAng, EndAng - BegAng)
        While DelRad <= 0 : DelRad += 2.0 * Math.PI : End While
        Me.BegPnt = BegPnt
        Me.EndPnt = EndPnt
        SolveParts(Math.Sqrt(Ux * Ux + Uy * Uy), DelRad)
        SolvePoints()
    End Sub

    ''' <summary>
    ''' Curve from its ends and the bulge of the segment (0 gives no curve).
    ''' </summary>
    Public Sub New(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal BulVal As Double)
        Me.New("BC", BulVal, Math.Sqrt((EndPnt.X - BegPnt.X) ^ 2 + (EndPnt.Y - BegPnt.Y) ^ 2))
        Me.BegPnt = BegPnt
        Me.EndPnt = EndPnt
        SolvePoints()
    End Sub

    ''' <summary>
    ''' Places the solved curve between BegPnt and EndPnt: centre, arc and chord mid points, the
    ''' tangents' intersection (origin for a curve of 180 degrees or more) and the azimuths. Points
    ''' take the mean elevation of the ends.
    ''' </summary>
    Public Sub SolvePoints()
        If Not CrvSol Then Exit Sub
        Dim ChdX As Double = EndPnt.X - BegPnt.X, ChdY As Double = EndPnt.Y - BegPnt.Y
        Dim ChdLen As Double = Math.Sqrt(ChdX * ChdX + ChdY * ChdY)
        If ChdLen = 0.0 Then Exit Sub
        Dim ElvVal As Double = (BegPnt.Z + EndPnt.Z) / 2.0
        Dim HlfRad As Double = Deg2Rad(TotDeg) / 2.0
        ChdAzi = AzimuthOf(ChdX, ChdY)
        ChdMid = New Point3d((BegPnt.X + EndPnt.X) / 2.0, (BegPnt.Y + EndPnt.Y) / 2.0, ElvVal)
        ' Unit vector square to the chord on the centre's side: left for counter-clockwise.
        Dim SidX As Double = -ChdY / ChdLen, SidY As Double = ChdX / ChdLen
        If ClkWis Then SidX = -SidX : SidY = -SidY
        Dim CenOfs As Double = Radius * Math.Cos(HlfRad)
        CenPnt = New Point3d(ChdMid.X + SidX * CenOfs, ChdMid.Y + SidY * CenOfs, ElvVal)
        ArcMid = New Point3d(CenPnt.X - SidX * Radius, CenPnt.Y - SidY * Radius, ElvVal)
        If HlfRad < Math.PI / 2.0 Then
            Dim IntOfs As Double = Radius / Math.Cos(HlfRad)
            IntPnt = New Point3d(CenPnt.X - SidX * IntOfs, CenPnt.Y - SidY * IntOfs, ElvVal)
        Else
            IntPnt = New Point3d()
        End If
        BegAzi = AzimuthOf(BegPnt.X - CenPnt.X, BegPnt.Y - CenPnt.Y)
        EndAzi = AzimuthOf(EndPnt.X - CenPnt.X, EndPnt.Y - CenPnt.Y)
        BegCen = AzimuthOf(CenPnt.X - BegPnt.X, CenPnt.Y - BegPnt.Y)
        CenEnd = EndAzi
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    ' Fills the parts from the radius and the central angle (radians).
    Private Sub SolveParts(ByVal RadVal As Double, ByVal DelRad As Double)
        If Double.IsNaN(RadVal) OrElse Double.IsNaN(DelRad) OrElse RadVal <= 0 OrElse Double.IsInfinity(RadVal) OrElse
           DelRad <= 0 OrElse DelRad >= 2.0 * Math.PI Then
            CrvSol = False
            Exit Sub
        End If
        Radius = RadVal
        TotDeg = Rad2Deg(DelRad)
        IntAng = TotDeg
        ArcLen = RadVal * DelRad
        ChdDis = 2.0 * RadVal * Math.Sin(DelRad / 2.0)
        TanLen = If(DelRad = Math.PI, 0.0, RadVal * Math.Tan(DelRad / 2.0))
        ExtDis = If(DelRad = Math.PI, 0.0, RadVal * (1.0 / Math.Cos(DelRad / 2.0) - 1.0))
        MidOrd = RadVal * (1.0 - Math.Cos(DelRad / 2.0))
        SegAre = Math.Abs(RadVal * RadVal * (DelRad - Math.Sin(DelRad)) / 2.0)
        SecAre = RadVal * RadVal * DelRad / 2.0
        DegCrv = Rad2Deg(100.0 / RadVal)
        ArcCot = 1.0 / Math.Tan(DelRad / 2.0)
        BulFac = Math.Tan(DelRad / 4.0)
        If ClkWis Then BulFac = -BulFac
        CrvSol = True
    End Sub

    Private Shared Function Deg2Rad(ByVal DegVal As Double) As Double
        Return DegVal * Math.PI / 180.0
    End Function

    Private Shared Function Rad2Deg(ByVal RadVal As Double) As Double
        Return RadVal * 180.0 / Math.PI
    End Function

    ' Azimuth in degrees, clockwise from north, of the direction (DltX, DltY).
    Private Shared Function AzimuthOf(ByVal DltX As Double, ByVal DltY As Double) As Double
        Dim AziVal As Double = Rad2Deg(Math.Atan2(DltX, DltY))
        If AziVal < 0 Then AziVal += 360.0
        Return AziVal
    End Function

End Class
