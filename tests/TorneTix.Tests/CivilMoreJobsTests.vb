Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>More point, alignment, parcel, entity-data and placement jobs, each run as its command runs it behind the licence check.</summary>
Public Class CivilMoreJobsTests

    ''' <summary>
    ''' Point 1 is the occupied station for the first shot. Azimuth 90 runs east, so a 50 shot gives
    ''' x 150. Equal instrument and rod heights with a blank vertical keep z at 10. Point 2 then
    ''' shoots azimuth 0 (north) 30, giving y 130.
    ''' </summary>
    <Fact>
    Public Sub PntAddTrvComputesTheShotAndPlotsItsPointAndLine()
        NewWithPoints("1,100,100,10,CP")
        PtDialog(New PntAddTraverse,
                 Sub(f)
                     ' Toggle, occupied, code, angle type, backsight, angle, vertical, slope distance,
                     ' instrument and rod heights, stored point, N, E, Z, balanced N, E, Z, description.
                     Find(Of DataGridView)(f, "WrkGrd").Rows.Add(True, "1", "TR", "AZ", "", "90.0000", "", "50", "1.5", "1.5", "2", "", "", "", "", "", "", "IP")
                     ' The second shot occupies point 2, so it depends on the first row being
                     ' computed before it.
                     Find(Of DataGridView)(f, "WrkGrd").Rows.Add(True, "2", "TR", "AZ", "", "0.0000", "", "30", "", "", "3", "", "", "", "", "", "", "IP")
                     ' A row begun but left without a shot code or stored point is passed over.
                     Find(Of DataGridView)(f, "WrkGrd").Rows.Add(True, "3")
                     ' Coordinates must be computed before plotting, since the plot draws from the
                     ' stored points that this step creates.
                     CivItem(f, "CalCrd").PerformClick()
                     ' The plot button answers only on its own page, as a user sees it.
                     Find(Of TabControl)(f, "TabPag").SelectedTab = Find(Of TabPage)(f, "TabPlt")
                     ' Plotting adds the computed points and one 3D polyline per shot leg.
                     Find(Of Button)(f, "PltBeg").PerformClick()
                 End Sub)
        ' Worked result: 100+50 = 150 east from point 1, then 100+30 = 130 north from point 2. The
        ' empty third row adds nothing.
        Assert.Equal({"1 100,100,10 CP", "2 150,100,10 IP", "3 150,130,10 IP"}, PtAll())
        ' Lengths are rounded to six places because the leg ends come from trigonometry and would
        ' miss exact equality by a rounding error.
        Assert.Equal({50.0, 30.0}, CivEntities().OfType(Of Polyline3d)().Select(Function(l) Math.Round(l.Length, 6)))
    End Sub

    <Fact>
    Public Sub PntAddTrvMeasuresTheClosureOnTheComparePoint()
        NewWithPoints("1,100,100,10,CP")
        Dim Res As New List(Of Double)
        PtDialog(New PntAddTraverse,
                 Sub(f)
                     ' Here the first shot stores point 5 at 150,100 and the second stores point 6
                     ' at 150,130. Point 5 therefore serves as both a traverse point and the
                     ' compare target.
                     Find(Of DataGridView)(f, "WrkGrd").Rows.Add(True, "1", "TR", "AZ", "", "90.0000", "", "50", "", "", "5", "", "", "", "", "", "", "IP")
                     Find(Of DataGridView)(f, "WrkGrd").Rows.Add(True, "5", "TR", "AZ", "", "0.0000", "", "30", "", "", "6", "", "", "", "", "", "", "IP")
                     Find(Of DataGridView)(f, "WrkGrd").Rows.Add(True, "6")
                     CivItem(f, "CalCrd").PerformClick()
                     Find(Of TabControl)(f, "TabPag").SelectedTab = Find(Of TabPage)(f, "TabClo")
                     ' Start 1, end 6, compare 5: the closure is measured from the compare point
                     ' to the end point.
                     f.BegNum.Text = "1" : f.EndNum.Text = "6" : f.CmpNum.Text = "5"
                     ' The lookup fills the point coordinates for the entered numbers, so it must
                     ' run before the closure is calculated.
                     CivItem(f, "CloLup").PerformClick()
                     f.CloCal.PerformClick()
                     ' Val reads the leading number of each box. Worked: north 130-100 = 30, east
                     ' 150-150 = 0, error sqrt(30²+0²) = 30.
                     Res.AddRange({Val(f.CloNor.Text), Val(f.CloEas.Text), Val(f.CloErr.Text)})
                 End Sub)
        ' The end point 6 lies 30 north of the compare point 5.
        Assert.Equal({30.0, 0.0, 30.0}, Res)
    End Sub

    <Fact>
    Public Sub PntAddTrvReadsNorthingBeforeEastingAndKeepsTheLastShotOfAFile()
        NewWithPoints()
        Dim Rows As New List(Of String)
        ' Each call opens a fresh traverse dialog. Rows is shared, so grid rows from both loads
        ' collect in order.
        Dim Load = Sub(fil As String)
                       CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New PntAddTraverse),
                                  Sub(f)
                                      ' Any other form reaching the callback is the file picker
                                      ' opened by the toolbar button, answered here with the file
                                      ' path.
                                      If Not TypeOf f Is PntAddTraverse Then
                                          CivAnswerFile(f, fil)
                                          Return
                                      End If
                                      ' The open button raises the picker, which the branch above
                                      ' answers. The grid is filled once it returns.
                                      CivItem(f, "TbrOpn").PerformClick()
                                      For Each R As DataGridViewRow In Find(Of DataGridView)(f, "WrkGrd").Rows
                                          ' The new-row placeholder is skipped. The & operator
                                          ' turns empty cells into empty text, which is why blank
                                          ' raw coordinates leave trailing spaces.
                                          If Not R.IsNewRow Then Rows.Add(R.Cells("ShtCod").Value & " " & R.Cells("StoPnt").Value & " " & R.Cells("RawNor").Value & " " & R.Cells("RawEas").Value)
                                      Next
                                  End Sub)
                   End Sub
        ' A Sokkia SDR33 coordinate record: point, northing, easting, elevation, code.
        Load(PtFile("trv.sdr", "00NMSDR33   V04-04.02", "08KI" & "101".PadRight(16) & "5000.000".PadRight(16) & "1000.000".PadRight(16) & "100.000".PadRight(16) & "CP"))
        ' An SDMS project whose last shot (point 2) has no command line after it.
        Load(PtFile("trv.prj", "AC OS", "PN 1", "XC 1000", "YC 5000", "ZC 100", "AC SS", "PN 2", "HZ 90.0000", "VT 90.0000", "DS 50.000"))
        ' "SP 101 5000 1000" shows that the SDR record's first value lands in northing. For SDMS,
        ' YC 5000 goes to northing and XC 1000 to easting. "SS 2" with no coordinates shows that
        ' the final side shot is kept although no command follows it.
        Assert.Equal({"SP 101 5000 1000", "SP 1 5000 1000", "SS 2  "}, Rows)
    End Sub

    <Fact>
    Public Sub PntAddDifAddsAPointAtTheSurfaceMinusPointDifference()
        NewWithPoints()
        ' The test surface is built before the shots, so the difference can be sampled under them.
        Behind(Sub() Surfaces.QuickMakeTin(SdPlanePoints(), "Ground"))
        ' The plane is 103 at 20,20 and 103.5 at 30,10: the shots lie 1 and 1.5 under it.
        PtAddPoints("SHOTS", "1,20,20,102,EP", "2,30,10,102,CL")
        PtDialog(New PntAddDiff,
                 Sub(f)
                     Find(Of ComboBox)(f, "GrpLst").Text = "SHOTS"
                     ' The shots' own positions are sampled, and new points are chosen as output
                     ' rather than any other result.
                     Find(Of RadioButton)(f, "OptSmp").Checked = True
                     Find(Of RadioButton)(f, "OutPts").Checked = True
                     ' The grid of differences must be calculated before Accept, which writes the
                     ' output points from it.
                     CivItem(f, "CalGrd").PerformClick()
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' New points 3 and 4 keep the shots' x, y and codes and take the difference as z: 103-102
        ' = 1 and 103.5-102 = 1.5. Skip(2) passes over the original shots.
        Assert.Equal({"3 20,20,1 EP", "4 30,10,1.5 CL"}, PtAll().Skip(2))
    End Sub

    <Fact>
    Public Sub PntInqCmpPairsNearPointsAndGivesTheirStationAndOffsetDifference()
        NewWithPoints()
        ' Points 1 and 2 lie sqrt(0.6²+0.8²) = 1.0 apart, inside the 1.5 search radius. Point 3
        ' has no neighbour within it.
        PtAddPoints("PAIRS", "1,50,-5,10,IP", "2,50.6,-4.2,10.3,IP", "3,150,5,11,CP")
        ' Station 1000 at 0,0 running east to 200,0, so station equals 1000 plus x.
        CivAlign("CL", 1000, 0, 0, 200, 0)
        Dim Rows As New List(Of String)
        PtDialog(New PntInqCompare,
                 Sub(f)
                     Find(Of ComboBox)(f, "GrpLst").Text = "PAIRS"
                     Find(Of TextBox)(f, "FndRad").Text = "1.5"
                     ' Choosing the alignment runs the report in stations and offsets.
                     Find(Of ComboBox)(f, "AliLst").SelectedIndex = 0
                     ' Only the first eight cells of each row are joined: number, station, offset,
                     ' elevation, code and the three differences.
                     For Each Row As DataGridViewRow In Find(Of DataGridView)(f, "WrkGrd").Rows
                         Rows.Add(String.Join(" ", Row.Cells.Cast(Of DataGridViewCell)().Take(8).Select(Function(c) CStr(c.Value))))
                     Next
                 End Sub)
        ' Point 1 at y -5 reports offset 5.000, and point 2 at y -4.2 reports 4.200. The pair's
        ' differences are 0.600 in station, 4.2-5 = -0.800 in offset and 10.3-10 = 0.300 in
        ' elevation. Point 3 is absent because it found no partner.
        Assert.Equal({"1 1050.000 5.000 10.000 IP   ", "2 1050.600 4.200 10.300 IP 0.600 -0.800 0.300"}, Rows)
    End Sub

    <Fact>
    Public Sub PntDrwAutDrawsAPolylineThroughThePointsOfEachCode()
        NewWithPoints()
        PtAddPoints("EDGE", "1,0,0,5,EP", "2,50,0,5,EP", "3,60,10,5,TREE", "4,50,30,5,EP")
        PtDialog(New PntAutoDraw,
                 Sub(f)
                     Find(Of ComboBox)(f, "GrpLst").Text = "EDGE"
                     Find(Of ComboBox)(f, "PrcMth").Text = "Generic Connect"
                     ' Toggle, code, symbol, scale, connect, close, flatten, layer, colour, linetype, description.
                     Find(Of DataGridView)(f, "WrkGrd").Rows.Add(True, "EP", "", "", "2DPoly", "Open", False, "PAVE", "", "Continuous", "")
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        ' Single also asserts that exactly one light polyline was drawn. The TREE point, whose
        ' code has no row, adds nothing.
        Dim Drawn As Polyline = CivEntities().OfType(Of Polyline)().Single()
        ' The vertices follow the EP points in point order 1, 2, 4, skipping the TREE point at
        ' 60,10.
        Assert.Equal({"0,0", "50,0", "50,30"}, Enumerable.Range(0, Drawn.NumberOfVertices).Select(Function(i) Drawn.GetPoint2dAt(i).X & "," & Drawn.GetPoint2dAt(i).Y))
        Assert.Equal("PAVE", Drawn.Layer)
        CivNear(5, Drawn.Elevation)
        ' The drawn line is tagged with the auto-draw application name and a version-style value.
        Assert.Equal({"DSMW_AUTODRAW", "2.0"}, CivXdata(Drawn, "DSMW_AUTODRAW"))
    End Sub

    ' What HPP runs behind the licence check: the hover flag of AppSupport toggled with the editor's forced pick.
    Private Sub HoverPointPump()
        ' Passing True makes GetType throw if the type is absent, rather than return Nothing and
        ' fail later on GetField.
        Dim Sup As Type = GetType(AppStartup).Assembly.GetType("TorneTix.AppSupport", True)
        ' The shared last-object field is cleared before each toggle, so no hovered point carries
        ' over between runs.
        Sup.GetField("AppLstOid").SetValue(Nothing, Nothing)
        Dim Fld As FieldInfo = Sup.GetField("AppHovPnt")
        ' The flag and the editor's forced pick are switched together, so the two stay in step.
        ' Calling this twice restores the starting state.
        If Not CBool(Fld.GetValue(Nothing)) Then
            SupExtEditor.ActEdt.TurnForcedPickOn()
            Fld.SetValue(Nothing, True)
        Else
            SupExtEditor.ActEdt.TurnForcedPickOff()
            Fld.SetValue(Nothing, False)
        End If
    End Sub

    <Fact>
    Public Sub HPPSendsThePointUnderTheCursorToTheCommandLine()
        ' Point 1 sits at 10,20,5, the point the hover should find.
        NewWithPoints("1,10,20,5,IP")
        Behind(AddressOf HoverPointPump)
        ' The prompt is answered at 10.2,20.1, off the point itself, so the test shows that the
        ' nearby point is chosen.
        Try
            ' The cursor comes to rest beside the point's symbol at a point prompt.
            Behind(Sub() SupExtEditor.ActEdt.GetPoint(New Autodesk.AutoCAD.EditorInput.PromptPointOptions("Pick: ")), "10.2,20.1")
        Finally
            ' Switching off in Finally keeps forced pick and the hover flag from leaking into
            ' later tests if the prompt fails.
            Behind(AddressOf HoverPointPump)
        End Try
        ' The pumped coordinates run at the next command line.
        Assert.Contains("Command: 10,20,5", Run("LIST"))
    End Sub

    <Fact>
    Public Sub AliSmpFigPlacesAPointWhereEachStationCrossesTheFigure()
        NewWithPoints()
        Dim Ali As String = CivAlign("CL", 1000, 0, 0, 200, 0)
        Dim Edge As New Polyline With {.Elevation = 7}
        Edge.AddVertexAt(0, New Point2d(0, 10), 0, 0, 0)
        Edge.AddVertexAt(1, New Point2d(200, 10), 0, 0, 0)
        ' The edge polyline is tagged as a relative of the alignment with code EP, which is what
        ' the sampler intersects.
        Behind(Sub() CivJob("AliCmdUtils", "TagRelatives"), "Add", Ali, CivAdd(Edge), "EP", "")
        PtDialog(New AliSample,
                 Sub(f)
                     ' Stations 1050 to 1150 by 50 give 1050, 1100 and 1150, that is x 50, 100 and
                     ' 150 on this alignment.
                     CType(CivItem(f, "AddBeg"), ToolStripTextBox).Text = "1050"
                     CType(CivItem(f, "AddEnd"), ToolStripTextBox).Text = "1150"
                     CType(CivItem(f, "AddInc"), ToolStripTextBox).Text = "50"
                     ' Stations are listed first, then processed into crossings, then drawn. Each
                     ' step reads the previous step's grid.
                     CivItem(f, "AddPrc").PerformClick()
                     CivItem(f, "StaPrc").PerformClick()
                     CivItem(f, "DrwPnt").PerformClick()
                 End Sub)
        ' Each point takes the edge's x at its station, y 10 and the polyline elevation 7. The
        ' description holds the station and the offset 10.00.
        Assert.Equal({"1 50,10,7 10+50 10.00", "2 100,10,7 11+00 10.00", "3 150,10,7 11+50 10.00"}, PtAll())
    End Sub

    <Fact>
    Public Sub AliLabEdgLabelsEachLegWithItsDistanceBelowIt()
        NewDrawing()
        ' Two legs: 100 east from 0,0, then 50 north to 100,50.
        CivAlign("CL", 1000, 0, 0, 100, 0, 100, 50)
        PtDialog(New AliLabEdges,
                 Sub(f)
                     SdRow(Of TextBox)(f, "Label Layer:").Text = "EDGE-LABELS"
                     SdRow(Of TextBox)(f, "Text Size:").Text = "2"
                     SdButtonOf(f, "Accept").PerformClick()
                 End Sub)
        Dim Labels As List(Of DBText) = CivEntities().OfType(Of DBText)().ToList()
        ' Four labels, two per leg. Only the two ending in ".00" are the distances checked below.
        Assert.Equal(4, Labels.Count)
        Assert.All(Labels, Sub(t) Assert.Equal("EDGE-LABELS", t.Layer))
        ' The distance goes below the leg: south of the east leg, east of the north leg.
        Assert.Equal({"100.00 50,-1.5", "50.00 101.5,25"},
                     Labels.Where(Function(t) t.TextString.EndsWith(".00")).Select(Function(t) t.TextString & " " & Math.Round(t.AlignmentPoint.X, 6) & "," & Math.Round(t.AlignmentPoint.Y, 6)))
    End Sub

    <Fact>
    Public Sub ParWrtDesWritesTheDescriptionOfTheChosenParcel()
        NewDrawing()
        ' A closed 100 by 60 rectangle starting at the origin, running east first.
        Dim Outline As String = CivPline(True, 0, 0, 100, 0, 100, 60, 0, 60)
        CivTrans(Function() Parcels.AddPolyline("LOT1", CivByHandle(Outline).ObjectId, "Corner lot"))
        Dim Written As String = Nothing
        PtDialog(New ParLegWriter,
                 Sub(f)
                     Find(Of ListBox)(f, "ParLst").SelectedItem = "LOT1"
                     Written = Find(Of RichTextBox)(f, "RtfBox").Text
                 End Sub)
        ' The first leg runs due east (N 90° E) for 100, and the second runs due north (N 0° E)
        ' for 60.
        Assert.Contains("Beginning at a point having coordinates of N:0.00, E:0.00; thence with a bearing of N 90°0'0"" E a distance of 100.00 feet to a point; thence with a bearing of N 0°0'0"" E a distance of 60.00 feet", Written)
        ' Area 100×60 = 6000 square feet. 6000/43560 gives 0.1377…, shown as 0.138 acres.
        Assert.Contains("containing 6000.00 square feet or 0.138 acres", Written)
    End Sub

    <Fact>
    Public Sub ParWrtDesCallsTheFirstCurveCompoundWithTheClosingArc()
        NewDrawing()
        ' Clockwise round the circle about (200,100): two quarter arcs, then the half arc back to the start.
        Dim Pl As New Polyline With {.Closed = True}
        ' A bulge of -tan(π/8) makes a clockwise quarter arc (bulge is tan of a quarter of the
        ' swept angle). A bulge of -1 makes the clockwise half arc from 150,100 back to 250,100.
        Pl.AddVertexAt(0, New Point2d(250, 100), -Math.Tan(Math.PI / 8), 0, 0)
        Pl.AddVertexAt(1, New Point2d(200, 50), -Math.Tan(Math.PI / 8), 0, 0)
        Pl.AddVertexAt(2, New Point2d(150, 100), -1, 0, 0)
        Dim Outline As String = CivAdd(Pl)
        CivTrans(Function() Parcels.AddPolyline("LOT2", CivByHandle(Outline).ObjectId, "Round lot"))
        Dim Written As String = Nothing
        PtDialog(New ParLegWriter, Sub(f)
                                       Find(Of ListBox)(f, "ParLst").SelectedItem = "LOT2"
                                       Written = Find(Of RichTextBox)(f, "RtfBox").Text
                                   End Sub)
        ' All three arcs share the centre and radius, so each is called compound with the curve
        ' before it, the first one included by pairing it with the closing arc. Split count minus
        ' one equals the number of occurrences.
        Assert.Equal(3, Written.Split({"with a compound tangent curve turning to the right"}, StringSplitOptions.None).Length - 1)
    End Sub

    ' A closed 100 x 60 lot from x0 carrying the entity-data fields given ("NAME=value;..."); its handle.
    Private Function DataLot(x0 As Double, data As String) As String
        Dim Hnd As String = CivPline(True, x0, 0, x0 + 100, 0, x0 + 100, 60, x0, 60)
        ' Each "NAME=value" pair becomes a key and value, and "OWNER=" gives an empty value. A
        ' repeated name would make ToDictionary throw.
        Dim Dic As Dictionary(Of String, String) = data.Split(";"c).ToDictionary(Function(p) p.Split("="c)(0), Function(p) p.Split("="c)(1))
        CivTrans(Function() EntityData.SetDataDict(CivByHandle(Hnd).ObjectId, EntityData.DataTableKey("DSMW_XDATA"), Dic))
        Return Hnd
    End Function

    Private Function DataOf(hnd As String) As String
        ' Fields are joined in the dictionary's enumeration order, so the assertions below also
        ' fix the stored field order.
        Dim Dic As Dictionary(Of String, String) = CivTrans(Function() EntityData.GetDataDict(CivByHandle(hnd).ObjectId, EntityData.DataTableKey("DSMW_XDATA")))
        Return String.Join(";", Dic.Select(Function(kv) kv.Key & "=" & kv.Value))
    End Function

    <Fact>
    Public Sub EntDatConFillsTheFieldsFromTheStackedTextInside()
        NewDrawing()
        Dim Lot As String = DataLot(0, "OWNER=;LOT=")
        ' Both texts lie inside the lot and sit top down at y 40 then 20. The third text at x 140
        ' falls outside it and must be ignored.
        CivAdd(New DBText With {.Position = New Point3d(40, 40, 0), .TextString = "SMITH", .Height = 2})
        CivAdd(New DBText With {.Position = New Point3d(40, 20, 0), .TextString = "12", .Height = 2})
        CivAdd(New DBText With {.Position = New Point3d(140, 30, 0), .TextString = "OUTSIDE", .Height = 2})
        PtDialog(New EntDataCont,
                 Sub(f)
                     ' Stacked text: the texts, top down, go to the checked fields in list order.
                     Find(Of RadioButton)(f, "OptSta").Checked = True
                     CivItem(f, "SelAll").PerformClick()
                     ' The object pick is answered from the list passed to the dialog helper: the
                     ' lot's handle, then an empty reply.
                     Find(Of Button)(f, "ObjSel").PerformClick()
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub, {Lot, ""})
        ' The top text SMITH fills the first checked field, OWNER, and 12 fills LOT.
        Assert.Equal("OWNER=SMITH;LOT=12", DataOf(Lot))
    End Sub

    <Fact>
    Public Sub EntDatDrwLabelsTheOutlinesWhoseDataMeetsTheRule()
        NewDrawing()
        Dim Home As String = DataLot(0, "ZONE=R1;NAME=SMITH")
        Dim Shop As String = DataLot(200, "ZONE=C2;NAME=JONES")
        PtDialog(New EntDataDraw,
                 Sub(f)
                     ' On, rule, draw, name, size, rotation, layer, colour, linetype, description.
                     Find(Of DataGridView)(f, "PrcGrd").Rows.Add(True, "ZONE = R1", "MTEXT", "[NAME] home", "2", "", "LABELS", "", "", "")
                     Find(Of Button)(f, "ObjSel").PerformClick()
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub, {Home & " " & Shop, ""})
        ' Single also proves that the C2 lot got no label.
        Dim Lab As MText = CivEntities().OfType(Of MText)().Single()
        Assert.Equal("SMITH home", Lab.Contents)
        Assert.Equal("LABELS", Lab.Layer)
        CivNear(2, Lab.TextHeight)
        ' The label is placed inside the matching lot's 100 by 60 outline.
        Assert.True(Lab.Location.X > 0 AndAlso Lab.Location.X < 100 AndAlso Lab.Location.Y > 0 AndAlso Lab.Location.Y < 60)
        Assert.Equal({"DSMW_XDATADRAW", "2.0"}, CivXdata(Lab, "DSMW_XDATADRAW"))
    End Sub

    <Fact>
    Public Sub EntDatManWritesTheEditedCellBackToItsObject()
        NewDrawing()
        Dim Home As String = DataLot(0, "OWNER=SMITH;ZONE=R1")
        Dim Shop As String = DataLot(200, "OWNER=JONES;ZONE=C2")
        PtDialog(New EntDataGrid,
                 Sub(f)
                     Dim Grd As DataGridView = Find(Of DataGridView)(f, "WrkGrd")
                     ' The row is found by its handle cell, not its position, so the test does not
                     ' depend on row order.
                     Grd.CurrentCell = Grd.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Handle").Value) = Shop).Cells("OWNER")
                     ' The edit goes through the editing control and EndEdit, so the grid commits
                     ' the value as a typed edit would.
                     Grd.BeginEdit(True)
                     Grd.EditingControl.Text = "BROWN"
                     Grd.EndEdit()
                     CivItem(f, "Accept").PerformClick()
                 End Sub)
        ' The other object's data must stay untouched: only the edited row is written back.
        Assert.Equal("OWNER=SMITH;ZONE=R1", DataOf(Home))
        Assert.Equal("OWNER=BROWN;ZONE=C2", DataOf(Shop))
    End Sub

    <Fact>
    Public Sub EntDatManAttachesANewFieldToObjectsThatCarryNoDataYet()
        NewDrawing()
        ' A new drawing: the table's application was never registered and no object carries data.
        Dim Lot As String = CivPline(True, 0, 0, 100, 0, 100, 60, 0, 60)
        Dim Listed As String() = Nothing
        PtDialog(New EntDataGrid,
                 Sub(f)
                     ' Initialising lists the selected objects, which come from the "all" answer.
                     ' The lone outline is the only object in the drawing.
                     CivItem(f, "DatIni").PerformClick()
                     Dim Grd As DataGridView = Find(Of DataGridView)(f, "WrkGrd")
                     Listed = Grd.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Handle").Value)).ToArray()
                     Find(Of TextBox)(f, "SngNam").Text = "OWNER"
                     CivItem(f, "ColAdd").PerformClick()
                     ' Adding the Layer property creates a column filled from each object's layer.
                     ' It is written out together with the data field.
                     Find(Of ListBox)(f, "PrpLst").SelectedItem = "Layer"
                     CivItem(f, "PrpAdd").PerformClick()
                     Grd.CurrentCell = Grd.Rows(0).Cells("OWNER")
                     Grd.BeginEdit(True)
                     Grd.EditingControl.Text = "SMITH"
                     Grd.EndEdit()
                     CivItem(f, "Accept").PerformClick()
                 End Sub, {"all"})
        Assert.Equal({Lot}, Listed)
        ' The data is stored under the table's application name as name¦value entries. Layer¦0 is
        ' the new polyline's layer.
        Assert.Equal({"DSMW_XDATA", "OWNER¦SMITH", "Layer¦0"}, CivXdata(CivByHandle(Lot), "DSMW_XDATA"))
    End Sub

    ' A contour: a light polyline at that elevation; its handle.
    Private Function Contour(elev As Double, ParamArray xy As Double()) As String
        Dim Pl As New Polyline With {.Elevation = elev}
        For I As Integer = 0 To xy.Length - 1 Step 2
            Pl.AddVertexAt(I \ 2, New Point2d(xy(I), xy(I + 1)), 0, 0, 0)
        Next
        Return CivAdd(Pl)
    End Function

    <Fact>
    Public Sub PlcEdtElvRaisesTheSelectedElevationsAndSavesThem()
        NewDrawing()
        Dim Low As String = Contour(100, 0, 0, 100, 0)
        Dim High As String = Contour(102, 0, 10, 100, 10)
        Dim Other As String = Contour(104, 0, 20, 100, 20)
        PtDialog(New PlcElevEdit,
                 Sub(f)
                     CivItem(f, "TbrSel").PerformClick()
                     Dim Grd As DataGridView = Find(Of DataGridView)(f, "WrkGrd")
                     ' Cells in column 3 of rows 0 and 1 are selected, so only the first two
                     ' picked contours are processed.
                     Grd.ClearSelection()
                     Grd(3, 0).Selected = True
                     Grd(3, 1).Selected = True
                     CType(CivItem(f, "TbrCmd"), ToolStripComboBox).Text = "Add"
                     CType(CivItem(f, "TbrVal"), ToolStripTextBox).Text = "5"
                     ' Add 5 raises the selected contours to 100+5 = 105 and 102+5 = 107. Save
                     ' then writes the values back to the drawing.
                     CivItem(f, "TbrPrc").PerformClick()
                     CivItem(f, "TbrSav").PerformClick()
                 End Sub, {Low & " " & High, ""})
        ' The third contour was never picked, so it keeps 104.
        Assert.Equal({105.0, 107.0, 104.0}, {Low, High, Other}.Select(Function(h) CType(CivByHandle(h), Polyline).Elevation))
    End Sub

    <Fact>
    Public Sub PlcLabElvGivesEachContourALinetypeThatSpellsItsElevation()
        NewDrawing()
        Dim Low As String = Contour(100, 0, 0, 100, 0)
        Dim High As String = Contour(102.5, 0, 10, 100, 10)
        PtDialog(New PlcElevLabel,
                 Sub(f)
                     ' One decimal place gives the names "100.0" and "102.5". Scale 2 becomes each
                     ' contour's linetype scale.
                     f.NumDec.Text = "1"
                     Find(Of NumericUpDown)(f, "ObjScl").Value = 2
                     f.SelPol.PerformClick()
                     f.Accept.PerformClick()
                 End Sub, {Low & " " & High, ""})
        Dim Lines As List(Of Polyline) = {Low, High}.Select(Function(h) CType(CivByHandle(h), Polyline)).ToList()
        Assert.Equal({"100.0", "102.5"}, Lines.Select(Function(p) p.Linetype))
        Assert.All(Lines, Sub(p) CivNear(2, p.LinetypeScale))
        ' The linetype table is read in a transaction to confirm that the created linetype's
        ' description spells the elevation between dashes.
        Dim Described As String = CivTrans(Function()
                                               Dim Tbl As LinetypeTable = SupExtDatabase.ActDbs.LinetypeTableId.GetObject(OpenMode.ForRead)
                                               Return CType(Tbl("102.5").GetObject(OpenMode.ForRead), LinetypeTableRecord).AsciiDescription
                                           End Function)
        Assert.Equal("-----102.5-----", Described)
    End Sub

End Class
