Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>The rules the surface jobs rest on: TIN and grid files, boundaries, elevations on a TIN, and cut and fill.</summary>
Public Class SurfaceRulesTests

    Private Shared Function PlaneSurface(Optional pts As List(Of Point3d) = Nothing) As TinSurface
        Dim Tin As New TinSurface
        Behind(Sub()
                   Tin.SetPoints(If(pts, SdPlanePoints()))
                   Tin.Build(True)
               End Sub)
        Return Tin
    End Function

    ''' <summary>
    ''' Six exchange formats run the same round trip, so the assertions must hold for whichever
    ''' writer and reader the extension selects.
    ''' </summary>
    <Theory>
    <InlineData("mst")>
    <InlineData("xml")>
    <InlineData("ts")>
    <InlineData("net")>
    <InlineData("ttm")>
    <InlineData("itf")>
    Public Sub TinFileWrittenIsReadBackAlike(ext As String)
        NewDrawing()
        Dim Tin As TinSurface = PlaneSurface()
        ' SdScratch supplies the folder, and the extension alone decides the format for both
        ' SaveFile and LoadFile.
        Dim FilNam As String = Path.Combine(SdScratch(), "plane." & ext)
        Dim Back As New TinSurface
        Dim Saved, Loaded As Boolean
        ' Behind returns the text printed during the call, which becomes the assertion message so
        ' a failed save or load shows its reason.
        Dim Output As String = Behind(Sub()
                                          Saved = Tin.SaveFile(FilNam)
                                          Loaded = Back.LoadFile(FilNam)
                                      End Sub)
        Assert.True(Saved AndAlso Loaded, Output)
        ' A 5 x 5 lattice at 10 unit spacing gives 4 x 4 cells of two triangles each, so 25 points
        ' and 32 triangles must come back.
        Assert.Equal(25, Back.Points.Count)
        Assert.Equal(32, Back.GetTriangleIds.Count)
        ' The point (12.5, 31) lies inside a face rather than on a vertex, so this also checks
        ' that the faces were rebuilt.
        Assert.Equal(SdPlane(12.5, 31), Back.ElevationAt(New Point3d(12.5, 31, 0)), 4)
    End Sub

    <Fact>
    Public Sub TinStatsCountTheLoadedFileAndTheStoredHeader()
        ' This stores a TIN named Plane in the drawing so its header can be read back below.
        SdPlaneTin("Plane")
        Dim Tin As TinSurface = PlaneSurface()
        Dim FilNam As String = Path.Combine(SdScratch(), "counted.mst")
        Dim FromFile As Dictionary(Of String, String) = Nothing, FromHeader As Dictionary(Of String, String) = Nothing
        Behind(Sub()
                   Tin.SaveFile(FilNam)
                   Dim Back As New TinSurface
                   Back.LoadFile(FilNam)
                   FromFile = Back.StatDict(False)
                   Dim Hdr As New TinSurface
                   ' The second argument loads the stored entry by its key, so its statistics must
                   ' agree with the counts from the loaded file.
                   Hdr.LoadTin(Surfaces.KeyName("Plane"), True)
                   FromHeader = Hdr.StatDict(False)
               End Sub)
        For Each Stats As Dictionary(Of String, String) In {FromFile, FromHeader}
            Assert.Equal("25", Stats("NumberOfPoints"))
            Assert.Equal("32", Stats("NumberOfTriangles"))
        Next
    End Sub

    ''' <summary>
    ''' Options 1 to 3 exercise different ways of writing the grd format, while asc and flt each
    ''' have a single option 0.
    ''' </summary>
    <Theory>
    <InlineData("grd", 1)>
    <InlineData("grd", 2)>
    <InlineData("grd", 3)>
    <InlineData("asc", 0)>
    <InlineData("flt", 0)>
    Public Sub GridFileWrittenIsReadBackAlike(ext As String, opt As Integer)
        NewDrawing()
        Dim FilNam As String = Path.Combine(SdScratch(), "plane." & ext)
        Dim Back As New GridSurface
        Dim Output As String = Behind(Sub()
                                          ' With extents 0 to 40 and a spacing of 10, the grid
                                          ' nodes line up with the lattice points of the plane
                                          ' TIN.
                                          Dim Grd As New GridSurface("Plane", New Autodesk.AutoCAD.DatabaseServices.Extents3d(New Point3d(0, 0, 0), New Point3d(40, 40, 0)), 10)
                                          ' Draping each triangle onto the grid gives every node
                                          ' its elevation before the grid is saved.
                                          For Each Tri As Triangle In PlaneSurface().GetTrianglesBasic()
                                              Grd.ApplyTriangle(Tri.PointA, Tri.PointB, Tri.PointC)
                                          Next
                                          Grd.IsValid = True
                                          Grd.EchoOutput = False
                                          Grd.SaveFile(FilNam, opt)
                                          Back.LoadFile(FilNam)
                                      End Sub)
        Assert.True(Back.IsValid, Output)
        ' At (20, 30) the point sits on a node, but (15, 25) falls between nodes and needs
        ' interpolation, which is exact here because the surface is planar.
        Assert.Equal(SdPlane(20, 30), Back.ElevationAt(New Point3d(20, 30, 0)), 3)
        Assert.Equal(SdPlane(15, 25), Back.ElevationAt(New Point3d(15, 25, 0)), 3)
    End Sub

    <Fact>
    Public Sub BoundariesTrimOutsideExteriorAndInsideInterior()
        ' The loop covers the four middle cells (10..30): 8 triangles by their centroids.
        Dim Loop1 As New List(Of Point3d) From {New Point3d(10, 10, 0), New Point3d(30, 10, 0), New Point3d(30, 30, 0), New Point3d(10, 30, 0)}
        Dim Outer As TinSurface = PlaneSurface()
        Dim Inner As TinSurface = PlaneSurface()
        Behind(Sub()
                   ' Code 1 keeps only what lies inside the loop: 2 x 2 cells give 8 triangles,
                   ' and their corners give 3 x 3 = 9 points.
                   Outer.ApplyBoundaries(New List(Of KeyValuePair(Of Integer, List(Of Point3d))) From {New KeyValuePair(Of Integer, List(Of Point3d))(1, Loop1)})
                   ' Code 2 removes the inside instead, so 32 - 8 = 24 triangles remain.
                   Inner.ApplyBoundaries(New List(Of KeyValuePair(Of Integer, List(Of Point3d))) From {New KeyValuePair(Of Integer, List(Of Point3d))(2, Loop1)})
               End Sub)
        Assert.Equal(8, Outer.GetTriangleIds.Count)
        Assert.Equal(9, Outer.Points.Count)
        Assert.Equal(SdPlane(15, 25), Outer.ElevationAt(New Point3d(15, 25, 0)), 9)
        ' -32767 is the value returned where no triangle remains, as both boundary cases show.
        Assert.Equal(-32767, Outer.ElevationAt(New Point3d(5, 35, 0)))
        Assert.Equal(24, Inner.GetTriangleIds.Count)
        Assert.Equal(-32767, Inner.ElevationAt(New Point3d(15, 25, 0)))
        Assert.Equal(SdPlane(5, 35), Inner.ElevationAt(New Point3d(5, 35, 0)), 9)
    End Sub

    <Fact>
    Public Sub ElevationInsideHullIsOnTheFacesAndOutsideIsNull()
        ' One triangle: (30,5) lies inside it, (5,30) in its extents but outside it, (50,5) outside both.
        Dim Tin As TinSurface = PlaneSurface(New List(Of Point3d) From {New Point3d(0, 0, 1), New Point3d(40, 0, 5), New Point3d(40, 40, 9)})
        ' The three corners fit z = 1 + 0.1x + 0.1y, so at (30, 5) the elevation is 1 + 3 + 0.5 =
        ' 4.5.
        Assert.Equal(1 + 0.1 * 30 + 0.1 * 5, Tin.ElevationAt(New Point3d(30, 5, 0)), 9)
        ' (5, 30) has y > x, so it lies beyond the edge from (0,0) to (40,40) and still gets the
        ' null value, even though it falls inside the extents.
        Assert.Equal(-32767, Tin.ElevationAt(New Point3d(5, 30, 0)))
        Assert.Equal(-32767, Tin.ElevationAt(New Point3d(50, 5, 0)))
    End Sub

    <Fact>
    Public Sub ElevationOnAGridAskedAfterATinComesFromTheGrid()
        SdPlaneTin("Sloped")
        Dim OnTin, OnGrid As Double
        Behind(Sub()
                   Dim Grd As New GridSurface("Level", New Autodesk.AutoCAD.DatabaseServices.Extents3d(New Point3d(0, 0, 0), New Point3d(40, 40, 0)), 10)
                   SdPlanePoints().ForEach(Sub(p) Grd.SetValue(New Point3d(p.X, p.Y, 50)))
                   Grd.IsValid = True
                   Grd.SaveGrid("Level")
                   ' ElevAtPoint finds each surface by its name, one a TIN and one a grid, and
                   ' answers from whichever one that name belongs to.
                   OnTin = Surfaces.ElevAtPoint(New Point3d(15, 25, 0), "Sloped")
                   OnGrid = Surfaces.ElevAtPoint(New Point3d(15, 25, 0), "Level")
               End Sub)
        Assert.Equal(SdPlane(15, 25), OnTin, 6)
        Assert.Equal(50, OnGrid, 6)
    End Sub

    <Fact>
    Public Sub TriangleRunningClockwiseInPlanIsClockwise()
        ' The cross product of (0,10) and (10,0) is 0*0 - 10*10 = -100, and a negative value means
        ' the triangle runs clockwise.
        Assert.True(New Triangle(New Point3d(0, 0, 0), New Point3d(0, 10, 0), New Point3d(10, 0, 0)).Clockwise())
        Assert.False(New Triangle(New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(0, 10, 0)).Clockwise())
    End Sub

    <Fact>
    Public Sub ReversedTriangleKeepsEachIndexWithItsPoint()
        Dim Tri As New Triangle(New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(0, 10, 0), 7, 8, 9)
        ' After reversing, segment 0 must end at (0,10) and still carry index 9, so the indices
        ' move together with their points.
        Tri.Reverse()
        Dim Seg As Segment = Tri.Segments(0)
        Assert.Equal(New Point3d(0, 10, 0), Seg.EndPnt)
        Assert.Equal(9, Seg.EndInd)
    End Sub

    <Fact>
    Public Sub VolumeSplitsCutFromFill()
        ' Ground z = 0.1x against a flat design at 1: the design lies above the ground for
        ' x < 10 (fill 40 x 5 = 200) and below it for x > 10 (cut 40 x 45 = 1800).
        Dim Ground As TinSurface = PlaneSurface(SdPlanePoints().Select(Function(p) New Point3d(p.X, p.Y, 0.1 * p.X)).ToList())
        Dim Design As TinSurface = PlaneSurface(SdPlanePoints().Select(Function(p) New Point3d(p.X, p.Y, 1)).ToList())
        Dim Res As Triangulation.VolResults = Nothing
        Behind(Sub() Res = Ground.Volume(Design))
        ' ValRes must be true before the volumes can be trusted.
        Assert.True(Res.ValRes)
        Assert.Equal(200, Res.FilVol, 6)
        Assert.Equal(1800, Res.CutVol, 6)
        ' The total area is the 40 x 40 plan extent, because each 10 unit grid line meets the zero
        ' crossing at x = 10, so every triangle lies wholly in cut or wholly in fill.
        Assert.Equal(1600, Res.TotAre, 6)
    End Sub

End Class
