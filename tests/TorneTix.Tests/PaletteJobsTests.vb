Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports TorneTix

''' <summary>
''' The palette jobs (a user control in a palette set) and the pipe, point-harvest and other
''' dialog jobs, each run as its command runs it behind the licence check.
''' </summary>
Public Class PaletteJobsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so whatever a test
    ''' leaves in the CGEOCS system variable is emptied before the next test runs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CGEOCS", "")
    End Sub

    ' Shows the user control in a palette set as the command does, then closes it as a user does:
    ' hidden, not disposed, since its control stays joined to the host's document events.
    Private Shared Sub InPalette(Of T As Control)(name As String, ctl As T, check As Action(Of T))
        ' A new Guid on every call keeps each palette set separate from the ones that earlier
        ' tests created under the same name.
        Dim Pal As New PaletteSet(name, Guid.NewGuid())
        Pal.Add(name, ctl)
        Pal.Visible = True
        ' The Finally hides the palette even when an assertion in check throws, so a failing test
        ' does not leave a visible palette behind for the tests after it.
        Try
            check(ctl)
        Finally
            Pal.Visible = False
        End Try
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        ' Walks the tree depth first. Each child comes before its own descendants, and c itself is
        ' left out. For a form holding a panel that holds a button, the result is panel, then
        ' button.
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    <Fact>
    Public Sub DwgPrjTreListsThePointsOfTheDrawingInItsTree()
        ' The points are numbered 10 and 2 and given in that order. The tree must therefore list
        ' them by number, as 2 then 10, and not in the order they were added or in string order,
        ' where "10" would come before "2".
        PointDrawing.NewWithPoints("10,5,5,0,EX", "2,7,7,0,EX")
        InPalette("DwgPrjTre", New AppProject,
                  Sub(c)
                      ' Nodes(0) is the single top node of the drawing. The points hang under its
                      ' child keyed "PointRoot".
                      Dim PntNod As TreeNode = Find(Of TreeView)(c, "PrjTre").Nodes(0).Nodes("PointRoot")
                      ' The node is expanded before its children are read, as a user would open
                      ' it.
                      PntNod.Expand()
                      Assert.Equal({"2", "10"}, PntNod.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
                      ' The status label counts the two points in the form "(n) Points".
                      Assert.Equal("(2) Points", CivItem(c, "StaLbl").Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub DwgPrjTreTurnsOffWhenTheLastDrawingClosesAndOnAgainWithTheNext()
        NewDrawing()
        InPalette("DwgPrjTre", New AppProject,
                  Sub(c)
                      ' Closes drawings one at a time until only one is left. The control must
                      ' stay enabled after each close, because a drawing is still open.
                      While Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count > 1
                          Run("CLOSE")
                          Assert.True(c.Enabled)
                      End While
                      ' Closing the last drawing must disable the control, and the NEW that
                      ' follows must enable it again. Both happen without the palette being
                      ' rebuilt, so the control follows the document events.
                      Run("CLOSE")
                      Assert.False(c.Enabled)
                      Run("NEW")
                      Assert.True(c.Enabled)
                  End Sub)
    End Sub

    <Fact>
    Public Sub GenSymManOpensTheSymbolFolderOfTheSettings()
        ' MapDefault.GenSymFol is a shared setting. Its old value is kept here and put back in the
        ' Finally so that later tests see it unchanged.
        Dim Before As String = MapDefault.GenSymFol
        Dim Fol As String = Path.Combine(Path.GetTempPath(), "ttx_symbols")
        ' A single subfolder, "Trees", makes it the entry the folder list is expected to show.
        Directory.CreateDirectory(Path.Combine(Fol, "Trees"))
        MapDefault.GenSymFol = Fol
        Try
            InPalette("GenSymMan", New GenSymMan,
                      Sub(c)
                          Assert.Equal(Fol, CivItem(c, "StaLab").Text)
                          Assert.Equal("Trees", CivItem(c, "FolLst").Text)
                      End Sub)
        Finally
            MapDefault.GenSymFol = Before
        End Try
    End Sub

    <Fact>
    Public Sub SecVueSelShowsTheRangesOfTheChosenSectionView()
        NewDrawing()
        ' Each pass builds a block definition named like a section view and places a reference to
        ' it at the origin.
        For Each Vue As String In {"CL 1+00", "CL 2+00"}
            CivTrans(Function()
                         Dim Dbs As Database = SupExtDatabase.ActDbs
                         Dim Tbl As BlockTable = Dbs.BlockTableId.GetObject(OpenMode.ForWrite)
                         Dim Def As New BlockTableRecord With {.Name = Vue}
                         Tbl.Add(Def) : Dbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(Def, True)
                         ' Both lines run from x = -20 to y = 99 and 102. Only their end x
                         ' differs: 30 for CL 1+00 and 40 for CL 2+00. The offsets read later
                         ' therefore show which lines went into the range.
                         Dim Lin As New Line(New Point3d(-20, 99, 0), New Point3d(If(Vue = "CL 1+00", 30, 40), 102, 0))
                         Def.AppendEntity(Lin) : Dbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(Lin, True)
                         ' CivTrans is given a function, so the body returns a value. The 0 is not
                         ' used.
                         Return 0
                     End Function)
            ' The block is looked up by name in a second transaction, because the first one has
            ' already ended by this point.
            CivAdd(New BlockReference(New Point3d(0, 0, 0), CivTrans(Function() CType(SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)(Vue))))
        Next
        InPalette("SecVueSel", New SecViewSelect,
                  Sub(c)
                      Dim Lst As ToolStripComboBox = CivItem(c, "SecLst")
                      Assert.Equal({"CL 1+00", "CL 2+00"}, Lst.Items.Cast(Of String)().ToArray())
                      ' The first view, CL 1+00, is chosen before ForOne is clicked. The expected
                      ' offset maximum of 40 is the end of the CL 2+00 line, not the 30 of the
                      ' chosen view.
                      Lst.SelectedIndex = 0
                      CivItem(c, "ForOne").PerformClick()
                      Assert.Equal({"99.00", "102.00", "-20.00", "40.00"}, {"ElvMin", "ElvMax", "OfsMin", "OfsMax"}.Select(Function(n) Find(Of TextBox)(c, n).Text).ToArray())
                  End Sub)
    End Sub

    <Fact>
    Public Sub EntDatFltSavesTheDataEditedForTheSelectedObject()
        NewDrawing()
        Dim Key As String = EntityData.DataTableKey("DSMW_XDATA")
        Dim Hnd As String = CivPline(False, 0, 0, 100, 0)
        Dim Oid As ObjectId = CivByHandle(Hnd).ObjectId
        ' The object gets TYPE = EP before the palette opens, so the grid has a known value to
        ' show and then to replace.
        CivTrans(Function() EntityData.SetDataDict(Oid, Key, New Dictionary(Of String, String) From {{"TYPE", "EP"}}))
        InPalette("EntDatFlt", New EntDataFloat,
                  Sub(c)
                      ' Setting the implied selection is how the palette learns which object to
                      ' edit. Cell (1, 0) is the value column of the first row.
                      SupExtEditor.ActEdt.SetImpliedSelection({Oid})
                      Dim Grd As DataGridView = Find(Of DataGridView)(c, "WrkGrd")
                      Assert.Equal("EP", Grd(1, 0).Value)
                      Grd(1, 0).Value = "CL"
                      ' The edited cell is saved with ObjSav. The status label counts one object
                      ' saved.
                      CivItem(c, "ObjSav").PerformClick()
                      Assert.Equal("(1) Object Saved", CivItem(c, "StaLab").Text)
                  End Sub)
        ' The implied selection is cleared once the palette is hidden. The read that follows then
        ' shows that CL was written to the object itself, not only kept in the grid.
        SupExtEditor.ActEdt.SetImpliedSelection(New ObjectId() {})
        Assert.Equal("CL", CivTrans(Function() EntityData.GetDataDict(Oid, Key))("TYPE"))
    End Sub

    <Fact>
    Public Sub PrjCurTrkShowsTheCursorInTheDrawingAndAddedSystems()
        PrjKit.Drawing("UTM84-15N")
        PrjKit.KeepSettings("PrjCurTrk", {"CrdAdd", "CrdDec", "CrdCom"}, {"", "3", "True"},
            Sub()
                ' The three values are written before the control is built, so that its load reads
                ' them: LL84 as the added system, three decimals, and thousands separators on. The
                ' expected "4,982,950.000" shows both the separators and the decimals.
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjCurTrk", "CrdAdd", "LL84")
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjCurTrk", "CrdDec", "3")
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjCurTrk", "CrdCom", True)
                ' The cursor follows the points given at prompts while the palette (AppCommand.CurTrk) shows.
                AppCommand.CurTrk = New PaletteSet("PrjCurTrk", Guid.NewGuid())
                Dim Ctl As New PrjCursorTrack
                AppCommand.CurTrk.Add("PrjCurTrk", Ctl)
                AppCommand.CurTrk.Visible = True
                ' The prompt is answered with easting 500000, northing 4982950. The grid lists
                ' northing before easting. Easting 500000 lies on the zone's central meridian, 93°
                ' W, which is why the LL84 row shows exactly 93°00'00.000" W.
                Behind(Sub() SupExtEditor.ActEdt.GetPoint("Point:"), "500000,4982950")
                ' The palette is hidden before the grid is read. The rows keep the values from the
                ' last point.
                AppCommand.CurTrk.Visible = False
                Dim Grd As DataGridView = Find(Of DataGridView)(Ctl, "CrdGrd")
                ' The palette's designer checks DMS, which its load keeps: a geographic system shows in DMS.
                Assert.Equal({"UTM84-15N", "4,982,950.000", "500,000.000"}, {Grd(0, 0).Value, Grd(1, 0).Value, Grd(2, 0).Value})
                Assert.Equal({"LL84", "44°59'59.987"" N", "93°00'00.000"" W"}, {Grd(0, 1).Value, Grd(1, 1).Value, Grd(2, 1).Value})
            End Sub)
    End Sub

    <Fact>
    Public Sub PntFilHarReportsAndOutlinesThePointFilesOfAFolder()
        NewDrawing()
        Dim Dir As String = Path.Combine(PrjKit.Folder, "harvest_pts")
        Directory.CreateDirectory(Path.Combine(Dir, "sub"))
        ' Point, northing, easting, elevation, description.
        File.WriteAllLines(Path.Combine(Dir, "site.auf"), {"1,200,100,10,IP", "2,240,130,14,CP"})
        ' The file in the subfolder is read only because SubFol is checked. Its extents are
        ' eastings 20 to 60, northings 10 to 30 and elevations 5 to 7.
        File.WriteAllLines(Path.Combine(Dir, "sub", "more.txt"), {"1,10,20,5,IP", "2,30,60,7,CP", "3,20,40,6,CP"})
        ' notes.doc does not appear among the report rows, so a file with that extension is not
        ' harvested.
        File.WriteAllText(Path.Combine(Dir, "notes.doc"), "not points")
        Dim RepFil As String = PrjKit.TempPath("harvest.csv")
        PrjKit.KeepSettings("PntFilHar", {"SrcFol", "SubFol", "RepFil", "DrwExt"}, {"", "True", "", "True"},
            Sub() PtDialog(New PntFileHarvest,
                           Sub(f)
                               ' The form's inputs are private instance fields, so they are
                               ' reached by name through reflection and not found in the control
                               ' tree.
                               Dim Fld As Func(Of String, Object) = Function(n) f.GetType().GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                               CType(Fld("SrcFol"), TextBox).Text = Dir
                               CType(Fld("SubFol"), CheckBox).Checked = True
                               CType(Fld("RepFil"), TextBox).Text = RepFil
                               CType(Fld("DrwExt"), CheckBox).Checked = True
                               ' Accept sits inside nested containers, so the button is looked up
                               ' by its text across every level that AllControls returns.
                               AllControls(f).OfType(Of Button)().First(Function(b) b.Text = "Accept").PerformClick()
                           End Sub))
        ' Paths are quoted in the CSV, and numbers have three decimals. The rows follow the folder
        ' walk: the top folder's file first, then the subfolder's file.
        Assert.Equal({"File,Points,MinEasting,MinNorthing,MaxEasting,MaxNorthing,MinElevation,MaxElevation",
                      """" & Path.Combine(Dir, "site.auf") & """,2,100.000,200.000,130.000,240.000,10.000,14.000",
                      """" & Path.Combine(Dir, "sub", "more.txt") & """,3,20.000,10.000,60.000,30.000,5.000,7.000"}, File.ReadAllLines(RepFil))
        Dim Box As Polyline = CivEntities().OfType(Of Polyline)().First()
        ' The outline of site.auf is its extent box, starting at the minimum corner (100, 200) and
        ' going counterclockwise through (130, 200), (130, 240) and (100, 240).
        Assert.Equal({New Point2d(100, 200), New Point2d(130, 200), New Point2d(130, 240), New Point2d(100, 240)}, Enumerable.Range(0, 4).Select(Function(i) Box.GetPoint2dAt(i)).ToArray())
        ' Each outline carries a label with the file name and its point count.
        Assert.Equal({"site.auf (2)", "more.txt (3)"}, CivEntities().OfType(Of DBText)().Select(Function(t) t.TextString).ToArray())
    End Sub

    <Fact>
    Public Sub EpaSwmSurMakesASurfaceAndPointsFromTheNodesAndTheirReportedDepths()
        PointDrawing.NewWithPoints()
        Dim Inp As String = PrjKit.TempPath("swmm.inp"), Rpt As String = PrjKit.TempPath("swmmrun.rpt")
        File.WriteAllLines(Inp, {"[COORDINATES]", ";;Node X-Coord Y-Coord", ";;---- ------- -------", "J1 1000 2000", "J2 1100 2000", "J3 1000 2100", ""})
        ' The reported value sits in columns 52 to 58 (Begin 52, Length 7).
        Dim Row As Func(Of String, String, String) = Function(n, v) ("  " & n).PadRight(52) & v.PadRight(10)
        File.WriteAllLines(Rpt, {"  EPA SWMM", "  ******************", "  Node Depth Summary", "  ******************", "",
                                 "  ---------------------", Row("J1", "101.50"), Row("J2", "102.00"), Row("J3", "103.25")})
        PrjKit.KeepSettings("EpaSwmSur", {"BegTxt", "LenTxt", "GenPts", "GenSur"}, {"52", "7", "True", "True"},
            Sub() PtDialog(New EpaSwmmSurface,
                           Sub(f)
                               ' What the input and report browse buttons do with the files chosen.
                               f.ReadInputFile(Inp)
                               ' ReadReportFile does not fill RepFil, so the path is typed into it
                               ' as the browse button would.
                               f.ReadReportFile(Rpt) : Find(Of TextBox)(f, "RepFil").Text = Rpt
                               Find(Of TextBox)(f, "BegTxt").Text = "52" : Find(Of TextBox)(f, "LenTxt").Text = "7"
                               Find(Of CheckBox)(f, "GenSur").Checked = True : Find(Of CheckBox)(f, "GenPts").Checked = True
                               Find(Of TextBox)(f, "SurNam").Text = "swmmrun"
                               Find(Of ComboBox)(f, "SecLst").SelectedIndex = 0
                               ' CalElv runs before Accept so that each node gets its reported
                               ' value as its elevation before the points and surface are made.
                               Find(Of Button)(f, "CalElv").PerformClick()
                               Find(Of Button)(f, "Accept").PerformClick()
                           End Sub))
        ' Each point string is "number x,y,z description", and field 1 holds the coordinates. J1
        ' at (1000, 2000) with 101.50 gives "1000,2000,101.5".
        Assert.Equal({"1000,2000,101.5", "1100,2000,102", "1000,2100,103.25"}, PtAll().Select(Function(p) p.Split(" "c)(1)).ToArray())
        Assert.Equal("TIN", Surfaces.GetNameDict()("swmmrun"))
        ' The three nodes span the plane z = 101.5 + 0.005(x - 1000) + 0.0175(y - 2000). At (1025,
        ' 2025) this gives 101.5 + 0.125 + 0.4375 = 102.0625.
        Assert.Equal(102.0625, Surfaces.ElevAtPoint(New Point3d(1025, 2025, 0), "swmmrun"), 6)
    End Sub

    <Fact>
    Public Sub MapFilPubWritesTheLayersChosenToAKmlFile()
        PrjKit.Drawing("UTM84-15N")
        ' The polyline runs 100 m east and 100 m north from (500000, 4982950).
        Dim Pln As Polyline = PrjKit.Pline(False, 500000, 4982950, 500100, 4983050)
        CivTrans(Function() SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, "ROADS", -1))
        Pln.Layer = "ROADS"
        PrjKit.Add(Pln)
        ' An image of 100 x 50 turned 30 degrees, on the same layer.
        Dim ImgFil As String = PrjKit.TempPath("turned.png")
        ' The bitmap's own 20 x 10 pixels do not matter. The size on the drawing comes from the
        ' orientation vectors.
        Using Bmp As New System.Drawing.Bitmap(20, 10)
            Bmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim Img As New RasterImage With {.Layer = "ROADS"}
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ' CreateImageDictionary gives the drawing's image dictionary, making it when it is
            ' absent. The new definition is filed in it under "turned".
            Dim Dic As DBDictionary = CType(Trn.GetObject(RasterImageDef.CreateImageDictionary(SupExtDatabase.ActDbs), OpenMode.ForWrite), DBDictionary)
            Dim Def As New RasterImageDef With {.SourceFileName = ImgFil}
            Img.ImageDefId = Dic.SetAt("turned", Def)
            Trn.AddNewlyCreatedDBObject(Def, True)
            ' The u vector (86.6, 50) is 100 long at 30°. The v vector (-25, 43.3) is 50 long at
            ' 120°. Together they make a 100 x 50 image turned 30° about (500000, 4983000).
            Img.Orientation = New CoordinateSystem3d(New Point3d(500000, 4983000, 0), New Vector3d(100 * Math.Cos(Math.PI / 6), 50, 0), New Vector3d(-25, 50 * Math.Cos(Math.PI / 6), 0))
            Trn.Commit()
        End Using
        PrjKit.Add(Img)
        Dim Kml As String = PrjKit.TempPath("publish.kml")
        PrjKit.KeepSettings("MapFilPub", {"OutKml", "OutLea", "OutGmp", "GeoUsd", "GeoUsl"}, {"False", "True", "False", "False", "True"},
            Sub() PtDialog(New MapPublish,
                           Sub(f)
                               Find(Of RadioButton)(f, "OutKml").Checked = True
                               ' Each PrgFor click moves the form on a step. Every option is set
                               ' before the click that leaves its step, and the last click writes
                               ' the file.
                               Find(Of Button)(f, "PrgFor").PerformClick()
                               Find(Of RadioButton)(f, "GeoUsl").Checked = True
                               Dim Lay As ListBox = Find(Of ListBox)(f, "GeoLay")
                               Lay.SelectedItems.Add("ROADS")
                               Find(Of Button)(f, "PrgFor").PerformClick()
                               Find(Of TextBox)(f, "FilNam").Text = Kml
                               Find(Of RadioButton)(f, "KmlAsc").Checked = True : Find(Of CheckBox)(f, "ShoNow").Checked = False
                               Find(Of Button)(f, "PrgFor").PerformClick()
                               Find(Of Button)(f, "PrgFor").PerformClick()
                           End Sub))
        Dim Txt As String = File.ReadAllText(Kml)
        ' A folder of the layer, its polyline's ends in longitude and latitude.
        Assert.Matches("<name>ROADS</name>\s*<Placemark>[\s\S]*<coordinates>\s*-93,44\.99999\d*\s+-92\.99873\d*,45\.00089", Txt)
        ' The image's box is the image turned back about its centre by the angle of its bottom
        ' side in degrees (22.3 at latitude 45), not the taller box around its corners.
        Dim Box As System.Xml.Linq.XElement = System.Xml.Linq.XElement.Parse(System.Text.RegularExpressions.Regex.Match(Txt, "<LatLonBox>[\s\S]*</LatLonBox>").Value)
        ' In degrees, the 30° side rises 50 m over 86.6 m east, and an east metre counts 1/cos 45°
        ' as many degrees. So tan = 50 x cos 45° / 86.6 ≈ 0.41, about 22°.
        Assert.InRange(CDbl(Box.Element("rotation")), 22.2, 22.4)
        ' The box spanning the image's corners would be about 93 m tall, near 0.00084°. The
        ' expected span of under 0.0005° rules that box out.
        Assert.InRange(CDbl(Box.Element("north")) - CDbl(Box.Element("south")), 0.00047, 0.00049)
    End Sub

    ' A TREE block and a line on layer SITE, published as a web page with TREE in the symbol grid.
    Private Shared Function PublishTreePage(output As String) As String
        PrjKit.Drawing("UTM84-15N")
        CivTrans(Function() SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, "SITE", -1))
        Dim Tree As ObjectId = CivTrans(Function()
                                            Dim Bt As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                                            ' TREE is an empty block. Only its name matters,
                                            ' because the symbol grid row maps it to tree.png.
                                            Dim Def As New BlockTableRecord With {.Name = "TREE"}
                                            Dim DefId As ObjectId = Bt.Add(Def)
                                            SupExtDatabase.ActDbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(Def, True)
                                            Return DefId
                                        End Function)
        PrjKit.Add(New BlockReference(New Point3d(500050, 4983000, 0), Tree) With {.Layer = "SITE"})
        Dim Pln As Polyline = PrjKit.Pline(False, 500000, 4982950, 500100, 4983050)
        Pln.Layer = "SITE"
        PrjKit.Add(Pln)
        Dim Htm As String = PrjKit.TempPath("publish.htm")
        ' Seven settings are kept so the page job starts from known values. This includes an empty
        ' GmpKey, which is then typed into the form.
        PrjKit.KeepSettings("MapFilPub", {"OutKml", "OutLea", "OutGmp", "GeoUsd", "GeoUsl", "GmpKey", "ShoNow"}, {"False", "True", "False", "False", "True", "", "True"},
            Sub() PtDialog(New MapPublish,
                           Sub(f)
                               Find(Of RadioButton)(f, output).Checked = True
                               Find(Of TextBox)(f, "GmpKey").Text = "key"
                               Find(Of DataGridView)(f, "KmlGrd").Rows.Add("TREE", "tree.png", "1", False)
                               Find(Of RadioButton)(f, "GeoUsl").Checked = True
                               Find(Of ListBox)(f, "GeoLay").SelectedItems.Add("SITE")
                               Find(Of TextBox)(f, "FilNam").Text = Htm
                               Find(Of CheckBox)(f, "ShoNow").Checked = False
                               ' PrgFor is clicked until the form hides, whatever number of steps
                               ' the chosen output needs. The file is read only after that.
                               While f.Visible
                                   Find(Of Button)(f, "PrgFor").PerformClick()
                               End While
                           End Sub))
        Return File.ReadAllText(Htm)
    End Function

    <Fact>
    Public Sub MapFilPubWritesALeafletPageWhoseScriptHoldsNoKml()
        Dim Txt As String = PublishTreePage("OutLea")
        ' The Leaflet page draws the line with its own script call and carries no KML placemark.
        Assert.Contains("L.polyline(", Txt)
        Assert.DoesNotContain("<Placemark>", Txt)
    End Sub

    <Fact>
    Public Sub MapFilPubWritesAGoogleMapsPageWhoseScriptHoldsNoKml()
        Dim Txt As String = PublishTreePage("OutGmp")
        ' The Google Maps page likewise builds the line as a Maps polyline, with no KML placemark
        ' in it.
        Assert.Contains("new google.maps.Polyline(", Txt)
        Assert.DoesNotContain("<Placemark>", Txt)
    End Sub

    <Fact>
    Public Sub ImgSymPlcPlacesACameraLinkedToEachImageOfAFolder()
        PrjKit.Drawing("UTM84-15N")
        Dim Dir As String = Path.Combine(PrjKit.Folder, "photos")
        Directory.CreateDirectory(Dir)
        Using Bmp As New System.Drawing.Bitmap(8, 8)
            ' A freshly saved bitmap carries no position metadata, so the image has to take the
            ' typed easting and northing.
            Bmp.Save(Path.Combine(Dir, "IMG_0042.jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        PrjKit.KeepSettings("ImgSymPlc", {"NonIgn", "NonCrd", "AddHyp", "UseRel", "AddAtt", "BlkLay"}, {"True", "False", "True", "True", "False", ""},
            Sub() CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ImgSymbols),
                             Sub(f)
                                 ' CivDialogs calls the lambda for the dialogs that open. When
                                 ' PrjKit.AnswerFolder reports it handled f, nothing more is done
                                 ' with f; otherwise f is the main form.
                                 If PrjKit.AnswerFolder(f, Dir) Then Return
                                 ' An image with no position goes where the user types.
                                 Find(Of RadioButton)(f, "NonCrd").Checked = True
                                 Find(Of TextBox)(f, "NonEas").Text = "500010" : Find(Of TextBox)(f, "NonNor").Text = "4982960"
                                 ' UseRel is off, so the hyperlink is expected to hold the image's
                                 ' full path.
                                 Find(Of CheckBox)(f, "AddHyp").Checked = True : Find(Of CheckBox)(f, "UseRel").Checked = False
                                 Find(Of CheckBox)(f, "AddAtt").Checked = False : CivItem(f, "BlkLay").Text = ""
                                 ' TbrFol is clicked after the folder answer has been prepared,
                                 ' and it reads the folder in.
                                 CivItem(f, "TbrFol").PerformClick()
                                 Find(Of Button)(f, "Accept").PerformClick()
                             End Sub))
        ' Single() also checks that exactly one symbol was placed for the one image.
        Dim Cam As BlockReference = CivEntities().OfType(Of BlockReference)().Single()
        Assert.Equal("GpsCamera", Cam.Name)
        Assert.Equal(New Point3d(500010, 4982960, 0), Cam.Position)
        Assert.Equal(Path.Combine(Dir, "IMG_0042.jpg"), Cam.Hyperlinks(0).Name)
    End Sub

    <Fact>
    Public Sub PrjGpsTrkListsTheSurfacesAndReportsAPortThatWillNotOpen()
        PrjKit.Drawing("UTM84-15N")
        ' One TIN named GROUND gives the surface grid exactly one row to check.
        CivTrans(Function() Surfaces.QuickMakeTin(New List(Of Point3d) From {New Point3d(0, 0, 10), New Point3d(100, 0, 10), New Point3d(0, 100, 10)}, "GROUND"))
        ' The palette shows as the command shows it (AppCommand.GpsTrk), which its timer watches.
        AppCommand.GpsTrk = New PaletteSet("PrjGpsTrk", Guid.NewGuid())
        Dim Ctl As New PrjGpsTrack
        AppCommand.GpsTrk.Add("PrjGpsTrk", Ctl)
        AppCommand.GpsTrk.Visible = True
        Try
            Dim Sur As DataGridViewRow = Find(Of DataGridView)(Ctl, "SurGrd").Rows(0)
            Assert.Equal({True, "GROUND"}, {Sur.Cells(0).Value, Sur.Cells(1).Value})
            ' No receiver here: starting on a port that is not there shows the port's error.
            Dim Com As ComboBox = Find(Of ComboBox)(Ctl, "ComLst")
            ' The made-up port is added to the list and selected at the same time, so GpsAct tries
            ' to open a port that does not exist.
            Com.SelectedIndex = Com.Items.Add("/dev/ttyNoGps")
            ' A failed open must surface as a shown message box, not an exception out of the
            ' click.
            Assert.Equal("MessageBoxForm", ShownDialog(Sub() Find(Of Button)(Ctl, "GpsAct").PerformClick()).Name)
        Finally
            AppCommand.GpsTrk.Visible = False
        End Try
    End Sub

    <Fact>
    Public Sub PrjGpsTrkTakesUpTheSystemThatPrjDwgSysSets()
        NewDrawing()
        ' The palette is shown on an untouched new drawing before any system is set.
        AppCommand.GpsTrk = New PaletteSet("PrjGpsTrk", Guid.NewGuid())
        Dim Ctl As New PrjGpsTrack
        AppCommand.GpsTrk.Add("PrjGpsTrk", Ctl)
        AppCommand.GpsTrk.Visible = True
        Try
            ' The system is set only after the palette is up, so the private DwgSys field can only
            ' hold UTM84-15N if the palette follows the change.
            PrjKit.Drawing("UTM84-15N")
            Assert.Equal("UTM84-15N", GetType(PrjGpsTrack).GetField("DwgSys", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Ctl))
        Finally
            AppCommand.GpsTrk.Visible = False
        End Try
    End Sub

    <Fact>
    Public Sub PrjGpsTrkShowsTheReceiversFixesAndRecordsTheirTrack()
        PrjKit.Drawing("UTM84-15N")
        ' The receiver stand-in on a pseudo-terminal, linked where the runtime looks for serial
        ' ports; it sends a fix a second, 111 m apart going north, then stays at the last.
        Dim Exe As String = Path.Combine(Path.GetDirectoryName(GetType(PluginHost).Assembly.Location), "GpsDevice.exe")
        ' The device program runs under the current process's executable. It gets three
        ' "latitude,longitude,altitude" positions, 0.001° apart going north, and the port name
        ' last.
        Dim Dev As Process = Process.Start(New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, """" & Exe & """ 44.998,-93,240 44.999,-93,245 45,-93,250 /dev/ttyUSBtornetix") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True})
        AppCommand.GpsTrk = New PaletteSet("PrjGpsTrk", Guid.NewGuid())
        Try
            ' The device writes the port name once the port is ready. Waiting for that line before
            ' the control is built lets the port list include it.
            Assert.Equal("/dev/ttyUSBtornetix", Dev.StandardOutput.ReadLine())
            Dim Ctl As New PrjGpsTrack
            AppCommand.GpsTrk.Add("PrjGpsTrk", Ctl)
            AppCommand.GpsTrk.Visible = True
            Dim Com As ComboBox = Find(Of ComboBox)(Ctl, "ComLst")
            Com.SelectedIndex = Com.Items.IndexOf("/dev/ttyUSBtornetix")
            ' TrkTog opens the track panel. TrkBeg starts recording before GpsAct starts reading,
            ' so all three positions are recorded.
            FigDrawing.Tool(Ctl, "TrkTog").PerformClick()
            Find(Of Button)(Ctl, "TrkBeg").PerformClick()
            Find(Of Button)(Ctl, "GpsAct").PerformClick()
            ' The palette reads the port on its timer, so messages are pumped while the fixes come.
            Dim Till As Date = Now.AddSeconds(15)
            ' The wait ends when three track points are counted or after 15 seconds, whichever
            ' comes first. The assertions then show which case happened.
            Do While Find(Of Label)(Ctl, "TrkLbl").Text <> "(3) Points" AndAlso Now < Till
                Application.DoEvents() : Threading.Thread.Sleep(50)
            Loop
            Find(Of Button)(Ctl, "GpsAct").PerformClick()
            Assert.Equal({"45°00'00.00""", "-93°00'00.00""", "250.0"}, {"LatTxt", "LonTxt", "AltTxt"}.Select(Function(n) Find(Of Control)(Ctl, n).Text))
            Dim Gps As Point3d = GetType(AppStartup).Assembly.GetType("TorneTix.AppSupport").GetField("AppLstGps").GetValue(Nothing)
            ' Latitude 45° on the central meridian projects to easting 500000, northing 4982950.4.
            ' AppLstGps keeps that last projected position at altitude 250.
            Assert.Equal({500000.0, 4982950.4, 250.0}, {Gps.X, Gps.Y, Gps.Z}.Select(Function(v) Math.Round(v, 2)))
            Find(Of Button)(Ctl, "TrkEnd").PerformClick()
            Dim Trk As Polyline3d = PrjKit.Entities().OfType(Of Polyline3d)().Single()
            ' Three vertices give an end parameter of 2. Two steps of 0.001° latitude, about 111.1
            ' m each, give the 222.2 rise, ending at 4982950.4.
            Assert.Equal({2.0, 222.2, 4982950.4}, {Trk.EndParam, Math.Round(Trk.EndPoint.Y - Trk.StartPoint.Y, 1), Math.Round(Trk.EndPoint.Y, 2)})
        Finally
            AppCommand.GpsTrk.Visible = False
            ' Closing standard input lets the device program end. WaitForExit bounds the wait at
            ' five seconds.
            Dev.StandardInput.Close()
            Dev.WaitForExit(5000)
        End Try
    End Sub

    ''' <summary>Shows the palette on the receiver stand-in's port as it sends the fixes, with the panel of the toggle on, until the altitude shows alt; gives the palette's control.</summary>
    Private Shared Function Tracking(fixes As String, alt As Double, toggle As String) As PrjGpsTrack
        Dim Exe As String = Path.Combine(Path.GetDirectoryName(GetType(PluginHost).Assembly.Location), "GpsDevice.exe")
        Dim Dev As Process = Process.Start(New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, """" & Exe & """ " & fixes & " /dev/ttyUSBtornetix") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True})
        AppCommand.GpsTrk = New PaletteSet("PrjGpsTrk", Guid.NewGuid())
        Dim Ctl As New PrjGpsTrack
        Try
            Assert.Equal("/dev/ttyUSBtornetix", Dev.StandardOutput.ReadLine())
            AppCommand.GpsTrk.Add("PrjGpsTrk", Ctl)
            AppCommand.GpsTrk.Visible = True
            Dim Com As ComboBox = Find(Of ComboBox)(Ctl, "ComLst")
            Com.SelectedIndex = Com.Items.IndexOf("/dev/ttyUSBtornetix")
            ' The toggle's button is checked directly, which opens its panel without a click.
            CType(FigDrawing.Tool(Ctl, toggle), ToolStripButton).Checked = True
            Find(Of Button)(Ctl, "GpsAct").PerformClick()
            Dim Till As Date = Now.AddSeconds(15)
            ' The loop stops when AltTxt shows alt with one decimal, such as "250.0", or after 15
            ' seconds. The last position given should then be in.
            Do While Find(Of Control)(Ctl, "AltTxt").Text <> alt.ToString("0.0") AndAlso Now < Till
                Application.DoEvents() : Threading.Thread.Sleep(50)
            Loop
            Find(Of Button)(Ctl, "GpsAct").PerformClick()
        Finally
            AppCommand.GpsTrk.Visible = False
            Dev.StandardInput.Close()
            Dev.WaitForExit(5000)
        End Try
        ' The control is returned after its palette is hidden. Its grids still hold what the last
        ' position filled in.
        Return Ctl
    End Function

    <Fact>
    Public Sub PrjGpsTrkShowsTheSurfaceElevationUnderTheFixAndTheHeightAboveIt()
        PrjKit.Drawing("UTM84-15N")
        ' The flat 200 triangle covers easting 500000, northing 4982950, where the last position
        ' lands.
        CivTrans(Function() Surfaces.QuickMakeTin(New List(Of Point3d) From {New Point3d(499000, 4982000, 200), New Point3d(501000, 4982000, 200), New Point3d(500000, 4984000, 200)}, "GROUND"))
        Dim Sur As DataGridViewRow = Find(Of DataGridView)(Tracking("44.999,-93,245 45,-93,250", 250, "SurTog"), "SurGrd").Rows(0)
        ' Cell 2 is the surface elevation under the position, 200. Cell 3 is the height above it:
        ' 250 - 200 = 50.
        Assert.Equal({200.0, 50.0}, {Sur.Cells(2).Value, Sur.Cells(3).Value}.Select(Function(v) Math.Round(CDbl(v), 1)))
    End Sub

    <Fact>
    Public Sub PrjGpsTrkReadsTheReceiversFixInAnyNumberFormat()
        PrjKit.Drawing("UTM84-15N")
        Dim Cul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' German number formats use a comma as the decimal separator, while the device still sends
        ' "45.01". A culture-bound parse would misread the position.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Tracking("45,-93,245 45.01,-92.99,250", 250, "TrkTog")
        Finally
            ' The thread's culture is restored in the Finally so that later tests parse and format
            ' as before.
            Threading.Thread.CurrentThread.CurrentCulture = Cul
        End Try
        Dim Gps As Point3d = GetType(AppStartup).Assembly.GetType("TorneTix.AppSupport").GetField("AppLstGps").GetValue(Nothing)
        ' The point's X is longitude and Y is latitude, so the last position, 45.01 N 92.99 W, is
        ' projected the same way. The two results must agree to within 0.01.
        Assert.True(Gps.DistanceTo(Project.FromLatLon(New Point3d(-92.99, 45.01, 250), -1)) < 0.01, Gps.ToString())
    End Sub

    <Fact>
    Public Sub ImgThmRevRefreshListsAPhotoAddedToTheFolder()
        NewDrawing()
        Dim Dir As String = Path.Combine(PrjKit.Folder, "thumbs")
        Directory.CreateDirectory(Dir)
        Dim Photo = Sub(name As String)
                        Using Bmp As New System.Drawing.Bitmap(40, 30)
                            Bmp.Save(Path.Combine(Dir, name), System.Drawing.Imaging.ImageFormat.Jpeg)
                        End Using
                    End Sub
        Photo("a.jpg")
        ' Any b.jpg left by an earlier run is deleted, so the folder starts with only a.jpg and
        ' the grid with one row.
        File.Delete(Path.Combine(Dir, "b.jpg"))
        PrjKit.KeepSettings("ImgThmRev", {"LstFol"}, {"C:"},
            Sub()
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", "ImgThmRev", "LstFol", Dir)
                InPalette("ImgThmRev", New ImgThumbReview,
                          Sub(c)
                              Dim Grd As DataGridView = Find(Of DataGridView)(c, "FilGrd")
                              Assert.Equal(1, Grd.RowCount)
                              Photo("b.jpg")
                              ' The file added after the palette loaded shows up only after LstRef
                              ' is clicked. Each row's Tag holds the full path.
                              FigDrawing.Tool(c, "LstRef").PerformClick()
                              Assert.Equal({"a.jpg", "b.jpg"}, Grd.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Path.GetFileName(CStr(r.Tag))).ToArray())
                          End Sub)
            End Sub)
    End Sub

    <Fact>
    Public Sub ParRedTxtReadsALegalDescriptionPageAndGivesItsCoursesClosureAndArea()
        NewDrawing()
        Dim Fil As String = PrjKit.TempPath("lot1.htm")
        ' The four courses are N 100, E 100, S 100, and then 100 along S 89°59' W.
        File.WriteAllText(Fil, "<html><head><title>Lot 1</title></head><body>N 00 00 00 E 100.00<br>N 90 00 00 E 100.00<br>S 00 00 00 E 100.00<br>S 89 59 00 W 100.00</body></html>")
        Dim Rep As String = "", Clo As String() = Nothing
        Dim Out As String = CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ParLegReader),
                                       Sub(f)
                                           If CivAnswerFile(f, Fil) Then Return
                                           ' DesOpn reads the chosen page, DrwRes draws the
                                           ' result, and ResCpy puts the report on the clipboard,
                                           ' which Rep then takes.
                                           PtPart(Of ToolStripButton)(f, "DesOpn").PerformClick()
                                           PtPart(Of ToolStripButton)(f, "DrwRes").PerformClick()
                                           PtPart(Of ToolStripButton)(f, "ResCpy").PerformClick()
                                           Rep = Clipboard.GetText()
                                           Clo = {"CloErr", "CloRat"}.Select(Function(n) Find(Of Label)(f, n).Text).ToArray()
                                       End Sub)
        ' The last course, 1' short of due west, ends 100 x sin(1') = 0.0291 north of the point of beginning.
        Dim Lin As String() = Rep.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' The first two report lines are headings. From N 5000, E 10000, the last course drops 100
        ' x sin(1') = 0.0291 from N 5000.00, landing on N 4,999.97.
        Assert.Equal({"N000000E|100.00||5,100.00|10,000.00|", "N900000E|100.00||5,100.00|10,100.00|", "S000000E|100.00||5,000.00|10,100.00|", "S895900W|100.00||4,999.97|10,000.00|"},
                     Lin.Skip(2).Select(Function(l) l.Replace(vbTab, "|")))
        ' The closure ratio is the perimeter over the error: 400 / 0.0291 ≈ 13,751.
        Assert.Equal({"0.0291", "1/13,751"}, Clo)
        ' The area is the 10000 square plus the sliver the low last side adds: 0.5 x 100 x 0.0291
        ' ≈ 1.454.
        Assert.Contains("Polyline Drawn, Area: 10001.454, Length: 400.000", Out)
    End Sub

    <Fact>
    Public Sub ParRedTxtPaintsThePointOfBeginningInItsCourseGrid()
        NewDrawing()
        Dim Ink As Integer = -1
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ParLegReader),
                   Sub(f)
                       ' The dark pixels inside the POB row's description cell, as the grid paints it.
                       Dim Grd As DataGridView = Find(Of DataGridView)(f, "WrkGrd")
                       Dim Cel As System.Drawing.Rectangle = Grd.GetCellDisplayRectangle(5, 0, False)
                       ' The cell is shrunk by 2 pixels on each side, so its borders do not count
                       ' as ink.
                       Cel.Inflate(-2, -2)
                       Using Bmp As New System.Drawing.Bitmap(Grd.Width, Grd.Height)
                           Grd.DrawToBitmap(Bmp, Grd.ClientRectangle)
                           ' A pixel counts as ink when its brightness is under 0.5. Row 0 is the
                           ' point-of-beginning row, and it exists before any file is read.
                           Ink = Enumerable.Range(Cel.Left, Cel.Width).Sum(Function(x) Enumerable.Range(Cel.Top, Cel.Height).Count(Function(y) Bmp.GetPixel(x, y).GetBrightness() < 0.5))
                       End Using
                   End Sub)
        Assert.True(Ink > 0, "POB cell ink: " & Ink)
    End Sub

    <Fact>
    Public Sub ParRedTxtReadsABearingInWordsAndACurveByItsChordBearing()
        NewDrawing()
        Dim Rows As String() = Nothing
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ParLegReader),
                   Sub(f)
                       ' The text gives the angle in words, DEG MIN SEC, and a curve given only by
                       ' its radius and chord.
                       Find(Of RichTextBox)(f, "DesRaw").Text = "THENCE N 45 DEG 30 MIN 15 SEC E 100.00 FEET TO A POINT; " &
                           "THENCE ALONG A CURVE TO THE RIGHT HAVING A RADIUS OF 100.00 FEET AND A CHORD BEARING OF N 45 E 70.71 FEET TO A POINT"
                       PtPart(Of ToolStripButton)(f, "PrcTxt").PerformClick()
                       ' Skip(1) passes over the point-of-beginning row. Cells 0 and 1 are the
                       ' bearing and the distance.
                       Rows = Find(Of DataGridView)(f, "WrkGrd").Rows.Cast(Of DataGridViewRow)().Skip(1).Select(Function(r) CStr(r.Cells(0).Value) & "|" & CStr(r.Cells(1).Value)).ToArray()
                   End Sub)
        ' The curve's row holds its chord bearing and chord length. Distances keep no trailing
        ' zeros, so 100.00 shows as 100.
        Assert.Equal({"N453015E|100", "N45E|70.71"}, Rows)
    End Sub

    ' A LandXML pipe network: MH1 (rim 100, sump 94) drains through P1 (0.5, PVC) to MH2, and MH2
    ' through P2 to MH3.
    Private Shared Function PipeXml() As String
        Dim Fil As String = PrjKit.TempPath("pipes.xml")
        ' LandXML gives a Center as northing then easting, so "2000 1000" is the point (1000,
        ' 2000).
        File.WriteAllText(Fil, "<LandXML><PipeNetworks><PipeNetwork name=""SAN""><Structs>" &
            "<Struct name=""MH1"" elevRim=""100"" elevSump=""94""><Center>2000 1000</Center><CircStruct diameter=""4""/><Invert elev=""95"" flowDir=""Out"" refPipe=""P1""/></Struct>" &
            "<Struct name=""MH2"" elevRim=""99"" elevSump=""93""><Center>2100 1000</Center><CircStruct diameter=""4""/><Invert elev=""94.5"" flowDir=""In"" refPipe=""P1""/></Struct>" &
            "<Struct name=""MH3"" elevRim=""98"" elevSump=""92""><Center>2200 1000</Center><CircStruct diameter=""4""/></Struct>" &
            "</Structs><Pipes><Pipe name=""P1"" refStart=""MH1"" refEnd=""MH2""><CircPipe diameter=""0.5"" material=""PVC""/></Pipe>" &
            "<Pipe name=""P2"" refStart=""MH2"" refEnd=""MH3""><CircPipe diameter=""0.5""/></Pipe></Pipes></PipeNetwork></PipeNetworks></LandXML>")
        Return Fil
    End Function

    Private Shared Function ImportPipes() As String
        NewDrawing()
        Dim Fil As String = PipeXml()
        ' CivDialogs answers the file dialog that the import job opens with the XML path. The
        ' captured output of the job is returned.
        Return CivDialogs(Sub() Capture(PrjKit.Job("NetCmdUtils.Import")), Sub(f) CivAnswerFile(f, Fil))
    End Function

    <Fact>
    Public Sub PipNetImpBuildsTheStructuresAndPipesOfALandXmlNetwork()
        ImportPipes()
        Dim Ents As List(Of Entity) = CivEntities()
        Dim Str As List(Of BlockReference) = Ents.OfType(Of BlockReference)().ToList()
        Assert.Equal({"MH1", "MH2", "MH3"}, Str.Select(Function(b) SupExtEntity.GetExtended(b)("NAME")).ToArray())
        ' The centres come out as (easting, northing), which confirms the order is swapped from
        ' the XML.
        Assert.Equal({New Point3d(1000, 2000, 0), New Point3d(1000, 2100, 0), New Point3d(1000, 2200, 0)}, Str.Select(Function(b) b.Position).ToArray())
        Dim Pip As Mline = Ents.OfType(Of Mline)().First()
        ' Vertex 1 of pipe P1 is MH2's centre, where P1 ends.
        Assert.Equal(New Point3d(1000, 2100, 0), Pip.VertexAt(1))
        Dim Dat As Dictionary(Of String, String) = SupExtEntity.GetExtended(Pip)
        ' BEGELV and ENDELV come from the inverts that refer to P1: 95 leaving MH1 and 94.5
        ' entering MH2.
        Assert.Equal({"P1", "95", "94.5", "PVC"}, {Dat("NAME"), Dat("BEGELV"), Dat("ENDELV"), Dat("PIPMAT")})
    End Sub

    <Fact>
    Public Sub PipNetCnvTurnsAPolylineIntoPipesBuriedUnderTheOnlySurface()
        SurDwg.SdPlaneTin("Ground")
        Dim Pln As String = CivPline(False, 0, 0, 40, 0, 40, 40)
        PrjKit.KeepSettings("NetCnvObj", {"DepDef", "SizDef", "DelSrc"}, {"3.00", "4.00", "False"},
            Sub() PtDialog(New NetConvGeom,
                           Sub(f)
                               Assert.Equal("Ground", Find(Of ListBox)(f, "SurLst").Text)
                               ' SelObj takes the polyline given to PtDialog. The surface list
                               ' already shows Ground, the drawing's only surface.
                               f.SelObj.PerformClick()
                               f.Accept.PerformClick()
                           End Sub, {Pln}))
        ' The plane is 100 + 0.1x + 0.05y; each pipe lies 3 ft and half its 4 in size below the start vertex.
        Dim Pip As List(Of Dictionary(Of String, String)) = CivEntities().OfType(Of Mline)().Select(Function(m) SupExtEntity.GetExtended(m)).ToList()
        ' Half of 4 in is 0.1667 ft, so each pipe sits 3.1667 below the plane at its start. At
        ' (0,0) that is 100 - 3.167 = 96.833. At (40,0) it is 104 - 3.167 = 100.833.
        Assert.Equal({"96.833", "100.833"}, Pip.Select(Function(d) CDbl(d("BEGELV")).ToString("0.000")).ToArray())
        ' The pipes have no structures at their ends; PipConFea still reads and connects them.
        PrjKit.KeepSettings("PipConFea", {"PriOpt"}, {"Invert"}, Sub() Behind(AddressOf PipCmdUtils.Connect, "all", "Invert"))
        Dim Pts As List(Of Point3d) = Vertices(CivEntities().OfType(Of Polyline3d)().Single())
        ' The third vertex, (40,40), is 106 - 3.167 = 102.833. It shows the last pipe's end
        ' following the plane too.
        Assert.Equal({"96.833", "100.833", "102.833"}, Pts.Select(Function(p) p.Z.ToString("0.000")).OrderBy(Function(z) CDbl(z)).ToArray())
    End Sub

    <Fact>
    Public Sub PipDrwSolDrawsSolidsForTheRoundStructuresAndPipesOfAnImportedNetwork()
        ImportPipes()
        PrjKit.KeepSettings("PipDrwSol", {"DrwOpt", "DelOpt"}, {"Solids", "Yes"},
            Sub() Behind(AddressOf PipCmdUtils.Draw3DGeom, "all", "Solids", "Yes"))
        Dim Sol As List(Of Solid3d) = CivEntities().OfType(Of Solid3d)().ToList()
        ' Two pipe solids (PP3) and three structure solids (PS3) are expected, one for each
        ' imported pipe and structure. Item 1 of the DSMW_PIPE3D data holds the kind.
        Assert.Equal({"PP3", "PP3", "PS3", "PS3", "PS3"}, Sol.Select(Function(s) CivXdata(s, "DSMW_PIPE3D")(1)).OrderBy(Function(t) t).ToArray())
    End Sub

    <Fact>
    Public Sub PntAddObjAddsPointsAtTheNewVerticesOfTheObjects()
        PointDrawing.NewWithPoints("1,0,0,0,EX")
        ' The polyline's first vertex lies on existing point 1, so only (10,0) and (10,10) are
        ' new.
        Dim Pln As String = PtEntity(PrjKit.Pline(False, 0, 0, 10, 0, 10, 10))
        PrjKit.KeepSettings("PntAddObj", {"PtsAlo", "PrcVtx", "PtsInt", "PntDes"}, {"True", "True", "False", ""},
            Sub() PtDialog(New PntAddObjects,
                           Sub(f)
                               Find(Of CheckBox)(f, "PtsAlo").Checked = True
                               Find(Of RadioButton)(f, "PrcVtx").Checked = True
                               Find(Of CheckBox)(f, "PtsInt").Checked = False
                               Find(Of Button)(f, "ObjSel").PerformClick()
                               Find(Of TextBox)(f, "PntDes").Text = "FENCE"
                               Find(Of Button)(f, "Accept").PerformClick()
                           End Sub, {Pln}))
        ' The new points take numbers 2 and 3 after the existing one, with the typed description
        ' FENCE.
        Assert.Equal({"1 0,0,0 EX", "2 10,0,0 FENCE", "3 10,10,0 FENCE"}, PtAll())
    End Sub


    ' Two pipes in a chain, MH1 (1000,2000) to MH2 (1000,2100) to MH3 (1100,2100), imported as PipNetImp imports them.
    Private Shared Sub ImportChain()
        NewDrawing()
        Dim Fil As String = PrjKit.TempPath("chain.xml")
        ' MH2 now has two inverts: P1 enters at 94.5 and P2 leaves at 94.2. MH3's centre "2100
        ' 1100" is the point (1100, 2100).
        File.WriteAllText(Fil, "<LandXML><PipeNetworks><PipeNetwork name=""SAN""><Structs>" &
            "<Struct name=""MH1"" elevRim=""100"" elevSump=""94""><Center>2000 1000</Center><CircStruct diameter=""4""/><Invert elev=""95"" flowDir=""Out"" refPipe=""P1""/></Struct>" &
            "<Struct name=""MH2"" elevRim=""99"" elevSump=""93""><Center>2100 1000</Center><CircStruct diameter=""4""/><Invert elev=""94.5"" flowDir=""In"" refPipe=""P1""/><Invert elev=""94.2"" flowDir=""Out"" refPipe=""P2""/></Struct>" &
            "<Struct name=""MH3"" elevRim=""98"" elevSump=""92""><Center>2100 1100</Center><CircStruct diameter=""4""/><Invert elev=""93.8"" flowDir=""In"" refPipe=""P2""/></Struct>" &
            "</Structs><Pipes><Pipe name=""P1"" refStart=""MH1"" refEnd=""MH2""><CircPipe diameter=""0.5""/></Pipe>" &
            "<Pipe name=""P2"" refStart=""MH2"" refEnd=""MH3""><CircPipe diameter=""0.5""/></Pipe></Pipes></PipeNetwork></PipeNetworks></LandXML>")
        CivDialogs(Sub() Capture(PrjKit.Job("NetCmdUtils.Import")), Sub(f) CivAnswerFile(f, Fil))
    End Sub

    <Fact>
    Public Sub PipConFeaDrawsTheChainOfPipesAtTheirInverts()
        ImportChain()
        PrjKit.KeepSettings("PipConFea", {"PriOpt"}, {"Invert"}, Sub() Behind(AddressOf PipCmdUtils.Connect, "all", "Invert"))
        Dim Pts As List(Of Point3d) = Vertices(CivEntities().OfType(Of Polyline3d)().Single())
        ' Each pipe adds its two inverts as vertices: 95 and 94.5 for P1, 94.2 and 93.8 for P2.
        Assert.Equal({93.8, 94.2, 94.5, 95.0}, Pts.Select(Function(p) Math.Round(p.Z, 6)).OrderBy(Function(z) z))
        Assert.Equal({New Point2d(1000, 2000), New Point2d(1100, 2100)}, {Pts.First(), Pts.Last()}.Select(Function(p) New Point2d(Math.Round(p.X, 3), Math.Round(p.Y, 3))).OrderBy(Function(p) p.X))
    End Sub

    <Fact>
    Public Sub PipSegPrpSetsTheDiameterAndTheSlopeFromTheFixedEnd()
        ImportChain()
        PrjKit.KeepSettings("PipSegPrp", {"PriOpt", "NewDia", "NewSlp", "SlpFix"}, {"Diameter", "12", "1", "Begin"},
            Sub()
                ' The first call answers the diameter prompt. The second sets a 2% slope with the
                ' end held.
                Behind(AddressOf PipCmdUtils.SegmentProps, "all", "Diameter", "0.8")
                Behind(AddressOf PipCmdUtils.SegmentProps, "all", "Slope", "2", "End")
            End Sub)
        Dim Pip As List(Of Mline) = CivEntities().OfType(Of Mline)().ToList()
        ' The new diameter is stored as the multiline's scale.
        Assert.All(Pip, Sub(m) Assert.Equal(0.8, m.Scale))
        ' End fixed: the begin is 2% of the 100 long pipe below the end.
        Assert.Equal({"92.5", "91.8"}, Pip.Select(Function(m) SupExtEntity.GetExtended(m)("BEGELV")))
    End Sub

    <Fact>
    Public Sub PipStrRenNumbersTheStructuresByStationAlongTheLine()
        ImportChain()
        ' The line runs from MH3 to MH1, so stations grow from MH3 (0) through MH2 (about 70.7) to
        ' MH1 (about 141.4).
        Dim Ali As String = PtEntity(New Line(New Point3d(1100, 2100, 0), New Point3d(1000, 2000, 0)))
        PrjKit.KeepSettings("PipStrRen", {"UseMth", "StrPre", "StrBeg"}, {"Station", "MH", "1"},
            Sub() Behind(AddressOf StrCmdUtils.Rename, "all", "Station", Ali, "SS", "10"))
        Dim Str As List(Of BlockReference) = CivEntities().OfType(Of BlockReference)().ToList()
        ' The entities come in MH1, MH2, MH3 order. By station they receive SS12, SS11 and SS10,
        ' and both the extended data and the NAME attribute must agree.
        Assert.Equal({"SS12", "SS11", "SS10"}, Str.Select(Function(b) SupExtEntity.GetExtended(b)("NAME")))
        Assert.Equal({"SS12", "SS11", "SS10"}, Str.Select(Function(b) CivTrans(Function() SupExtBlockRef.GetAttributes(b)("NAME"))))
    End Sub
End Class
