Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The general, image, point-file and shapefile jobs (GenLtpMan, GenPntExp/Imp, ImgGeoIns,
''' ImgGpsUpd, PntCnvExp, PntFilVue, PntShpRed, PlcShpRed, SurShpRed, GeoStrEdt), each run as its
''' command runs it behind the licence check.
''' </summary>
Public Class GeneralJobsTests

    ''' <summary>
    ''' The tolerance is inclusive, and the message carries both values so a failed placement shows
    ''' how far off it was.
    ''' </summary>
    Private Shared Sub Near(expected As Double, actual As Double, tol As Double)
        Assert.True(Math.Abs(expected - actual) <= tol, "expected " & expected & " got " & actual)
    End Sub

    ' A text file of these tests, written in the system's default code page as the jobs read it.
    Private Shared Function GjFile(name As String, ParamArray lines As String()) As String
        ' The lines are written in Encoding.Default, the system's ANSI code page, so characters
        ' such as the ¦ separators in the strata test reach the job as the same bytes it reads
        ' back.
        Dim Fil As String = PrjKit.TempPath(name)
        File.WriteAllLines(Fil, lines, System.Text.Encoding.Default)
        Return Fil
    End Function

    ' A JPEG photo whose EXIF GPS tags hold latitude 45 N and longitude 93 W.
    Private Shared Function GjGpsPhoto(name As String) As String
        Dim Jpg As Byte()
        Using Bmp As New System.Drawing.Bitmap(8, 8), Ms As New MemoryStream()
            Bmp.Save(Ms, System.Drawing.Imaging.ImageFormat.Jpeg)
            Jpg = Ms.ToArray()
        End Using
        ' These are the first four bytes of a TIFF header. BitConverter writes in the machine's
        ' byte order, so U16 and U32 give the little-endian fields this header declares only on a
        ' little-endian host.
        Dim Tif As New List(Of Byte)({&H49, &H49, &H2A, 0})
        Dim U16 = Sub(v As Integer) Tif.AddRange(BitConverter.GetBytes(CUShort(v)))
        Dim U32 = Sub(v As Integer) Tif.AddRange(BitConverter.GetBytes(v))
        Dim Tag = Sub(id As Integer, typ As Integer, cnt As Integer, val As Integer)
                      U16(id) : U16(typ) : U32(cnt) : U32(val)
                  End Sub
        ' IFD0 points at the GPS IFD (offset 26); its rationals follow it at 80 and 104.
        U32(8) : U16(1) : Tag(&H8825, 4, 1, 26) : U32(0)
        ' The offsets work out like this. The header plus the U32 offset take 8 bytes, so IFD0
        ' starts at 8. IFD0 holds a 2-byte count, one 12-byte tag and a 4-byte next link, so the
        ' GPS IFD starts at 8 + 18 = 26. That IFD holds a count, four tags and a link (2 + 48 + 4
        ' = 54), so its data starts at 80. The latitude's three rationals take 24 bytes, so the
        ' longitude's start at 104. The ASCII tags hold "N" or "W" plus a null inside their 4-byte
        ' value field.
        U16(4) : Tag(1, 2, 2, AscW("N"c)) : Tag(2, 5, 3, 80) : Tag(3, 2, 2, AscW("W"c)) : Tag(4, 5, 3, 104) : U32(0)
        ' These are six numerator/denominator pairs: 45/1, 0/1, 0/1 degrees, minutes and seconds
        ' for latitude, then 93/1, 0/1, 0/1 for longitude.
        For Each V As Integer In {45, 1, 0, 1, 0, 1, 93, 1, 0, 1, 0, 1}
            U32(V)
        Next
        ' The APP1 length counts itself: 2 length bytes plus the 6 bytes of "Exif\0\0" plus the
        ' TIFF block, hence Tif.Count + 8. It is written big-endian, as JPEG segment lengths are.
        Dim App As New List(Of Byte)({&HFF, &HD8, &HFF, &HE1, CByte((Tif.Count + 8) >> 8), CByte((Tif.Count + 8) And &HFF)})
        App.AddRange(System.Text.Encoding.ASCII.GetBytes("Exif" & ChrW(0) & ChrW(0)))
        App.AddRange(Tif)
        ' The encoder's own start-of-image marker is dropped, because App already begins with one.
        ' This puts the EXIF segment directly after it.
        App.AddRange(Jpg.Skip(2))
        Dim Fil As String = PrjKit.TempPath(name)
        File.WriteAllBytes(Fil, App.ToArray())
        Return Fil
    End Function

    ' A shapefile of the records given, each "x y z;x y z|FIELD=value|...".
    Private Shared Function GjShape(name As String, typ As ShapeType, fields As String(), ParamArray recs As String()) As String
        ' Every field is added as a character field of width 10, so the elevations and point
        ' numbers below are stored as text.
        Dim Fil As String = PrjKit.TempPath(name)
        Using Shp As New ShapeFile()
            Shp.Create(Fil, typ)
            For Each Fld As String In fields
                Shp.AddField(Fld, "C", 10)
            Next
            For Each Rec As String In recs
                Dim Part As String() = Rec.Split("|"c)
                ' Coordinates are parsed with Double.Parse in the current culture. Every point
                ' needs three space-separated numbers, or indexing c(2) throws.
                Dim Pts As List(Of Point3d) = Part(0).Split(";"c).Select(Function(p) p.Split(" "c).Select(AddressOf Double.Parse).ToArray()).Select(Function(c) New Point3d(c(0), c(1), c(2))).ToList()
                ' For a polyline type, all the record's points form one part. For any other type,
                ' only the first point is written.
                If typ = ShapeType.Polyline Then Shp.WritePoints(New List(Of List(Of Point3d)) From {Pts}) Else Shp.WritePoint(Pts(0))
                ' Each "FIELD=value" pair becomes a dictionary entry. A repeated field name throws
                ' in ToDictionary, and any text after a second "=" is dropped.
                Shp.WriteData(Part.Skip(1).ToDictionary(Function(s) s.Split("="c)(0), Function(s) s.Split("="c)(1)))
            Next
        End Using
        Return Fil
    End Function

    ' Shows the dialog as the command does and drives it once shown (its Load pumps messages, so
    ' not from a timer); a dialog it opens then is answered with the file given, else closed.
    Private Shared Sub GjDialog(dlg As Form, fil As String, drive As Action(Of Form))
        ' Failed carries an exception out of the UI callback. It is rethrown after the modal call
        ' returns, so a failed assertion inside drive fails the test instead of being swallowed by
        ' the message loop.
        Dim Failed As Exception = Nothing
        ' BeginInvoke queues drive behind the Shown event, so it runs from the dialog's own
        ' message loop after Load has finished. The dialog is then closed if drive left it open,
        ' so ShowModalDialog can return.
        AddHandler dlg.Shown, Sub() dlg.BeginInvoke(New MethodInvoker(Sub()
                                                                          Try
                                                                              drive(dlg)
                                                                          Catch Ex As Exception
                                                                              Failed = Ex
                                                                          End Try
                                                                          If Not dlg.IsDisposed AndAlso dlg.Visible Then dlg.Close()
                                                                      End Sub))
        ' This is a Windows Forms timer, so Tick runs on the UI thread while the modal loop pumps.
        ' Every 100 ms, any other visible modal form is offered the file, and it is closed if
        ' AnswerFile does not accept it.
        Using Ticker As New Timer With {.Interval = 100}
            AddHandler Ticker.Tick, Sub()
                                        For Each F As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                            If F IsNot dlg AndAlso F.Modal AndAlso F.Visible AndAlso Not PrjKit.AnswerFile(F, fil) Then F.Close()
                                        Next
                                    End Sub
            Ticker.Start()
            Behind(Sub() Application.ShowModalDialog(dlg))
        End Using
        ' ExceptionDispatchInfo rethrows the captured exception with its original stack trace.
        If Failed IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failed).Throw()
    End Sub

    ' A shapefile dialog: the file picked with its Browse button, the fields filled, Accept pressed.
    Private Shared Sub GjShapeDialog(dlg As Form, fil As String, fill As Action(Of Form))
        ' Browse is pressed before the fields are filled, because the field combo boxes are filled
        ' from the picked shapefile, which the timer in GjDialog supplies.
        GjDialog(dlg, fil, Sub(f)
                               Find(Of Button)(f, "ShpSel").PerformClick()
                               fill(f)
                               Find(Of Button)(f, "Accept").PerformClick()
                           End Sub)
    End Sub

    <Fact>
    Public Sub GenPntExpWritesTheVerticesOfTheSelectedObjects()
        PrjKit.Drawing("")
        ' The polyline's vertices have no Z, so they are expected at 0, while the DBPoint keeps
        ' its Z of 7. The expected lines follow the order in which the objects were added.
        PrjKit.Add(PrjKit.Pline(False, 1, 2, 3, 4))
        PrjKit.Add(New DBPoint(New Point3d(5, 6, 7)))
        Dim Out As String = PrjKit.TempPath("pntexp.csv")
        ShownDialog(AddressOf GenCmdUtils.PointExport, Sub(f) PrjKit.AnswerFile(f, Out), {"all"})
        Assert.Equal({"1,2,0", "3,4,0", "5,6,7"}, File.ReadAllLines(Out))
    End Sub

    <Fact>
    Public Sub GenPntImpAddsAPointForEachLineOfThreeFields()
        PrjKit.Drawing("")
        ' The middle line has only two fields, so it must be skipped. The last line checks a
        ' decimal X.
        Dim Fil As String = GjFile("pntimp.csv", "10,20,30", "X,Y", "40.5,50,60")
        ShownDialog(AddressOf GenCmdUtils.PointImport, Sub(f) PrjKit.AnswerFile(f, Fil))
        Assert.Equal({New Point3d(10, 20, 30), New Point3d(40.5, 50, 60)}, PrjKit.Entities().OfType(Of DBPoint)().Select(Function(p) p.Position).ToArray())
    End Sub

    <Fact>
    Public Sub GenLtpManMakesATextLinetype()
        PrjKit.Drawing("")
        ShownDialog(Sub() Application.ShowModalDialog(New GenLtpMan()),
                    Sub(f)
                        Find(Of RadioButton)(f, "UseTxt").Checked = True
                        Find(Of TextBox)(f, "TxtStr").Text = "GAS"
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dim Tbl As LinetypeTable = CType(Trn.GetObject(SupExtDatabase.ActDbs.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
            Dim Ltp As LinetypeTableRecord = CType(Trn.GetObject(Tbl("GAS"), OpenMode.ForRead), LinetypeTableRecord)
            Assert.Equal(2, Ltp.NumDashes)
            ' With two dashes, the pattern length of 3.555 is the 0.555 gap plus the remaining 3.0
            ' for the other dash.
            Assert.Equal(-0.555, Ltp.DashLengthAt(1), 9)
            Assert.Equal("GAS", Ltp.Comments)
            Assert.Equal(3.555, Ltp.PatternLength, 9)
            Trn.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub ImgGeoInsPlacesAPhotoByItsGpsTags()
        ' In zone 15N the central meridian is 93 W. The photo's longitude therefore lands on UTM's
        ' false easting of 500000, and 45 N lands near northing 4982950.4.
        PrjKit.Drawing("UTM84-15N")
        Dim Jpg As String = GjGpsPhoto("geophoto.jpg")
        ShownDialog(AddressOf ImgCmdUtils.GeoInsert, Sub(f) PrjKit.AnswerFile(f, Jpg), {"2"})
        Dim Mld As MLeader = PrjKit.Entities().OfType(Of MLeader)().Single()
        Near(500000.0, Mld.GetFirstVertex(0).X, 0.5)
        Near(4982950.4, Mld.GetFirstVertex(0).Y, 0.5)
        ' The leader is expected to be exactly 4.0 long, from its first vertex to its last; "2" is
        ' the answer given to the job's prompt.
        Near(4.0, Mld.GetFirstVertex(0).DistanceTo(Mld.GetLastVertex(0)), 0.000001)
        Assert.Equal(ContentType.BlockContent, Mld.ContentType)
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dim Blk As BlockTableRecord = CType(Trn.GetObject(Mld.BlockContentId, OpenMode.ForRead), BlockTableRecord)
            Assert.IsType(Of RasterImage)(Trn.GetObject(Blk.Cast(Of ObjectId)().Single(), OpenMode.ForRead))
            Trn.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub ImgGeoInsIgnoresAPhotoWithoutAPosition()
        PrjKit.Drawing("UTM84-15N")
        ' The file holds plain text, so it has no EXIF position; the job must report zero latitude
        ' and longitude and add nothing.
        Dim Jpg As String = GjFile("notaphoto.jpg", "text, not an image")
        Dim Out As String = CivDialogs(AddressOf ImgCmdUtils.GeoInsert, Sub(f) PrjKit.AnswerFile(f, Jpg), "2")
        Assert.Contains("[notaphoto] Ignored, Zero Lat/Long", Out)
        Assert.Empty(PrjKit.Entities())
    End Sub

    <Fact>
    Public Sub ImgGpsUpdBacksUpAndSavesThePhotoLinkedToACameraBlock()
        ' Mono's image library writes no EXIF data into a JPEG it saves: the saved photo loses all
        ' its tags, the GPS tags the job sets with them (see README). What runs is checked: the
        ' linked photo is found, kept as .bak and saved again, and a photo that is missing is reported.
        PrjKit.Drawing("UTM84-15N")
        Dim Jpg As String = GjGpsPhoto("camera.jpg")
        ' A .bak left by an earlier run is removed first, so the backup check below can only pass
        ' on a file this run wrote.
        File.Delete(Jpg & ".bak")
        Dim Old As Byte() = File.ReadAllBytes(Jpg)
        Dim DefId As ObjectId
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dim Tbl As BlockTable = CType(Trn.GetObject(SupExtDatabase.ActDbs.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim Def As New BlockTableRecord With {.Name = "GPSCAM"}
            DefId = Tbl.Add(Def) : Trn.AddNewlyCreatedDBObject(Def, True)
            Trn.Commit()
        End Using
        ' Both references use the empty GPSCAM block. Only their hyperlinks differ: one names the
        ' real photo and the other names a file that does not exist, which gives the expected
        ' count of 1.
        Dim Cam As New BlockReference(New Point3d(500000, 4982950.4, 0), DefId)
        Cam.Hyperlinks.Add(New HyperLink With {.Name = Jpg})
        PrjKit.Add(Cam)
        Dim Lost As New BlockReference(New Point3d(500010, 4982950.4, 0), DefId)
        Lost.Hyperlinks.Add(New HyperLink With {.Name = PrjKit.TempPath("gone.jpg")})
        PrjKit.Add(Lost)
        Dim Out As String = Behind(AddressOf ImgCmdUtils.GpsUpdate, "all")
        Assert.Contains("Total of (1) Images Updated", Out)
        Assert.Contains("gone.jpg) No File Found", Out)
        Assert.Equal(Old, File.ReadAllBytes(Jpg & ".bak"))
        ' The photo must have been rewritten: its bytes differ from the original, yet it still
        ' loads as a JPEG.
        Assert.NotEqual(Old, File.ReadAllBytes(Jpg))
        Using Img As System.Drawing.Image = System.Drawing.Image.FromFile(Jpg)
            Assert.Equal(System.Drawing.Imaging.ImageFormat.Jpeg, Img.RawFormat)
        End Using
    End Sub

    <Fact>
    Public Sub PntCnvExpTurnsAProxyCrossAndItsLabelsIntoAPoint()
        PointDrawing.NewWithPoints()
        ' A cross and its labels, the graphics a survey point of another program leaves in the drawing.
        Dim Parts As New List(Of Entity) From {New Line(New Point3d(90, 200, 0), New Point3d(110, 200, 0)), New Line(New Point3d(100, 190, 0), New Point3d(100, 210, 0))}
        For Each Txt As String In {"105", "123.45", "IP", "FOUND"}
            Parts.Add(New MText With {.Location = New Point3d(101, 201, 0), .Contents = Txt})
        Next
        PointDrawing.PtEntity(New ProxyEntity(Parts))
        Behind(AddressOf PntCmdUtils.ConvertExplode, "all")
        Assert.Equal({"105 100,200,123.45 IP FOUND"}, PointDrawing.PtAll())
        ' The proxy must be gone once it has been turned into a point.
        Assert.Empty(PrjKit.Entities().OfType(Of ProxyEntity)())
    End Sub

    <Fact>
    Public Sub PntFilVuePreviewsThePointsOfAFileOfTheFolderPickedInTheTree()
        PrjKit.Drawing("")
        ' A folder of few neighbours, as each level opened in the tree is read with its subfolders.
        Dim Dir As String = "/var/tmp/tornetix_filvue_" & Process.GetCurrentProcess().Id
        Directory.CreateDirectory(Dir)
        File.WriteAllLines(Path.Combine(Dir, "view.txt"), {"1,200,100,10,IP", "2,240,130,14,CP"})
        Dim Files As New List(Of String), Rows As New List(Of String)
        GjDialog(New PntFileView(), "",
                 Sub(f)
                     ' The folder is opened in the tree as a user opens it, one level at a time.
                     Dim Tre As TreeView = Find(Of TreeView)(f, "DirTre")
                     Dim Keys As New List(Of String) From {"/"}
                     For Each Part As String In Dir.Substring(1).Split("/"c)
                         ' The keys grow one level at a time. For example,
                         ' "/var/tmp/tornetix_filvue_42" gives "/", "/var", "/var/tmp" and then
                         ' the full path.
                         Keys.Add(Keys.Last().TrimEnd("/"c) & "/" & Part)
                     Next
                     ' Nodes are searched through all children by key, and a key not yet in the
                     ' tree is skipped. Expanding and then selecting each node loads the level
                     ' below it before the next key is looked up.
                     For Each Nod As TreeNode In Keys.Select(Function(k) Tre.Nodes.Find(k, True).FirstOrDefault()).Where(Function(n) n IsNot Nothing)
                         Nod.Expand()
                         Tre.SelectedNode = Nod
                     Next
                     Dim Lst As DataGridView = Find(Of DataGridView)(f, "FilLst")
                     Files.AddRange(Lst.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
                     Lst.CurrentCell = Lst(0, 0)
                     ' One decimal place turns 200 into "200.0" in the result grid.
                     PrjKit.Tool(Of ToolStripComboBox)(f, "NumDec").Text = "1"
                     For Each Row As DataGridViewRow In Find(Of DataGridView)(f, "ResGrd").Rows
                         Rows.Add(String.Join(" ", Row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value))))
                     Next
                 End Sub)
        ' The folder is removed before the checks, so a failed check does not leave it behind.
        Directory.Delete(Dir, True)
        Assert.Equal({"view.txt"}, Files)
        ' Blank rows are left out, so only the two points read from the file are compared.
        Assert.Equal({"1 200.0 100.0 10.0 IP", "2 240.0 130.0 14.0 CP"}, Rows.Where(Function(r) r.Trim() <> "").ToArray())
    End Sub

    <Fact>
    Public Sub PntShpRedPostsTheShapefilePointsInAGroupNamedAfterTheFile()
        PointDrawing.NewWithPoints()
        Dim Fil As String = GjShape("wells.shp", ShapeType.PointZ, {"PNT", "DESC"},
                                    "100 200 10|PNT=7|DESC=WELL", "130 240 12|PNT=8|DESC=PUMP")
        GjShapeDialog(New PntShapeRead, Fil,
                      Sub(f)
                          Find(Of ComboBox)(f, "PntFld").Text = "PNT"
                          Find(Of ComboBox)(f, "DesFld").Text = "DESC"
                      End Sub)
        Assert.Equal({"7 100,200,10 WELL", "8 130,240,12 PUMP"}, PointDrawing.PtAll())
        Dim Groups As List(Of String) = Nothing
        PointDrawing.PtTrans(Sub() Groups = Points.GroupNames())
        ' The group name is the file name without extension, in upper case: wells.shp gives WELLS.
        Assert.Contains("WELLS", Groups)
    End Sub

    <Fact>
    Public Sub PlcShpRedDrawsContoursAtTheirElevationsOnMajorAndMinorLayers()
        PrjKit.Drawing("")
        Dim Fil As String = GjShape("contours.shp", ShapeType.Polyline, {"ELEV"},
                                    "0 0 0;100 0 0|ELEV=100", "0 10 0;100 20 0|ELEV=150")
        GjShapeDialog(New PlcShapeRead, Fil,
                      Sub(f)
                          Find(Of CheckBox)(f, "LayTog").Checked = True
                          ' With an interval of 100, the contour at 100 is a multiple of it and
                          ' goes to the major layer; 150 is not, so it goes to the minor layer.
                          ' The vertices' Z is 0, so the elevation can only come from ELEV.
                          Find(Of NumericUpDown)(f, "ConInt").Value = 100
                          Find(Of ComboBox)(f, "MajLst").Text = "CON-MAJ"
                          Find(Of ComboBox)(f, "MinLst").Text = "CON-MIN"
                      End Sub)
        Dim Res As String() = PrjKit.Entities().OfType(Of Polyline)().Select(Function(p) p.Elevation & " " & p.Layer & " " & p.NumberOfVertices).ToArray()
        Assert.Equal({"100 CON-MAJ 2", "150 CON-MIN 2"}, Res)
    End Sub

    <Fact>
    Public Sub SurShpRedBuildsASurfaceFromShapefilePointsAndAnElevationField()
        PrjKit.Drawing("")
        ' Each point is written at Z 0 with its elevation in the ELEV field, so the surface's
        ' heights can only come from that field.
        Dim Recs As String() = SurDwg.SdPlanePoints().Select(Function(p) p.X & " " & p.Y & " 0|ELEV=" & p.Z).ToArray()
        Dim Fil As String = GjShape("spots.shp", ShapeType.Point, {"ELEV"}, Recs)
        GjShapeDialog(New SurShapeRead, Fil, Sub(f) Find(Of TextBox)(f, "SurNam").Text = "Spots")
        Dim Tin As TinSurface = SurDwg.SdStoredTin("Spots")
        Assert.Equal(25, Tin.Points.Count)
        ' All the points lie on one plane, so interpolating inside the triangulation at (13, 27)
        ' must give the plane's own value to 6 places.
        Assert.Equal(SurDwg.SdPlane(13, 27), Tin.ElevationAt(New Point3d(13, 27, 0)), 6)
    End Sub

    <Fact>
    Public Sub GeoStrEdtLoadsTheLastStrataTableAndSavesItEdited()
        PrjKit.Drawing("")
        Dim Src As String = GjFile("soil.cst", "MapWorks Strata Table 3.0", "2", "CL¦CLAY¦ANSI31¦3¦1¦0¦CLAY¦Clay¦", "SA¦SAND¦AR-SAND¦2¦0.5¦45¦SAND¦Sand¦")
        Dim Out As String = PrjKit.TempPath("soil2.cst")
        ' The strata file the editor loads is taken from MapDefault.GeoCstFil. The setting is
        ' pointed at Src and restored in Finally, even when the dialog fails.
        Dim Old As String = MapDefault.GeoCstFil
        MapDefault.GeoCstFil = Src
        Try
            GjDialog(New GeoStrataEditor, Out,
                     Sub(f)
                         ' Row 1 is the SA line, the second record; only its second field should
                         ' change in the saved file.
                         Find(Of DataGridView)(f, "PrcGrd").Item("Strata", 1).Value = "SILTY SAND"
                         PrjKit.ClickTool(f, "FilSav")
                     End Sub)
            ' The save goes to Out, the file the timer gives the save dialog, and the setting then
            ' follows the new file.
            Assert.Equal(Out, MapDefault.GeoCstFil)
        Finally
            MapDefault.GeoCstFil = Old
        End Try
        Assert.Equal({"MapWorks Strata Table 3.0", "2", "CL¦CLAY¦ANSI31¦3¦1¦0¦CLAY¦Clay¦", "SA¦SILTY SAND¦AR-SAND¦2¦0.5¦45¦SAND¦Sand¦"}, File.ReadAllLines(Out, System.Text.Encoding.Default))
    End Sub

End Class
