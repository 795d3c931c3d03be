Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>The jobs that run host commands (FILLET, -BOUNDARY, LINE, ARC, ERASE) or unite regions, each behind its licence check.</summary>
Public Class HostCommandJobsTests

    <Fact>
    Public Sub VertexFilletRoundsPlanAndSlopedCorners()
        NewDrawing()
        Dim Sq As String = Pline(True, 0, 0, 100, 0, 100, 100, 0, 100)
        Dim Fig As String = Pline3d(False, 200, 0, 0, 300, 0, 10, 300, 100, 30)
        Behind(Job("FigCmdUtils.VertexFillet"), "all", "5", "0.01")
        Dim Pl As Polyline = ByHandle(Sq)
        Assert.Equal(8, Pl.NumberOfVertices)
        Assert.Contains(New Point3d(95, 0, 0), Rounded(Pl))
        Assert.Contains(New Point3d(100, 5, 0), Rounded(Pl))
        Assert.Equal(4, Enumerable.Range(0, 8).Count(Function(i) Math.Abs(Pl.GetBulgeAt(i) - Math.Tan(Math.PI / 8)) < 0.000001))
        ' The sloped corner's arc lies in the plane of its two segments, at the radius from its centre.
        Dim Pts As List(Of Point3d) = Vertices(ByHandle(Fig))
        Dim Cnr As New Point3d(300, 0, 10)
        Dim U1 As Vector3d = (New Point3d(200, 0, 0) - Cnr).GetNormal(), U2 As Vector3d = (New Point3d(300, 100, 30) - Cnr).GetNormal()
        Dim Nrm As Vector3d = U1.CrossProduct(U2).GetNormal()
        Dim Half As Double = Math.Acos(U1.DotProduct(U2)) / 2
        Dim Cen As Point3d = Cnr + (U1 + U2).GetNormal() * (5 / Math.Sin(Half))
        Assert.True(Pts.Count > 5)
        Assert.All(Pts, Sub(p) Near(0, (p - Cnr).DotProduct(Nrm), 0.000001))
        Assert.All(Pts.Skip(1).Take(Pts.Count - 2), Sub(p) Near(5, p.DistanceTo(Cen), 0.000001))
    End Sub

    <Fact>
    Public Sub VertexFilletRoundsTheClosingCornerOfClosedFigures()
        NewDrawing()
        Dim Fig As String = Pline3d(True, 0, 0, 0, 100, 0, 0, 100, 100, 0, 0, 100, 0)
        Dim Ml As New Mline With {.IsClosed = True}
        For Each P As Point3d In {New Point3d(200, 0, 0), New Point3d(300, 0, 0), New Point3d(300, 100, 0), New Point3d(200, 100, 0)}
            Ml.AppendSegment(P)
        Next
        Dim Mln As String = Add(Ml)
        Behind(Job("FigCmdUtils.VertexFillet"), "all", "5", "0.01")
        Ml = ByHandle(Mln)
        Dim MlPts As Point3d() = Enumerable.Range(0, Ml.NumberOfVertices).Select(Function(i) New Point3d(Math.Round(Ml.VertexAt(i).X, 6), Math.Round(Ml.VertexAt(i).Y, 6), 0)).ToArray()
        ' The corner between the closing segment and the first one is rounded too.
        For Each Fl As Tuple(Of Point3d(), Double) In {Tuple.Create(Rounded(ByHandle(Fig)), 0.0), Tuple.Create(MlPts, 200.0)}
            Assert.DoesNotContain(New Point3d(Fl.Item2, 0, 0), Fl.Item1)
            Assert.Contains(New Point3d(Fl.Item2 + 5, 0, 0), Fl.Item1)
            Assert.Contains(New Point3d(Fl.Item2, 5, 0), Fl.Item1)
        Next
    End Sub

    <Fact>
    Public Sub ThiessenPolygonsCloseOneCellAroundEachPoint()
        ' Survey points carry elevations; the cells lie in plan.
        NewWithPoints("1,15,12,100,A", "2,22,47,101,A", "3,11,83,102,A", "4,58,30,103,A", "5,49,66,104,A", "6,77,88,105,A", "7,90,18,106,A", "8,85,55,107,A")
        Dim Bnd As String = Pline(True, 0, 0, 100, 0, 100, 100, 0, 100)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "DrwThePol", "DrwPol", "Yes")
        Behind(Job("DrwCmdUtils.ThiessenPolygons"), Bnd, "All")
        Dim Cells As List(Of Polyline) = OfType(Of Polyline)().Where(Function(p) p.Handle.ToString() <> Bnd).ToList()
        Assert.Equal(8, Cells.Count)
        Assert.All(Cells, Sub(c) Assert.True(c.Closed AndAlso c.XData IsNot Nothing))
        Near(10000, Cells.Sum(Function(c) c.Area), 0.000001)
        Assert.Contains(1165.3928, Cells.Select(Function(c) Math.Round(c.Area, 4)))
        ' The Voronoi lines are gone once the cells are traced.
        Assert.Empty(OfType(Of Line)())
    End Sub

    <Fact>
    Public Sub DrawTangentArcGoesOnFromThePickedEnd()
        NewDrawing()
        Dim Ln As String = Add(New Line(New Point3d(5, 5, 0), New Point3d(15, 5, 0)))
        Behind(Job("CrvCmdUtils.DrawTangent"), "Arc", "14.9,5", "25,15")
        Dim A As Arc = OfType(Of Arc)().Single()
        Assert.Equal(New Point3d(15, 15, 0), New Point3d(Math.Round(A.Center.X, 9), Math.Round(A.Center.Y, 9), 0))
        Near(10, A.Radius, 0.000000001)
        ' The copy drawn to set the tangent is erased; the picked line stays.
        Assert.Equal(Ln, OfType(Of Line)().Single().Handle.ToString())
    End Sub

    <Fact>
    Public Sub BufferZoneOfAnLShapeIsOneOutlineOfItsArea()
        NewDrawing()
        Dim H As String = Pline(False, 10, 10, 110, 10, 110, 60)
        Behind(Job("DrwCmdUtils.BufferZone"), H, "5")
        Dim Outs As List(Of Polyline) = OfType(Of Polyline)().Where(Function(p) p.Handle.ToString() <> H).ToList()
        Assert.Single(Outs)
        Assert.True(Outs(0).Closed)
        ' Bands 2d by 100 and 50, less the square where they overlap, a quarter disc at the
        ' corner and a half disc at each end.
        Near(10 * 150 - 25 + 1.25 * Math.PI * 25, Outs(0).Area, 0.01)
    End Sub

End Class
