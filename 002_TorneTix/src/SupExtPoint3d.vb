Imports System.IO
Imports System.Math
Imports System.Globalization

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers for 3d points and lists of them (polylines, rings and point clouds). Azimuths are
''' degrees clockwise from north, as in SupExtMath. Called as SupExtPoint3d.Member; the forms
''' called unqualified or as extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtPoint3d

    Private Sub New()
    End Sub

    ''' <summary>How Centroid places its point.</summary>
    Public Enum CentroidMethod
        ''' <summary>The area centroid, which may fall outside a concave ring.</summary>
        Standard = 0
        ''' <summary>The area centroid when inside the ring, otherwise a point that is.</summary>
        AlwaysInside = 1
    End Enum

    ''' <summary>
    ''' Two points, e.g. the ends of a gap or a segment; Nothing (both at the origin, no distance)
    ''' stands for none found.
    ''' </summary>
    Public Structure Point3dPair
        Public Property Item1 As Point3d
        Public Property Item2 As Point3d
        Public Sub New(ByVal PntOne As Point3d, ByVal PntTwo As Point3d)
            Item1 = PntOne
            Item2 = PntTwo
        End Sub
        ''' <summary>The plan distance between the two points.</summary>
        Public ReadOnly Property Distance2D As Double
            Get
                Return SupExtMath.Distance(Item1, Item2, False)
            End Get
        End Property
    End Structure

    Private Const FuzVal As Double = 0.000000001

