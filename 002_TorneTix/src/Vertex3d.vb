Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' A figure vertex: its location and the bulge of the segment that starts there (0 for a straight
''' segment; tan of a quarter of the arc's angle, negative when it turns clockwise). Flag keeps the
''' vertex kind of a 3d polyline (0 control vertex, 1 other). Two vertices are equal when location
''' and bulge are.
''' </summary>
Public Class Vertex3d

    Public Property Point As Point3d
    Public Property Bulge As Double
    Public Property Flag As Integer = 1

    Public Sub New()
    End Sub

    Public Sub New(ByVal Point As Point3d, Optional ByVal Bulge As Double = 0.0, Optional ByVal Flag As Integer = 1)
        Me.Point = Point
        Me.Bulge = Bulge
        Me.Flag = Flag
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim OthVtx As Vertex3d = TryCast(obj, Vertex3d)
        If OthVtx Is Nothing Then Return False
        Return Point.Equals(OthVtx.Point) AndAlso Bulge = OthVtx.Bulge
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Point.GetHashCode() Xor Bulge.GetHashCode()
    End Function

End Class
