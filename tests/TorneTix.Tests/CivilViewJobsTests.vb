Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>The profile, bore and section view jobs (Pro*, GeoBor*, Sec*), each run as its command runs it behind the licence check.</summary>
Public Class CivilViewJobsTests

    ' The entities inside the block that a reference shows.
    Private Function Inside(ref As BlockReference) As List(Of Entity)
        ' Runs the read inside CivTrans so the block record and its members are opened within a
        ' transaction. The list keeps the block's entities in the record's own order, which later
        ' assertions over lines and texts rely on.
        Return CivTrans(Function()
                            Dim Rec As BlockTableRecord = ref.BlockTableRecord.GetObject(OpenMode.ForRead)
                            Return Rec.Cast(Of ObjectId)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), Entity)).ToList()
                        End Function)
    End Function

    ' The vertices of a light polyline as "x,y".
    Private Function Vertices(pl As Polyline) As List(Of String)
        ' Each coordinate is rounded to 3 places so a computed length compares as a short string:
        ' for example, sqrt(2525) = 50.2494 gives "50.249". Z is left out because a light
        ' polyline's vertices are 2D.
        Return Enumerable.Range(0, pl.NumberOfVertices).Select(Function(i) Math.Round(pl.GetPoint2dAt(i).X, 3) & "," & Math.Round(pl.GetPoint2dAt(i).Y, 3)).ToList()
    End Function

    ' The one profile polyline in the view inserted last in model space.
    Private Function ViewLine() As Polyline
        ' Last picks the most recently inserted reference, so it must run right after the job that
        ' inserted the view. Single throws if the view holds no polyline or more than one, so a
        ' view that draws a second polyline fails here.
        Return Inside(CivEntities().OfType(Of BlockReference)().Last()).OfType(Of Polyline)().Single()
    End Function

    ' A 3D polyline rising 101, 106, 103 over two legs of 50; its handle.
    Private Function Path3d() As String
        ' The horizontal legs are 50 each (30-40-50 triangles), but the 3D legs are sqrt(50² + 5²)
        ' = 50.249 and sqrt(50² + 3²) = 50.090. That makes the path 100.339 long along its slope.
        ' The polyline is open.
        Return CivAdd(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 101), New Point3d(30, 40, 106), New Point3d(60, 80, 103)}), False))
    End Function

    ' The grid and text settings every profile dialog shares.
    Private Sub Grid(f As Form, scale As String)
        ' The grid is 10 horizontally and 5 vertically with text height 1. Only the vertical
        ' exaggeration varies between callers.
        Fill(f, "HorInt=10", "VerInt=5", "VerScl=" & scale, "TxtHgt=1")
    End Sub

    ' Types "name=text" into the dialog's text boxes.
    Private Sub Fill(f As Form, ParamArray nameText As String())
        For Each Nv As String In nameText
            ' The name is the part before the first "=", and the text is everything after it, so a
            ' value that itself holds "=" is kept whole. Find must locate a TextBox of that name
            ' or the fill fails.
            Find(Of TextBox)(f, Nv.Split("="c)(0)).Text = Nv.Substring(Nv.IndexOf("="c) + 1)
        Next
    End Sub

    ' A level line from x0,y0 to x1,y1 at an elevation.
    Private Sub Contour(x0 As Double, y0 As Double, x1 As Double, y1 As Double, elev As Double)
        ' The polyline's Elevation gives the level that the crossing and sampling jobs read as the
        ' line's height. Its 2D vertices only fix where it lies in plan.
        Dim Pl As New Polyline With {.Elevation = elev}
        Pl.AddVertexAt(0, New Point2d(x0, y0), 0, 0, 0)
        Pl.AddVertexAt(1, New Point2d(x1, y1), 0, 0, 0)
        CivAdd(Pl)
    End Sub

    ' ---- profile jobs ----

    <Fact>
    Public Sub ProFrmPlnDrawsThePathProfileExaggeratedOnItsGrid()
        NewDrawing()
        Dim Pth As String = Path3d()
        ' The replies after the dialog pick the 3D path by its handle and then place the view at
        ' 500,500.
        PtDialog(New ProPolyline,
                 Sub(f)
                     Grid(f, "2")
                     Find(Of RadioButton)(f, "StaPth").Checked = True
                     Find(Of Button)(f, "PlnSel").PerformClick()
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub, {Pth, "500,500"})
        Dim Ref As BlockReference = CivEntities().OfType(Of BlockReference)().Single()
        ' The view's block reference sits at the picked point, with z 0, even though the path lies
        ' at about 100.
        Assert.Equal(New Point3d(500, 500, 0), Ref.Position)
        ' Stations are lengths along the 3D path; the grid (10 by 5) spans 0 to 110 and 100 to 110,
        ' and the profile stands twice as high about 100.
        Assert.Equal({"0,102", "50.249,112", "100.339,106"}, Vertices(ViewLine()))
        ' A grid from 0 to 110 every 10 has 12 vertical lines, and one from 100 to 110 every 5 has
        ' 3 horizontal lines, so 15 Line entities in total. The profile itself is a polyline and
        ' is not counted.
        Assert.Equal(12 + 3, Inside(Ref).OfType(Of Line)().Count())
    End Sub

    <Fact>
    Public Sub ProLabSlpLabelsTheTrueSlopesOfTheSourcePath()
        NewDrawing()
        Dim Src As String = Path3d()
        ' The view as the profile jobs draw it (ComDrawing), twice as high, inserted at 500,500.
        CivTrans(Function()
                     ' The steps run in order inside one transaction. DrawInit creates block PRO1
                     ' with vertical scale 2, and DrawGrid and DrawView then add to it. DrawView
                     ' also receives the source path's ObjectId, which the slope labels read back.
                     CivJob("ComDrawing", "DrawInit", "PRO1", 2.0)
                     CivJob("ComDrawing", "DrawGrid", "PRO1", New Point3d(0, 100, 0), New Point3d(100, 110, 0), New Point3d(10, 5, 0))
                     ' These points are stations and elevations taken along the horizontal legs
                     ' (0, 50, 100), not the 3D lengths. This lets a pick at a view end be matched
                     ' to a source vertex.
                     CivJob("ComDrawing", "DrawView", "PRO1", New List(Of Point2d) From {New Point2d(0, 101), New Point2d(50, 106), New Point2d(100, 103)}, 1L, CivByHandle(Src).ObjectId, "Continuous")
                     Return 0
                 End Function)
        ' The block is looked up by name in the block table after the drawing transaction has
        ' committed.
        Dim Blk As ObjectId = CivTrans(Function() CType(SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)("PRO1"))
        ' Block point (0,100) lands on 500,500, so the view point (0, 101) drawn at y = 100 + 2×1
        ' = 102 becomes world 500,502. Likewise (100, 103) → 100 + 2×3 = 106 → 600,506.
        Dim Ref As String = CivAdd(New BlockReference(New Point3d(500, 500, 0), Blk))
        Dim Pln As String = ViewLine().Handle.ToString()
        ' The picks at the view's ends (block origin 0,100 at 500,500) take both legs.
        Behind(Sub() CivJob("ComDrawing", "AddLabels"), Ref & ">" & Pln, "Slopes", "500,502", "600,506", "eXit")
        ' The labels are written into the view block itself, so they are read from inside the
        ' reference rather than from model space.
        Dim Labels As List(Of String) = Inside(CivByHandle(Ref)).OfType(Of MText)().Select(Function(t) t.Contents).ToList()
        ' Leg one rises 106 − 101 = 5 over a horizontal 50, which is 10.0%. Leg two falls 3 over
        ' 50, which is 6.0% with no sign. Both are the source slopes, not the exaggerated ones.
        Assert.Contains("10.0%", Labels)
        Assert.Contains("6.0%", Labels)
    End Sub

    <Fact>
    Public Sub ProIntObjProfilesTheElevationsOfTheObjectsCrossed()
        NewDrawing()
        ' Three crossings are laid square across the x axis at x = 20, 50 and 80 with levels 101,
        ' 104 and 102. Each reaches 10 either side, so the picked line along y = 0 cuts each one
        ' once.
        Contour(20, -10, 20, 10, 101)
        Contour(50, -10, 50, 10, 104)
        Contour(80, -10, 80, 10, 102)
        ' The replies are the line's start 0,0, its end 100,0, and then 0,-50 as the view's
        ' insertion point.
        PtDialog(New ProObjects,
                 Sub(f)
                     Grid(f, "1")
                     Find(Of CheckBox)(f, "DrwPts").Checked = True
                     Find(Of Button)(f, "PikPts").PerformClick()
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub, {"0,0", "100,0", "0,-50"})
        ' Stations run from the first crossing.
        Assert.Equal({"0,101", "30,104", "60,102"}, Vertices(ViewLine()))
        ' Because DrwPts is checked, a point is placed at each crossing in plan at that line's
        ' level. The points are in the order of the crossings along the line.
        Assert.Equal({New Point3d(20, 0, 101), New Point3d(50, 0, 104), New Point3d(80, 0, 102)}, CivEntities().OfType(Of DBPoint)().Select(Function(p) p.Position))
    End Sub

    <Fact>
    Public Sub ProSmpSurProfilesTheSurfaceAlongThePickedLine()
        ' The surface is the plane z = 100 + 0.1x + 0.05y, as the section tests state. No
        ' NewDrawing call is made, so SdPlaneTin must leave a drawing ready.
        SdPlaneTin("Ground")
        PtDialog(New ProSample,
                 Sub(f)
                     Grid(f, "1")
                     ' A sample is taken every 10 along the pick, and the end of the line is
                     ' always added. On a 35-long line that gives 0, 10, 20, 30 and then 35.
                     Find(Of TextBox)(f, "SmpDis").Text = "10"
                     Find(Of Button)(f, "PikPts").PerformClick()
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub, {"0,20", "35,20", "0,-50"})
        ' The plane along y = 20 (100 + 0.1x + 1), every 10 and at the end.
        Assert.Equal({"0,101", "10,102", "20,103", "30,104", "35,104.5"}, Vertices(ViewLine()))
    End Sub

    ' ---- bore jobs ----

    ' A bore as the import makes one: the bore block at its collar, its name in xdata and its
    ' strata as bore data (topsoil 2.5 thick over clay 4 thick); its handle.
    Private Function Bore(name As String, x As Double, y As Double, collar As Double) As String
        ' CoreBlockCheck is called first, ahead of looking up the bore block by name in the
        ' transaction below.
        CivJob("GeoBoreSupport", "CoreBlockCheck")
        Return CivTrans(Function()
                            Dim Ms As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                            Dim Blk As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, MapDefault.GeoBorBlk, OpenMode.ForRead)
                            ' The collar elevation becomes the insertion point's z, which the
                            ' column, cylinder and point jobs take as the top of the strata.
                            Dim Ref As BlockReference = SupExtBlockRec.AddInsert(Ms, Blk, New Point3d(x, y, collar), 1.0, 0.0, Nothing)
                            ' The xdata pairs a 1001 application name with a 1000 string. The name
                            ' field is written with the "¦" separator, which the editor test reads
                            ' back unchanged.
                            SupExtEntity.XdataSet(Ref, {1001, 1000}, {"DSMW_GEOBOREDATA", "NAME¦" & name})
                            Dim Dat As System.Data.DataTable = CivJob("GeoBoreSupport", "NewBoreEmpty")
                            ' Each row holds code, description, thickness, depth to base, base
                            ' elevation and a key. Here the base is 50 − 2.5 = 47.5. The key
                            ' matches the layer prefix the point job uses (TOPSOIL_Elevation).
                            Dat.Rows.Add("TS", "Topsoil", 2.5, 2.5, collar - 2.5, "TOPSOIL")
                            ' Depth accumulates: 2.5 + 4 = 6.5, so the clay's base is 50 − 6.5 =
                            ' 43.5.
                            Dat.Rows.Add("CL", "Clay", 4.0, 6.5, collar - 6.5, "CLAY")
                            ' The table is attached to the reference by its ObjectId while still
                            ' inside the same transaction that inserted it.
                            CivJob("GeoBoreSupport", "SetBoreData", Ref.ObjectId, Dat)
                            Return Ref.Handle.ToString()
                        End Function)
    End Function

    <Fact>
    Public Sub GeoBorColDrawsTheBoreAsAColumnOfItsStrata()
        NewDrawing()
        Bore("B-1", 1000, 2000, 50)
        PtDialog(New GeoBoreColumns,
                 Sub(f)
                     ' Turning off the bore insert and the elevation bar leaves only the collar
                     ' and stratum lines plus the labels inside the column block.
                     Find(Of CheckBox)(f, "InsBor").Checked = False
                     Find(Of CheckBox)(f, "ElvBar").Checked = False
                     ' InsHor and InsVer set where the column goes (100,200), independent of the
                     ' bore's own position.
                     Fill(f, "CorWid=10", "LabMin=1", "LblSiz=1", "SclFac=1", "InsHor=100", "InsVer=200", "DefOfs=50", "LblFnt=")
                     CivItem(f, "CorAll").PerformClick()
                     Find(Of ListBox)(f, "FldLst").SelectedItem = "Description"
                     CivItem(f, "CorAdd").PerformClick()
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        Dim Col As BlockReference = CivEntities().OfType(Of BlockReference)().Last()
        ' The column block is placed at the typed 100,200 with z 0, not at the bore's 1000,2000.
        Assert.Equal(New Point3d(100, 200, 0), Col.Position)
        Dim Parts As List(Of Entity) = Inside(Col)
        ' Lines 10 wide across the collar and each stratum's foot, each stratum labelled beside.
        Assert.Equal({50.0, 47.5, 43.5}, Parts.OfType(Of Line)().Where(Function(l) l.Length = 10).Select(Function(l) l.StartPoint.Y))
        ' The first text uses MText codes for a double-height name, a paragraph break, and a
        ' half-height collar with two decimals. Then each stratum's Description follows, because
        ' only that field was added to the label list.
        Assert.Equal({"\H2.0x;B-1\P\H0.5x;50.00", "Topsoil", "Clay"}, Parts.OfType(Of MText)().Select(Function(t) t.Contents))
    End Sub

    <Fact>
    Public Sub GeoBorCylStandsACircleForEachStratumUnderTheCollar()
        NewDrawing()
        Bore("B-1", 1000, 2000, 50)
        PtDialog(New GeoBoreCylinders,
                 Sub(f)
                     ' DrwCir is chosen with radius 2, so each stratum becomes a circle rather
                     ' than another shape.
                     Find(Of RadioButton)(f, "DrwCir").Checked = True
                     Find(Of TextBox)(f, "DrwRad").Text = "2"
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' Each circle sits at its stratum's base (47.5, 43.5) and is extruded upward by the
        ' stratum thickness, reaching 47.5 + 2.5 = 50 and 43.5 + 4 = 47.5. Together the circles
        ' fill the bore from collar to 43.5.
        Assert.Equal({"1000,2000,47.5 2 2.5", "1000,2000,43.5 2 4"},
                     CivEntities().OfType(Of Circle)().Select(Function(c) c.Center.X & "," & c.Center.Y & "," & c.Center.Z & " " & c.Radius & " " & c.Thickness))
    End Sub

    <Fact>
    Public Sub GeoBorPtsPlacesAPointAtTheFootOfEachStratum()
        NewDrawing()
        Bore("B-1", 1000, 2000, 50)
        PtDialog(New GeoBorePoints,
                 Sub(f)
                     ' With ConStr and the Elevation field, one point goes at each stratum base.
                     ' The layer is named from the row key plus the field name.
                     Find(Of RadioButton)(f, "ConStr").Checked = True
                     CivItem(f, "CorAll").PerformClick()
                     Find(Of ListBox)(f, "FldLst").SelectedItem = "Elevation"
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' The points keep the bore's plan position 1000,2000, and z is the base elevation from the
        ' stored strata.
        Assert.Equal({"TOPSOIL_Elevation 1000,2000,47.5", "CLAY_Elevation 1000,2000,43.5"},
                     CivEntities().OfType(Of DBPoint)().Select(Function(p) p.Layer & " " & p.Position.X & "," & p.Position.Y & "," & p.Position.Z))
    End Sub

    <Fact>
    Public Sub GeoBorEdtSavesANewBoreWithItsDepthsAndElevations()
        NewDrawing()
        PtDialog(New GeoBoreEditor,
                 Sub(f)
                     ' The name, easting, northing and collar level typed here become the saved
                     ' block's name xdata and insertion point.
                     Fill(f, "BorNam=B-2", "BorEas=10", "BorNor=20", "BorCol=50")
                     Find(Of DataGridView)(f, "BorGrd").Rows.Add("TS", "Topsoil", 2.5)
                     Find(Of DataGridView)(f, "BorGrd").Rows.Add("CL", "Clay", 4.0)
                     ' BorCal must run before BorSav so that the grid's depth and elevation
                     ' columns are filled from the thicknesses. Depth is 2.5 then 2.5 + 4 = 6.5,
                     ' and elevation is 50 − depth.
                     PrjKit.ClickTool(f, "BorCal")
                     PrjKit.ClickTool(f, "BorSav")
                 End Sub)
        Dim Ref As BlockReference = CivEntities().OfType(Of BlockReference)().Single()
        Assert.Equal(New Point3d(10, 20, 50), Ref.Position)
        Assert.Equal({"DSMW_GEOBOREDATA", "NAME¦B-2"}, CivXdata(Ref, "DSMW_GEOBOREDATA"))
        ' The strata are read back through GetBoreData inside a transaction, so the check covers
        ' what was stored on the entity and not what is shown in the grid.
        Dim Dat As System.Data.DataTable = CivTrans(Function() CivJob("GeoBoreSupport", "GetBoreData", Ref.ObjectId))
        ' Depth and elevation are the values BorCal worked out: TS 2.5 and 47.5, CL 6.5 and 43.5.
        Assert.Equal({"TS 2.5 47.5", "CL 6.5 43.5"}, Dat.Rows.Cast(Of System.Data.DataRow)().Select(Function(r) r("Code") & " " & r("Depth") & " " & r("Elevation")))
    End Sub

    <Fact>
    Public Sub GeoBorZomCentresTheViewOnTheChosenBore()
        NewDrawing()
        Bore("B-1", 1000, 2000, 50)
        Bore("B-2", 3000, 4000, 60)
        Using Frm As New GeoBoreZoom
            ' The form is shown modeless through Behind so that the list can be driven from here
            ' while it is open.
            Behind(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Frm))
            Find(Of ListBox)(Frm, "CorLst").SelectedItem = "B-2"
            ' The form is closed before the view is read, and the Using block disposes it
            ' afterwards.
            Frm.Close()
        End Using
        Using Vue As ViewTableRecord = SupExtEditor.ActEdt.GetCurrentView()
            ' Selecting B-2 moves the view centre to that bore's plan position (3000,4000). B-1 at
            ' 1000,2000 shows that the selection, not the first bore, decides the centre.
            Assert.Equal(New Point2d(3000, 4000), Vue.CenterPoint)
        End Using
    End Sub

    ' ---- section jobs ----

    ' Tags an entity as the section jobs tag theirs: application, version, alignment, series.
    Private Sub Tag(hnd As String, app As String, ver As String, ali As String, series As String)
        CivTrans(Function()
                     SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, app)
                     ' The application name is registered before the xdata is written. The 1005
                     ' code stores the alignment's handle, and the series is the fourth value,
                     ' which Sections reads at index 3.
                     CType(CivByHandle(hnd).ObjectId.GetObject(OpenMode.ForWrite), Entity).XData = New ResultBuffer(New TypedValue(1001, app), New TypedValue(1000, ver), New TypedValue(1005, CivByHandle(ali).Handle), New TypedValue(1000, series))
                     Return 0
                 End Function)
    End Sub

    ' The alignment CL due east from 0,20 to 200,20 (stations 1000 to 1200) with sample lines of
    ' series S1 at each x, 20 left and 20 right; the alignment's handle.
    Private Function Samples(ParamArray xs As Double()) As String
        ' Stations run from 1000 at x = 0, so a sample at x gets station 1000 + x along this
        ' straight alignment.
        Dim Ali As String = CivAlign("CL", 1000, 0, 20, 200, 20)
        For Each X As Double In xs
            ' Each sample runs from y = 40 through the alignment at y = 20 to y = 0. On an
            ' eastward alignment, y = 40 is the left (north) side, so the vertices go left to
            ' right.
            Tag(CivPline(False, X, 40, X, 20, X, 0), "DSMW_SECSMP", "1.0", Ali, "S1")
        Next
        Return Ali
    End Function

    ' The sections in the drawing as "series: x,y,z ...".
    Private Function Sections() As List(Of String)
        ' Only 3D polylines tagged with the section source xdata count. The label is the series at
        ' index 3, and positions are read from the vertices in order inside a transaction and
        ' rounded to 3 places.
        Return CivEntities().OfType(Of Polyline3d)().Where(Function(p) p.GetXDataForApplication("DSMW_SECSRC") IsNot Nothing).
            Select(Function(p) CivXdata(p, "DSMW_SECSRC")(3) & ": " & String.Join(" ", CivTrans(Function() p.Cast(Of ObjectId)().Select(Function(v) CType(v.GetObject(OpenMode.ForRead), PolylineVertex3d).Position)).
                   Select(Function(q) Math.Round(q.X, 3) & "," & Math.Round(q.Y, 3) & "," & Math.Round(q.Z, 3)))).ToList()
    End Function

    ' The blocks of the drawing whose names start so.
    Private Function Blocks(prefix As String) As List(Of BlockTableRecord)
        ' Views are blocks named by alignment and station, so a prefix such as "CL " picks one
        ' alignment's views and leaves out "OTHER …".
        Return CivTrans(Function() CType(SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable).Cast(Of ObjectId)().
                            Select(Function(i) CType(i.GetObject(OpenMode.ForRead), BlockTableRecord)).Where(Function(b) b.Name.StartsWith(prefix)).ToList())
    End Function

    <Fact>
    Public Sub SecGenVueListsTheSectionsByStationAndDrawsTheirViews()
        SdPlaneTin("Ground")
        ' This alignment runs from x = 10 to x = 30, a length of 20, so sampling every 10 gives
        ' stations 1000, 1010 and 1020.
        CivAlign("CL", 1000, 10, 20, 30, 20)
        ' Sample lines every 10, 20 each side, and the surface's sections on their default layers.
        PtDialog(New SecSampleLines,
                 Sub(f)
                     ' SmpAdd on the toolbar adds the sample lines before Accept, and each line
                     ' reaches 20 to the left and right.
                     Fill(f, "StaInt=10", "MaxLft=20", "MaxRgt=20")
                     CivPress(f, "SecTbr", "SmpAdd")
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        PtDialog(New SecSampleSurface,
                 Sub(f)
                     Find(Of NumericUpDown)(f, "SmpDis").Value = 10
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        Dim Listed As New List(Of Double)
        PtDialog(New SecGenerate,
                 Sub(f)
                     ' The grid is read when the dialog opens, before any change. Cells(1) holds
                     ' the station.
                     Listed.AddRange(Find(Of DataGridView)(f, "SecGrd").Rows.Cast(Of DataGridViewRow)().Select(Function(r) CDbl(r.Cells(1).Value)))
                     Grid(f, "1")
                     Find(Of TextBox)(f, "GrdLft").Text = "-20"
                     Find(Of TextBox)(f, "GrdRgt").Text = "20"
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        Dim Views As List(Of BlockTableRecord) = Blocks("CL ")
        ' The sections list in station order and each gets its view.
        Assert.Equal({1000.0, 1010.0, 1020.0}, Listed)
        ' Station 1010 is written as hundreds "10", a "+", and the remainder with two decimals
        ' ("10.00"). It is prefixed by the alignment name.
        Assert.Equal({"CL 10+00.00", "CL 10+10.00", "CL 10+20.00"}, Views.Select(Function(b) b.Name))
        ' Offset and elevation of each vertex at x = 20 on the plane, left of the alignment negative.
        Dim Line As Polyline = CivTrans(Function() Views(1).Cast(Of ObjectId)().Select(Function(i) i.GetObject(OpenMode.ForRead)).OfType(Of Polyline)().Single())
        ' The view at station 1010 lies at x = 20, where z = 102 + 0.05y. Offset −20 is y = 40
        ' (104), and +20 is y = 0 (102), so the elevation falls by 0.5 per 10 of offset.
        Assert.Equal({"-20,104", "-10,103.5", "0,103", "10,102.5", "20,102"}, Vertices(Line))
    End Sub

    <Fact>
    Public Sub SecIntObjMakesASectionThroughTheObjectsEachSampleCrosses()
        NewDrawing()
        ' These are samples at x = 50 and x = 150, both crossing the two level lines laid next.
        Samples(50, 150)
        ' The two level lines run the alignment's whole length at y = 30 (left, 100) and y = 10
        ' (right, 98), so each sample crosses both.
        Contour(0, 30, 200, 30, 100)
        Contour(0, 10, 200, 10, 98)
        PtDialog(New SecSampleObjects,
                 Sub(f)
                     Find(Of CheckedListBox)(f, "SecLay").SetItemChecked(0, True)
                     Find(Of CheckBox)(f, "IgnZer").Checked = True
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' The default series name "CL-Sections" is used. Each section runs left to right (y = 30
        ' before y = 10) and takes each crossing line's level.
        Assert.Equal({"CL-Sections: 50,30,100 50,10,98", "CL-Sections: 150,30,100 150,10,98"}, Sections())
    End Sub

    <Fact>
    Public Sub SecIntObjDeletePreviousReplacesTheSectionsOfTheEarlierRun()
        NewDrawing()
        Samples(50)
        Contour(0, 30, 200, 30, 100)
        Contour(0, 10, 200, 10, 98)
        ' The job runs twice over the same sample with DelOld checked, so the second run's section
        ' must replace the first.
        For Run As Integer = 1 To 2
            PtDialog(New SecSampleObjects,
                     Sub(f)
                         Find(Of CheckedListBox)(f, "SecLay").SetItemChecked(0, True)
                         Find(Of CheckBox)(f, "DelOld").Checked = True
                         Find(Of Button)(f, "Accept").PerformClick()
                     End Sub)
        Next
        ' A single section remains after the second run, rather than two.
        Assert.Equal({"CL-Sections: 50,30,100 50,10,98"}, Sections())
    End Sub

    <Fact>
    Public Sub SecIntObjLoadsForAnAlignmentWithoutSampleSeries()
        NewDrawing()
        CivAlign("CL", 1000, 0, 20, 200, 20)
        Dim Named As String = Nothing
        ' Only the default series name is read, so the form must load even though the alignment
        ' has no tagged samples.
        PtDialog(New SecSampleObjects, Sub(f) Named = Find(Of TextBox)(f, "SerNam").Text)
        ' The default name is the alignment name followed by "-Sections".
        Assert.Equal("CL-Sections", Named)
    End Sub

    <Fact>
    Public Sub SecSmpSurSamplesUpToTheLastIntervalOfALeg()
        SdPlaneTin("Ground")
        Samples(10)
        PtDialog(New SecSampleSurface,
                 Sub(f)
                     ' An interval of 6 on legs 20 long gives 0, 6, 12 and 18 on each leg,
                     ' followed by the leg's end.
                     Find(Of NumericUpDown)(f, "SmpDis").Value = 6
                     ' Left leg: z = 101 + 0.05y at y = 40, 34, 28 and 22, then the vertex at 20
                     ' (102). The right leg restarts at its own start, giving y = 14, 8 and 2,
                     ' then 0.
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' Legs of 20 at interval 6 keep the points at 18.
        Assert.Equal({"CL-Ground: 10,40,103 10,34,102.7 10,28,102.4 10,22,102.1 10,20,102 10,14,101.7 10,8,101.4 10,2,101.1 10,0,101"}, Sections())
    End Sub

    <Fact>
    Public Sub SecSmpSurMakesASectionOfTheSurfaceAtEachSample()
        SdPlaneTin("Ground")
        Samples(10, 30)
        PtDialog(New SecSampleSurface,
                 Sub(f)
                     Find(Of NumericUpDown)(f, "SmpDis").Value = 10
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' The plane (100 + 0.1x + 0.05y) every 10 along each sample, named for the surface.
        Assert.Equal({"CL-Ground: 10,40,103 10,30,102.5 10,20,102 10,10,101.5 10,0,101",
                      "CL-Ground: 30,40,105 30,30,104.5 30,20,104 30,10,103.5 30,0,103"}, Sections())
    End Sub

    <Fact>
    Public Sub SecSmpSurSectionsGiveTheStationsOfTheirSeries()
        SdPlaneTin("Ground")
        ' The alignment handle is kept for the station query, which needs the alignment and the
        ' series name.
        Dim Ali As String = Samples(10, 30)
        PtDialog(New SecSampleSurface,
                 Sub(f)
                     Find(Of NumericUpDown)(f, "SmpDis").Value = 10
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' The series is named for the surface (alignment name, "-", surface name). The query runs
        ' inside a transaction.
        Dim Sta As List(Of Double) = CivTrans(Function() CivJob("ComSections", "GetSeriesStations", Ali, "CL-Ground"))
        ' Samples at x = 10 and 30 on an alignment starting at station 1000 at x = 0 give 1010 and
        ' 1030. Rounding to 3 places absorbs floating error from measuring along the alignment.
        Assert.Equal({1010.0, 1030.0}, Sta.Select(Function(s) Math.Round(s, 3)))
    End Sub

    <Fact>
    Public Sub SecSmpSurDeletePreviousReplacesTheSectionsOfTheEarlierRun()
        SdPlaneTin("Ground")
        Samples(10)
        ' The same sample is sampled twice with DelOld checked, so only the second run's section
        ' should be left.
        For Run As Integer = 1 To 2
            PtDialog(New SecSampleSurface,
                     Sub(f)
                         Find(Of NumericUpDown)(f, "SmpDis").Value = 10
                         Find(Of CheckBox)(f, "DelOld").Checked = True
                         Find(Of Button)(f, "Accept").PerformClick()
                     End Sub)
        Next
        ' The surviving section matches a single run's result, with no doubled vertices or second
        ' entry.
        Assert.Equal({"CL-Ground: 10,40,103 10,30,102.5 10,20,102 10,10,101.5 10,0,101"}, Sections())
    End Sub

    <Fact>
    Public Sub SecVueSizScalesTheChosenViewsAboutTheirCorners()
        NewDrawing()
        CivTrans(Function()
                     ' A view block is made directly with its grid from −20..30 by 90..110, so
                     ' this view has no ground line.
                     CivJob("ComDrawing", "DrawInit", "CL 10+50.00", 1.0)
                     CivJob("ComDrawing", "DrawGrid", "CL 10+50.00", New Point3d(-20, 90, 0), New Point3d(30, 110, 0), New Point3d(10, 10, 0))
                     Return 0
                 End Function)
        ' One reference to the view is placed at 500,500 for the resize to act on.
        Dim Vue As String = CivAdd(New BlockReference(New Point3d(500, 500, 0), Blocks("CL ").Single().ObjectId))
        ' The replies "all" and "2" select every view and give the scale factor.
        Behind(Sub() SecCmdUtils.ViewResize(), "all", "2")
        Dim Ref As BlockReference = CivByHandle(Vue)
        ' The scale is uniform in all three axes. The position stays at 500,500, so the view grows
        ' about its insertion point.
        Assert.Equal(New Scale3d(2), Ref.ScaleFactors)
        Assert.Equal(New Point3d(500, 500, 0), Ref.Position)
    End Sub

    ' Section views as the view jobs draw them (ComDrawing), each holding the ground line only:
    ' 50 wide and 3 high.
    Private Sub Views(ParamArray names As String())
        ' Every view is created in one transaction, in the order the names are given. The stacking
        ' tests depend on this order differing from station order.
        CivTrans(Function()
                     For Each Nam As String In names
                         CivJob("ComDrawing", "DrawInit", Nam, 1.0)
                         ' The ground line spans offsets −20 to 30 (50 wide) and levels 99 to 102
                         ' (3 high). Passing ObjectId.Null means no source object is linked.
                         CivJob("ComDrawing", "DrawView", Nam, New List(Of Point2d) From {New Point2d(-20, 101), New Point2d(0, 99), New Point2d(30, 102)}, 7L, ObjectId.Null, "Continuous")
                     Next
                     Return 0
                 End Function)
    End Sub

    <Fact>
    Public Sub SecInsMulStacksTheAlignmentsViewsInStationOrder()
        NewDrawing()
        CivAlign("CL", 1000, 0, 20, 200, 20)
        ' The views are made out of station order, and one belongs to another alignment, so the
        ' insert job must filter by alignment and sort by station.
        Views("CL 11+50.00", "CL 10+50.00", "OTHER 10+50.00")
        PtDialog(New SecInsert,
                 Sub(f)
                     ' Index 1 selects the stacking method, which places each view above the last
                     ' in one column.
                     Find(Of ComboBox)(f, "DrwMth").SelectedIndex = 1
                     Fill(f, "InsHor=100", "InsVer=200", "GapDis=10")
                     Find(Of ComboBox)(f, "DrwLay").Text = "SECVIEWS"
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' Only CL views are inserted, in station order, 1050 before 1150. The second is raised by
        ' the first's height 3 plus the gap 10: 200 + 13 = 213.
        Assert.Equal({"CL 10+50.00 100,200 SECVIEWS", "CL 11+50.00 100,213 SECVIEWS"},
                     CivEntities().OfType(Of BlockReference)().Select(Function(r) r.Name & " " & r.Position.X & "," & r.Position.Y & " " & r.Layer))
    End Sub

    <Fact>
    Public Sub SecInsMulListsViewsOfOneStationAndPassesOverNamesWithoutOne()
        NewDrawing()
        CivAlign("CL", 1000, 0, 20, 200, 20)
        ' "CL REV+A" has no numeric station after the name, while "CL 10+50.0" and "CL 10+50.00"
        ' both stand for station 1050.
        Views("CL 10+50.00", "CL 10+50.0", "CL 9+00.00", "CL REV+A")
        Dim Listed As New List(Of String)
        PtDialog(New SecInsert, Sub(f) Listed.AddRange(Find(Of CheckedListBox)(f, "SecLst").Items.Cast(Of String)()))
        ' The list is ordered by station (900 first). The nameless-station view is left out, and
        ' both 1050 spellings appear.
        Assert.Equal({"CL 9+00.00", "CL 10+50.0", "CL 10+50.00"}, Listed)
    End Sub

    <Fact>
    Public Sub SecInsMulSheetArrayStartsTheNextColumnPastItsWidestView()
        NewDrawing()
        CivAlign("CL", 1000, 0, 20, 200, 20)
        ' These two views are the 50-wide ones. The 80-wide view drawn next has the lowest
        ' station, so it heads the first column.
        Views("CL 11+00.00", "CL 11+50.00")
        ' The first view is 80 wide, the others 50.
        CivTrans(Function()
                     CivJob("ComDrawing", "DrawInit", "CL 10+50.00", 1.0)
                     ' An offset from −50 to 30 makes this view 80 wide and still 3 high.
                     CivJob("ComDrawing", "DrawView", "CL 10+50.00", New List(Of Point2d) From {New Point2d(-50, 101), New Point2d(0, 99), New Point2d(30, 102)}, 7L, ObjectId.Null, "Continuous")
                     Return 0
                 End Function)
        PtDialog(New SecInsert,
                 Sub(f)
                     Find(Of ComboBox)(f, "DrwMth").SelectedIndex = 0
                     Fill(f, "InsHor=100", "InsVer=200", "GapDis=10", "MaxDis=5")
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' The first column holds 10+50 at 200 and 11+00 at 200 + 3 + 10 = 213. 11+50 starts a new
        ' column at x = 100 + 80 (the widest view so far) + 10 gap = 190, back at y = 200.
        Assert.Equal({"100,200", "100,213", "190,200"},
                     CivEntities().OfType(Of BlockReference)().Select(Function(r) r.Position.X & "," & r.Position.Y))
    End Sub

    <Fact>
    Public Sub SecQuiRevDrawsTheChosenViewOfTheAlignment()
        NewDrawing()
        CivAlign("CL", 1000, 0, 20, 200, 20)
        ' The review list includes only views of the alignment "CL", so "OTHER 10+50.00" does not
        ' appear.
        Views("CL 10+50.00", "CL 11+50.00", "OTHER 10+50.00")
        Dim Listed As New List(Of String)
        Dim Inked As Integer
        PtDialog(New SecReview,
                 Sub(f)
                     Listed.AddRange(Find(Of ListBox)(f, "SecLst").Items.Cast(Of String)())
                     ' Selecting index 1 ("CL 11+50.00") makes the dialog draw that view into
                     ' PicBox.
                     Find(Of ListBox)(f, "SecLst").SelectedIndex = 1
                     ' The picture is copied to a new Bitmap so that its pixels can be read with
                     ' GetPixel.
                     Using Bmp As New System.Drawing.Bitmap(Find(Of PictureBox)(f, "PicBox").Image)
                         For X As Integer = 0 To Bmp.Width - 1
                             For Y As Integer = 0 To Bmp.Height - 1
                                 ' A pixel with red below 128 counts as drawn ink against a light
                                 ' background.
                                 If Bmp.GetPixel(X, Y).R < 128 Then Inked += 1
                             Next
                         Next
                     End Using
                 End Sub)
        Assert.Equal({"CL 10+50.00", "CL 11+50.00"}, Listed)
        ' More than 50 dark pixels shows that the ground line reached the picture. The count is
        ' included in the message for a failing run.
        Assert.True(Inked > 50, "ground line drawn: " & Inked)
    End Sub

    ' SecConPts on the point group given, into the series given (tolerances 0.5 and 1, 50 each side).
    Private Sub ConnectPoints(group As String, series As String)
        PtDialog(New SecConnect,
                 Sub(f)
                     ' The point group is chosen by name from the combo box, so the group must
                     ' exist before the dialog opens.
                     Find(Of ComboBox)(f, "GrpLst").SelectedItem = group
                     ' A point within 0.5 of the alignment is taken as the centre point. Points up
                     ' to 50 either side are joined into the named series.
                     Fill(f, "CenTol=0.5", "DefTol=1", "MaxLft=50", "MaxRgt=50", "SerNam=" & series)
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
    End Sub

    <Fact>
    Public Sub SecConPtsJoinsThePointsSquareToEachCentrePoint()
        NewWithPoints()
        CivAlign("CL", 1000, 0, 20, 200, 20)
        ' Each point is given as number, x, y, z and code. The group has centre points (CL, at y =
        ' 20) at x = 50 and x = 150, and edge points (EP) to either side.
        PtAddPoints("XS", "1,50,20,99,CL", "2,50,40,101,EP", "3,50,-10,102,EP", "4,150,20,98,CL", "5,150,30,100,EP")
        ConnectPoints("XS", "CL-Points")
        ' Points on the line square to the alignment through each centre point are joined left to
        ' right. At x = 50 these are y = 40 (offset −20), y = 20 and y = −10 (+30).
        Assert.Equal({"CL-Points: 50,40,101 50,20,99 50,-10,102", "CL-Points: 150,30,100 150,20,98"}, Sections())
    End Sub

    <Fact>
    Public Sub SecConPtsTakesOnePointWhereTwoLieAtTheSameOffset()
        NewWithPoints()
        CivAlign("CL", 1000, 0, 20, 200, 20)
        ' Points 2 and 3 are identical, both at offset −20 on the x = 50 line.
        PtAddPoints("XS", "1,50,20,99,CL", "2,50,40,101,EP", "3,50,40,101,EP", "4,50,-10,102,EP")
        ConnectPoints("XS", "CL-Points")
        ' The duplicate is dropped, so the section has three vertices rather than four.
        Assert.Equal({"CL-Points: 50,40,101 50,20,99 50,-10,102"}, Sections())
    End Sub

    <Fact>
    Public Sub SecSmpLidMakesASectionOfTheCloudAlongEachSample()
        NewDrawing()
        ' The cloud file is written to the scratch folder, and its path is passed to the dialog as
        ' FilNam.
        Dim Las As String = SdLas(Path.Combine(SdScratch(), "plane.las"))
        Samples(10, 30)
        PtDialog(New SecSampleLidar,
                 Sub(f)
                     ' Cloud points within 1 of a sample's line are kept. ClsStr is set to 2.
                     Fill(f, "OfsTol=1", "ClsStr=2", "FilNam=" & Las)
                     ' OrdOfs orders the kept points by offset, left to right. The series comes
                     ' from the sample lines (S1), not from the cloud's name.
                     Find(Of RadioButton)(f, "OrdOfs").Checked = True
                     Find(Of ComboBox)(f, "DrwLst").Text = "3dPolyline"
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' The cloud's points within 1 of each sample, left to right.
        Assert.Equal({"S1: 10,40,103 10,30,102.5 10,20,102 10,10,101.5 10,0,101",
                      "S1: 30,40,105 30,30,104.5 30,20,104 30,10,103.5 30,0,103"}, Sections())
    End Sub

End Class
