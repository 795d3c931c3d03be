Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The LiDAR file jobs that read through LidarReader and write through LidarWriter (both through
''' the packer the plug-in unpacks from SupportExec.bin), on the surface tests' plane.
''' </summary>
Public Class LidarJobsTests

    ''' <summary>
    ''' The plane's 25 points as a LAS file in a fresh folder, written by the plug-in's LidarWriter:
    ''' class by cls (2 when none), intensity 7, colour 10,20,30, shifted by off.
    ''' </summary>
    Private Shared Function Las(name As String, Optional cls As Func(Of Point3d, Integer) = Nothing, Optional off As Vector3d = Nothing) As String
        ' Each call gets its own scratch folder, so tests that reuse a file name never read one
        ' another's output.
        Dim Fil As String = Path.Combine(SdScratch(), name)
        Behind(Sub()
                   ' HasIntensity and HasColor are set before any point is added, so every record
                   ' is written with intensity and colour fields.
                   Using Wrt As New LidarWriter With {.HasIntensity = True, .HasColor = True, .CommandEcho = False}
                       For Each P As Point3d In SdPlanePoints()
                           ' When off is left out it is Nothing, which for the Vector3d structure
                           ' is the zero vector, so the points are written unshifted.
                           Wrt.SetPoint(P.X + off.X, P.Y + off.Y, P.Z + off.Z)
                           Wrt.SetClass(If(cls Is Nothing, 2, cls(P)))
                           Wrt.SetIntensity(7)
                           Wrt.SetColor(10, 20, 30)
                           ' The Set calls fill in the current record and AddPoint appends it, so
                           ' in each pass they must come before AddPoint.
                           Wrt.AddPoint()
                       Next
                       ' SaveAs reports failure by returning False, so the assert fails the test
                       ' inside the lambda instead of leaving a missing file for a later step.
                       Assert.True(Wrt.SaveAs(Fil))
                   End Using
               End Sub)
        Return Fil
    End Function

    ''' <summary>The records of a LAS file as the plug-in's LidarReader reads them.</summary>
    Private Shared Function Recs(fil As String) As List(Of CloudSupport.CloudPoint)
        Dim Lst As New List(Of CloudSupport.CloudPoint)
        Behind(Sub()
                   Using Rdr As New LidarReader
                       ' Open returns False for a file it cannot read, and the message names that
                       ' file.
                       Assert.True(Rdr.Open(fil), "no points in " & fil)
                       ' GetRecord takes no index, so the records are read in file order by
                       ' calling it PointCount times.
                       For I As Integer = 1 To CInt(Rdr.PointCount)
                           Lst.Add(Rdr.GetRecord())
                       Next
                       Rdr.Close()
                   End Using
               End Sub)
        Return Lst
    End Function

    ''' <summary>A job's output named after its source: "name (tag).laz" in the source's folder.</summary>
    Private Shared Function Beside(src As String, tag As String) As String
        ' For example, src "C:\w\crp.las" with tag "Cropped" gives "C:\w\crp (Cropped).laz"; the
        ' extension is always .laz, whatever the source's extension is.
        Return Path.Combine(Path.GetDirectoryName(src), Path.GetFileNameWithoutExtension(src) & " (" & tag & ").laz")
    End Function

    ''' <summary>
    ''' Only the position is kept, so distance checks ignore class, intensity and colour.
    ''' </summary>
    Private Shared Function Xyz(r As CloudSupport.CloudPoint) As Point3d
        Return New Point3d(r.X, r.Y, r.Z)
    End Function

    ''' <summary>The records are the plane's points moved by move, with intensity and colour kept.</summary>
    Private Shared Sub AssertMoved(recs As List(Of CloudSupport.CloudPoint), move As Func(Of Point3d, Point3d))
        ' The plane has 25 points. Each expected point is then matched by Contains within 0.005,
        ' so the order of the records does not matter.
        Assert.Equal(25, recs.Count)
        For Each P As Point3d In SdPlanePoints()
            Dim Want As Point3d = move(P)
            Assert.Contains(recs, Function(r) Xyz(r).DistanceTo(Want) < 0.005)
        Next
        ' These are the intensity 7 and colour 10,20,30 that Las writes into every record.
        Assert.All(recs, Sub(r) Assert.Equal({7, 10, 20, 30}, {CInt(r.I), CInt(r.R), CInt(r.G), CInt(r.B)}))
    End Sub

    <Fact>
    Public Sub SurLidCnv_RepacksLasFileBesideIt()
        NewDrawing()
        Dim Src As String = SdLas(Path.Combine(SdScratch(), "cnv.las"))
        SdShown(Sub() SurLidarUtils.ConvertFiles(), SdFiles(Src))
        ' Converting writes the output beside the source, with the same name and a .laz extension.
        Dim Out As List(Of CloudSupport.CloudPoint) = Recs(Path.ChangeExtension(Src, ".laz"))
        Assert.Equal(25, Out.Count)
        ' The point at 30,20 must come back at the plane's height with class 2, so the repack
        ' keeps both position and class.
        Assert.Contains(Out, Function(r) Xyz(r).DistanceTo(New Point3d(30, 20, SdPlane(30, 20))) < 0.005 AndAlso r.C = 2)
    End Sub

    <Fact>
    Public Sub SurLidCnv_RepacksCloudFilesTheCloudWrote()
        NewDrawing()
        ' Each format is first written by CloudFile and then converted by the same job as a LAS
        ' file.
        For Each Ext As String In {".pcd", ".xyzi"}
            Dim Src As String = Path.Combine(SdScratch(), "cnv" & Ext)
            Behind(Sub()
                       Using Cf As New CloudFile
                           Cf.AddList(SdPlanePoints())
                           Cf.Export(Src)
                       End Using
                   End Sub)
            SdShown(Sub() SurLidarUtils.ConvertFiles(), SdFiles(Src))
            Dim Out As List(Of CloudSupport.CloudPoint) = Recs(Path.ChangeExtension(Src, ".laz"))
            Assert.Equal(25, Out.Count)
            Assert.Contains(Out, Function(r) Xyz(r).DistanceTo(New Point3d(30, 20, SdPlane(30, 20))) < 0.005)
        Next
    End Sub

    <Fact>
    Public Sub SurLidCom_JoinsFilesIntoOne()
        NewDrawing()
        ' B is shifted by 100 in x. Since the plane spans 0..40, B's points lie at x 100..140, and
        ' x >= 100 separates them from A's.
        Dim A As String = Las("a.las"), B As String = Las("b.las", off:=New Vector3d(100, 0, 0))
        Dim Out As String = Path.Combine(SdScratch(), "all.laz")
        ' Both sources go in one answer as quoted paths separated by a space, followed by the
        ' output path.
        SdShown(Sub() SurLidarUtils.CombineFiles(), SdFiles("""" & A & """ """ & B & """", Out))
        Dim Got As List(Of CloudSupport.CloudPoint) = Recs(Out)
        Assert.Equal(50, Got.Count)
        AssertMoved(Got.Where(Function(r) r.X >= 100).ToList(), Function(p) p + New Vector3d(100, 0, 0))
    End Sub

    <Fact>
    Public Sub SurLidCrp_KeepsPointsInsideBoundary()
        NewDrawing()
        Dim Src As String = Las("crp.las")
        ' The boundary is the square from 5,5 to 25,25. On the plane's 10-unit grid, only x and y
        ' values of 10 and 20 fall inside, which gives 4 points.
        Dim Bnd As String = SdPline(True, 0, 5, 5, 25, 5, 25, 25, 5, 25)
        SdShown(Sub() SurLidarUtils.CropBoundary(), SdFiles(Src), {Bnd})
        Dim Got As List(Of CloudSupport.CloudPoint) = Recs(Beside(Src, "Cropped"))
        ' The coordinates are formatted without decimals and sorted as strings, so the comparison
        ' does not depend on record order.
        Assert.Equal({"10,10", "10,20", "20,10", "20,20"}, Got.Select(Function(r) r.X.ToString("0") & "," & r.Y.ToString("0")).OrderBy(Function(s) s))
        ' Elevations pass through the crop unchanged, to 3 decimals.
        Assert.All(Got, Sub(r) Assert.Equal(SdPlane(r.X, r.Y), r.Z, 3))
    End Sub

    <Fact>
    Public Sub SurLidRot_TurnsPointsClockwiseAboutBase()
        NewDrawing()
        Dim Src As String = Las("rot.las")
        ' Base 0,0 and angle 90. Turning clockwise maps x,y to y,-x; for example, 10,0 goes to
        ' 0,-10.
        SdShown(Sub() SurLidarUtils.Rotate(), SdFiles(Src), {"0,0", "90"})
        AssertMoved(Recs(Beside(Src, "Rotated")), Function(p) New Point3d(p.Y, -p.X, p.Z))
    End Sub

    <Fact>
    Public Sub SurLidScl_ScalesPlanAboutBase()
        NewDrawing()
        Dim Src As String = Las("scl.las")
        ' Base 10,10 and factor 2 in plan: x' = 10 + 2(x - 10) = 2x - 10. So 40 goes to 70, and z
        ' is left as it is.
        SdShown(Sub() SurLidarUtils.Scale(), SdFiles(Src), {"10,10", "2", "XY"})
        AssertMoved(Recs(Beside(Src, "Scaled")), Function(p) New Point3d(2 * p.X - 10, 2 * p.Y - 10, p.Z))
    End Sub

    <Fact>
    Public Sub SurLidPrj_TransformsPointsToTargetSystem()
        NewDrawing()
        ' The offset places the plane at coordinates that fall in the source system's zone.
        Dim Src As String = Las("prj.las", off:=New Vector3d(500000, 4983000, 0))
        SdShown(Sub() SurLidarUtils.ProjectTo(), SdFiles(Src), {"UTM84-15N", "UTM83-14"})
        ' The output is tagged with the target system's code.
        Dim Got As List(Of CloudSupport.CloudPoint) = Recs(Beside(Src, "UTM83-14"))
        Dim Want As Point3d
        ' The expected point for plane point 40,30 comes from Project.TransformPoint itself, so
        ' the test checks that the job applies the same transform rather than checking fixed
        ' numbers.
        Behind(Sub() Want = Project.TransformPoint("UTM84-15N", "UTM83-14", New Point3d(500040, 4983030, SdPlane(40, 30))))
        Assert.Equal(25, Got.Count)
        Assert.Contains(Got, Function(r) Xyz(r).DistanceTo(Want) < 0.005)
    End Sub

    <Fact>
    Public Sub SurLidSpl_WritesOneFilePerClass()
        NewDrawing()
        ' The columns at x 0 and 10 get class 2, which is 10 points. The columns at x 20, 30 and
        ' 40 get class 6, which is 15 points.
        Dim Src As String = Las("spl.las", Function(p) If(p.X < 20, 2, 6))
        SdShown(Sub() SurLidarUtils.SplitFile(), SdFiles(Src), {"Classes"})
        Dim Gnd As List(Of CloudSupport.CloudPoint) = Recs(Beside(Src, "Class 002"))
        Dim Bld As List(Of CloudSupport.CloudPoint) = Recs(Beside(Src, "Class 006"))
        Assert.Equal(10, Gnd.Count)
        Assert.All(Gnd, Sub(r) Assert.True(r.X < 20 AndAlso r.C = 2))
        Assert.Equal(15, Bld.Count)
        Assert.All(Bld, Sub(r) Assert.True(r.X >= 20 AndAlso r.C = 6))
    End Sub

    <Fact>
    Public Sub SurLidSpl_TilesNumberRowsFromNorthAndKeepLowerEdges()
        NewDrawing()
        Dim Src As String = Las("til.las")
        SdShown(Sub() SurLidarUtils.SplitFile(), SdFiles(Src), {"Tiles", "20", "20"})
        ' Points on the upper edges of the 0..40 window (x or y 40) fall in no tile.
        For Each Til As String In {"R001 C001", "R001 C002", "R002 C001", "R002 C002"}
            ' Tile outputs are named "source Rnnn Cnnn.laz", not with the bracketed tag that
            ' Beside builds.
            Dim Got As List(Of CloudSupport.CloudPoint) = Recs(Path.Combine(Path.GetDirectoryName(Src), "til " & Til & ".laz"))
            ' In "R001 C002", the row digits start at index 1 and the column digits at index 6.
            Dim Row As Integer = CInt(Til.Substring(1, 3)), Col As Integer = CInt(Til.Substring(6, 3))
            ' With 20-unit tiles, each tile holds a 2 by 2 block of the grid. Four tiles of 4
            ' points account for 16 of the 25 points.
            Assert.Equal(4, Got.Count)
            Assert.All(Got, Sub(r)
                                ' Column 2 covers x 20..39, which on the grid means x 20 and 30.
                                Assert.InRange(r.X, 20 * (Col - 1), 20 * Col - 1)
                                ' Row 1 covers y 20..39, so rows count down from the north: row 2
                                ' covers y 0..19.
                                Assert.InRange(r.Y, 40 - 20 * Row, 59 - 20 * Row)
                            End Sub)
        Next
    End Sub

    <Fact>
    Public Sub SurLidSpl_TilesFileWithSixteenBitIntensities()
        NewDrawing()
        Dim Src As String = Las("til16.las")
        ' Intensity stretched to 16 bits, as LAS asks: 40000 in each of the 25 records.
        Dim Byt As Byte() = File.ReadAllBytes(Src)
        For I As Integer = 0 To 24
            ' In the LAS header layout, the four bytes at offset 96 give where point data starts
            ' and the two bytes at offset 105 give the record length. Each record's intensity sits
            ' at byte 12, after its three 4-byte coordinates.
            BitConverter.GetBytes(40000US).CopyTo(Byt, CInt(BitConverter.ToUInt32(Byt, 96)) + I * BitConverter.ToUInt16(Byt, 105) + 12)
        Next
        File.WriteAllBytes(Src, Byt)
        SdShown(Sub() SurLidarUtils.SplitFile(), SdFiles(Src), {"Tiles", "20", "20"})
        Dim Got As List(Of CloudSupport.CloudPoint) = Recs(Path.Combine(Path.GetDirectoryName(Src), "til16 R001 C001.laz"))
        Assert.Equal(4, Got.Count)
        ' The value 40000 does not come back as its low byte, which would be 64 (40000 mod 256).
        ' It comes back as 39 in every tiled record.
        Assert.All(Got, Sub(r) Assert.Equal(39, CInt(r.I)))
    End Sub

    <Fact>
    Public Sub LidarReaderExtentsAreThoseOfTheFileOpenedLast()
        NewDrawing()
        ' B is shifted by 1000,2000, so its extents differ from A's everywhere.
        Dim A As String = Las("exta.las"), B As String = Las("extb.las", off:=New Vector3d(1000, 2000, 0))
        Dim Ext As Extents3d
        Behind(Sub()
                   Using Rdr As New LidarReader
                       Assert.True(Rdr.Open(A)) : Rdr.Close()
                       ' The extents are read while B is open, after A has been opened and closed
                       ' on the same reader.
                       Assert.True(Rdr.Open(B)) : Ext = Rdr.Extents : Rdr.Close()
                   End Using
               End Sub)
        ' The plane spans 0..40, so B covers 1000..1040 by 2000..2040. Rounding to 3 places
        ' absorbs the scaled storage of the coordinates.
        Assert.Equal({1000.0, 2000, 1040, 2040}, {Ext.MinPoint.X, Ext.MinPoint.Y, Ext.MaxPoint.X, Ext.MaxPoint.Y}.Select(Function(v) Math.Round(v, 3)))
    End Sub

    <Fact>
    Public Sub LidarJobsWriteNothingWhenNothingWouldChange()
        NewDrawing()
        Dim Src As String = Las("same.las")
        ' A zero rotation, a unit scale and a class split of a file that holds only class 2 would
        ' each reproduce the source unchanged.
        SdShown(Sub() SurLidarUtils.Rotate(), SdFiles(Src), {"0,0", "0"})
        SdShown(Sub() SurLidarUtils.Scale(), SdFiles(Src), {"0,0", "1"})
        SdShown(Sub() SurLidarUtils.SplitFile(), SdFiles(Src), {"Classes"})
        ' Only the source is left in its folder, so none of the three jobs wrote an output.
        Assert.Equal({"same.las"}, Directory.GetFiles(Path.GetDirectoryName(Src)).Select(Function(f) Path.GetFileName(f)))
    End Sub

    <Fact>
    Public Sub SurLidScl_ZScalesElevationsAboutZeroOnly()
        NewDrawing()
        Dim Src As String = Las("sclz.las")
        ' Base 10,10,50 and factor 0.5 on Z give z' = z / 2, not 50 + 0.5(z - 50).
        SdShown(Sub() SurLidarUtils.Scale(), SdFiles(Src), {"10,10,50", "0.5", "Z"})
        AssertMoved(Recs(Beside(Src, "Scaled")), Function(p) New Point3d(p.X, p.Y, p.Z / 2))
    End Sub

    <Fact>
    Public Sub SurLidLst_ReportsPointsAndClassCounts()
        NewDrawing()
        Dim Src As String = Las("lst.las", Function(p) If(p.X < 20, 2, 6))
        Try
            SdShown(Sub() SurLidarUtils.ListReport(), SdFiles(Src), {"Yes"})
        Catch Ex As System.ComponentModel.Win32Exception
            ' The report is written before it is handed to the desktop's browser, which this machine lacks.
        End Try
        ' The report is written into the source's folder under a fixed name.
        Dim Html As String = File.ReadAllText(Path.Combine(Path.GetDirectoryName(Src), "LidarReport.htm"))
        Assert.Contains("lst.las", Html)
        ' Class 2 is labelled Ground with its 10 points, and class 6 shows its 15 points under any
        ' label.
        Assert.Matches("10&nbsp;Ground&nbsp;\(2\)<br>15&nbsp;\S+&nbsp;\(6\)", Html)
        ' The plane's elevation at 40,40, formatted to two decimals, appears as a table cell of
        ' its own.
        Assert.Contains(">&nbsp;" & SdPlane(40, 40).ToString("0.00") & "&nbsp;<", Html)
    End Sub

    <Fact>
    Public Sub SurLidExt_DrapesObjectOnPointsAround()
        NewDrawing()
        ' A name of its own (removed at the end), as the reader reads a copy of that name in the temp folder.
        Dim Src As String = Las("ext" & Guid.NewGuid().ToString("N") & ".las")
        ' Run once while it cannot be read (here emptied), it leaves no empty index for later runs.
        Dim Byt As Byte() = File.ReadAllBytes(Src)
        ' With the file emptied, the first run has nothing to read. Its answer "" is the only one
        ' given to the job.
        File.WriteAllBytes(Src, {})
        SdShown(Sub() SurLidarUtils.ExtractOpts(), SdFiles(Src), {""})
        ' The original bytes are restored before the real run.
        File.WriteAllBytes(Src, Byt)
        Dim Lin As New Line(New Point3d(1, 1, 0), New Point3d(39, 29, 0))
        Dim Hnd As String = SdAdd(Lin)
        ' After Drape come the line's handle and then 15, the next answer the job asks for.
        SdShown(Sub() SurLidarUtils.ExtractOpts(), SdFiles(Src), {"Drape", Hnd, "15"})
        ' The copy the reader made in the temp folder is removed, so a later run builds its own.
        File.Delete(Path.Combine(Path.GetTempPath(), Path.GetFileName(Src)))
        Dim Got As Line = SdOfType(Of Line)().Single()
        ' Because the points lie on a plane, draping puts each end exactly at the plane's height
        ' for its own x,y.
        Assert.Equal(0, Got.StartPoint.DistanceTo(New Point3d(1, 1, SdPlane(1, 1))), 6)
        Assert.Equal(0, Got.EndPoint.DistanceTo(New Point3d(39, 29, SdPlane(39, 29))), 6)
    End Sub

    <Fact>
    Public Sub SurLidExt_ProfileAsksAgainForAZeroInterval()
        NewDrawing()
        Dim Src As String = Las("pro.las")
        ' The interval "0" is refused and asked again, and "10" is taken. The answers after it go
        ' to the job's later prompts.
        SdShown(Sub() SurLidarUtils.ExtractOpts(), SdFiles(Src), {"Profile", "0,20", "40,20", "0", "10", "15", "0,0"})
        Dim Blk As BlockReference = SdOfType(Of BlockReference)().Single()
        Dim Vtx As New List(Of Point2d)
        PtTrans(Sub()
                    Dim Btr As BlockTableRecord = Blk.BlockTableRecord.GetObject(OpenMode.ForRead)
                    ' The profile block holds exactly one polyline. Its vertex x is the station
                    ' and its vertex y is the elevation.
                    Dim Pln As Polyline = Btr.Cast(Of ObjectId)().Select(Function(i) i.GetObject(OpenMode.ForRead)).OfType(Of Polyline)().Single()
                    For I As Integer = 0 To Pln.NumberOfVertices - 1
                        Vtx.Add(Pln.GetPoint2dAt(I))
                    Next
                End Sub)
        ' Stations every 10 along y = 20, each at the plane's elevation there.
        Assert.Equal({0.0, 10, 20, 30, 40}, Vtx.Select(Function(v) Math.Round(v.X, 6)))
        Assert.All(Vtx, Sub(v) Assert.Equal(SdPlane(v.X, 20), v.Y, 6))
    End Sub

    <Fact>
    Public Sub SurLidPad_OutlinesAreaOfGroundPoints()
        NewDrawing()
        Dim Src As String = Las("pad.las", Function(p) If(p.X < 20, 2, 6))
        ' Only the class 2 points, in columns x 0 and 10, should make up the pad.
        SdShown(Sub() SurLidarUtils.BuildingPads(), SdFiles(Src), {"5", "100"})
        Dim Pad As Polyline = SdOfType(Of Polyline)().Single()
        Assert.True(Pad.Closed)
        ' The pad spans x 0..10 and y 0..40, so 10 by 40 gives an area of 400.
        Assert.Equal(400, Pad.Area, 3)
        Assert.Equal(10, Pad.GeometricExtents.MaxPoint.X, 3)
    End Sub

    <Fact>
    Public Sub SurLidCol_TakesColourFromImageUnderPoints()
        NewDrawing()
        Dim Src As String = Las("col.las")
        ' Five 10-unit pixels a side over -5..45: the three left columns red, the others blue.
        Dim ImgFil As String = Path.Combine(Path.GetDirectoryName(Src), "ortho.png")
        ' The image is 5 by 5 pixels: columns 0..2 are red and columns 3..4 are blue.
        Using Bmp As New System.Drawing.Bitmap(5, 5)
            For X As Integer = 0 To 4
                For Y As Integer = 0 To 4
                    Bmp.SetPixel(X, Y, If(X < 3, System.Drawing.Color.Red, System.Drawing.Color.Blue))
                Next
            Next
            Bmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim Img As New RasterImage()
        Dim Db As Database = AcApp.DocumentManager.MdiActiveDocument.Database
        Using Trn As Transaction = Db.TransactionManager.StartTransaction()
            ' CreateImageDictionary returns the drawing's image dictionary, which the definition
            ' is filed in.
            Dim Dic As DBDictionary = Trn.GetObject(RasterImageDef.CreateImageDictionary(Db), OpenMode.ForWrite)
            Dim Def As New RasterImageDef With {.SourceFileName = ImgFil}
            Def.Load()
            ' SetAt returns the id under which the definition is stored, and the image refers to
            ' that id.
            Img.ImageDefId = Dic.SetAt("ortho", Def)
            Trn.AddNewlyCreatedDBObject(Def, True)
            ' The origin is -5,-5 and the image is 50 units a side, so each pixel is 10 units. The
            ' red columns cover x -5..25 and the blue ones cover 25..45.
            Img.Orientation = New CoordinateSystem3d(New Point3d(-5, -5, 0), New Vector3d(50, 0, 0), New Vector3d(0, 50, 0))
            Trn.Commit()
        End Using
        Dim Hnd As String = SdAdd(Img)
        SdShown(Sub() SurLidarUtils.ColorByImage(), SdFiles(Src), {Hnd})
        Dim Got As List(Of CloudSupport.CloudPoint) = Recs(Beside(Src, "Colored"))
        Assert.Equal(25, Got.Count)
        ' The points at x 0, 10 and 20 lie on red pixels, and those at x 30 and 40 lie on blue
        ' ones.
        Assert.All(Got, Sub(r) Assert.Equal(If(r.X < 25, {255, 0, 0}, {0, 0, 255}), {CInt(r.R), CInt(r.G), CInt(r.B)}))
    End Sub

    <Fact>
    Public Sub SurLidGnd_KeepsPointsWithinToleranceAboveReference()
        PrjKit.Drawing("UTM84-15N")
        ' The reference ground is fetched from the terrain-tile stand-in (zoom 15); the cloud is
        ' lifted so that the ground served at its centre stands at 102.2 on the plane's scale.
        Dim Geo As Point3d = Project.ToLatLon(New Point3d(500020, 4983020, 0))
        ' After subtracting Lift, a cloud height can be compared with the plane's own heights,
        ' where the served ground stands at 102.2.
        Dim Lift As Double = WebElevationTests.Ground(Geo.X, Geo.Y) - 102.2
        Dim Src As String = Las("gnd.las", off:=New Vector3d(500000, 4983000, Lift))
        Dim Port As Integer
        Dim Srv As Process = StartServer("TerrainTiles.exe", Port)
        ' Both settings are saved so that Finally can restore them even if the job throws.
        Dim OldUrl As String = MapDefault.GenTilUrl, OldFol As String = MapDefault.GenWebFol
        Try
            MapDefault.GenTilUrl = "http://127.0.0.1:" & Port & "/terrarium/"
            MapDefault.GenWebFol = SdScratch()
            ' The "1" answer is the tolerance: 102.2 + 1 gives the 103.2 limit asserted below.
            SdShown(Sub() SurLidarUtils.ClassGround(), SdFiles(Src), {"", "1"})
        Finally
            MapDefault.GenTilUrl = OldUrl
            MapDefault.GenWebFol = OldFol
            Srv.Kill() : Srv.WaitForExit()
            ' CGEOCS is cleared here, so tests that run later do not inherit a geographic system.
            AcApp.SetSystemVariable("CGEOCS", "")
        End Try
        ' Below 103.2 on the plane: x 0 and 10 all, x 20 up to y 20, x 30 at y 0.
        Dim Got As List(Of CloudSupport.CloudPoint) = Recs(Beside(Src, "Grounded"))
        Assert.Equal(14, Got.Count)
        ' Lift is taken off each height before comparing it with the plane-scale limit.
        Assert.All(Got, Sub(r) Assert.True(r.Z - Lift < 103.2 AndAlso r.C = 2))
    End Sub

    <Fact>
    Public Sub SurLidEdt_SavesOpenedFileThroughPacker()
        NewDrawing()
        Dim Src As String = Las("edt.las", Function(p) If(p.X < 20, 2, 6))
        Dim Out As String = Path.Combine(SdScratch(), "edited.laz")
        Behind(Sub()
                   Using Pal As New SurLidarEdit
                       ' Item searches every ToolStrip on the palette, including nested items, and
                       ' takes the first item with the given name.
                       Dim Item = Function(name As String) SdAllControls(Pal).OfType(Of ToolStrip)().SelectMany(Function(b) b.Items.Find(name, True)).First()
                       ' SdNested answers the file dialog that each click opens, first with the
                       ' source and then with the output path.
                       SdNested(Sub() Item("TbrOpn").PerformClick(), Src)
                       SdNested(Sub() Item("TbrSav").PerformClick(), Out)
                   End Using
               End Sub)
        Dim Got As List(Of CloudSupport.CloudPoint) = Recs(Out)
        ' Saving through the palette leaves position, intensity and colour untouched, so the
        ' identity move must match.
        AssertMoved(Got, Function(p) p)
        ' The saved file keeps the class split that Las wrote at x 20.
        Assert.All(Got, Sub(r) Assert.Equal(If(r.X < 20, 2, 6), CInt(r.C)))
    End Sub

End Class
