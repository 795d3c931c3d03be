Imports DotNetSupp

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Module SupExtLine

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Length2D(ByVal LinObj As Line) As Double

        '   Returns the Horizontal Distance of the Line
        Length2D = SupExtMath.Distance(LinObj.StartPoint, LinObj.EndPoint)

    End Function

    ''' <summary>
    ''' A Line's parameter starts at 0, so half the end parameter falls at the middle.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function MidPoint(ByVal LinObj As Line) As Point3d

        '   Returns the Midpoint of a Line
        MidPoint = LinObj.GetPointAtParameter(LinObj.EndParam * 0.5)

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function SnapPoint(ByVal LinObj As Line, ByVal PrjPnt As Point3d) As Point3d

        '   Returns the Closest Point on the Line

        Dim LinLen As Double = 0
        Dim ElvVal As Double = 0
        Dim DisTot As Double = 0

        ' XNumber is the 2D cross product of the line direction and the start-to-point vector.
        ' Dividing it by the squared length and stepping along the normal gives the perpendicular
        ' foot. Example: line (0,0)-(10,0) and point (3,4) give XNumber -40, YNumber 100, DerVar
        ' -0.4 and foot (3,0).
        Dim XNumber As Double = ((LinObj.EndPoint.Y - LinObj.StartPoint.Y) * (PrjPnt.X - LinObj.StartPoint.X) -
                        (LinObj.EndPoint.X - LinObj.StartPoint.X) * (PrjPnt.Y - LinObj.StartPoint.Y))
        ' A zero-length line makes YNumber zero, so the result is NaN.
        Dim YNumber As Double = ((LinObj.EndPoint.Y - LinObj.StartPoint.Y) ^ 2 + (LinObj.EndPoint.X - LinObj.StartPoint.X) ^ 2)
        '   Derivative
        Dim DerVar As Double = XNumber / YNumber

        Dim TemX As Double = PrjPnt.X - DerVar * (LinObj.EndPoint.Y - LinObj.StartPoint.Y)
        Dim TemY As Double = PrjPnt.Y + DerVar * (LinObj.EndPoint.X - LinObj.StartPoint.X)

        ' Elevation follows the line's grade by signed horizontal distance from the start; the foot may
        ' fall outside the segment.
        DisTot = SupExtMath.Distance(LinObj.StartPoint, New Point3d(TemX, TemY, 0))
        If (TemX - LinObj.StartPoint.X) * (LinObj.EndPoint.X - LinObj.StartPoint.X) +
            (TemY - LinObj.StartPoint.Y) * (LinObj.EndPoint.Y - LinObj.StartPoint.Y) < 0 Then DisTot = -DisTot
        LinLen = SupExtMath.Distance(LinObj.StartPoint, LinObj.EndPoint)

        '   Calculate Elevation
        ElvVal = LinObj.StartPoint.Z + (DisTot / LinLen) * (LinObj.EndPoint.Z - LinObj.StartPoint.Z)

        '   Returns the Snap Point
        SnapPoint = New Point3d(TemX, TemY, ElvVal)

    End Function

End Module
