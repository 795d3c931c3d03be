Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' One four-cornered grid cell. The corners run A, B, C, D around the cell (GridSurface gives the
''' minimum-X, minimum-Y node, then north, north-east and east).
''' </summary>
Public Class Quadrangle

    Public Property PointA As Point3d
    Public Property PointB As Point3d
    Public Property PointC As Point3d
    Public Property PointD As Point3d

    Public Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, ByVal P4 As Point3d)
        PointA = P1
        PointB = P2
        PointC = P3
        PointD = P4
    End Sub

    ''' <summary>
    ''' The four corners in order, as a new list each call.
    ''' </summary>
    Public Function Points() As List(Of Point3d)
        Return New List(Of Point3d) From {PointA, PointB, PointC, PointD}
    End Function

End Class
