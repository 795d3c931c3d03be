Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>Helpers for arcs.</summary>
Public NotInheritable Class SupExtArc

    Private Sub New()
    End Sub

    ''' <summary>The bulge of the arc, from its start to its end: tan of a quarter of the included angle.</summary>
    Public Shared Function Bulge(ByVal ArcObj As Arc) As Double
        Dim IncAng As Double = ArcObj.EndAngle - ArcObj.StartAngle
        If IncAng < 0 Then IncAng += 2 * PI
        ' An arc entity runs counterclockwise about its normal; seen from below it runs clockwise.
        Return Tan(IncAng / 4) * IIf(ArcObj.Normal.Z < 0, -1, 1)
    End Function

    ''' <summary>The point halfway along the arc.</summary>
    Public Shared Function MidPoint(ByVal ArcObj As Arc) As Point3d
        Return ArcObj.GetPointAtDist(ArcObj.Length / 2)
    End Function

    ''' <summary>The point halfway along the arc.</summary>
    Public Shared Function MidPoint(ByVal ArcObj As CircularArc3d) As Point3d
        Dim IncAng As Double = ArcObj.EndAngle - ArcObj.StartAngle
        If IncAng < 0 Then IncAng += 2 * PI
        Return ArcObj.Center + (ArcObj.StartPoint - ArcObj.Center).RotateBy(IncAng / 2, ArcObj.Normal)
    End Function

End Class
