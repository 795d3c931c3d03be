Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers for extents (boxes); tests are made in plan. Called as SupExtExtents3d.Member; the
''' forms called unqualified or as extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtExtents3d

    Private Sub New()
    End Sub

    ''' <summary>True when the extents span an area: finite corners, the minimum below the maximum in X and Y.</summary>
    Public Shared Function IsValid(ByVal ChkExt As Extents3d) As Boolean
        Dim MinPnt As Point3d = ChkExt.MinPoint, MaxPnt As Point3d = ChkExt.MaxPoint
        For Each CrdVal As Double In New Double() {MinPnt.X, MinPnt.Y, MinPnt.Z, MaxPnt.X, MaxPnt.Y, MaxPnt.Z}
            If Double.IsNaN(CrdVal) OrElse Double.IsInfinity(CrdVal) OrElse Abs(CrdVal) >= 1.0E+300 Then Return False
        Next
        Return MinPnt.X < MaxPnt.X AndAlso MinPnt.Y < MaxPnt.Y
    End Function

    ''' <summary>The width (X size).</summary>
    Public Shared Function Width(ByVal UseExt As Extents3d) As Double
        Return UseExt.MaxPoint.X - UseExt.MinPoint.X
    End Function

    ''' <summary>The height (Y size).</summary>
    Public Shared Function Height(ByVal UseExt As Extents3d) As Double
        Return UseExt.MaxPoint.Y - UseExt.MinPoint.Y
    End Function

    ''' <summary>Width over height (0 for no height).</summary>
    Public Shared Function Aspect(ByVal UseExt As Extents3d) As Double
        If Height(UseExt) = 0 Then Return 0
        Return Width(UseExt) / Height(UseExt)
    End Function

    ''' <summary>The centre of the box.</summary>
    Public Shared Function Center(ByVal UseExt As Extents3d) As Point3d
        Return UseExt.MinPoint + (UseExt.MaxPoint - UseExt.MinPoint) * 0.5
    End Function

    ''' <summary>The lower left corner (at the minimum elevation).</summary>
    Public Shared Function LowerLeft(ByVal UseExt As Extents3d) As Point3d
        Return UseExt.MinPoint
    End Function

    ''' <summary>The lower right corner (at the minimum elevation).</summary>
    Public Shared Function LowerRight(ByVal UseExt As Extents3d) As Point3d
        Return New Point3d(UseExt.MaxPoint.X, UseExt.MinPoint.Y, UseExt.MinPoint.Z)
    End Function

    ''' <summary>The upper right corner (at the minimum elevation).</summary>
    Public Shared Function UpperRight(ByVal UseExt As Extents3d) As Point3d
        Return New Point3d(UseExt.MaxPoint.X, UseExt.MaxPoint.Y, UseExt.MinPoint.Z)
    End Function

    ''' <summary>The four corners at elevation 0, counterclockwise from the lower left.</summary>
    Public Shared Function Points2D(ByVal UseExt As Extents3d) As List(Of Point3d)
        Dim MinPnt As Point3d = UseExt.MinPoint, MaxPnt As Point3d = UseExt.MaxPoint
        Return New List(Of Point3d) From {New Point3d(MinPnt.X, MinPnt.Y, 0), New Point3d(MaxPnt.X, MinPnt.Y, 0),
                                          New Point3d(MaxPnt.X, MaxPnt.Y, 0), New Point3d(MinPnt.X, MaxPnt.Y, 0)}
    End Function

    ''' <summary>The box in plan.</summary>
    Public Shared Function To2D(ByVal UseExt As Extents3d) As Extents2d
        Return New Extents2d(UseExt.MinPoint.X, UseExt.MinPoint.Y, UseExt.MaxPoint.X, UseExt.MaxPoint.Y)
    End Function

    ''' <summary>The box grown by the distance on every side (in plan).</summary>
    Public Shared Function ExpandBy(ByVal UseExt As Extents3d, ByVal AddDst As Double) As Extents3d
        Return New Extents3d(New Point3d(UseExt.MinPoint.X - AddDst, UseExt.MinPoint.Y - AddDst, UseExt.MinPoint.Z),
                             New Point3d(UseExt.MaxPoint.X + AddDst, UseExt.MaxPoint.Y + AddDst, UseExt.MaxPoint.Z))
    End Function

    ''' <summary>Sets the lowest elevation of the box.</summary>
    Public Shared Sub SetMinZ(ByRef UseExt As Extents3d, ByVal MinElv As Double)
        UseExt = New Extents3d(New Point3d(UseExt.MinPoint.X, UseExt.MinPoint.Y, MinElv), UseExt.MaxPoint)
    End Sub

    ''' <summary>Sets the highest elevation of the box.</summary>
    Public Shared Sub SetMaxZ(ByRef UseExt As Extents3d, ByVal MaxElv As Double)
        UseExt = New Extents3d(UseExt.MinPoint, New Point3d(UseExt.MaxPoint.X, UseExt.MaxPoint.Y, MaxElv))
    End Sub

    ''' <summary>True when the point lies in the box in plan; on the edge counts only when IncEdg.</summary>
    Public Shared Function Encloses(ByVal UseExt As Extents3d, ByVal ChkPnt As Point3d, ByVal IncEdg As Boolean) As Boolean
        If IncEdg Then
            Return ChkPnt.X >= UseExt.MinPoint.X AndAlso ChkPnt.X <= UseExt.MaxPoint.X AndAlso
                   ChkPnt.Y >= UseExt.MinPoint.Y AndAlso ChkPnt.Y <= UseExt.MaxPoint.Y
        End If
        Return ChkPnt.X > UseExt.MinPoint.X AndAlso ChkPnt.X < UseExt.MaxPoint.X AndAlso
               ChkPnt.Y > UseExt.MinPoint.Y AndAlso ChkPnt.Y < UseExt.MaxPoint.Y
    End Function

    ''' <summary>True when the two boxes share area in plan; touching counts only when IncEdg.</summary>
    Public Shared Function Overlaps(ByVal ExtOne As Extents3d, ByVal ExtTwo As Extents3d, ByVal IncEdg As Boolean) As Boolean
        If IncEdg Then
            Return ExtOne.MinPoint.X <= ExtTwo.MaxPoint.X AndAlso ExtTwo.MinPoint.X <= ExtOne.MaxPoint.X AndAlso
                   ExtOne.MinPoint.Y <= ExtTwo.MaxPoint.Y AndAlso ExtTwo.MinPoint.Y <= ExtOne.MaxPoint.Y
        End If
        Return ExtOne.MinPoint.X < ExtTwo.MaxPoint.X AndAlso ExtTwo.MinPoint.X < ExtOne.MaxPoint.X AndAlso
               ExtOne.MinPoint.Y < ExtTwo.MaxPoint.Y AndAlso ExtTwo.MinPoint.Y < ExtOne.MaxPoint.Y
    End Function

    ''' <summary>
    ''' Tick marks at the four corners: two segments at each, running along the edges for a tenth
    ''' of the shorter side (at the minimum elevation).
    ''' </summary>
    Public Shared Function CornerTics(ByVal UseExt As Extents3d) As List(Of Segment)
        Dim RetLst As New List(Of Segment)
        Dim TicLen As Double = Min(Width(UseExt), Height(UseExt)) / 10
        Dim CorPts As List(Of Point3d) = Points2D(UseExt)
        Dim UseElv As Double = UseExt.MinPoint.Z
        For CorIdx As Integer = 0 To 3
            Dim CorPnt As Point3d = New Point3d(CorPts(CorIdx).X, CorPts(CorIdx).Y, UseElv)
            For Each NbrIdx As Integer In New Integer() {(CorIdx + 1) Mod 4, (CorIdx + 3) Mod 4}
                Dim NbrPnt As Point3d = New Point3d(CorPts(NbrIdx).X, CorPts(NbrIdx).Y, UseElv)
                Dim NewSeg As New Segment()
                NewSeg.BegPnt = CorPnt
                NewSeg.EndPnt = CorPnt + (NbrPnt - CorPnt).GetNormal * TicLen
                RetLst.Add(NewSeg)
            Next
        Next
        Return RetLst
    End Function

End Class
