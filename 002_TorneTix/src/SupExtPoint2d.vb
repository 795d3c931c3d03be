Imports System.Math

Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers for 2d points. Called as SupExtPoint2d.Member; the forms called unqualified or as
''' extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtPoint2d

    Private Sub New()
    End Sub

    ''' <summary>False for the empty point (both coordinates zero) and for a coordinate that is not a finite number.</summary>
    Public Shared Function IsValid(ByVal ChkPnt As Point2d) As Boolean
        If Double.IsNaN(ChkPnt.X) OrElse Double.IsNaN(ChkPnt.Y) Then Return False
        If Double.IsInfinity(ChkPnt.X) OrElse Double.IsInfinity(ChkPnt.Y) Then Return False
        Return Not (ChkPnt.X = 0 AndAlso ChkPnt.Y = 0)
    End Function

    ''' <summary>The point with its coordinates rounded to the decimals.</summary>
    Public Shared Function Rounded(ByVal UsePnt As Point2d, ByVal NumDec As Integer) As Point2d
        Return New Point2d(Round(UsePnt.X, NumDec), Round(UsePnt.Y, NumDec))
    End Function

    ''' <summary>The point in space at the elevation (0 when not given).</summary>
    Public Shared Function To3D(ByVal UsePnt As Point2d, Optional ByVal UseElv As Double = 0) As Point3d
        Return New Point3d(UsePnt.X, UsePnt.Y, UseElv)
    End Function

    ''' <summary>The points in space at elevation 0.</summary>
    Public Shared Function To3D(ByVal PntLst As IEnumerable(Of Point2d)) As List(Of Point3d)
        Return PntLst.Select(Function(P) New Point3d(P.X, P.Y, 0)).ToList
    End Function

End Class
