Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The map, image, bore, pipe, profile and storm-water jobs (Map*, Img*, Geo*, Pip*, Pro*, Epa*),
''' each run as its command runs it behind the licence check, and the shapefile rules they rest on.
''' </summary>
Public Class MapJobsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test and disposes it afterwards, so
    ''' clearing CGEOCS here removes the coordinate system a test gave its drawing before the next
    ''' test opens one.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Application.SetSystemVariable("CGEOCS", "")
    End Sub

    ''' <summary>
    ''' Compares with an absolute tolerance, for values that pass through reprojection and carry
    ''' rounding, and puts both numbers in the failure message.
    ''' </summary>
    Private Shared Sub Near(expected As Double, actual As Double, tol As Double)
        Assert.True(Math.Abs(expected - actual) <= tol, "expected " & expected & " got " & actual)
    End Sub

    ' ---- rules: shapefiles written and read back through ShapeFile ----

    <Fact>
    Public Sub ShapeFileKeepsPolylinesPointsAndTheirData()
        ' Writes a PolylineZ file with one text and one numeric field and two records, each
        ' record's points followed by its data row, then reopens it and reads everything back.
        Dim LinFil As String = PrjKit.TempPath("roads.shp")
        Using Shp As New ShapeFile()
            Shp.Create(LinFil, ShapeType.PolylineZ)
            Shp.AddField("NAME", "C", 10)
            Shp.AddField("LANES", "N", 3)
            Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(1, 2, 3), New Point3d(4, 6, 5), New Point3d(7, 2, 9)}})
            ' The key "name" is lower case yet reads back under NAME, so the test expects field
            ' names to be matched without regard to case.
            Shp.WriteData(New Dictionary(Of String, String) From {{"name", "Main"}, {"LANES", "2"}})
            Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(10, 10, 1), New Point3d(20, 10, 2)}})
            ' The 21-character name goes into a 10-character field and reads back cut to its first
            ' ten characters, "A very lon".
            Shp.WriteData(New Dictionary(Of String, String) From {{"NAME", "A very long road name"}, {"LANES", "4"}})
        End Using
        ' The index file is expected beside the .shp once the writer has been disposed.
        Assert.True(File.Exists(Path.ChangeExtension(LinFil, ".shx")))
        Using Shp As New ShapeFile()
            Shp.Open(LinFil)
            Assert.Equal(ShapeType.PolylineZ, Shp.FileType)
            Assert.Equal(2UI, Shp.Count)
            ' ReadPoints gives a record's parts; (0)(0) is the only part of the first record, and
            ' its vertex 1 is the middle point with its Z kept.
            Dim Prt As List(Of Point3d) = Shp.ReadPoints(0)(0)
            Assert.Equal(New Point3d(4, 6, 5), Prt(1))
            Assert.Equal(3, Prt.Count)
            Assert.Equal(New Point3d(20, 10, 2), Shp.ReadPoints(1)(0)(1))
            Assert.Equal("Main", Shp.ReadData(0)("NAME"))
            Assert.Equal("A very lon", Shp.ReadData(1)("NAME"))
            Assert.Equal("4", Shp.ReadData(1)("LANES"))
            ' The file's extents cover both records, so the largest X, 20, comes from the second
            ' line.
            Assert.Equal(20.0, Shp.Extents.MaxPoint.X)
            Assert.Empty(Shp.ErrorList)
        End Using

        ' The same round trip for single points, where WritePoint and ReadPoint take one vertex
        ' per record.
        Dim PntFil As String = PrjKit.TempPath("wells.shp")
        Using Shp As New ShapeFile()
            Shp.Create(PntFil, ShapeType.PointZ)
            Shp.AddField("ID", "N", 4)
            Shp.WritePoint(New Point3d(5, 6, 7))
            Shp.WriteData(New Dictionary(Of String, String) From {{"ID", "1"}})
            Shp.WritePoint(New Point3d(8, 9, 10))
            Shp.WriteData(New Dictionary(Of String, String) From {{"ID", "2"}})
        End Using
        Using Shp As New ShapeFile()
            Shp.Open(PntFil)
            Assert.Equal(ShapeType.PointZ, Shp.FileType)
            Assert.Equal(New Point3d(8, 9, 10), Shp.ReadPoint(1))
            Assert.Equal("2", Shp.ReadData(1)("ID"))
        End Using
    End Sub

    <Fact>
    Public Sub ShapeFilePolygonZClosesItsRingsAndReadsToTheLastRecord()
        ' Each ring is written already closed, its last vertex repeating the first; reading record
        ' 1, the last one, checks that the reader gets to the end of the file and returns the ring
        ' still closed.
        Dim PgnFil As String = PrjKit.TempPath("lots.shp")
        Using Shp As New ShapeFile()
            Shp.Create(PgnFil, ShapeType.PolygonZ)
            Shp.AddField("LOT", "C", 4)
            Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(0, 0, 1), New Point3d(10, 0, 1), New Point3d(10, 10, 1), New Point3d(0, 0, 1)}})
            Shp.WriteData(New Dictionary(Of String, String) From {{"LOT", "A"}})
            Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(20, 0, 2), New Point3d(30, 0, 2), New Point3d(30, 10, 2), New Point3d(20, 0, 2)}})
            Shp.WriteData(New Dictionary(Of String, String) From {{"LOT", "B"}})
        End Using
        Using Shp As New ShapeFile()
            Shp.Open(PgnFil)
            Assert.Equal(2UI, Shp.Count)
            Dim Lst As List(Of Point3d) = Shp.ReadPoints(1)(0)
            Assert.Equal(New Point3d(30, 10, 2), Lst(2))
            Assert.Equal(Lst.First(), Lst.Last())
        End Using
    End Sub

    <Fact>
    Public Sub ShapeFileWritesEachValueInItsOwnColumn()
        ' The row lacks OWNER; AREA is numeric with decimals; the system writes decimal commas.
        Dim TblFil As String = PrjKit.TempPath("plots.shp")
        ' The thread culture is switched to German, whose decimal separator is a comma, and
        ' restored in Finally so later tests run in the original culture.
        Dim Cul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using Shp As New ShapeFile()
                Shp.Create(TblFil, ShapeType.Point)
                Shp.AddField("NAME", "C", 6)
                Shp.AddField("OWNER", "C", 6)
                ' AREA is numeric, 8 wide with 2 decimals; RATE is a float field, 8 wide with 1
                ' decimal.
                Shp.AddField("AREA", "N", 8, 2)
                Shp.AddField("RATE", "F", 8, 1)
                Shp.WritePoint(New Point3d(1, 2, 0))
                ' The row leaves out OWNER, so the writer has to fill that column with blanks
                ' rather than let AREA's value slide into it.
                Shp.WriteData(New Dictionary(Of String, String) From {{"NAME", "A"}, {"AREA", "12.75"}, {"RATE", "0.5"}})
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Cul
        End Try
        Using Shp As New ShapeFile()
            Shp.Open(TblFil)
            Dim Row As Dictionary(Of String, String) = Shp.ReadData(0)
            ' Read back in the original culture: the missing OWNER is empty, and AREA and RATE
            ' come back with decimal points although they were written under de-DE.
            Assert.Equal("", Row("OWNER"))
            Assert.Equal("12.75", Row("AREA"))
            Assert.Equal("0.5", Row("RATE"))
        End Using
    End Sub

    <Fact>
    Public Sub ShapeFileGivesEachPartItsOwnMeasures()
        Dim LinFil As String = PrjKit.TempPath("routes.shp")
        Using Shp As New ShapeFile()
            Shp.Create(LinFil, ShapeType.PolylineZ)
            ' One record with two parts of three vertices each, and an empty data row.
            Shp.WritePoints(New List(Of List(Of Point3d)) From {
                New List(Of Point3d) From {New Point3d(0, 0, 1), New Point3d(5, 0, 1), New Point3d(5, 5, 1)},
                New List(Of Point3d) From {New Point3d(10, 0, 2), New Point3d(15, 0, 2), New Point3d(15, 5, 2)}})
            Shp.WriteData(New Dictionary(Of String, String))
        End Using
        ' The measure block closes the record: six measures, as another program writes them.
        Using Fil As New FileStream(LinFil, FileMode.Open), Wrt As New BinaryWriter(Fil)
            ' A PolylineZ record ends with its measure range and then one 8-byte measure per
            ' vertex; the last 48 bytes are the six measures, overwritten here with 1 to 6.
            Fil.Seek(-48, SeekOrigin.End)
            For Mea As Integer = 1 To 6
                Wrt.Write(CDbl(Mea))
            Next
        End Using
        Using Shp As New ShapeFile()
            Shp.Open(LinFil)
            Assert.Equal(2, Shp.ReadPoints(0).Count)
            ' Measures splits by part: the first part's three vertices take 1, 2, 3 and the second
            ' part's take 4, 5, 6.
            Assert.Equal(New Double() {1, 2, 3}, Shp.Measures(0))
            Assert.Equal(New Double() {4, 5, 6}, Shp.Measures(1))
        End Using
    End Sub

    ' ---- map jobs ----

    <Fact>
    Public Sub MapFilExpWritesOneShapefilePerGeometryKind()
        PrjKit.Drawing("UTM84-15N")
        ' An open three-vertex polyline and a closed rectangle, one of each geometry kind.
        PrjKit.Add(PrjKit.Pline(False, 0, 0, 100, 0, 100, 50))
        PrjKit.Add(PrjKit.Pline(True, 200, 200, 260, 200, 260, 240, 200, 240))
        Dim Dir As String = Path.GetDirectoryName(PrjKit.TempPath("x"))
        ' Earlier exp_* files are deleted so a file left by a previous run can't pass the checks
        ' below.
        For Each Old As String In Directory.GetFiles(Dir, "exp_*")
            File.Delete(Old)
        Next
        ' "all" answers the object selection started by ObjSel before Accept writes the files.
        ShownDialog(Sub() Application.ShowModalDialog(New MapExport),
            Sub(f)
                Find(Of RadioButton)(f, "OptShp").Checked = True
                Find(Of TextBox)(f, "ShpPth").Text = Dir
                Find(Of TextBox)(f, "ShpBas").Text = "exp"
                Find(Of Button)(f, "ObjSel").PerformClick()
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub, {"all"})
        Using Shp As New ShapeFile()
            ' The open polyline is expected in exp_L2.shp and the closed one in exp_P2.shp; index
            ' 2 is each shape's third vertex, Z 0.
            Shp.Open(Path.Combine(Dir, "exp_L2.shp"))
            Assert.Equal(ShapeType.Polyline, Shp.FileType)
            Assert.Equal(New Point3d(100, 50, 0), Shp.ReadPoints(0)(0)(2))
        End Using
        Using Shp As New ShapeFile()
            Shp.Open(Path.Combine(Dir, "exp_P2.shp"))
            Assert.Equal(ShapeType.Polygon, Shp.FileType)
            Assert.Equal(New Point3d(260, 240, 0), Shp.ReadPoints(0)(0)(2))
        End Using
        ' A .prj file is written beside the shapefile and names the drawing's UTM system.
        Assert.Contains("UTM", File.ReadAllText(Path.Combine(Dir, "exp_L2.prj")))
    End Sub

    ' Exports every object of the drawing through MapExport's other-formats page; the format
    ' follows the file's extension.
    Private Shared Sub ExportOther(OutFil As String)
        ShownDialog(Sub() Application.ShowModalDialog(New MapExport),
            Sub(f)
                ' OptOth selects the other-formats page, and the extension of TarFil decides which
                ' writer runs.
                Find(Of RadioButton)(f, "OptOth").Checked = True
                Find(Of TextBox)(f, "TarFil").Text = OutFil
                Find(Of Button)(f, "ObjSel").PerformClick()
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub, {"all"})
    End Sub

    <Fact>
    Public Sub MapFilExpWritesGeoJsonInLatLon()
        PrjKit.Drawing("UTM84-15N")
        ' In UTM zone 15N easting 500000 lies on the central meridian, 93° W, and northing
        ' 4982950.4 lies at about 45° N, so the first vertex should come out near [-93, 45].
        PrjKit.Add(PrjKit.Pline(False, 500000, 4982950.4, 510000, 4990000))
        Dim OutFil As String = PrjKit.TempPath("exp.geojson")
        ExportOther(OutFil)
        Dim Txt As String = File.ReadAllText(OutFil)
        Assert.Contains("""type"": ""LineString""", Txt)
        ' GeoJSON puts longitude before latitude; the pattern allows 44.9999 or 45.0000 to absorb
        ' rounding.
        Assert.Matches("\[-93(\.0+)?, (44\.9999|45\.0000)", Txt)
    End Sub

    <Fact>
    Public Sub MapFilExpWritesGeoJsonPropertiesOfATextWithItsData()
        PrjKit.Drawing("UTM84-15N")
        Dim Txt As New DBText With {.Position = New Point3d(500000, 4982950.4, 0), .TextString = "Joe's well", .Height = 2}
        ' OWNER is attached as extended data under DSMW_XDATA and is expected as a property beside
        ' the text's own string.
        SupExtEntity.SetExtended(Txt, New Dictionary(Of String, String) From {{"OWNER", "Smith"}}, "DSMW_XDATA")
        PrjKit.Add(Txt)
        Dim OutFil As String = PrjKit.TempPath("text.geojson")
        ExportOther(OutFil)
        ' The apostrophe stays inside its string, as \u0027.
        Assert.Matches("""OWNER"": ""Smith"",\s*""text"": ""Joe\\u0027s well""\s*}", File.ReadAllText(OutFil))
    End Sub

    <Fact>
    Public Sub MapFilExpWritesOsmTagsOfAValueWithAnApostrophe()
        PrjKit.Drawing("UTM84-15N")
        Dim Pln As Polyline = PrjKit.Pline(False, 500000, 4982950.4, 510000, 4990000)
        ' The file must load as XML and the tag must give back the name and the value, apostrophe
        ' included, from its k and v attributes.
        SupExtEntity.SetExtended(Pln, New Dictionary(Of String, String) From {{"NAME", "Joe's lane"}}, "DSMW_XDATA")
        PrjKit.Add(Pln)
        Dim OutFil As String = PrjKit.TempPath("lane.osm")
        ExportOther(OutFil)
        Dim Osm As New System.Xml.XmlDocument()
        Osm.Load(OutFil)
        Dim Tag As System.Xml.XmlElement = CType(Osm.SelectSingleNode("//tag"), System.Xml.XmlElement)
        Assert.Equal({"NAME", "Joe's lane"}, {Tag.GetAttribute("k"), Tag.GetAttribute("v")})
    End Sub

    <Fact>
    Public Sub MapFilExpWritesGpxExtensionsOfAValueWithAnAmpersand()
        PrjKit.Drawing("UTM84-15N")
        Dim Pln As Polyline = PrjKit.Pline(False, 500000, 4982950.4, 510000, 4990000)
        ' Loading the file succeeds only if the ampersand was escaped; InnerText then returns it
        ' unescaped.
        SupExtEntity.SetExtended(Pln, New Dictionary(Of String, String) From {{"OWNER", "Smith & Sons"}}, "DSMW_XDATA")
        PrjKit.Add(Pln)
        Dim OutFil As String = PrjKit.TempPath("track.gpx")
        ExportOther(OutFil)
        Dim Gpx As New System.Xml.XmlDocument()
        Gpx.Load(OutFil)
        Assert.Equal("Smith & Sons", Gpx.SelectSingleNode("//extensions/OWNER").InnerText)
    End Sub

    <Fact>
    Public Sub MapFilExpWritesGmlOfALineThatLoadsAsXml()
        PrjKit.Drawing("UTM84-15N")
        ' The polyline has no elevation, so every position carries Z 0.
        PrjKit.Add(PrjKit.Pline(False, 500000, 4982950, 510000, 4990000))
        Dim OutFil As String = PrjKit.TempPath("road.gml")
        ExportOther(OutFil)
        Dim Gml As New System.Xml.XmlDocument()
        Gml.Load(OutFil)
        ' posList holds X Y Z of both vertices in order, whole values written without decimals.
        Assert.Equal("500000 4982950 0 510000 4990000 0", Gml.GetElementsByTagName("gml:posList")(0).InnerText)
        ' The envelope's corners are in the same X Y order as the positions.
        Assert.Equal("500000 4982950 0", Gml.GetElementsByTagName("gml:lowerCorner")(0).InnerText)
        Assert.Equal("510000 4990000 0", Gml.GetElementsByTagName("gml:upperCorner")(0).InnerText)
    End Sub

    <Fact>
    Public Sub MapFilExpWritesDecimalPointsOnASystemWithDecimalCommas()
        PrjKit.Drawing("UTM84-15N")
        ' Fractional coordinates and an elevation of 2.5 give every writer decimals to format.
        Dim Pln As Polyline = PrjKit.Pline(False, 500000.5, 4982950.25, 510000, 4990000)
        Pln.Elevation = 2.5
        PrjKit.Add(Pln)
        ' Every format takes a decimal point, in projected or lat/lon values alike.
        Dim Want As New Dictionary(Of String, String) From {
            {"bln", "500000\.5,4982950\.25\s"}, {"pln", "500000\.5,4982950\.25,2\.5"}, {"flt", "S500000\.5 4982950\.25 2\.5"},
            {"txt", "\(500000\.5 4982950\.25 2\.5,510000 4990000 2\.5\)"}, {"lf", "500000\.50  4982950\.25  2\.50"},
            {"mif", "LINE 500000\.5 4982950\.25 510000 4990000"}, {"mos", "5\.0000050000000000D\+0054\.9829502500000000D\+0062\.5"},
            {"gml", "<gml:lowerCorner>500000\.5 4982950\.25 2\.5<"}, {"gpx", "lat='4\d\.\d+' lon='-9\d\.\d+'><ele>2\.5<"},
            {"osm", "minlat='4\d\.\d+' minlon='-9\d\.\d+'[\s\S]*lat='4\d\.\d+' lon='-9\d\.\d+'"}, {"geojson", "\[-9\d\.\d+, 4\d\.\d+\]"}}
        ' Under de-DE each format must still write points; the mos pattern is 500000.5 as
        ' 5.0000050000000000D+005, then 4982950.25 as 4.9829502500000000D+006, then 2.5, run
        ' together.
        Dim Cul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            ' Each format is exported in turn to dec.<key>, the key being the extension that picks
            ' the writer.
            For Each Fmt As KeyValuePair(Of String, String) In Want
                Dim OutFil As String = PrjKit.TempPath("dec." & Fmt.Key)
                ExportOther(OutFil)
                Assert.Matches(Fmt.Value, File.ReadAllText(OutFil))
            Next
            ' The shapefile is exported under the same culture but read back after it is restored.
            ExportOther(PrjKit.TempPath("dec.shp"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Cul
        End Try
        Using Shp As New ShapeFile()
            ' Shapefile export adds the kind suffix to the base name, so dec.shp produces
            ' dec_L2.shp for this open polyline; the elevation is kept in the _ELEV_ field.
            Shp.Open(Path.Combine(Path.GetDirectoryName(PrjKit.TempPath("x")), "dec_L2.shp"))
            Assert.Equal("2.5", Shp.ReadData(0)("_ELEV_"))
        End Using
    End Sub

    <Fact>
    Public Sub MapFilImpDrawsAFileReprojectedIntoTheDrawingSystem()
        PrjKit.Drawing("UTM84-15N")
        Dim BlnFil As String = PrjKit.TempPath("trail.bln")
        ' The first line announces the 2 vertices that follow, given as longitude, latitude and
        ' tagged LL84 in the grid row.
        File.WriteAllLines(BlnFil, {"2,1", "-93.0,45.0", "-92.873,45.063"})
        ShownDialog(Sub() Application.ShowModalDialog(New MapImport),
            Sub(f)
                ' Grid row: file name, target layer, source coordinate system and folder with its
                ' trailing separator.
                Find(Of DataGridView)(f, "PrcGrd").Rows.Add("trail.bln", "TRAIL", "LL84", Path.GetDirectoryName(BlnFil) & Path.DirectorySeparatorChar)
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
        Dim Ent As Entity = PrjKit.Entities().Single()
        Assert.Equal("TRAIL", Ent.Layer)
        Dim Pts As List(Of Point3d) = SupExtEntity.Points(Ent, 0.0)
        ' (-93, 45) maps to about (500000, 4982950.4) in zone 15N; the second vertex, 0.127°
        ' further east, lands some 10 km east and is checked only to within 100 m of 510000.
        Near(500000.0, Pts(0).X, 0.5)
        Near(4982950.4, Pts(0).Y, 0.5)
        Near(510000.0, Pts(1).X, 100.0)
    End Sub


    <Fact>
    Public Sub MapFilImpDrawsTheOuterRingOfAKmlPolygonWithAHole()
        PrjKit.Drawing("")
        Dim KmlFil As String = PrjKit.TempPath("lot.kml")
        File.WriteAllText(KmlFil, "<kml xmlns=""http://www.opengis.net/kml/2.2""><Placemark><Polygon>" &
            "<outerBoundaryIs><LinearRing><coordinates>0,0,0 100,0,0 100,100,0 0,100,0 0,0,0</coordinates></LinearRing></outerBoundaryIs>" &
            "<innerBoundaryIs><LinearRing><coordinates>40,40,0 60,40,0 60,60,0 40,60,0 40,40,0</coordinates></LinearRing></innerBoundaryIs>" &
            "</Polygon></Placemark></kml>")
        ShownDialog(Sub() Application.ShowModalDialog(New MapImport),
            Sub(f)
                Find(Of DataGridView)(f, "PrcGrd").Rows.Add("lot.kml", "LOT", "", Path.GetDirectoryName(KmlFil) & Path.DirectorySeparatorChar)
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
        ' Only one polyline is drawn, the outer ring; the inner ring from 40 to 60 is left out. It
        ' is closed and holds the corner (100, 100).
        Dim Pln As Polyline = PrjKit.Entities().OfType(Of Polyline)().Single()
        Assert.True(Pln.Closed)
        Assert.Contains(New Point3d(100, 100, 0), SupExtEntity.Points(Pln, 0.0))
    End Sub

    <Fact>
    Public Sub MapShpManImportsTheShapefilesOfAFolderWithTheirData()
        PrjKit.Drawing("")
        Dim Dir As String = Path.Combine(PrjKit.Folder, "shpman")
        Directory.CreateDirectory(Dir)
        Using Shp As New ShapeFile()
            Shp.Create(Path.Combine(Dir, "pipes.shp"), ShapeType.PolylineZ)
            Shp.AddField("NAME", "C", 8)
            Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(0, 0, 10), New Point3d(50, 0, 9), New Point3d(50, 40, 8)}})
            Shp.WriteData(New Dictionary(Of String, String) From {{"NAME", "P-1"}})
        End Using
        ShownDialog(Sub() Application.ShowModalDialog(New MapShapeMan),
            Sub(f)
                ' The folder ends with a separator; ImpFil lists its shapefiles, ImpPrc imports
                ' them, and closing the form ends the modal dialog.
                Find(Of TextBox)(f, "ImpFol").Text = Dir & Path.DirectorySeparatorChar
                PrjKit.ClickTool(f, "ImpFil")
                PrjKit.ClickTool(f, "ImpPrc")
                f.Close()
            End Sub)
        ' A PolylineZ record becomes a 3D polyline with its Z values kept, so it ends at (50, 40,
        ' 8).
        Dim Pln As Polyline3d = PrjKit.Entities().OfType(Of Polyline3d)().Single()
        Assert.Equal(New Point3d(50, 40, 8), Pln.EndPoint)
        ' The attached data is read inside a transaction; the single table holds the record's
        ' NAME.
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dim Tbl As String = EntityData.TableList(Pln.ObjectId).Single()
            Assert.Equal("P-1", EntityData.GetDataDict(Pln.ObjectId, Tbl)("NAME"))
            Trn.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub MapShpManGivesImportedPointsTheDescriptionOfTheirField()
        PrjKit.Drawing("")
        Dim Dir As String = Path.Combine(PrjKit.Folder, "shpdesc")
        Directory.CreateDirectory(Dir)
        Using Shp As New ShapeFile()
            Shp.Create(Path.Combine(Dir, "wells.shp"), ShapeType.PointZ)
            Shp.AddField("DESC", "C", 8)
            Shp.WritePoint(New Point3d(5, 6, 7))
            Shp.WriteData(New Dictionary(Of String, String) From {{"DESC", "WELL"}})
        End Using
        ShownDialog(Sub() Application.ShowModalDialog(New MapShapeMan),
            Sub(f)
                Find(Of TextBox)(f, "ImpFol").Text = Dir & Path.DirectorySeparatorChar
                PrjKit.ClickTool(f, "ImpFil")
                ' The template puts the DESC field of each record into the point's description.
                Find(Of DataGridView)(f, "ImpGrd").Rows(0).Cells("PrpCol").Value = "Description:[DESC]"
                PrjKit.ClickTool(f, "ImpPrc")
                f.Close()
            End Sub)
        Dim Pnt As SurveyPoint = Nothing
        ' The survey points are read inside PtTrans, and exactly one should exist.
        PointDrawing.PtTrans(Sub() Pnt = Points.GetAll().Single())
        Assert.Equal("WELL", Pnt.RawDescription)
    End Sub

    ' ---- image, storm-water jobs ----

    ' A raster image of 20 x 10 pixels drawn one unit a pixel, its definition loaded, in model
    ' space; its world file gives 2-unit pixels, the upper-left pixel centre at (1001, 2001).
    Private Shared Function NewImage() As RasterImage
        Dim ImgFil As String = PrjKit.TempPath("ortho.png")
        Using Bmp As New System.Drawing.Bitmap(20, 10)
            Bmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Png)
        End Using
        ' World file lines: X pixel size 2, two rotation terms 0, Y pixel size -2 because rows run
        ' downwards, then the upper-left pixel centre.
        File.WriteAllText(Path.ChangeExtension(ImgFil, ".pgw"), "2.0" & vbLf & "0.0" & vbLf & "0.0" & vbLf & "-2.0" & vbLf & "1001.0" & vbLf & "2001.0" & vbLf)
        Dim Img As New RasterImage()
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ' The image dictionary is created or fetched, and the definition is stored under
            ' "ortho" and loaded before the image refers to it.
            Dim Dic As DBDictionary = CType(Trn.GetObject(RasterImageDef.CreateImageDictionary(SupExtDatabase.ActDbs), OpenMode.ForWrite), DBDictionary)
            Dim Def As New RasterImageDef With {.SourceFileName = ImgFil}
            Def.Load()
            Dim DefId As ObjectId = Dic.SetAt("ortho", Def)
            Trn.AddNewlyCreatedDBObject(Def, True)
            Img.ImageDefId = DefId
            ' Before placement the image sits at the origin at one unit per pixel, 20 by 10.
            Img.Orientation = New CoordinateSystem3d(Point3d.Origin, New Vector3d(20, 0, 0), New Vector3d(0, 10, 0))
            Trn.Commit()
        End Using
        PrjKit.Add(Img)
        Return Img
    End Function

    <Fact>
    Public Sub ImgWldCmdPlacesAnImageByItsWorldFile()
        PrjKit.Drawing("")
        NewImage()
        ' The command runs behind the licence check, with "all" answering its selection.
        Dim Out As String = Behind(AddressOf ImgCmdUtils.WorldCommand, "all")
        Assert.Contains("Images Placed: 1 of 1", Out)
        Dim Ori As CoordinateSystem3d = PrjKit.Entities().OfType(Of RasterImage)().Single().Orientation
        ' With 2-unit pixels the 20 x 10 image spans 40 by 20; the upper-left pixel centre (1001,
        ' 2001) puts the corner half a pixel out, at (1000, 2002), and the lower-left origin 20
        ' below it, at (1000, 1982).
        Assert.Equal(New Point3d(1000, 1982, 0), Ori.Origin)
        Assert.Equal(New Vector3d(40, 0, 0), Ori.Xaxis)
        Assert.Equal(New Vector3d(0, 20, 0), Ori.Yaxis)
    End Sub

    <Fact>
    Public Sub ImgChgResScalesTheImageToTheNewResolution()
        PrjKit.Drawing("")
        NewImage()
        Dim Out As String = Behind(AddressOf ImgCmdUtils.Resolution, "all", "0.5")
        ' The report shows the current size and one unit per pixel; the new resolution of 0.5
        ' halves both axes, to 10 and 5.
        Assert.Contains("20 x 10 Pixels, Resolution 1.000000", Out)
        Dim Ori As CoordinateSystem3d = PrjKit.Entities().OfType(Of RasterImage)().Single().Orientation
        Assert.Equal(New Vector3d(10, 0, 0), Ori.Xaxis)
        Assert.Equal(New Vector3d(0, 5, 0), Ori.Yaxis)
    End Sub

    <Fact>
    Public Sub EpaSwmMakWritesSubcatchmentsInAcresWithTheirOutlines()
        PrjKit.Drawing("UTM84-15N")
        ' A 100 m square whose handle becomes the subcatchment name.
        Dim Hnd As String = PrjKit.Add(PrjKit.Pline(True, 0, 0, 100, 0, 100, 100, 0, 100))
        Dim InpFil As String = PrjKit.TempPath("storm.inp")
        ShownDialog(PrjKit.Job("EpaSwmmCmdUtils.MakeInput"), Sub(f) PrjKit.AnswerFile(f, InpFil), {"all"})
        Dim Txt As String = File.ReadAllText(InpFil)
        Assert.Contains("[SUBCATCHMENTS]", Txt)
        ' 10000 m² is 2.471 acres, on the line that starts with the upper-case handle.
        Assert.Matches("(?m)^" & Hnd.ToUpper() & "\s.*\t2\.471", Txt)
        ' The polygon section lists the corner (100, 100) under the same name with three decimals.
        Assert.Matches("(?m)^" & Hnd.ToUpper() & "\s+\t100\.000\s+\t100\.000", Txt)
    End Sub

    <Fact>
    Public Sub EpaSwmMakWritesOutlinesThatShareANameOnce()
        PrjKit.Drawing("UTM84-15N")
        For Each X As Double In {0, 200}
            Dim Pln As Polyline = PrjKit.Pline(True, X, 0, X + 100, 0, X + 100, 100, X, 100)
            PrjKit.Add(Pln)
            Using Trn As Transaction = Pln.Database.TransactionManager.StartTransaction()
                ' Both squares are named S1 with 40 percent impervious in their DSMW_XDATA table.
                EntityData.SetDataDict(Pln.ObjectId, EntityData.DataTableKey("DSMW_XDATA"), New Dictionary(Of String, String) From {{"Name", "S1"}, {"%Imperv", "40"}})
                Trn.Commit()
            End Using
        Next
        Dim InpFil As String = PrjKit.TempPath("named.inp")
        ShownDialog(PrjKit.Job("EpaSwmmCmdUtils.MakeInput"), Sub(f) PrjKit.AnswerFile(f, InpFil), {"all"})
        ' Exactly one S1 subcatchment line is expected, with the area of one square, 2.471 acres
        ' rather than their sum of 4.942, and 40 impervious.
        Assert.Single(System.Text.RegularExpressions.Regex.Matches(File.ReadAllText(InpFil), "(?m)^S1\s.*\t2\.471\s*\t40\s"))
    End Sub


    <Fact>
    Public Sub MapFilExtOutlinesASurfaceFileWithItsSizeLabel()
        PrjKit.Drawing("")
        Dim XyzFil As String = PrjKit.TempPath("scan.xyz")
        ' X runs 10 to 110, Y 20 to 70 and Z 5 to 8.
        File.WriteAllLines(XyzFil, {"10 20 5", "110 70 8", "60 40 6"})
        ShownDialog(AddressOf GenCmdUtils.FileExtents, Sub(f) PrjKit.AnswerFile(f, XyzFil))
        Dim Box As Polyline = PrjKit.Entities().OfType(Of Polyline)().Single()
        Assert.True(Box.Closed)
        ' The box lies at the highest Z, 8, and its thickness of -3 reaches down to the lowest, 5.
        Assert.Equal(New Extents3d(New Point3d(10, 20, 8), New Point3d(110, 70, 8)), Box.GeometricExtents)
        Assert.Equal(-3.0, Box.Thickness)
        Dim Lbl As MText = PrjKit.Entities().OfType(Of MText)().Single()
        ' The label gives width 100, height 50 and depth 3, then the elevation range.
        Assert.Contains("(100.00w 50.00h3.00d)", Lbl.Contents)
        Assert.Contains("5.00 to 8.00", Lbl.Contents)
    End Sub


    ' ---- bore jobs ----

    <Fact>
    Private Shared Function ImportHole() As BlockReference
        ' Writes a one-hole HOL file and imports it through GeoBoreImport, returning the single
        ' block reference it inserts.
        PrjKit.Drawing("")
        Dim HolFil As String = PrjKit.TempPath("B-1.hol")
        ' NORTH, EAST and COLLAR place the hole, and the two strata rows give thickness, depth,
        ' elevation and name split by ¦; Encoding.Default writes that character in the system code
        ' page.
        File.WriteAllLines(HolFil, {"VERSION:", "3.0", "4", "NAME¦B-1", "NORTH¦1000", "EAST¦2000", "COLLAR¦50",
                                    "2", "4", "Thick¦Depth¦Elevation¦Strata", "2.5¦2.5¦47.5¦TOPSOIL", "4¦6.5¦43.5¦CLAY"}, System.Text.Encoding.Default)
        ShownDialog(Sub() Application.ShowModalDialog(New GeoBoreImport),
            Sub(f)
                Dim Tab As TabControl = Find(Of TabControl)(f, "TabCon")
                Tab.SelectedTab = Tab.TabPages("ImpHol")
                ' The ImpHol tab is selected first; the grid row holds the file name and its
                ' folder with a trailing separator.
                Find(Of DataGridView)(f, "HolGrd").Rows.Add("B-1.hol", Path.GetDirectoryName(HolFil) & Path.DirectorySeparatorChar)
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
        Return PrjKit.Entities().OfType(Of BlockReference)().Single()
    End Function

    <Fact>
    Public Sub GeoBorExpPastesTheHolesIntoSheetsOfTheRunningSpreadsheet()
        ImportHole()
        ShownDialog(Sub() Application.ShowModalDialog(New GeoBoreExport),
            Sub(f)
                Find(Of RadioButton)(f, "OptExl").Checked = True
                Dim Hol As ListBox = Find(Of ListBox)(f, "HolLst")
                Hol.SetSelected(Hol.Items.IndexOf("STRATA"), True)
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
        ' Excel is reached through late binding so that the sheets the export filled can be read.
        Dim Xls As Object = CreateObject("Excel.Application")
        Assert.Equal("B-1", CStr(Xls.Worksheets("Header").Cells(2, 1).Value))
        Dim Sht As Object = Xls.Worksheets("Boreholes")
        ' CLAY is searched for in row 3, columns 2 to 6, rather than in one fixed cell.
        Assert.Contains("CLAY", Enumerable.Range(2, 5).Select(Function(c) CStr(Sht.Cells(3, c).Value)))
    End Sub

    <Fact>
    Public Sub GeoBorImpInsertsABoreholeAtItsCollarWithItsStrata()
        Dim Bor As BlockReference = ImportHole()
        ' EAST becomes X, NORTH becomes Y and COLLAR becomes Z.
        Assert.Equal(New Point3d(2000, 1000, 50), Bor.Position)
        ' GeoBoreSupport is looked up by name and its shared GetBoreData is invoked with no
        ' target, inside a transaction.
        Dim Sup As Type = GetType(Project).Assembly.GetType("TorneTix.GeoBoreSupport")
        Dim Dat As System.Data.DataTable = Nothing
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dat = CType(Sup.GetMethod("GetBoreData").Invoke(Nothing, {Bor.ObjectId}), System.Data.DataTable)
            Trn.Commit()
        End Using
        Assert.Equal(2, Dat.Rows.Count)
        Assert.Equal("CLAY", CStr(Dat.Rows(1)("Strata")))
        ' Row 1 is the second stratum, CLAY, with its depth read back as the text "6.5".
        Assert.Equal("6.5", CStr(Dat.Rows(1)("Depth")))
    End Sub

    <Fact>
    Public Sub GeoBorImpReadsAnAgsFileThatHasNoAbbreviationGroup()
        PrjKit.Drawing("")
        Dim AgsFil As String = PrjKit.TempPath("site.ags")
        ' AGS groups: HOLE gives easting 2000, northing 1000 and ground level 50; GEOL gives two
        ' layers; no ABBR group follows.
        File.WriteAllLines(AgsFil, {"""**HOLE""", """*HOLE_ID"",""*HOLE_NATE"",""*HOLE_NATN"",""*HOLE_GL""", """BH1"",""2000"",""1000"",""50""", "",
                                    """**GEOL""", """*HOLE_ID"",""*GEOL_TOP"",""*GEOL_BASE"",""*GEOL_DESC"",""*GEOL_LEG"",""*GEOL_GEOL""",
                                    """BH1"",""0"",""2.5"",""Brown topsoil"",""TS"",""TOPSOIL""", """BH1"",""2.5"",""6.5"",""Stiff clay"",""CL"",""CLAY"""}, System.Text.Encoding.Default)
        ShownDialog(Sub() Application.ShowModalDialog(New GeoBoreImport),
            Sub(f)
                Dim Tab As TabControl = Find(Of TabControl)(f, "TabCon")
                Tab.SelectedTab = Tab.TabPages("ImpAgs")
                Find(Of TextBox)(f, "AgsDbs").Text = AgsFil
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
        ' The ABBR group is optional: each layer takes its description from GEOL_GEOL.
        Dim Bor As BlockReference = PrjKit.Entities().OfType(Of BlockReference)().Single()
        Assert.Equal(New Point3d(2000, 1000, 50), Bor.Position)
        Dim Sup As Type = GetType(Project).Assembly.GetType("TorneTix.GeoBoreSupport")
        Dim Dat As System.Data.DataTable = Nothing
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dat = CType(Sup.GetMethod("GetBoreData").Invoke(Nothing, {Bor.ObjectId}), System.Data.DataTable)
            Trn.Commit()
        End Using
        ' Each row takes its code from GEOL_LEG, its depth from GEOL_BASE and its description from
        ' GEOL_GEOL.
        Assert.Equal({"TS 2.5 TOPSOIL", "CL 6.5 CLAY"}, Dat.Rows.Cast(Of System.Data.DataRow).Select(Function(r) r("Code") & " " & r("Depth") & " " & r("Description")))
    End Sub


    <Fact>
    Public Sub EpaSwmImpDrawsTheSubcatchmentPolygonsOfAnInputFile()
        PrjKit.Drawing("")
        Dim InpFil As String = PrjKit.TempPath("basin.inp")
        ' One vertex line is tab-separated and the others space-separated, so both separators must
        ' be read.
        File.WriteAllLines(InpFil, {"[TITLE]", "", "[POLYGONS]", ";;Subcatchment   X-Coord   Y-Coord", "S1 0.000 0.000", "S1" & vbTab & "100.000 0.000", "S1 100.000 100.000", "S1 0.000 100.000", ""})
        ' The dialog's file picker is a dialog of its own, so the form is shown modeless here and
        ' only the picker is driven.
        Using Frm As New EpaSwmmImport
            Frm.Show()
            ' Clicking FilSel opens the picker, which ShownDialog answers with the file; Accept
            ' then draws the polygon.
            ShownDialog(Sub() Find(Of Button)(Frm, "FilSel").PerformClick(), Sub(f) PrjKit.AnswerFile(f, InpFil))
            Find(Of Button)(Frm, "Accept").PerformClick()
        End Using
        Dim Gon As Polyline = PrjKit.Entities().OfType(Of Polyline)().Single()
        Assert.Equal("Polygons", Gon.Layer)
        Assert.True(Gon.Closed)
        Assert.Equal(4, Gon.NumberOfVertices)
        ' The four vertices outline a 100 by 100 square, area 10000.
        Assert.Equal(10000.0, Gon.Area, 6)
    End Sub

    ' ---- profile jobs ----

    <Fact>
    Public Sub ProExpFilWritesProfileVerticesAsStationElevationCsv()
        PrjKit.Drawing("")
        ' Each vertex's X is read as the station and its Y as the elevation.
        PrjKit.Add(PrjKit.Pline(False, 0, 100, 50, 105, 100, 102))
        Dim CsvFil As String = PrjKit.TempPath("profile.csv")
        ' The strings answer the command's prompts in turn, and the file picker is given the CSV
        ' path.
        ShownDialog(PrjKit.Job("ProCmdUtils.ExportFile"), Sub(f) PrjKit.AnswerFile(f, CsvFil), {"Type", "Csv", "Proceed", "all"})
        Dim Lines As String() = File.ReadAllLines(CsvFil)
        Assert.Equal("Station,Elevation", Lines(0))
        ' A header line and then one line per vertex, whole values written without decimals.
        Assert.Equal({"0,100", "50,105", "100,102"}, Lines.Skip(1).ToArray())
    End Sub

    <Fact>
    Public Sub ShapeFileWritesPolylineMAndPolygonMRecordsWithTheirMeasures()
        ' Two records of 3 and 2 points: 8-byte headers plus 136 and 112 bytes of content.
        For Each Typ As ShapeType In {ShapeType.PolylineM, ShapeType.PolygonM}
            ' Both types write to the same path, so the second pass replaces the first file.
            Dim LinFil As String = PrjKit.TempPath("measured.shp")
            Using Shp As New ShapeFile()
                Shp.Create(LinFil, Typ)
                Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(0, 0, 0), New Point3d(5, 0, 0), New Point3d(5, 5, 0)}})
                Shp.WriteData(New Dictionary(Of String, String))
                Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(10, 0, 0), New Point3d(15, 5, 0)}})
                Shp.WriteData(New Dictionary(Of String, String))
            End Using
            ' Worked size: a 100-byte header plus (8 + 136) plus (8 + 112) bytes makes 364; the
            ' .shx holds a 100-byte header then 8 bytes per record, so the second record's length
            ' fills bytes 112 to 115, and 112 bytes is 56 words.
            Assert.Equal(364L, New FileInfo(LinFil).Length)
            ' The index keeps the second record's content length, 56 words, big-endian.
            Assert.Equal(56, File.ReadAllBytes(Path.ChangeExtension(LinFil, ".shx"))(115))
            Using Shp As New ShapeFile()
                Shp.Open(LinFil)
                Assert.Equal(2UI, Shp.Count)
                ' Vertex 1 of the second record is its last point, (15, 5, 0).
                Assert.Equal(New Point3d(15, 5, 0), Shp.ReadPoints(1)(0)(1))
            End Using
        Next
    End Sub

End Class
