Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>The drawing jobs (DrwCmdUtils), each behind its licence check, on objects drawn for it.</summary>
Public Class DrawingJobsTests

    ''' <summary>
    ''' Four points lie on y = 2 + 0.5x at x 2, 4, 6 and 8. The fit runs from the first to the last,
    ''' 2,3 to 8,6.
    ''' </summary>
    <Fact>
    Public Sub BestFitLineRunsThroughPointsOnALine()
        NewDrawing()
        For Each X As Double In {2.0, 4, 6, 8}
            Add(New DBPoint(New Point3d(X, 2 + 0.5 * X, 0)))
        Next
        ' Job names the command routine, and Behind passes it the answer all.
        Behind(Job("DrwCmdUtils.BestFitLine"), "all")
        Dim Fit As Polyline = OfType(Of Polyline)().Single()
        Assert.Equal(New Point3d(2, 3, 0), Rounded(Fit)(0))
        Assert.Equal(New Point3d(8, 6, 0), Rounded(Fit)(1))
    End Sub

    ''' <summary>
    ''' The means are x 30 and y 30. The sums of (x-30)(y-30) and (x-30)^2 are 960 and 1000, giving
    ''' slope 0.96 and intercept 1.2. The ends therefore sit near 10,10.8 and 50,49.2.
    ''' </summary>
    <Fact>
    Public Sub BestFitLineLevelsAScatterAlongItsTrend()
        NewDrawing()
        Dim Ys As Double() = {10, 22, 28, 42, 48}
        For I As Integer = 0 To 4
            Add(New DBPoint(New Point3d(10 + 10 * I, Ys(I), 0)))
        Next
        Behind(Job("DrwCmdUtils.BestFitLine"), "all")
        Dim Fit As Point3d() = Rounded(OfType(Of Polyline)().Single())
        ' The least-squares slope of the points is 0.96, and the line spans them from x 10 to 50.
        Near(0.96, (Fit(1).Y - Fit(0).Y) / (Fit(1).X - Fit(0).X), 0.01)
        Near(10, Fit(0).X, 1)
        Near(50, Fit(1).X, 1)
    End Sub


    <Fact>
    Public Sub PolylineMidwaySamplesTheLineHalfwayBetweenTwo()
        NewDrawing()
        Pline(False, 0, 0, 100, 0)
        Pline(False, 0, 10, 100, 10)
        Behind(Job("DrwCmdUtils.PolylineMidway"), "all", "Sampling", "4")
        Dim Mid As Polyline = OfType(Of Polyline)().Last()
        ' Every vertex sits at y 5, halfway between y 0 and y 10.
        Assert.All(Rounded(Mid), Sub(p) Assert.Equal(5.0, p.Y))
        Assert.Equal(0.0, Rounded(Mid).First().X)
        Assert.Equal(100.0, Rounded(Mid).Last().X)
    End Sub

    <Fact>
    Public Sub PolylineMidwayPairsEverySampleOfTwoLinesOfDifferentLengths()
        NewDrawing()
        Pline(False, 0, 0, 100, 0)
        Pline(False, 0, 10, 90, 10)
        Behind(Job("DrwCmdUtils.PolylineMidway"), "all", "Sampling", "100")
        Dim Mid As Point3d() = Rounded(OfType(Of Polyline)().Last())
        Assert.Equal(101, Mid.Length)
        Assert.Equal(New Point3d(95, 5, 0), Mid.Last())
    End Sub

    ''' <summary>
    ''' A quarter arc with centre 5,5 and radius 10 runs from 0 to pi/2. Its complement starts at
    ''' pi/2 and sweeps 3pi/2, a length of 15pi, about 47.12.
    ''' </summary>
    <Fact>
    Public Sub CurveComplementDrawsTheRestOfTheCircle()
        NewDrawing()
        ' Add returns the entity's handle, which is given as the answer to the job's pick.
        Dim H As String = Add(New Arc(New Point3d(5, 5, 0), 10, 0, Math.PI / 2))
        Behind(Job("CrvCmdUtils.Complement"), H)
        Dim Rest As Arc = OfType(Of Arc)().Last()
        Assert.Equal(New Point3d(5, 5, 0), Rest.Center)
        Near(Math.PI / 2, Rest.StartAngle, 0.000000001)
        Near(1.5 * Math.PI * 10, Rest.Length, 0.000001)
    End Sub

    ''' <summary>
    ''' The points 0,0, 10,10 and 20,0 all lie 10 from 10,0. The arc through them is the upper half
    ''' circle, of length 10pi.
    ''' </summary>
    <Fact>
    Public Sub CurveThroughThreePointsHasTheirCircle()
        NewDrawing()
        Behind(Job("CrvCmdUtils.PntPntPnt"), "0,0", "10,10", "20,0")
        Dim A As Arc = OfType(Of Arc)().Single()
        Assert.Equal(New Point3d(10, 0, 0), Rounded3(A.Center))
        Near(10, A.Radius, 0.000001)
        Near(Math.PI * 10, A.Length, 0.000001)
    End Sub

    ''' <summary>
    ''' With a chord of 12 and radius 10, the centre is sqrt(100 - 36) = 8 off the chord's midpoint
    ''' 6,0. The test accepts either side, and the arc runs from 12,0 to 0,0.
    ''' </summary>
    <Fact>
    Public Sub CurveByRadiusAndTwoEndPoints()
        NewDrawing()
        Behind(Job("CrvCmdUtils.RadPntPnt"), "0,0", "12,0", "10")
        Dim A As Arc = OfType(Of Arc)().Single()
        Near(10, A.Radius, 0.000001)
        Assert.Equal(New Point3d(0, 0, 0), Rounded3(A.EndPoint))
        Assert.Equal(New Point3d(12, 0, 0), Rounded3(A.StartPoint))
        Near(6, A.Center.X, 0.000001)
        Near(8, Math.Abs(A.Center.Y), 0.000001)
    End Sub

    <Fact>
    Public Sub CurveByDirectionRadiusAndLengthTurnsToTheSide()
        NewDrawing()
        ' The segment from 0,0 to 0,10 heads north, so turning left with radius 10 puts the centre
        ' 10 west of its end. Length 5pi is a quarter of the 20pi circle. The length is written
        ' with the invariant culture so its decimal point is the same on any machine.
        Behind(Job("CrvCmdUtils.DirRadLen"), "0,0", "0,10", "Left", "10", (Math.PI * 5).ToString(Globalization.CultureInfo.InvariantCulture))
        Dim A As Arc = OfType(Of Arc)().Single()
        ' The arc starts at the segment's end, tangent to it.
        Assert.Equal(New Point3d(-10, 10, 0), Rounded3(A.Center))
        Near(Math.PI * 5, A.Length, 0.000001)
        ' The quarter turn about -10,10 from 0,10 ends at -10,20. Either end may hold it.
        Assert.Contains(New Point3d(-10, 20, 0), {Rounded3(A.StartPoint), Rounded3(A.EndPoint)})
    End Sub

    <Fact>
    Public Sub CurveQuickFitFindsTheCircleOfPickedPoints()
        NewDrawing()
        Dim Picks As New List(Of String)
        ' Five picks 30 degrees apart lie on the circle with centre 50,50 and radius 20. They are
        ' written with R so each value round-trips exactly; the empty answer after them ends
        ' picking.
        For Each Deg As Double In {10.0, 40, 70, 100, 130}
            Dim A As Double = Deg * Math.PI / 180
            Picks.Add((50 + 20 * Math.Cos(A)).ToString("R", Globalization.CultureInfo.InvariantCulture) & "," & (50 + 20 * Math.Sin(A)).ToString("R", Globalization.CultureInfo.InvariantCulture))
        Next
        Picks.Add("")
        Behind(Job("CrvCmdUtils.QuickFit"), Picks.ToArray())
        Dim Fit As Arc = OfType(Of Arc)().Single()
        Near(50, Fit.Center.X, 0.0001)
        Near(50, Fit.Center.Y, 0.0001)
        Near(20, Fit.Radius, 0.0001)
    End Sub

    <Fact>
    Public Sub CurveWeightedFitKeepsTheCenterWhenTheWeightsAreNotOne()
        ' QuickFit weighs each pick 1; the weighted center must not move with equal weights of 2.
        Dim Pts As New List(Of Point3d)
        ' Four points lie on the circle with centre 100,100 and radius 10. SetWeighted fills Fit
        ' in place and must return True.
        For Each Deg As Double In {30.0, 70, 110, 150}
            Pts.Add(New Point3d(100 + 10 * Math.Cos(Deg * Math.PI / 180), 100 + 10 * Math.Sin(Deg * Math.PI / 180), 0))
        Next
        Dim Fit As New CircularArc3d
        Assert.True(TorneTix.ExtCircularArc.SetWeighted(Fit, Pts, New List(Of Double) From {2, 2, 2, 2}))
        Near(100, Fit.Center.X, 0.0001)
        Near(100, Fit.Center.Y, 0.0001)
    End Sub

    ''' <summary>
    ''' Each coordinate becomes base + factor x (coordinate - base). With base 1,1,0 and factors 2,
    ''' 3 and 4, the point 11,11,2 becomes 21,31,8 and 1,1,1 becomes 1,1,4.
    ''' </summary>
    <Fact>
    Public Sub ScaleXyzScalesEachAxisFromTheBasePoint()
        NewDrawing()
        Dim H As String = Add(New Line(New Point3d(1, 1, 1), New Point3d(11, 11, 2)))
        Behind(Job("GenCmdUtils.ScaleXYZ"), "all", "1,1,0", "2", "3", "4")
        Dim Ln As Line = ByHandle(H)
        Assert.Equal(New Point3d(1, 1, 4), Rounded3(Ln.StartPoint))
        Assert.Equal(New Point3d(21, 31, 8), Rounded3(Ln.EndPoint))
    End Sub

    <Fact>
    Public Sub ScaleXyzScalesTheVerticesOfAMesh()
        NewDrawing()
        Dim Msh As New SubDMesh
        ' The face list 3,0,1,2 is one triangle: its vertex count, then its indices. Vertex 11,1,1
        ' scales to 21,1,4.
        Msh.SetSubDMesh(New Point3dCollection({New Point3d(1, 1, 1), New Point3d(11, 1, 1), New Point3d(1, 11, 2)}), New Int32Collection({3, 0, 1, 2}), 0)
        Dim H As String = Add(Msh)
        Behind(Job("GenCmdUtils.ScaleXYZ"), "all", "1,1,0", "2", "3", "4")
        Assert.Equal(New Point3d(21, 1, 4), Rounded3(CType(ByHandle(H), SubDMesh).Vertices(1)))
    End Sub

    <Fact>
    Public Sub UnitConvertPrintsTheFactorFromTheAlternateUnits()
        ' A drawing in a metric system (units 6, metres); feet (2) are the alternate.
        PrjKit.Drawing("UTM84-15N")
        ' The printed factor is 0.3048, the metres in one foot.
        Has(Behind(Job("GenCmdUtils.UnitConvert"), "2", "10"), "Resulting Scale Factor: 0.3048")
    End Sub


    ''' <summary>
    ''' With delta 90 and radius 100: arc = 100 x pi/2 = 157.0796, chord = 2 x 100 x sin 45 =
    ''' 141.4214, tangent = 100 x tan 45 = 100, and middle ordinate = 100 x (1 - cos 45) = 29.2893.
    ''' Each is shown to eight decimals.
    ''' </summary>
    <Fact>
    Public Sub CurveCalculatorSolvesACurveFromDeltaAndRadius()
        NewDrawing()
        Dim Arc, Chord, Tangent, MidOrd As String
        ' ShownDialog returns the type of the form that was shown, checked below as CrvCalcDia.
        Dim Shown As Type = ShownDialog(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(NewForm("CrvCalcDia")),
                    Sub(f)
                        Find(Of System.Windows.Forms.ComboBox)(f, "CmdLst").SelectedItem = "Delta, Radius"
                        Find(Of System.Windows.Forms.TextBox)(f, "DelAng").Text = "90"
                        Find(Of System.Windows.Forms.TextBox)(f, "RadDis").Text = "100"
                        Find(Of System.Windows.Forms.Button)(f, "CalVal").PerformClick()
                        ' The results are read from the text boxes while the form is still open,
                        ' before f.Close.
                        Arc = Find(Of System.Windows.Forms.TextBox)(f, "ArcLen").Text
                        Chord = Find(Of System.Windows.Forms.TextBox)(f, "ChdLen").Text
                        Tangent = Find(Of System.Windows.Forms.TextBox)(f, "TanDis").Text
                        MidOrd = Find(Of System.Windows.Forms.TextBox)(f, "MidOrd").Text
                        f.Close()
                    End Sub)
        Assert.Equal("CrvCalcDia", Shown.Name)
        Assert.Equal("157.07963268", Arc)
        Assert.Equal("141.42135624", Chord)
        Assert.Equal("100.00000000", Tangent)
        Assert.Equal("29.28932188", MidOrd)
    End Sub

    <Fact>
    Public Sub RotateDrawingTurnsNorthToTheTargetAzimuth()
        NewDrawing()
        Dim H As String = Add(New Line(New Point3d(0, 0, 0), New Point3d(0, 10, 0)))
        ' Turning north to azimuth 90 sends the line's end, 10 north of the origin, to 10 east.
        Behind(Job("GenCmdUtils.RotateDwg"), "North", "Azimuth", "90", "")
        Assert.Equal(New Point3d(10, 0, 0), Rounded3(CType(ByHandle(H), Line).EndPoint))
    End Sub

    <Fact>
    Public Sub ScaleUnitsTurnsFeetIntoMetres()
        NewDrawing()
        Dim H As String = Add(New Line(New Point3d(0, 0, 0), New Point3d(100, 0, 0)))
        ' Answering 2 then 6 converts feet to metres: 100 x 0.3048 = 30.48, and the line is scaled
        ' in place.
        Dim Out As String = Behind(Job("GenCmdUtils.ScaleUnits"), "2", "6", "all", "")
        Has(Out, "Resulting Scale Factor: 0.3048")
        Assert.Equal(New Point3d(30.48, 0, 0), Rounded3(CType(ByHandle(H), Line).EndPoint))
    End Sub

    <Fact>
    Public Sub ParkingDrawsAStallLineEveryStallWidthAlongTheEdge()
        NewDrawing()
        ' This is a single row from 10,0 to 100,0. The block is inserted at the first point and
        ' carries DSMW_XDATA xdata.
        Behind(Job("DrwParkMod.Parking"), "Single", "10,0", "100,0")
        Dim Ref As BlockReference = OfType(Of BlockReference)().Single()
        Assert.Equal(New Point3d(10, 0, 0), Ref.Position)
        ' All xdata values are joined with | so that a name and its value can be searched as one
        ' string.
        Dim Xd As String = String.Join("|", Ref.XData.AsArray().Select(Function(t) Convert.ToString(t.Value)))
        Assert.Contains("DSMW_XDATA", Xd)
        Dim Lines As New List(Of Polyline)
        Using Tr As Transaction = Ref.Database.TransactionManager.StartTransaction()
            ' The stall lines are read from the block's definition inside a transaction.
            For Each Id As ObjectId In CType(Tr.GetObject(Ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim Ent As Entity = Tr.GetObject(Id, OpenMode.ForRead)
                If TypeOf Ent Is Polyline Then Lines.Add(Ent)
            Next
            Tr.Commit()
        End Using
        ' The 90 long edge and a 19 long stall line at 9, 18, ... 81 along it (none at its end).
        Assert.Equal(10, Lines.Count)
        Assert.Equal(9, Lines.Where(Function(l) Math.Abs(l.Length - 19) < 0.000001).Count())
        Assert.Contains(Lines, Function(l) Math.Abs(l.Length - 90) < 0.000001)
    End Sub

    <Fact>
    Public Sub ParkingStoresTheAreaOfTheRowAsEdgeTimesStallLength()
        NewDrawing()
        Behind(Job("DrwParkMod.Parking"), "Single", "10,0", "100,0")
        Dim Xd As String = String.Join("|", OfType(Of BlockReference)().Single().XData.AsArray().Select(Function(t) Convert.ToString(t.Value)))
        ' A 90 long edge with 9 wide, 19 long stalls at 90 degrees: 10 stalls on 1710.
        Assert.Contains("Stalls" & ChrW(166) & "10|", Xd)
        Assert.Contains("Area" & ChrW(166) & "1710.000", Xd)
    End Sub

    <Fact>
    Public Sub TextAlongWritesTheTextLetterByLetterAlongTheLine()
        NewDrawing()
        Add(New Line(New Point3d(0, 0, 0), New Point3d(100, 0, 0)))
        ' The 10,0 in the last argument is the pick answered to the job; the block is inserted
        ' there.
        ShownDialog(Sub() Job("DrwTxtAlong.ObjectText")(),
                    Sub(f)
                        Find(Of System.Windows.Forms.TextBox)(f, "TxtStr").Text = "MAIN"
                        Find(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
                    End Sub, {"10,0"})
        Dim Ref As BlockReference = OfType(Of BlockReference)().Single()
        Assert.Equal(New Point3d(10, 0, 0), Ref.Position)
        Dim Letters As New List(Of DBText)
        Using Tr As Transaction = Ref.Database.TransactionManager.StartTransaction()
            For Each Id As ObjectId In CType(Tr.GetObject(Ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim Ent As Entity = Tr.GetObject(Id, OpenMode.ForRead)
                If TypeOf Ent Is DBText Then Letters.Add(Ent)
            Next
            Tr.Commit()
        End Using
        ' Sorted by X, the letters spell MAIN. Along a line on the X axis, each letter stands at
        ' rotation 0.
        Assert.Equal("MAIN", String.Concat(Letters.OrderBy(Function(t) t.Position.X).Select(Function(t) t.TextString)))
        Assert.All(Letters, Sub(t) Assert.Equal(0.0, t.Rotation, 6))
    End Sub

    <Fact>
    Public Sub CurveByRadiusAndTwoDirections()
        NewDrawing()
        ' Start 0,0 with radius 10 and directions 90 and 0.
        Behind(Job("CrvCmdUtils.RadDirDir"), "0,0", "10", "90", "0")
        Dim A As Arc = OfType(Of Arc)().Single()
        Assert.Equal(New Point3d(0, 10, 0), Rounded3(A.Center))
        Near(10, A.Radius, 0.000001)
        ' The centre 0,10 is 10 from both ends, 0,0 and 10,10. The ends are compared sorted by X,
        ' so the arc's direction does not matter.
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(10, 10, 0)}.OrderBy(Function(p) p.X), {Rounded3(A.StartPoint), Rounded3(A.EndPoint)}.OrderBy(Function(p) p.X))
    End Sub


    <Fact>
    Public Sub TransformMovesObjectsByThreePointPairs()
        NewDrawing()
        Dim H As String = Add(New Line(New Point3d(5, 0, 0), New Point3d(5, 5, 0)))
        ' Old to new: turned 90 degrees anticlockwise and moved by 100,100.
        Behind(Job("GenCmdUtils.Transform"), "Helmert", "Points", "0,0", "10,0", "0,10", "100,100", "100,110", "90,100", "all", "", "No")
        Dim Ln As Line = ByHandle(H)
        Assert.Equal(New Point3d(100, 105, 0), Rounded3(Ln.StartPoint))
        Assert.Equal(New Point3d(95, 105, 0), Rounded3(Ln.EndPoint))
    End Sub

    <Fact>
    Public Sub TransformMovesHatchBoundariesAndSplines()
        NewDrawing()
        Dim Hat As New Hatch()
        Hat.SetHatchPattern(HatchPatternType.PreDefined, "SOLID")
        Hat.AppendLoop(HatchLoopTypes.External, New Point2dCollection({New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 10)}), New DoubleCollection({0, 0, 0}))
        Dim HatH As String = Add(Hat)
        Dim SplH As String = Add(New Spline(New Point3dCollection({New Point3d(0, 0, 0), New Point3d(5, 5, 0), New Point3d(10, 0, 0)}), 4, 0))
        ' Old to new: turned 90 degrees anticlockwise and moved by 100,100.
        Behind(Job("GenCmdUtils.Transform"), "Helmert", "Points", "0,0", "10,0", "0,10", "100,100", "100,110", "90,100", "all", "", "No")
        Dim Lp As HatchLoop = CType(ByHandle(HatH), Hatch).GetLoopAt(0)
        ' Under 100 - y, 100 + x the corners 0,0, 10,0 and 10,10 go to 100,100, 100,110 and
        ' 90,110. Adding 0 after rounding turns -0 into 0.
        Assert.Equal({New Point2d(100, 100), New Point2d(100, 110), New Point2d(90, 110)},
                     Lp.Polyline.Cast(Of BulgeVertex)().Select(Function(v) New Point2d(Math.Round(v.Vertex.X, 6) + 0, Math.Round(v.Vertex.Y, 6) + 0)))
        ' The spline keeps its shape: its ends are the turned ends.
        Dim Spl As Spline = ByHandle(SplH)
        Assert.Equal(New Point3d(100, 100, 0), Rounded3(Spl.StartPoint))
        Assert.Equal(New Point3d(100, 110, 0), Rounded3(Spl.EndPoint))
    End Sub

    <Fact>
    Public Sub LinetypeLegendTabulatesTheLinetypesInUse()
        NewDrawing()
        Dim Db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Lt As LinetypeTable = Tr.GetObject(Db.LinetypeTableId, OpenMode.ForWrite)
            ' A FENCE linetype is created in the drawing so that a line can use it.
            Dim Fence As New LinetypeTableRecord() With {.Name = "FENCE", .AsciiDescription = "Fence ----x----"}
            Lt.Add(Fence)
            Tr.AddNewlyCreatedDBObject(Fence, True)
            Tr.Commit()
        End Using
        Add(New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)) With {.Linetype = "FENCE"})
        Behind(Job("GenLegends.LtypeLegend"), "0,100")
        Dim Tbl As Table = OfType(Of Table)().Single()
        Dim Cells As New List(Of String)
        ' Every cell's value goes into one list, so the name and description can be found in any
        ' row or column.
        For R As Integer = 0 To Tbl.Rows.Count - 1
            For C As Integer = 0 To Tbl.Columns.Count - 1
                Cells.Add(Convert.ToString(Tbl.Cells(R, C).Value))
            Next
        Next
        Assert.Contains("FENCE", Cells)
        Assert.Contains("Fence ----x----", Cells)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            ' The legend also defines a block named ZLT- followed by the linetype name.
            Assert.True(CType(Tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable).Has("ZLT-FENCE"))
            Tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The top edge runs at y 0, z 10 and the toe at y 20, z 5. Stations 0 to 100 every 25 give
    ''' five lines, each from the top at its station straight across to the toe at the same X.
    ''' </summary>
    <Fact>
    Public Sub SlopeLinesJoinTheTwoEdgesAtEachStation()
        NewDrawing()
        Dim Top As String = Add(New Line(New Point3d(0, 0, 10), New Point3d(100, 0, 10)))
        Dim Toe As String = Add(New Line(New Point3d(0, 20, 5), New Point3d(100, 20, 5)))
        ' The handles Top and Toe in the last argument answer the PriSel and SecSel picks, in that
        ' order.
        ShownDialog(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(NewForm("DrwSlopeLines")),
                    Sub(f)
                        Find(Of System.Windows.Forms.Button)(f, "PriSel").PerformClick()
                        Find(Of System.Windows.Forms.Button)(f, "SecSel").PerformClick()
                        Find(Of System.Windows.Forms.RadioButton)(f, "TypSlp").Checked = True
                        Find(Of System.Windows.Forms.ComboBox)(f, "SlpPos").Text = ""
                        Find(Of System.Windows.Forms.ComboBox)(f, "SlpNeg").Text = ""
                        Find(Of System.Windows.Forms.TextBox)(f, "BegSta").Text = "0"
                        Find(Of System.Windows.Forms.TextBox)(f, "EndSta").Text = "100"
                        Find(Of System.Windows.Forms.TextBox)(f, "LinSpc").Text = "25"
                        Find(Of System.Windows.Forms.TextBox)(f, "MaxLen").Text = "50"
                        Find(Of System.Windows.Forms.ComboBox)(f, "DrwLay").Text = "SLOPES"
                        Find(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
                    End Sub, {Top, Toe})
        Dim Drawn As List(Of Line) = OfType(Of Line)().Where(Function(l) l.Layer = "SLOPES").OrderBy(Function(l) l.StartPoint.X).ToList()
        Assert.Equal({0.0, 25, 50, 75, 100}, Drawn.Select(Function(l) Math.Round(l.StartPoint.X, 6)).ToArray())
        Assert.All(Drawn, Sub(l)
                              Assert.Equal(10.0, l.StartPoint.Z, 6)
                              Assert.Equal(New Point3d(l.StartPoint.X, 20, 5), Rounded3(l.EndPoint))
                          End Sub)
    End Sub

    <Fact>
    Public Sub FigureDimensionsMeasureEachSegment()
        NewDrawing()
        ' The polyline's two segments, 30 and 40 long, each get one aligned dimension. The second
        ' runs from 30,0 to 30,40.
        Pline(False, 0, 0, 30, 0, 30, 40)
        Behind(Job("MapLabels.DimFigureDist"), "all")
        Dim Dims As List(Of AlignedDimension) = OfType(Of AlignedDimension)().ToList()
        Assert.Equal(2, Dims.Count)
        Assert.Equal({30.0, 40.0}, Dims.Select(Function(d) Math.Round(d.XLine1Point.DistanceTo(d.XLine2Point), 6)).OrderBy(Function(v) v).ToArray())
        Assert.Contains(Dims, Function(d) d.XLine1Point = New Point3d(30, 0, 0) AndAlso d.XLine2Point = New Point3d(30, 40, 0))
    End Sub

    <Fact>
    Public Sub SlopeLabelWritesThePercentGradeBetweenTwoPoints()
        NewDrawing()
        ' A rise of 2 over a run of 100 is 2.00%. The text sits at the 3D midpoint 50,0,11.
        Behind(Job("MapLabels.SlopeLabel"), "Points", "0,0,10", "100,0,12", "")
        Dim Lab As AlignedDimension = OfType(Of AlignedDimension)().Single()
        Assert.Equal("2.00%", Lab.DimensionText)
        Assert.Equal(New Point3d(50, 0, 11), Lab.TextPosition)
    End Sub

    <Fact>
    Public Sub AreaLabelShowsAClosedFiguresAreaInFeetAndAcresAndWarnsOfAnOpenOne()
        NewDrawing()
        ' A closed 100 by 100 square has 10000 sq ft, and 10000 / 43560 = 0.2296, shown as 0.230
        ' AC. The open polyline gets no label and triggers the warning.
        Dim H As String = Pline(True, 0, 0, 100, 0, 100, 100, 0, 100)
        Pline(False, 200, 0, 300, 0)
        Assert.Contains("DS> One or more figures were not closed (and not labeled) !!!", Behind(Job("MapLabels.PlnLabAdd"), "all"))
        Dim Lab As MText = OfType(Of MText)().Single()
        ' The label sits at the square's centre.
        Assert.Equal(New Point3d(50, 50, 0), Lab.Location)
        Assert.True(Lab.Text.Contains("10000 SQ FT") AndAlso Lab.Text.Contains("0.230 AC"), Lab.Text & " / " & Lab.Contents)
        Dim Link As TypedValue() = Lab.XData.AsArray()
        ' The label's xdata ties it to its figure: item 1 is FU1 and item 2 is the square's
        ' handle.
        Assert.Equal("FU1", Link(1).Value)
        Assert.Equal(H, Link(2).Value.ToString())
    End Sub

    <Fact>
    Public Sub DirectionDistanceLabelsTheSegmentWithBearingAndLength()
        NewDrawing()
        ' The label block (LabLinBlk: TOPLINE and BOTLINE attributes) is loaded from the shipped data folder.
        Add(New Line(New Point3d(0, 0, 0), New Point3d(0, 25, 0)))
        ' The pick 0,5 selects the line. The label goes at its midpoint 0,12.5, with the length
        ' 25.00 and a bearing starting with N or S.
        Behind(Job("MapLabels.DirDisOne"), "0,5")
        Dim Lab As BlockReference = OfType(Of BlockReference)().Single()
        Assert.Equal(New Point3d(0, 12.5, 0), Rounded3(Lab.Position))
        Dim Texts As New List(Of String)
        Using Tr As Transaction = Lab.Database.TransactionManager.StartTransaction()
            For Each Id As ObjectId In Lab.AttributeCollection
                Texts.Add(CType(Tr.GetObject(Id, OpenMode.ForRead), AttributeReference).TextString)
            Next
            Tr.Commit()
        End Using
        Assert.Contains(Texts, Function(t) t.Contains("25.00"))
        Assert.Contains(Texts, Function(t) t.StartsWith("N") OrElse t.StartsWith("S"))
    End Sub

    <Fact>
    Public Sub LineTableNumbersOnPastATagEditedToText()
        NewDrawing()
        Add(New Line(New Point3d(0, 0, 0), New Point3d(0, 10, 0)))
        Add(New Line(New Point3d(20, 0, 0), New Point3d(20, 10, 0)))
        ' The L argument selects the line table. Add, the pick on the first line and an empty
        ' answer place one tag.
        Behind(Job("MapLabels.LineCurveTable", "L"), "Add", "0,5", "")
        Dim Tag As BlockReference = OfType(Of BlockReference)().Single()
        Using Tr As Transaction = Tag.Database.TransactionManager.StartTransaction()
            ' The tag's first attribute is rewritten to LA before the second line is tagged.
            CType(Tr.GetObject(Tag.AttributeCollection(0), OpenMode.ForWrite), AttributeReference).TextString = "LA"
            Tr.Commit()
        End Using
        Behind(Job("MapLabels.LineCurveTable", "L"), "Add", "20,5", "")
        ' CivAttributes gives tag=value strings. The edited tag keeps LA, and the new one reads
        ' L1.
        Assert.Equal({"LA", "L1"}, OfType(Of BlockReference)().Select(Function(b) CivAttributes(b).Single().Split("="c)(1)))
    End Sub

    <Fact>
    Public Sub CurveThroughAPointTangentToTwoSegments()
        NewDrawing()
        Add(New Line(New Point3d(-50, 0, 0), New Point3d(100, 0, 0)))
        Add(New Line(New Point3d(0, -50, 0), New Point3d(0, 100, 0)))
        ' 10,5 is the point the arc passes through; 60,0 and 0,60 pick the X axis line and the Y
        ' axis line.
        Behind(Job("CrvCmdUtils.PntTanTan"), "10,5", "60,0", "0,60")
        Dim A As Arc = OfType(Of Arc)().Single()
        ' Tangent to both axes through 10,5: the centre is r,r with r 5 or 25.
        Assert.Contains(Math.Round(A.Radius, 6), {5.0, 25.0})
        ' A centre at r,r through 10,5 needs (10 - r)^2 + (5 - r)^2 = r^2, that is r^2 - 30r + 125
        ' = 0.
        Assert.Equal(Rounded3(New Point3d(A.Radius, A.Radius, 0)), Rounded3(A.Center))
    End Sub

    ''' <summary>
    ''' Rounds each coordinate to 6 decimals so exact Point3d comparisons pass despite
    ''' floating-point error. Adding 0 turns a rounded -0 into 0.
    ''' </summary>
    Private Shared Function Rounded3(p As Point3d) As Point3d
        Return New Point3d(Math.Round(p.X, 6) + 0, Math.Round(p.Y, 6) + 0, Math.Round(p.Z, 6) + 0)
    End Function

End Class
