Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The figure, label, grid, view, draw order and legend jobs not tested elsewhere, each run as its
''' command runs it behind the licence check, on a drawing built for it.
''' </summary>
Public Class FigureLabelJobsTests

    ' The XData of an entity for one application, as its values.
    Private Shared Function XValues(ent As Entity, app As String) As Object()
        ' Drops the type codes and keeps the values in stored order, so index 0 is the application
        ' name itself and index 1 is the first value after it; the leader and legend tests read
        ' their label code from index 1.
        Return ent.GetXDataForApplication(app).AsArray().Select(Function(t) t.Value).ToArray()
    End Function

    ' The cells of a table, row by row.
    Private Shared Function Cells(tbl As Table) As List(Of String)
        ' Cells come out row-major, so cell (R, C) sits at index R * Columns.Count + C. The legend
        ' tests index the list that way.
        Dim Res As New List(Of String)
        For R As Integer = 0 To tbl.Rows.Count - 1
            For C As Integer = 0 To tbl.Columns.Count - 1
                Res.Add(tbl.Cells(R, C).TextString)
            Next
        Next
        Return Res
    End Function

    <Fact>
    Public Sub DaylightDrawsTheFillEdgeOnTheGroundFromAnOpenFigure()
        ' A fresh drawing is made by the TIN helper here, because this test does not call
        ' NewDrawing first.
        SdPlaneTin("Ground")
        ' 2.5 above the ground plane along y = 10; the side picked 10 off at (10,20).
        Dim H As String = Pline3d(False, 10, 10, 104, 20, 10, 105, 30, 10, 106)
        ' The job gets the figure's handle first and then the side pick. The pick only chooses
        ' which side to grade toward; the edge does not have to pass through it.
        Behind(Job("FigCmdUtils.Daylight"), H, "10,20")
        ' Both the figure and the new edge are Polyline3d, so the edge is told apart by handle.
        ' Single fails if the job draws no edge, or more than one.
        Dim Edge As Polyline3d = OfType(Of Polyline3d)().Single(Function(p) p.Handle.ToString() <> H)
        Assert.Equal(3, Vertices(Edge).Count)
        ' Every edge vertex must lie on the ground plane at its own x and y. This ties the edge to
        ' the surface rather than to the figure.
        Assert.All(Vertices(Edge), Sub(p) Near(SdPlane(p.X, p.Y), p.Z))
        ' One projection from each figure vertex, falling at the 25 % fill slope.
        Dim Rays As List(Of Line) = OfType(Of Line)()
        Assert.Equal(3, Rays.Count)
        ' The slope is the drop over the horizontal run of each line. A ray from z 104 that falls
        ' 2.5 must run 10 in plan to give 0.25.
        Assert.All(Rays, Sub(l) Near(0.25, (l.StartPoint.Z - l.EndPoint.Z) / New Point2d(l.StartPoint.X, l.StartPoint.Y).GetDistanceTo(New Point2d(l.EndPoint.X, l.EndPoint.Y))))
    End Sub

    <Fact>
    Public Sub DaylightFindsTheGroundLineOnAGridSurface()
        NewDrawing()
        ' The grid is built inside Behind, as the command itself would be, so the surface module
        ' state it changes is the one the later job reads.
        Behind(Sub()
                   ' The module keeps the last surface loaded; a TIN of an earlier drawing must not answer.
                   Surfaces.Deactivate()
                   ' The grid spans 0 to 40 in x and y at spacing 10. That covers the figure's x
                   ' range of 10 to 30 and the expected edge near y 18.3.
                   Dim Grd As New GridSurface("Graded", New Extents3d(New Point3d(0, 0, 0), New Point3d(40, 40, 0)), 10)
                   ' Each sample point of the same plane used by the TIN test sets a grid value.
                   ' The expected ground heights therefore match the first daylight test.
                   SdPlanePoints().ForEach(Sub(p) Grd.SetValue(p))
                   Grd.IsValid = True
                   ' The grid is flagged valid before it is saved under the surface name.
                   Grd.SaveGrid("Graded")
               End Sub)
        Dim H As String = Pline3d(False, 10, 10, 104, 20, 10, 105, 30, 10, 106)
        Behind(Job("FigCmdUtils.Daylight"), H, "10,20")
        Dim Edge As Polyline3d = OfType(Of Polyline3d)().Single(Function(p) p.Handle.ToString() <> H)
        Assert.Equal(3, Vertices(Edge).Count)
        Assert.All(Vertices(Edge), Sub(p) Near(SdPlane(p.X, p.Y), p.Z))
        ' Every edge vertex sits at y = 10 + 2.5 / 0.3, about 18.33. That is 8.33 toward the
        ' picked side, short of the pick at y 20, so the pick only chose the side.
        Assert.All(Vertices(Edge), Sub(p) Near(10 + 2.5 / 0.3, p.Y))
    End Sub

    <Fact>
    Public Sub OverrulesTurnOnTheChosenLabelsAndASecondRunTurnsThemOff()
        NewDrawing()
        ' The overrule object lives in a static field of AppSupport, public or not, so it is read
        ' by reflection. GetValue takes Nothing because the field belongs to no instance.
        Dim Ovr As RegenOverrule = GetType(AppStartup).Assembly.GetType("TorneTix.AppSupport").GetField("AppOvrObj", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ShownDialog(Job("FigCmdUtils.Overrules"),
                    Sub(f)
                        ' The checkboxes map onto the overrule's flags. LabPln checked gives
                        ' PrcPlnObj true, and LabArc cleared gives PrcArcObj false, as asserted
                        ' below.
                        Find(Of CheckBox)(f, "LabPln").Checked = True
                        Find(Of CheckBox)(f, "LabArc").Checked = False
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
        Assert.True(Ovr.PrcActTog)
        Assert.True(Ovr.PrcPlnObj)
        Assert.False(Ovr.PrcArcObj)
        ' Overrule.Overruling is the platform-wide switch. Per-object flags have no effect while
        ' it is off, so the test checks it too.
        Assert.True(Autodesk.AutoCAD.Runtime.Overrule.Overruling)
        ' After the first run the overrule holds at least one entry in DrwSlpDic for this drawing.
        Assert.NotEmpty(Ovr.DrwSlpDic)
        ' The second run goes through Behind with no dialog handler. It reports the labels off and
        ' clears the active flag without showing the form.
        Has(Behind(Job("FigCmdUtils.Overrules")), "Overrule Labels Turned Off")
        Assert.False(Ovr.PrcActTog)
    End Sub

    ' FigLinkOffsets on the figure of the handle given: one offset row (horizontal, vertical) saved.
    Private Sub LinkOffset(hnd As String, hor As Double, ver As Double)
        ' The handle passed last is the figure picked by the dialog when FigLod runs.
        ShownDialog(Sub() AcApp.ShowModalDialog(NewForm("FigLinkOffsets")),
                    Sub(f)
                        ' Direction "Normal" is stored as "N" in the figure's link XData, as the
                        ' next test shows.
                        Tool(f, "FloDir").Text = "Normal"
                        Tool(f, "FigLod").PerformClick()
                        ' A row filled before it joins the grid, as a typed row arrives whole.
                        Dim Grd As DataGridView = Find(Of DataGridView)(f, "WrkGrd")
                        Dim Row As New DataGridViewRow()
                        ' The cells hold the horizontal and vertical offsets plus an empty third
                        ' column.
                        Row.CreateCells(Grd, hor, ver, "")
                        Grd.Rows.Add(Row)
                        ' Saving draws the offset figure and writes the link XData onto the source
                        ' figure in one step.
                        Tool(f, "FigSav").PerformClick()
                        f.Close()
                    End Sub, {hnd})
    End Sub

    <Fact>
    Public Sub LinkOffsetsDrawsTheOffsetLinksItToTheFigureAndReloadsItForEditing()
        NewDrawing()
        ' The figure runs along y = 0 from x 0 to 100 at z 10.
        Dim H As String = Pline3d(False, 0, 0, 10, 100, 0, 10)
        LinkOffset(H, 5.0, 1.0)
        Dim Ofs As Entity = Entities().Single(Function(e) e.Handle.ToString() <> H)
        ' Only the distance from the figure is checked, not the sign, so either side of the line
        ' passes. A horizontal offset of 5 puts every vertex at |y| = 5.
        Assert.All(Rounded(Ofs), Sub(p) Assert.Equal(5.0, Math.Abs(p.Y)))
        ' The vertical offset adds to the figure's height: 10 + 1 = 11.
        Assert.All(Rounded(Ofs), Sub(p) Assert.Equal(11.0, p.Z))
        Dim Link As Object() = XValues(ByHandle(H), "DSMW_FEALNKOFS")
        ' The layout is app name, "1.0", direction, offset count, then one horizontal and vertical
        ' pair per offset. The count comes back as a Short and is turned into an Integer, because
        ' Assert.Equal compares the boxed values by type as well.
        Assert.Equal({"DSMW_FEALNKOFS", "1.0", "N", 1, 5.0, 1.0}, Link.Take(6).Select(Function(v) If(TypeOf v Is Short, CInt(v), v)).ToArray())
        ' The seventh value is the handle of the drawn offset, which links the figure to it.
        Assert.Equal(Ofs.Handle.ToString(), Link(6).ToString())
        ' Opened again, the figure brings back its offset; the edited row replaces it.
        ShownDialog(Sub() AcApp.ShowModalDialog(NewForm("FigLinkOffsets")),
                    Sub(f)
                        Tool(f, "FigLod").PerformClick()
                        Dim Grd As DataGridView = Find(Of DataGridView)(f, "WrkGrd")
                        ' Column 0 holds the horizontal offset and column 1 the vertical one,
                        ' reloaded from the XData just written.
                        Assert.Equal({5.0, 1.0}, {CDbl(Grd(0, 0).Value), CDbl(Grd(1, 0).Value)})
                        Grd(0, 0).Value = 8.0
                        Tool(f, "FigSav").PerformClick()
                        f.Close()
                    End Sub, {H})
        ' Single proves the edit replaced the old offset rather than adding a second one beside
        ' it.
        Dim Moved As Entity = Entities().Single(Function(e) e.Handle.ToString() <> H)
        Assert.All(Rounded(Moved), Sub(p) Assert.Equal(8.0, Math.Abs(p.Y)))
    End Sub

    <Fact>
    Public Sub LinkOffsetsLinksAnOffsetWhoseValuesCancelOut()
        NewDrawing()
        Dim H As String = Pline3d(False, 0, 0, 10, 100, 0, 10)
        ' The offsets 2 and -2 sum to zero. The test shows such a row is still saved as one
        ' offset.
        LinkOffset(H, 2.0, -2.0)
        ' The stored count names one offset, so its triple is there too.
        Dim Ofs As Entity = Entities().Single(Function(e) e.Handle.ToString() <> H)
        Dim Link As Object() = XValues(ByHandle(H), "DSMW_FEALNKOFS")
        ' The whole record is compared, not just its first values, so nothing may follow the
        ' single offset's handle. Handles are compared as strings.
        Assert.Equal({"DSMW_FEALNKOFS", "1.0", "N", 1, 2.0, -2.0, Ofs.Handle.ToString()}, Link.Select(Function(v) If(TypeOf v Is Short, CInt(v), If(TypeOf v Is Handle, v.ToString(), v))).ToArray())
    End Sub

    <Fact>
    Public Sub LinkOffsetsRecallBringsBackTheLastSavedRows()
        NewDrawing()
        ' The last rows are stored as "h,v" pairs joined by "|". This string holds two rows, (5,
        ' 1) and (-3, 0.5).
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "FigLnkOfs", "LstOfs", "5,1|-3,0.5")
        Dim Got As New List(Of Double)
        ShownDialog(Sub() AcApp.ShowModalDialog(NewForm("FigLinkOffsets")),
                    Sub(f)
                        Tool(f, "GetLst").PerformClick()
                        Dim Grd As DataGridView = Find(Of DataGridView)(f, "WrkGrd")
                        ' RowCount - 2 stops before the empty new-row slot that an editable grid
                        ' keeps last.
                        For R As Integer = 0 To Grd.RowCount - 2
                            Got.AddRange({CDbl(Grd(0, R).Value), CDbl(Grd(1, R).Value)})
                        Next
                        f.Close()
                    End Sub)
        ' The recalled pairs are flattened in row order, horizontal then vertical.
        Assert.Equal({5.0, 1.0, -3.0, 0.5}, Got)
    End Sub

    <Fact>
    Public Sub ContentCountCountsTheObjectsInsideEachFigureByField()
        NewDrawing()
        ' Every tag goes into the same data table, keyed under DSMW_XDATA, so the figures and
        ' their contents share one field set.
        Dim Key As String = EntityData.DataTableKey("DSMW_XDATA")
        SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, "LOTS", 1)
        SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, "TREES", 3)
        ' Tag moves the entity to a layer and attaches one field and value, inside a transaction
        ' run by CivTrans.
        Dim Tag = Sub(hnd As String, layer As String, field As String, value As String)
                      CivTrans(Function()
                                   Dim Ent As Entity = ByHandle(hnd).ObjectId.GetObject(OpenMode.ForWrite)
                                   Ent.Layer = layer
                                   Return EntityData.SetDataDict(Ent.ObjectId, Key, New Dictionary(Of String, String) From {{field, value}})
                               End Function)
                  End Sub
        ' The two lots are squares from x 0 to 50 and from x 100 to 150, both spanning y 0 to 50.
        Tag(Pline(True, 0, 0, 50, 0, 50, 50, 0, 50), "LOTS", "LOT", "A")
        Tag(Pline(True, 100, 0, 150, 0, 150, 50, 100, 50), "LOTS", "LOT", "B")
        ' The points at x 10 and 20 fall inside lot A, and the one at x 110 falls inside lot B,
        ' all at y 25. That gives the counts A=2 and B=1.
        For Each X As Double In {10, 20, 110}
            Tag(Add(New DBPoint(New Point3d(X, 25, 0))), "TREES", "KIND", "OAK")
        Next
        Dim Grid As DataGridView = Nothing
        ShownDialog(Sub() AcApp.ShowModalDialog(NewForm("FigContentCount")),
                    Sub(f)
                        Find(Of ComboBox)(f, "FigLst").SelectedIndex = 0
                        Find(Of ComboBox)(f, "ConTbl").SelectedIndex = 0
                        ' The figure layer and the content layer are chosen separately. Only TREES
                        ' objects are counted inside LOTS figures.
                        Find(Of ComboBox)(f, "FigLay").SelectedItem = "LOTS"
                        Find(Of ComboBox)(f, "ConLay").SelectedItem = "TREES"
                        Find(Of ListBox)(f, "FigFld").SelectedItem = "LOT"
                        Find(Of ListBox)(f, "ConFld").SelectedItem = "KIND"
                        Tool(f, "GenRep").PerformClick()
                        Grid = Find(Of DataGridView)(f, "WrkGrd")
                        f.Close()
                    End Sub)
        ' Each result column is named from the content field and value joined by "_". FigNam holds
        ' the figure's own field value. The new-row placeholder is skipped.
        Dim Rows As List(Of String) = Grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("FigNam").Value) & "=" & CStr(r.Cells("KIND_OAK").Value)).ToList()
        Assert.Equal({"A=2", "B=1"}, Rows)
    End Sub

    ' Draws the grid of 1000-1200 E by 5000-5100 N at 100 in tics mode, labelled on every side,
    ' with tic marks on the sides given.
    Private Shared Function MapGrid(ParamArray ticSides As String()) As BlockReference
        ' Each call starts a new drawing, so every grid test sees exactly one block reference.
        NewDrawing()
        ShownDialog(Sub() AcApp.ShowModalDialog(NewForm("DrwMapGrid")),
                    Sub(f)
                        ' Each pair is a control name and the text typed into it. The range 1000
                        ' to 1200 at interval 100 gives three eastings, and 5000 to 5100 gives two
                        ' northings.
                        For Each Box As String() In {({"LowEas", "1000"}), ({"HghEas", "1200"}), ({"LowNor", "5000"}), ({"HghNor", "5100"}),
                                                     ({"HorInt", "100"}), ({"VerInt", "100"}), ({"HorSuf", " E"}), ({"VerSuf", " N"}), ({"NumDec", "0"}), ({"TicSiz", "10"})}
                            Find(Of Control)(f, Box(0)).Text = Box(1)
                        Next
                        Find(Of RadioButton)(f, "IntTic").Checked = True
                        For Each Side As String In {"LabTop", "LabBot", "LabLft", "LabRgt", "TicTop", "TicBot", "TicLft", "TicRgt"}
                            ' Label sides are always checked. A tic side is checked only when its
                            ' name is passed in.
                            Find(Of CheckBox)(f, Side).Checked = Side.StartsWith("Lab") OrElse ticSides.Contains(Side)
                        Next
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
        ' The whole grid is drawn as a single block reference, so its parts are read from the
        ' block definition.
        Return OfType(Of BlockReference)().Single()
    End Function

    <Fact>
    Public Sub MapGridDrawsTicsAndLabelsAtEachInterval()
        Dim Grd As BlockReference = MapGrid("TicTop", "TicBot", "TicLft", "TicRgt")
        ' The insertion point is the low easting and low northing corner.
        Assert.Equal(New Point3d(1000, 5000, 0), Grd.Position)
        Dim Labels As New List(Of String)
        Dim Lines As Integer = 0
        CivTrans(Function()
                     For Each Id As ObjectId In CType(Grd.BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)
                         Dim Ent As Entity = Id.GetObject(OpenMode.ForRead)
                         ' Every non-MText entity in the definition is counted as a line.
                         If TypeOf Ent Is MText Then Labels.Add(CType(Ent, MText).Contents) Else Lines += 1
                     Next
                     Return 0
                 End Function)
        ' Three eastings top and bottom, two northings left and right; a cross at each of the 6 crossings and the frame.
        Assert.Equal({"1000 E", "1000 E", "1100 E", "1100 E", "1200 E", "1200 E", "5000 N", "5000 N", "5100 N", "5100 N"}, Labels.OrderBy(Function(s) s).ToArray())
        ' 6 crossings times 2 strokes, plus 4 frame edges, gives 16.
        Assert.Equal(6 * 2 + 4, Lines)
    End Sub

    <Fact>
    Public Sub MapGridLeavesOutTheTicMarksOfUncheckedSides()
        Dim Grd As BlockReference = MapGrid("TicBot", "TicRgt")
        ' Only Line entities are counted here, so the labels drop out by type. From the 16 of the
        ' full grid, the 3 top and 2 left strokes are subtracted.
        Dim Lines As Integer = CivTrans(Function() CType(Grd.BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().Count(Function(i) TypeOf i.GetObject(OpenMode.ForRead) Is Line))
        ' No strokes across the top at the 3 eastings, nor across the left at the 2 northings.
        Assert.Equal(6 * 2 + 4 - 3 - 2, Lines)
    End Sub

    <Fact>
    Public Sub OrderByLayerSendsTheCheckedLayersObjectsToTheBottom()
        NewDrawing()
        SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, "B", 1)
        ' The three objects are created in this order. The draw order table starts as First,
        ' Second, Third.
        Dim First As String = Pline(False, 0, 0, 10, 0)
        Dim OnB As New Line(New Point3d(0, 1, 0), New Point3d(10, 1, 0)) With {.Layer = "B"}
        Dim Second As String = Add(OnB)
        Dim Third As String = Pline(False, 0, 2, 10, 2)
        ShownDialog(Sub() AcApp.ShowModalDialog(NewForm("DisOrdByLayer")),
                    Sub(f)
                        Dim Lays As CheckedListBox = Find(Of CheckedListBox)(f, "LayLst")
                        Lays.SetItemChecked(Lays.Items.IndexOf("B"), True)
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
        Dim Order As New List(Of String)
        CivTrans(Function()
                     Dim Ms As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)
                     Dim Tbl As DrawOrderTable = Ms.DrawOrderTableId.GetObject(OpenMode.ForRead)
                     ' The table's non-public Order list is read by reflection. Each slot's
                     ' HandleValue is formatted as uppercase hex so it matches Handle.ToString()
                     ' of the entities.
                     For Each Slot As Object In CType(GetType(DrawOrderTable).GetField("Order", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Tbl), IEnumerable)
                         Order.Add(CLng(Slot.GetType().GetField("HandleValue", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Slot)).ToString("X"))
                     Next
                     Return 0
                 End Function)
        ' Only the object on layer B moves to the bottom. The other two keep their relative order.
        Assert.Equal({Second, First, Third}, Order.ToArray())
    End Sub

    <Fact>
    Public Sub OrderByLayerConversionKeepsTheOldOrdersInTheDrawing()
        NewDrawing()
        SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, "B", 1)
        ' The old record lives under DSDOBYLAY with a "2.0" entry ahead of its layer names.
        SupExtDatabase.XRecordSet(SupExtDatabase.ActDbs, "DSDOBYLAY", "Old", New ResultBuffer(New TypedValue(1, "2.0"), New TypedValue(1, "B")))
        ShownDialog(Sub() AcApp.ShowModalDialog(NewForm("DisOrdByLayer")),
                    Sub(f)
                        ' Conversion is clicked and the dialog is then cancelled. The assertion
                        ' shows the converted record is written at once, not on Accept.
                        Find(Of ToolStrip)(f, "OrdBar").Items("CnvOld").PerformClick()
                        Find(Of Button)(f, "Cancel").PerformClick()
                    End Sub)
        ' The converted record sits under DSDOBYLAYER and holds only the layer names; the "2.0"
        ' entry is dropped.
        Assert.Equal({"B"}, SupExtDatabase.XRecordGet(SupExtDatabase.ActDbs, "DSDOBYLAYER", "Old").AsArray().Select(Function(t) t.Value).ToArray())
    End Sub

    <Fact>
    Public Sub OrderByLayerKeepsTheEditedOrdersInTheDrawing()
        NewDrawing()
        SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, "B", 1)
        SupExtDatabase.XRecordSet(SupExtDatabase.ActDbs, "DSDOBYLAYER", "Old", New ResultBuffer(New TypedValue(1, "B")))
        ' A new order saved with layer B and the old one deleted, then OK.
        ShownDialog(Sub() AcApp.ShowModalDialog(NewForm("DisOrdByLayer")),
                    Sub(f)
                        Dim Bar As ToolStrip = Find(Of ToolStrip)(f, "OrdBar")
                        ' The AddNam text is the name given to the order that OrdAdd creates.
                        Bar.Items("AddNam").Text = "Mine"
                        Bar.Items("OrdAdd").PerformClick()
                        Find(Of ListBox)(f, "OrdLst").SelectedItem = "Old"
                        Bar.Items("OrdDel").PerformClick()
                        Find(Of ListBox)(f, "OrdLst").SelectedItem = "Mine"
                        Dim Lays As CheckedListBox = Find(Of CheckedListBox)(f, "LayLst")
                        Lays.SetItemChecked(Lays.Items.IndexOf("B"), True)
                        ' OrdSav stores the checked layers against the order selected in OrdLst,
                        ' here Mine.
                        Find(Of ToolStrip)(f, "PrcBar").Items("OrdSav").PerformClick()
                        ' Accept commits both the new order and the deletion of Old to the
                        ' drawing.
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
        ' Opened again, the dialog shows the new order alone, with layer B checked.
        Dim Orders As String() = Nothing, Checked As String() = Nothing
        ShownDialog(Sub() AcApp.ShowModalDialog(NewForm("DisOrdByLayer")),
                    Sub(f)
                        Dim Ords As ListBox = Find(Of ListBox)(f, "OrdLst")
                        Orders = Ords.Items.Cast(Of String)().ToArray()
                        ' The layer checks are read after Mine is selected, since they belong to
                        ' the selected order.
                        Ords.SelectedItem = "Mine"
                        Checked = Find(Of CheckedListBox)(f, "LayLst").CheckedItems.Cast(Of String)().ToArray()
                        ' Cancel leaves the drawing as the first run saved it.
                        Find(Of Button)(f, "Cancel").PerformClick()
                    End Sub)
        Assert.Equal({"Mine"}, Orders)
        Assert.Equal({"B"}, Checked)
    End Sub

    <Fact>
    Public Sub FollowSendsTheFigureVerticesBetweenTheTwoPicksToTheCommandLine()
        NewDrawing()
        ' The vertices are x 0, 10, 20 and 30 along y = 0, at heights 1 to 4.
        Dim H As String = Pline3d(False, 0, 0, 1, 10, 0, 2, 20, 0, 3, 30, 0, 4)
        ' Picking x 30 and then x 10 follows the figure backward over three vertices: 30, 20 and
        ' 10. Each is sent with its z.
        Has(Behind(Job("FigCmdUtils.Follow"), H, "30,0", "10,0"), "Object (3) Total Points.")
        ' The points reach the command line once the command ends, in the order followed.
        Dim Sent As String = Run("")
        ' A missing point gives -1 and fails the first check. The comparisons then require the
        ' points in the order followed.
        Dim At As Integer() = {"30,0,4", "20,0,3", "10,0,2"}.Select(Function(p) Sent.IndexOf("Command: " & p)).ToArray()
        ' Sent is the failure message, so the full command text shows when the order is wrong.
        Assert.True(At.All(Function(i) i >= 0) AndAlso At(0) < At(1) AndAlso At(1) < At(2), Sent)
    End Sub

    <Fact>
    Public Sub CoordinateLeaderLabelsItsStartWithNorthingAndEasting()
        NewDrawing()
        ' The first pick is the point labelled and the second places the leader's end.
        Behind(Sub() MapLabels.LeaderTools("LC1"), "1234.5,678.25", "1250,690")
        Dim Ldr As Leader = OfType(Of Leader)().Single()
        ' Index 1 is the first value after the application name, which holds the label code.
        Assert.Equal("LC1", XValues(Ldr, "DSMW_UPDATE")(1))
        ' \P is the MText paragraph break. Both coordinates are written with two decimals, so
        ' 1234.5 shows as 1234.50.
        Assert.Equal("N 678.25\PE 1234.50", OfType(Of MText)().Single().Contents)
    End Sub

    <Fact>
    Public Sub SegmentLeaderLabelsTheLineUnderItsStart()
        NewDrawing()
        ' The line runs 100 long along y = 100, and the first pick at (130, 100) lies on it.
        Add(New Line(New Point3d(100, 100, 0), New Point3d(200, 100, 0)))
        Behind(Sub() MapLabels.LeaderTools("LS1"), "130,100", "140,120")
        Assert.Equal("LS1", XValues(OfType(Of Leader)().Single(), "DSMW_UPDATE")(1))
        Dim Txt As String = OfType(Of MText)().Single().Contents
        ' "???" is ruled out as the label text, so the pick must have found the line under it.
        Assert.NotEqual("???", Txt)
        Has(Txt, "100.00")
    End Sub

    <Fact>
    Public Sub PerpendicularOffsetsDimensionEachVertexToTheTarget()
        NewDrawing()
        ' The target lies along the x axis from 0 to 100. Each perpendicular foot is therefore the
        ' vertex with y set to 0.
        Dim Target As String = Pline(False, 0, 0, 100, 0)
        Pline(False, 10, 5, 30, 8)
        ' "all" selects every object, including the target itself.
        Behind(Sub() MapLabels.DimPerpOffsets(), Target, "all")
        Dim Dims As List(Of AlignedDimension) = OfType(Of AlignedDimension)()
        ' The target itself is in the selection: its own vertices lie on it (zero offsets).
        Dim Offs As List(Of String) = Dims.Where(Function(d) d.XLine1Point.Y <> 0).Select(Function(d) d.XLine1Point.ToString() & ">" & d.XLine2Point.ToString()).ToList()
        Assert.Equal({New Point3d(10, 5, 0).ToString() & ">" & New Point3d(10, 0, 0).ToString(), New Point3d(30, 8, 0).ToString() & ">" & New Point3d(30, 0, 0).ToString()}, Offs)
        ' Every dimension is read as using the MapPerOfs style; the first is checked.
        Dim Sty As String = CivTrans(Function() CType(Dims(0).DimensionStyle.GetObject(OpenMode.ForRead), DimStyleTableRecord).Name)
        Assert.Equal("MapPerOfs", Sty)
    End Sub

    <Fact>
    Public Sub ViewFramesWorldSquaresTheViewAndZoomsToTheDrawing()
        NewDrawing()
        Pline(False, 0, 0, 100, 50)
        ' A nonzero twist is set first, so squaring the view is visible in VIEWTWIST.
        AcApp.SetSystemVariable("VIEWTWIST", 0.3)
        Behind(Sub() GenCmdUtils.ViewFrameViews(), "World", "eXit")
        Assert.Equal(0.0, CDbl(AcApp.GetSystemVariable("VIEWTWIST")))
        ' The view centre is the middle of the extents (0, 0) to (100, 50), which is (50, 25).
        Assert.Equal(New Point3d(50, 25, 0), CType(AcApp.GetSystemVariable("VIEWCTR"), Point3d))
    End Sub

    <Fact>
    Public Sub SymbolLegendListsEachBlockWithItsCountAndDescription()
        NewDrawing()
        Dim TreeRec As ObjectId = CivTrans(Function()
                                        Dim Db As Database = SupExtDatabase.ActDbs
                                        Dim Bt As BlockTable = Db.BlockTableId.GetObject(OpenMode.ForWrite)
                                        ' The block's Comments text is what the legend shows as
                                        ' the description.
                                        Dim Tree As New BlockTableRecord With {.Name = "TREE", .Comments = "Oak tree"}
                                        Dim TreeId As ObjectId = Bt.Add(Tree)
                                        Db.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(Tree, True)
                                        Dim Dot As New Circle(Point3d.Origin, Vector3d.ZAxis, 1)
                                        ' A circle gives the block some geometry to show in the
                                        ' legend.
                                        Tree.AppendEntity(Dot)
                                        Db.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(Dot, True)
                                        Return TreeId
                                    End Function)
        ' Two inserts of the same block give the count of 2.
        Add(New BlockReference(New Point3d(5, 5, 0), TreeRec))
        Add(New BlockReference(New Point3d(9, 5, 0), TreeRec))
        For Each Opt As String In {"IncIns", "ColCnt", "ColDes"}
            ' The three registry options turn on insert counting and the count and description
            ' columns before the legend runs.
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", "GenSymLeg", Opt, "Yes")
        Next
        ' "Add" answers the legend prompt, and the point places the table.
        Behind(Sub() GenLegends.SymbolLegend(), "Add", "0,100")
        Dim Tbl As Table = OfType(Of Table)().Single()
        Assert.Equal("ST1", XValues(Tbl, "DSMW_UPDATE")(1))
        Dim All As List(Of String) = Cells(Tbl)
        ' The search is for the name, then its count and description in the next two cells of the
        ' same row.
        Assert.Equal({"TREE", "2", "Oak tree"}, All.Skip(All.IndexOf("TREE")).Take(3).ToArray())
    End Sub

    <Fact>
    Public Sub SymbolLegendWritesItsRowsBelowTheTitleAndHeader()
        NewDrawing()
        For Each Nam As String In {"TREE", "POLE"}
            Dim Rec As ObjectId = CivTrans(Function()
                                               Dim Db As Database = SupExtDatabase.ActDbs
                                               Dim Bt As BlockTable = Db.BlockTableId.GetObject(OpenMode.ForWrite)
                                               ' These blocks are left empty; only their names and
                                               ' counts are checked.
                                               Dim Blk As New BlockTableRecord With {.Name = Nam}
                                               Dim BlkId As ObjectId = Bt.Add(Blk)
                                               Db.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(Blk, True)
                                               Return BlkId
                                           End Function)
            Add(New BlockReference(New Point3d(5, 5, 0), Rec))
        Next
        For Each Opt As String In {"IncIns", "ColCnt", "ColDes"}
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", "GenSymLeg", Opt, "Yes")
        Next
        Behind(Sub() GenLegends.SymbolLegend(), "Add", "0,100")
        Dim Tbl As Table = OfType(Of Table)().Single()
        Dim All As List(Of String) = Cells(Tbl)
        Dim Cols As Integer = Tbl.Columns.Count
        ' Title and header come first; every row below them is a symbol with its count.
        Assert.Equal("Symbol Table", All(0))
        ' Index Cols + 2 is row 1, column 2: the header cell over the counts, which is not a
        ' number.
        Assert.False(IsNumeric(All(Cols + 2)))
        ' Rows 2 to the last hold a count in column 2, so no blank or extra rows sit between the
        ' header and the symbols.
        Assert.All(Enumerable.Range(2, Tbl.Rows.Count - 2), Sub(r) Assert.True(IsNumeric(All(r * Cols + 2))))
        ' The last two rows hold POLE and then TREE in column 1, in name order rather than the
        ' order they were made.
        Assert.Equal({"POLE", "TREE"}, {All((Tbl.Rows.Count - 2) * Cols + 1), All((Tbl.Rows.Count - 1) * Cols + 1)})
    End Sub

    <Fact>
    Public Sub FigureJobsRefuseWhatTheyCannotWorkOn()
        SdPlaneTin("Ground")
        ' The figure is closed, which Daylight refuses before asking for a side.
        Dim Closed As String = Pline3d(True, 10, 10, 104, 20, 10, 105, 20, 20, 105)
        Has(Behind(Job("FigCmdUtils.Daylight"), Closed), "Selected Figure Closed")
        ' Picks off the figure's vertices find nothing to follow and send nothing.
        Has(Behind(Job("FigCmdUtils.Follow"), Closed, "15,10", "20,20"), "Could not find figure entry/exit points")
        ' Run("") flushes the command line. No vertex of the closed figure may have been sent.
        Assert.DoesNotContain("Command: 20,20", Run(""))
        ' A single point is no target to project to.
        Has(Behind(Sub() MapLabels.DimPerpOffsets(), Add(New DBPoint(New Point3d(5, 5, 0)))), "Can't Project To Nodal Objects")
        ' The refusal adds no dimensions to the drawing.
        Assert.Empty(OfType(Of AlignedDimension)())
    End Sub

End Class