#Region "Single points"

    ''' <summary>
    ''' False for the empty point (all coordinates zero, as a Point3d never set) and for a
    ''' coordinate that is not a finite number.
    ''' </summary>
    Public Shared Function IsValid(ByVal ChkPnt As Point3d) As Boolean
        If Double.IsNaN(ChkPnt.X) OrElse Double.IsNaN(ChkPnt.Y) OrElse Double.IsNaN(ChkPnt.Z) Then Return False
        If Double.IsInfinity(ChkPnt.X) OrElse Double.IsInfinity(ChkPnt.Y) OrElse Double.IsInfinity(ChkPnt.Z) Then Return False
        Return Not (ChkPnt.X = 0 AndAlso ChkPnt.Y = 0 AndAlso ChkPnt.Z = 0)
    End Function

    ''' <summary>The point in plan.</summary>
    Public Shared Function To2D(ByVal UsePnt As Point3d) As Point2d
        Return New Point2d(UsePnt.X, UsePnt.Y)
    End Function

    ''' <summary>The point with its coordinates rounded to the decimals.</summary>
    Public Shared Function Rounded(ByVal UsePnt As Point3d, ByVal NumDec As Integer) As Point3d
        Return New Point3d(Round(UsePnt.X, NumDec), Round(UsePnt.Y, NumDec), Round(UsePnt.Z, NumDec))
    End Function

    ''' <summary>The point with its coordinates multiplied by the factor.</summary>
    Public Shared Function Scaled(ByVal UsePnt As Point3d, ByVal SclFac As Double) As Point3d
        Return New Point3d(UsePnt.X * SclFac, UsePnt.Y * SclFac, UsePnt.Z * SclFac)
    End Function

    ''' <summary>The point scaled about a base point.</summary>
    Public Shared Function ScaleBy(ByVal UsePnt As Point3d, ByVal BasPnt As Point3d, ByVal SclFac As Double) As Point3d
        Return BasPnt + (UsePnt - BasPnt) * SclFac
    End Function

    ''' <summary>The point scaled about a base point, each axis by its own factor.</summary>
    Public Shared Function ScaleBy(ByVal UsePnt As Point3d, ByVal BasPnt As Point3d, ByVal SclFac As Scale3d) As Point3d
        Return New Point3d(BasPnt.X + (UsePnt.X - BasPnt.X) * SclFac.X, BasPnt.Y + (UsePnt.Y - BasPnt.Y) * SclFac.Y, BasPnt.Z + (UsePnt.Z - BasPnt.Z) * SclFac.Z)
    End Function

    ''' <summary>The points with their coordinates multiplied by the factor.</summary>
    Public Shared Function Scaled(ByVal PntLst As IEnumerable(Of Point3d), ByVal SclFac As Double) As List(Of Point3d)
        Return PntLst.Select(Function(P) Scaled(P, SclFac)).ToList
    End Function

    ''' <summary>The point moved by the amount in X and in Y.</summary>
    Public Shared Function Nudged(ByVal UsePnt As Point3d, ByVal NudVal As Double) As Point3d
        Return New Point3d(UsePnt.X + NudVal, UsePnt.Y + NudVal, UsePnt.Z)
    End Function

    ''' <summary>The point at the elevation.</summary>
    Public Shared Function Flattened(ByVal UsePnt As Point3d, ByVal NewElv As Double) As Point3d
        Return New Point3d(UsePnt.X, UsePnt.Y, NewElv)
    End Function

    ''' <summary>Sets the point's elevation.</summary>
    Public Shared Sub SetElevAbsolute(ByRef UsePnt As Point3d, ByVal NewElv As Double)
        UsePnt = New Point3d(UsePnt.X, UsePnt.Y, NewElv)
    End Sub

    ''' <summary>Sets the point from a text "x,y[,z]".</summary>
    Public Shared Sub SetByString(ByRef UsePnt As Point3d, ByVal PntStr As String)
        UsePnt = Str2P3D(PntStr, "XYZ")
    End Sub

    ''' <summary>The point DstVal east (+X).</summary>
    Public Shared Function East(ByVal UsePnt As Point3d, ByVal DstVal As Double) As Point3d
        Return New Point3d(UsePnt.X + DstVal, UsePnt.Y, UsePnt.Z)
    End Function

    ''' <summary>The point DstVal west (-X).</summary>
    Public Shared Function West(ByVal UsePnt As Point3d, ByVal DstVal As Double) As Point3d
        Return New Point3d(UsePnt.X - DstVal, UsePnt.Y, UsePnt.Z)
    End Function

    ''' <summary>The point DstVal north (+Y).</summary>
    Public Shared Function North(ByVal UsePnt As Point3d, ByVal DstVal As Double) As Point3d
        Return New Point3d(UsePnt.X, UsePnt.Y + DstVal, UsePnt.Z)
    End Function

    ''' <summary>The point DstVal south (-Y).</summary>
    Public Shared Function South(ByVal UsePnt As Point3d, ByVal DstVal As Double) As Point3d
        Return New Point3d(UsePnt.X, UsePnt.Y - DstVal, UsePnt.Z)
    End Function

    ''' <summary>The point DstVal from the base along an azimuth (degrees from north).</summary>
    Public Shared Function PointPolar(ByVal BasPnt As Point3d, ByVal AziVal As Double, ByVal DstVal As Double) As Point3d
        Return SupExtMath.PntPolar(BasPnt, AziVal, DstVal)
    End Function

    ''' <summary>The point AloDst along the azimuth from the base, then OfsDst to its left.</summary>
    Public Shared Function PointLeft(ByVal BasPnt As Point3d, ByVal AziVal As Double, ByVal AloDst As Double, ByVal OfsDst As Double) As Point3d
        Return SupExtMath.PntPolar(SupExtMath.PntPolar(BasPnt, AziVal, AloDst), AziVal - 90, OfsDst)
    End Function

    ''' <summary>The point AloDst along the azimuth from the base, then OfsDst to its right.</summary>
    Public Shared Function PointRight(ByVal BasPnt As Point3d, ByVal AziVal As Double, ByVal AloDst As Double, ByVal OfsDst As Double) As Point3d
        Return SupExtMath.PntPolar(SupExtMath.PntPolar(BasPnt, AziVal, AloDst), AziVal + 90, OfsDst)
    End Function

    ''' <summary>The point at the fraction of the way from BegPnt to EndPnt, OfsDst to the left of the line.</summary>
    Public Shared Function PointLeft(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal OfsDst As Double, ByVal PrtFac As Double) As Point3d
        Return SupExtMath.PntPolar(PartWayTo(BegPnt, EndPnt, PrtFac), SupExtMath.Azimuth(BegPnt, EndPnt) - 90, OfsDst)
    End Function

    ''' <summary>The point at the fraction of the way from BegPnt to EndPnt, OfsDst to the right of the line.</summary>
    Public Shared Function PointRight(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal OfsDst As Double, ByVal PrtFac As Double) As Point3d
        Return SupExtMath.PntPolar(PartWayTo(BegPnt, EndPnt, PrtFac), SupExtMath.Azimuth(BegPnt, EndPnt) + 90, OfsDst)
    End Function

    ''' <summary>The point halfway between two points.</summary>
    Public Shared Function HalfWayTo(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Point3d
        Return PartWayTo(BegPnt, EndPnt, 0.5)
    End Function

    ''' <summary>The point at the fraction of the way from BegPnt to EndPnt.</summary>
    Public Shared Function PartWayTo(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal PrtFac As Double) As Point3d
        Return New Point3d(BegPnt.X + (EndPnt.X - BegPnt.X) * PrtFac, BegPnt.Y + (EndPnt.Y - BegPnt.Y) * PrtFac, BegPnt.Z + (EndPnt.Z - BegPnt.Z) * PrtFac)
    End Function

    ''' <summary>The distance between two points, in plan or (Use3D) in space.</summary>
    Public Shared Function DistanceTo(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal Use3D As Boolean) As Double
        Return SupExtMath.Distance(BegPnt, EndPnt, Use3D)
    End Function

    ''' <summary>The slope from one point to another: rise over plan run (0 when the run is 0).</summary>
    Public Shared Function SlopeTo(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double
        Dim HorDst As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
        If HorDst = 0 Then Return 0
        Return (EndPnt.Z - BegPnt.Z) / HorDst
    End Function

    ''' <summary>True when two points are equal within the tolerance, in plan only when UseXY.</summary>
    Public Shared Function FuzzEquals(ByVal PntOne As Point3d, ByVal PntTwo As Point3d, ByVal UseXY As Boolean) As Boolean
        Dim EqlPnt As Double = Tolerance.Global.EqualPoint
        If Abs(PntOne.X - PntTwo.X) > EqlPnt OrElse Abs(PntOne.Y - PntTwo.Y) > EqlPnt Then Return False
        Return UseXY OrElse Abs(PntOne.Z - PntTwo.Z) <= EqlPnt
    End Function

    ''' <summary>
    ''' The side of the line BegPnt-EndPnt (in plan) the point lies on: 1 left, -1 right, 0 on it.
    ''' </summary>
    Public Shared Function WhichSide(ByVal ChkPnt As Point3d, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Integer
        Dim CrsVal As Double = (EndPnt.X - BegPnt.X) * (ChkPnt.Y - BegPnt.Y) - (EndPnt.Y - BegPnt.Y) * (ChkPnt.X - BegPnt.X)
        If Abs(CrsVal) <= FuzVal Then Return 0
        Return Sign(CrsVal)
    End Function

    ''' <summary>
    ''' The plan distance from BegPnt along the line BegPnt-EndPnt at which its grade reaches the
    ''' elevation (beyond the line when the elevation lies outside its two); 0 for a level line.
    ''' </summary>
    Public Shared Function DistOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ChkElv As Double) As Double
        If EndPnt.Z = BegPnt.Z Then Return 0
        Return SupExtMath.Distance(BegPnt, EndPnt, False) * (ChkElv - BegPnt.Z) / (EndPnt.Z - BegPnt.Z)
    End Function

    '   the plan distance from BegPnt to the foot of the point on the line BegPnt-EndPnt
    Private Shared Function FootDistance(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ChkPnt As Point3d) As Double
        Dim LinLen As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
        If LinLen = 0 Then Return SupExtMath.Distance(BegPnt, ChkPnt, False)
        Return ((EndPnt.X - BegPnt.X) * (ChkPnt.X - BegPnt.X) + (EndPnt.Y - BegPnt.Y) * (ChkPnt.Y - BegPnt.Y)) / LinLen
    End Function

    ''' <summary>
    ''' The elevation of the line BegPnt-EndPnt where the point's foot falls on it, interpolated by
    ''' plan distance from BegPnt.
    ''' </summary>
    Public Shared Function PntElevOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ChkPnt As Point3d) As Double
        Dim LinLen As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
        If LinLen = 0 Then Return BegPnt.Z
        Return BegPnt.Z + (EndPnt.Z - BegPnt.Z) * FootDistance(BegPnt, EndPnt, ChkPnt) / LinLen
    End Function

    ''' <summary>Orders points by X, then Y (Z ignored), as Compare3dByXY does.</summary>
    Public Shared Function Point3dByXY(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer
        Return New Compare3dByXY().Compare(PntOne, PntTwo)
    End Function

    ''' <summary>The point as "x,y" with the number format (invariant culture).</summary>
    Public Shared Function ToStringXY(ByVal UsePnt As Point3d, ByVal NumFmt As String) As String
        Return UsePnt.X.ToString(NumFmt, CultureInfo.InvariantCulture) & "," & UsePnt.Y.ToString(NumFmt, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The point as "x,y,z" with the number format (invariant culture).</summary>
    Public Shared Function ToStringXYZ(ByVal UsePnt As Point3d, ByVal NumFmt As String) As String
        Return ToStringXY(UsePnt, NumFmt) & "," & UsePnt.Z.ToString(NumFmt, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The point as "y,x" (latitude first for a longitude/latitude point).</summary>
    Public Shared Function ToStringYX(ByVal UsePnt As Point3d) As String
        Return UsePnt.Y.ToString(CultureInfo.InvariantCulture) & "," & UsePnt.X.ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Reads a point from a text of numbers separated by commas or spaces; the order gives the
    ''' axis of each number ("XYZ", "YXZ", "NEZ", "XY", ...; N is Y, E is X). Missing numbers are 0.
    ''' </summary>
    Public Shared Function Str2P3D(ByVal PntStr As String, ByVal AxsOrd As String) As Point3d
        Dim NumLst() As String = PntStr.Trim.Split(New Char() {","c, " "c, ControlChars.Tab, ";"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim OrdStr As String = AxsOrd.ToUpper.Replace(",", "")
        Dim XyzVal(2) As Double
        For NumIdx As Integer = 0 To Min(NumLst.Length, OrdStr.Length) - 1
            Dim AxsIdx As Integer = "XYZ".IndexOf(OrdStr(NumIdx).ToString.Replace("E", "X").Replace("N", "Y"))
            If AxsIdx < 0 Then Continue For
            Double.TryParse(NumLst(NumIdx), NumberStyles.Float, CultureInfo.InvariantCulture, XyzVal(AxsIdx))
        Next
        Return New Point3d(XyzVal(0), XyzVal(1), XyzVal(2))
    End Function

    ''' <summary>
    ''' Reads the points of a coordinate text such as KML's: tuples separated by white space,
    ''' the numbers of each separated by commas in the given order (e.g. "X,Y,Z").
    ''' </summary>
    Public Shared Function PntParseStr(ByVal CooStr As String, ByVal AxsOrd As String) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        For Each TupStr As String In CooStr.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            RetLst.Add(Str2P3D(TupStr.Replace(" ", ""), AxsOrd))
        Next
        Return RetLst
    End Function

#End Region

#Region "Lists of points"

    ''' <summary>The first point of the list.</summary>
    Public Shared Function First(ByVal PntLst As IList(Of Point3d)) As Point3d
        Return PntLst(0)
    End Function

    ''' <summary>The last point of the list.</summary>
    Public Shared Function Last(ByVal PntLst As IList(Of Point3d)) As Point3d
        Return PntLst(PntLst.Count - 1)
    End Function

    ''' <summary>The list in reverse order (a new list).</summary>
    Public Shared Function Reversed(ByVal PntLst As IEnumerable(Of Point3d)) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)(PntLst)
        RetLst.Reverse()
        Return RetLst
    End Function

    ''' <summary>The elevations of the points.</summary>
    Public Shared Function Elevations(ByVal PntLst As IEnumerable(Of Point3d)) As List(Of Double)
        Return PntLst.Select(Function(P) P.Z).ToList
    End Function

    ''' <summary>The lengths of the segments between consecutive points, in plan.</summary>
    Public Shared Function Distances(ByVal PntLst As IList(Of Point3d)) As List(Of Double)
        Dim RetLst As New List(Of Double)
        For PntIdx As Integer = 1 To PntLst.Count - 1
            RetLst.Add(SupExtMath.Distance(PntLst(PntIdx - 1), PntLst(PntIdx), False))
        Next
        Return RetLst
    End Function

    ''' <summary>The length of the run through the points, in plan or (Use3D) in space.</summary>
    Public Shared Function Length(ByVal PntLst As IList(Of Point3d), ByVal Use3D As Boolean) As Double
        Dim RetLen As Double = 0
        For PntIdx As Integer = 1 To PntLst.Count - 1
            RetLen += SupExtMath.Distance(PntLst(PntIdx - 1), PntLst(PntIdx), Use3D)
        Next
        Return RetLen
    End Function

    ''' <summary>The mean of the points.</summary>
    Public Shared Function Average(ByVal PntLst As IList(Of Point3d)) As Point3d
        If PntLst.Count = 0 Then Return Point3d.Origin
        Return New Point3d(PntLst.Average(Function(P) P.X), PntLst.Average(Function(P) P.Y), PntLst.Average(Function(P) P.Z))
    End Function

    ''' <summary>The extents of the points.</summary>
    Public Shared Function Extents(ByVal PntLst As IEnumerable(Of Point3d)) As Extents3d
        Dim RetExt As New Extents3d
        Dim HasPnt As Boolean = False
        For Each UsePnt As Point3d In PntLst
            If HasPnt Then
                RetExt.AddPoint(UsePnt)
            Else
                RetExt = New Extents3d(UsePnt, UsePnt)
                HasPnt = True
            End If
        Next
        Return RetExt
    End Function

    ''' <summary>The lowest and the highest point (by elevation), in that order.</summary>
    Public Shared Function HighLow(ByVal PntLst As IList(Of Point3d)) As List(Of Point3d)
        Dim LowPnt As Point3d = PntLst(0), HghPnt As Point3d = PntLst(0)
        For Each UsePnt As Point3d In PntLst
            If UsePnt.Z < LowPnt.Z Then LowPnt = UsePnt
            If UsePnt.Z > HghPnt.Z Then HghPnt = UsePnt
        Next
        Return New List(Of Point3d) From {LowPnt, HghPnt}
    End Function

    ''' <summary>True when every point lies at one elevation: ChkElv, or (ChkElv -1) that of the first point.</summary>
    Public Shared Function IsFlat(ByVal PntLst As IList(Of Point3d), ByVal ChkElv As Double) As Boolean
        If PntLst.Count = 0 Then Return True
        Dim UseElv As Double = IIf(ChkElv = -1, PntLst(0).Z, ChkElv)
        Return PntLst.All(Function(P) Abs(P.Z - UseElv) <= FuzVal)
    End Function

    ''' <summary>True when the run ends where it starts (three points or more).</summary>
    Public Shared Function IsClosed(ByVal PntLst As IList(Of Point3d)) As Boolean
        If PntLst.Count < 3 Then Return False
        Return FuzzEquals(PntLst(0), PntLst(PntLst.Count - 1), False)
    End Function

    ''' <summary>True when the last point of the list equals the point (within the tolerance).</summary>
    Public Shared Function EndsWith(ByVal PntLst As IList(Of Point3d), ByVal ChkPnt As Point3d) As Boolean
        If PntLst.Count = 0 Then Return False
        Return FuzzEquals(PntLst(PntLst.Count - 1), ChkPnt, False)
    End Function

    ''' <summary>
    ''' The ring as a list: with AddEnd True it ends on its first point (which is added when
    ''' missing); with False the closing points equal to the first (within TolVal) are dropped.
    ''' </summary>
    Public Shared Function Closed(ByVal PntLst As IList(Of Point3d), ByVal AddEnd As Boolean, ByVal TolVal As Double) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)(PntLst)
        If RetLst.Count = 0 Then Return RetLst
        Dim BegPnt As Point3d = RetLst(0)
        If AddEnd Then
            If RetLst.Count = 1 OrElse SupExtMath.Distance(RetLst(RetLst.Count - 1), BegPnt, True) > TolVal Then RetLst.Add(BegPnt)
        Else
            While RetLst.Count > 1 AndAlso SupExtMath.Distance(RetLst(RetLst.Count - 1), BegPnt, True) <= TolVal
                RetLst.RemoveAt(RetLst.Count - 1)
            End While
        End If
        Return RetLst
    End Function

    ''' <summary>Sets the elevation of every point of the list.</summary>
    Public Shared Sub SetElevation(ByVal PntLst As IList(Of Point3d), ByVal NewElv As Double)
        For PntIdx As Integer = 0 To PntLst.Count - 1
            PntLst(PntIdx) = Flattened(PntLst(PntIdx), NewElv)
        Next
    End Sub

    ''' <summary>Sets the elevation of every point of the list.</summary>
    Public Shared Sub Flatten(ByVal PntLst As IList(Of Point3d), ByVal NewElv As Double)
        SetElevation(PntLst, NewElv)
    End Sub

    ''' <summary>Adds the point when the list holds no equal point (within the tolerance).</summary>
    Public Shared Sub CheckAdd(ByVal PntLst As IList(Of Point3d), ByVal NewPnt As Point3d)
        For Each OldPnt As Point3d In PntLst
            If FuzzEquals(OldPnt, NewPnt, False) Then Exit Sub
        Next
        PntLst.Add(NewPnt)
    End Sub

    ''' <summary>The index of the first point with the plan position (within 1e-9), or -1.</summary>
    Public Shared Function IndexOf(ByVal PntLst As IList(Of Point3d), ByVal ChkPnt As Point2d) As Integer
        For PntIdx As Integer = 0 To PntLst.Count - 1
            If Abs(PntLst(PntIdx).X - ChkPnt.X) <= FuzVal AndAlso Abs(PntLst(PntIdx).Y - ChkPnt.Y) <= FuzVal Then Return PntIdx
        Next
        Return -1
    End Function

    ''' <summary>The index of the first point equal to the point (within the tolerance), or -1.</summary>
    Public Shared Function IndexOf(ByVal PntLst As IList(Of Point3d), ByVal ChkPnt As Point3d) As Integer
        For PntIdx As Integer = 0 To PntLst.Count - 1
            If FuzzEquals(PntLst(PntIdx), ChkPnt, False) Then Return PntIdx
        Next
        Return -1
    End Function

    ''' <summary>Removes repeated points, keeping the first; equal in plan, or in space with Use3D.</summary>
    Public Shared Sub PurgeDups(ByVal PntLst As List(Of Point3d), Optional ByVal Use3D As Boolean = False)
        Dim SeeSet As New HashSet(Of String)
        Dim KepLst As New List(Of Point3d)
        For Each UsePnt As Point3d In PntLst
            Dim KeyStr As String = UsePnt.X.ToString("R", CultureInfo.InvariantCulture) & "|" & UsePnt.Y.ToString("R", CultureInfo.InvariantCulture) &
                                   IIf(Use3D, "|" & UsePnt.Z.ToString("R", CultureInfo.InvariantCulture), "")
            If SeeSet.Add(KeyStr) Then KepLst.Add(UsePnt)
        Next
        PntLst.Clear()
        PntLst.AddRange(KepLst)
    End Sub

    ''' <summary>Removes the points at elevation zero.</summary>
    Public Shared Sub PurgeZero(ByVal PntLst As List(Of Point3d))
        PntLst.RemoveAll(Function(P) P.Z = 0)
    End Sub

    ''' <summary>Sorts the list in place by X, then Y, so that the first and last points span the set.</summary>
    Public Shared Sub SortOrdered(ByVal PntLst As List(Of Point3d))
        PntLst.Sort(AddressOf Point3dByXY)
    End Sub

    ''' <summary>Sorts the list in place by plan distance from the base point, nearest first.</summary>
    Public Shared Sub SortByDist(ByVal PntLst As List(Of Point3d), ByVal BasPnt As Point3d)
        Dim OrdLst As List(Of Point3d) = PntLst.OrderBy(Function(P) SupExtMath.Distance(BasPnt, P, False)).ToList
        PntLst.Clear()
        PntLst.AddRange(OrdLst)
    End Sub

    ''' <summary>
    ''' The point of the list nearest the base point (in plan); with SrcRad above zero only points
    ''' within that radius count. The empty point when none does.
    ''' </summary>
    Public Shared Function ClosestTo(ByVal PntLst As IEnumerable(Of Point3d), ByVal BasPnt As Point3d, ByVal SrcRad As Double) As Point3d
        Dim RetPnt As New Point3d
        Dim BstDst As Double = Double.MaxValue
        For Each UsePnt As Point3d In PntLst
            Dim UseDst As Double = SupExtMath.Distance(BasPnt, UsePnt, False)
            If SrcRad > 0 AndAlso UseDst > SrcRad Then Continue For
            If UseDst < BstDst Then BstDst = UseDst : RetPnt = UsePnt
        Next
        Return RetPnt
    End Function

    ''' <summary>The points of the first list that the second holds too (within the tolerance).</summary>
    Public Shared Function Contains(ByVal PntOne As IList(Of Point3d), ByVal PntTwo As IList(Of Point3d)) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        For Each UsePnt As Point3d In PntOne
            If IndexOf(PntTwo, UsePnt) >= 0 Then RetLst.Add(UsePnt)
        Next
        Return RetLst
    End Function

    ''' <summary>The points inside the extents (in plan, edges included).</summary>
    Public Shared Function InteriorPts(ByVal PntLst As IEnumerable(Of Point3d), ByVal BndExt As Extents3d) As List(Of Point3d)
        Return PntLst.Where(Function(P) P.X >= BndExt.MinPoint.X AndAlso P.X <= BndExt.MaxPoint.X AndAlso
                                        P.Y >= BndExt.MinPoint.Y AndAlso P.Y <= BndExt.MaxPoint.Y).ToList
    End Function

    ''' <summary>The run with points added so that no segment is longer than MaxStp.</summary>
    Public Shared Function Densified(ByVal PntLst As IList(Of Point3d), ByVal MaxStp As Double) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        If PntLst.Count = 0 Then Return RetLst
        RetLst.Add(PntLst(0))
        For PntIdx As Integer = 1 To PntLst.Count - 1
            Dim SegLen As Double = SupExtMath.Distance(PntLst(PntIdx - 1), PntLst(PntIdx), False)
            Dim StpCnt As Integer = If(MaxStp > 0, CInt(Ceiling(SegLen / MaxStp)), 1)
            For StpIdx As Integer = 1 To StpCnt - 1
                RetLst.Add(PartWayTo(PntLst(PntIdx - 1), PntLst(PntIdx), StpIdx / StpCnt))
            Next
            RetLst.Add(PntLst(PntIdx))
        Next
        Return RetLst
    End Function

    ''' <summary>Writes the points to a text file, one "x,y,z" a line.</summary>
    Public Shared Sub Save(ByVal PntLst As IEnumerable(Of Point3d), ByVal FilNam As String)
        Using OutFil As New StreamWriter(FilNam, False)
            For Each UsePnt As Point3d In PntLst
                OutFil.WriteLine(ToStringXYZ(UsePnt, "R"))
            Next
        End Using
    End Sub

    ''' <summary>A lightweight polyline (not in a drawing) through the points; closed when the run returns to its start.</summary>
    Public Shared Function ToPolyline(ByVal PntLst As IList(Of Point3d)) As Polyline
        Dim UseLst As List(Of Point3d) = PntLst.ToList
        Dim IsCls As Boolean = IsClosed(UseLst)
        If IsCls Then UseLst = Closed(UseLst, False, 0.00000001)
        Dim RetPln As New Polyline
        For PntIdx As Integer = 0 To UseLst.Count - 1
            RetPln.AddVertexAt(PntIdx, To2D(UseLst(PntIdx)), 0, 0, 0)
        Next
        If UseLst.Count > 0 Then RetPln.Elevation = UseLst(0).Z
        RetPln.Closed = IsCls
        Return RetPln
    End Function

#End Region

#Region "Rings"

    ''' <summary>The signed plan area of the ring (positive counterclockwise).</summary>
    Public Shared Function Area(ByVal PntLst As IList(Of Point3d)) As Double
        Dim SumVal As Double = 0
        Dim PntCnt As Integer = PntLst.Count
        For PntIdx As Integer = 0 To PntCnt - 1
            Dim PntOne As Point3d = PntLst(PntIdx)
            Dim PntTwo As Point3d = PntLst((PntIdx + 1) Mod PntCnt)
            SumVal += PntOne.X * PntTwo.Y - PntTwo.X * PntOne.Y
        Next
        Return SumVal / 2
    End Function

    ''' <summary>True when the ring runs clockwise.</summary>
    Public Shared Function Clockwise(ByVal PntLst As IList(Of Point3d)) As Boolean
        Return Area(PntLst) < 0
    End Function

    ''' <summary>
    ''' True when the point lies inside the ring (in plan); a point on an edge counts as inside
    ''' only when OnEdge.
    ''' </summary>
    Public Shared Function Encloses(ByVal PntLst As IList(Of Point3d), ByVal ChkPnt As Point3d, Optional ByVal OnEdge As Boolean = False) As Boolean
        Dim PntCnt As Integer = PntLst.Count
        If PntCnt < 3 Then Return False
        Dim IsIns As Boolean = False
        Dim PrvIdx As Integer = PntCnt - 1
        For PntIdx As Integer = 0 To PntCnt - 1
            Dim PntA As Point3d = PntLst(PrvIdx), PntB As Point3d = PntLst(PntIdx)
            If OnSegment(PntA, PntB, ChkPnt) Then Return OnEdge
            If (PntB.Y > ChkPnt.Y) <> (PntA.Y > ChkPnt.Y) Then
                Dim CrsX As Double = PntB.X + (ChkPnt.Y - PntB.Y) * (PntA.X - PntB.X) / (PntA.Y - PntB.Y)
                If ChkPnt.X < CrsX Then IsIns = Not IsIns
            End If
            PrvIdx = PntIdx
        Next
        Return IsIns
    End Function

    ''' <summary>True when every point of ChkLst lies inside the ring (in plan, edges counting as inside).</summary>
    Public Shared Function Encloses(ByVal PntLst As IList(Of Point3d), ByVal ChkLst As IEnumerable(Of Point3d)) As Boolean
        Return ChkLst.All(Function(P) Encloses(PntLst, P, True))
    End Function

    '   True when the point lies on the segment A-B in plan (within the tolerance)
    Private Shared Function OnSegment(ByVal PntA As Point3d, ByVal PntB As Point3d, ByVal ChkPnt As Point3d) As Boolean
        Dim SegLen As Double = SupExtMath.Distance(PntA, PntB, False)
        If SegLen <= FuzVal Then Return SupExtMath.Distance(PntA, ChkPnt, False) <= FuzVal
        Dim CrsVal As Double = (PntB.X - PntA.X) * (ChkPnt.Y - PntA.Y) - (PntB.Y - PntA.Y) * (ChkPnt.X - PntA.X)
        If Abs(CrsVal) / SegLen > FuzVal * 1000 Then Return False
        Dim AloDst As Double = FootDistance(PntA, PntB, ChkPnt)
        Return AloDst >= -FuzVal AndAlso AloDst <= SegLen + FuzVal
    End Function

    ''' <summary>
    ''' The plan centroid of the ring (elevation: the mean of the points). AlwaysInside moves a
    ''' centroid that falls outside to the middle of the widest inside span through its Y.
    ''' </summary>
    Public Shared Function Centroid(ByVal PntLst As IList(Of Point3d), ByVal UseMet As CentroidMethod) As Point3d
        Dim UseLst As List(Of Point3d) = Closed(PntLst, False, FuzVal)
        If UseLst.Count = 0 Then Return Point3d.Origin
        Dim AvgPnt As Point3d = Average(UseLst)
        Dim RngAre As Double = Area(UseLst)
        Dim CenPnt As Point3d = AvgPnt
        If Abs(RngAre) > FuzVal Then
            Dim SumX As Double = 0, SumY As Double = 0
            For PntIdx As Integer = 0 To UseLst.Count - 1
                Dim PntOne As Point3d = UseLst(PntIdx), PntTwo As Point3d = UseLst((PntIdx + 1) Mod UseLst.Count)
                Dim CrsVal As Double = PntOne.X * PntTwo.Y - PntTwo.X * PntOne.Y
                SumX += (PntOne.X + PntTwo.X) * CrsVal
                SumY += (PntOne.Y + PntTwo.Y) * CrsVal
            Next
            CenPnt = New Point3d(SumX / (6 * RngAre), SumY / (6 * RngAre), AvgPnt.Z)
        End If
        If UseMet = CentroidMethod.AlwaysInside AndAlso UseLst.Count > 2 AndAlso Not Encloses(UseLst, CenPnt, False) Then
            ' The crossings of the horizontal line through the centroid pair up into inside spans.
            Dim CrsLst As New List(Of Double)
            For PntIdx As Integer = 0 To UseLst.Count - 1
                Dim PntA As Point3d = UseLst(PntIdx), PntB As Point3d = UseLst((PntIdx + 1) Mod UseLst.Count)
                If (PntA.Y > CenPnt.Y) <> (PntB.Y > CenPnt.Y) Then
                    CrsLst.Add(PntA.X + (CenPnt.Y - PntA.Y) * (PntB.X - PntA.X) / (PntB.Y - PntA.Y))
                End If
            Next
            CrsLst.Sort()
            Dim BstWid As Double = -1
            For CrsIdx As Integer = 0 To CrsLst.Count - 2 Step 2
                If CrsLst(CrsIdx + 1) - CrsLst(CrsIdx) > BstWid Then
                    BstWid = CrsLst(CrsIdx + 1) - CrsLst(CrsIdx)
                    CenPnt = New Point3d((CrsLst(CrsIdx) + CrsLst(CrsIdx + 1)) / 2, CenPnt.Y, CenPnt.Z)
                End If
            Next
        End If
        Return CenPnt
    End Function

    ''' <summary>
    ''' For each point of the run, a segment BisLen long from the point along the bisector of its
    ''' corner, to the right of the direction of travel when ToRight, else to the left. A run that
    ''' returns to its start is taken as a ring.
    ''' </summary>
    Public Shared Function Bisectors(ByVal PntLst As IList(Of Point3d), ByVal BisLen As Double, ByVal ToRight As Boolean) As List(Of Segment)
        Dim RetLst As New List(Of Segment)
        Dim IsRng As Boolean = IsClosed(PntLst)
        Dim UseLst As List(Of Point3d) = IIf(IsRng, Closed(PntLst, False, FuzVal), PntLst.ToList)
        Dim PntCnt As Integer = UseLst.Count
        If PntCnt < 2 Then Return RetLst
        Dim SidAng As Double = IIf(ToRight, 90, -90)
        For PntIdx As Integer = 0 To PntCnt - 1
            Dim HasPrv As Boolean = IsRng OrElse PntIdx > 0
            Dim HasNxt As Boolean = IsRng OrElse PntIdx < PntCnt - 1
            Dim CurPnt As Point3d = UseLst(PntIdx)
            Dim VecSum As New Vector2d(0, 0)
            If HasPrv Then
                Dim PrvPnt As Point3d = UseLst((PntIdx - 1 + PntCnt) Mod PntCnt)
                Dim InsAzi As Double = SupExtMath.Azimuth(PrvPnt, CurPnt) + SidAng
                VecSum += New Vector2d(Sin(InsAzi * PI / 180), Cos(InsAzi * PI / 180))
            End If
            If HasNxt Then
                Dim NxtPnt As Point3d = UseLst((PntIdx + 1) Mod PntCnt)
                Dim OutAzi As Double = SupExtMath.Azimuth(CurPnt, NxtPnt) + SidAng
                VecSum += New Vector2d(Sin(OutAzi * PI / 180), Cos(OutAzi * PI / 180))
            End If
            Dim BisAzi As Double = SupExtMath.Azimuth(CurPnt, New Point3d(CurPnt.X + VecSum.X, CurPnt.Y + VecSum.Y, CurPnt.Z))
            Dim NewSeg As New Segment()
            NewSeg.BegPnt = CurPnt
            NewSeg.EndPnt = SupExtMath.PntPolar(CurPnt, BisAzi, BisLen)
            RetLst.Add(NewSeg)
        Next
        Return RetLst
    End Function

    ''' <summary>
    ''' The points where the segment BegPnt-EndPnt crosses the run through the points (in plan),
    ''' leaving out those at the segment's own ends; each is added to AddLst too when given.
    ''' </summary>
    Public Shared Function PntIntersects(ByVal PntLst As IList(Of Point3d), ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal AddLst As List(Of Point3d)) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        For PntIdx As Integer = 1 To PntLst.Count - 1
            Dim PntA As Point3d = PntLst(PntIdx - 1), PntB As Point3d = PntLst(PntIdx)
            Dim DenVal As Double = (EndPnt.X - BegPnt.X) * (PntB.Y - PntA.Y) - (EndPnt.Y - BegPnt.Y) * (PntB.X - PntA.X)
            If Abs(DenVal) <= FuzVal Then Continue For
            Dim ParOne As Double = ((PntA.X - BegPnt.X) * (PntB.Y - PntA.Y) - (PntA.Y - BegPnt.Y) * (PntB.X - PntA.X)) / DenVal
            Dim ParTwo As Double = ((PntA.X - BegPnt.X) * (EndPnt.Y - BegPnt.Y) - (PntA.Y - BegPnt.Y) * (EndPnt.X - BegPnt.X)) / DenVal
            If ParOne < -FuzVal OrElse ParOne > 1 + FuzVal OrElse ParTwo < -FuzVal OrElse ParTwo > 1 + FuzVal Then Continue For
            Dim IntPnt As Point3d = PartWayTo(BegPnt, EndPnt, ParOne)
            If FuzzEquals(IntPnt, BegPnt, True) OrElse FuzzEquals(IntPnt, EndPnt, True) Then Continue For
            If IndexOf(RetLst, To2D(IntPnt)) < 0 Then RetLst.Add(IntPnt)
        Next
        If AddLst IsNot Nothing Then AddLst.AddRange(RetLst)
        Return RetLst
    End Function

    ''' <summary>The convex hull (counterclockwise, in plan) by Graham's scan.</summary>
    Public Shared Function HullGraham(ByVal PntLst As IEnumerable(Of Point3d)) As List(Of Point3d)
        Dim SrtLst As List(Of Point3d) = PntLst.Distinct.OrderBy(Function(P) P.X).ThenBy(Function(P) P.Y).ToList
        If SrtLst.Count < 3 Then Return SrtLst
        ' Monotone chain form of the scan: lower hull then upper hull.
        Dim HulLst As New List(Of Point3d)
        For Each UsePnt As Point3d In SrtLst
            While HulLst.Count >= 2 AndAlso WhichSide(UsePnt, HulLst(HulLst.Count - 2), HulLst(HulLst.Count - 1)) <= 0
                HulLst.RemoveAt(HulLst.Count - 1)
            End While
            HulLst.Add(UsePnt)
        Next
        Dim LowCnt As Integer = HulLst.Count + 1
        For PntIdx As Integer = SrtLst.Count - 2 To 0 Step -1
            Dim UsePnt As Point3d = SrtLst(PntIdx)
            While HulLst.Count >= LowCnt AndAlso WhichSide(UsePnt, HulLst(HulLst.Count - 2), HulLst(HulLst.Count - 1)) <= 0
                HulLst.RemoveAt(HulLst.Count - 1)
            End While
            HulLst.Add(UsePnt)
        Next
        HulLst.RemoveAt(HulLst.Count - 1)
        Return HulLst
    End Function

    ''' <summary>The convex hull (counterclockwise, in plan) by Jarvis's march.</summary>
    Public Shared Function HullJarvis(ByVal PntLst As IEnumerable(Of Point3d)) As List(Of Point3d)
        Dim UseLst As List(Of Point3d) = PntLst.Distinct.ToList
        If UseLst.Count < 3 Then Return UseLst
        Dim HulLst As New List(Of Point3d)
        Dim StrPnt As Point3d = UseLst.OrderBy(Function(P) P.X).ThenBy(Function(P) P.Y).First
        Dim CurPnt As Point3d = StrPnt
        Do
            HulLst.Add(CurPnt)
            Dim NxtPnt As Point3d = IIf(UseLst(0).Equals(CurPnt), UseLst(1), UseLst(0))
            For Each UsePnt As Point3d In UseLst
                If UsePnt.Equals(CurPnt) Then Continue For
                Dim SidVal As Integer = WhichSide(UsePnt, CurPnt, NxtPnt)
                ' A point to the right of the current edge, or further along it, replaces the candidate.
                If SidVal < 0 OrElse (SidVal = 0 AndAlso SupExtMath.Distance(CurPnt, UsePnt, False) > SupExtMath.Distance(CurPnt, NxtPnt, False)) Then NxtPnt = UsePnt
            Next
            CurPnt = NxtPnt
        Loop Until CurPnt.Equals(StrPnt) OrElse HulLst.Count > UseLst.Count
        Return HulLst
    End Function

#End Region

End Class
