Imports TorneTix
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>A drawing built for the figure, curve, drawing and label jobs, and what the jobs left in it.</summary>
Friend Module FigDrawing

    ''' <summary>A job of a module the plug-in keeps to itself (e.g. FigCmdUtils.AreaSlide), called as its command calls it.</summary>
    Function Job(moduleMethod As String, ParamArray args As Object()) As Action
        ' The argument is split into a module name and a method name, for example
        ' "FigCmdUtils.Mark".
        Dim Parts As String() = moduleMethod.Split("."c)
        ' Public and non-public static methods are both searched. The first method with the right
        ' name and the same number of parameters as args is taken, so overloads are told apart
        ' only by how many arguments they take.
        Dim Mth As Reflection.MethodInfo = GetType(TorneTix.AppStartup).Assembly.GetType("TorneTix." & Parts(0)).GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).First(Function(m) m.Name = Parts(1) AndAlso m.GetParameters().Length = args.Length)
        ' The call is wrapped in a delegate, so nothing runs until the caller invokes it.
        Return Sub()
                   Try
                       Mth.Invoke(Nothing, args)
                   Catch ex As Reflection.TargetInvocationException
                       ' The reflection wrapper is removed and the job's own exception is rethrown
                       ' with its stack, so a test sees the real failure.
                       Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                   End Try
               End Sub
    End Function

    ''' <summary>A form of the plug-in by its class name, made as its command makes it.</summary>
    Function NewForm(name As String) As System.Windows.Forms.Form
        ' Passing True to CreateInstance lets a form with a non-public constructor be made.
        Return Activator.CreateInstance(GetType(TorneTix.AppStartup).Assembly.GetType("TorneTix." & name), True)
    End Function

    ''' <summary>Adds an entity to the current drawing's model space; gives its handle as typed at a prompt.</summary>
    Function Add(ent As Entity) As String
        Dim Db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            ' Model space is opened for write so the new entity can be appended.
            Dim Ms As BlockTableRecord = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Ms.AppendEntity(ent)
            ' The new entity is registered with the transaction so that the commit keeps it.
            Tr.AddNewlyCreatedDBObject(ent, True)
            Tr.Commit()
        End Using
        ' The handle is read after the commit and given as hex text, the same form a handle answer
        ' takes at a prompt.
        Return ent.Handle.ToString()
    End Function

    ''' <summary>A light polyline through x,y pairs (bulges all zero).</summary>
    Function Pline(closed As Boolean, ParamArray xy As Double()) As String
        Dim Pl As New Polyline()
        ' Values are read in x,y pairs and I \ 2 is the vertex index: (0,0,10,0,10,10) makes three
        ' vertices. An odd count throws on xy(I + 1).
        For I As Integer = 0 To xy.Length - 1 Step 2
            Pl.AddVertexAt(I \ 2, New Point2d(xy(I), xy(I + 1)), 0, 0, 0)
        Next
        Pl.Closed = closed
        Return Add(Pl)
    End Function

    ''' <summary>A 3d polyline through x,y,z triples.</summary>
    Function Pline3d(closed As Boolean, ParamArray xyz As Double()) As String
        Dim Pts As New Point3dCollection()
        ' Values are read in x,y,z triples, so the count must be a multiple of three.
        For I As Integer = 0 To xyz.Length - 1 Step 3
            Pts.Add(New Point3d(xyz(I), xyz(I + 1), xyz(I + 2)))
        Next
        Return Add(New Polyline3d(Poly3dType.SimplePoly, Pts, closed))
    End Function

    ''' <summary>Every entity of model space, in the order they were added.</summary>
    Function Entities() As List(Of Entity)
        ' A new transaction is opened on every call, so a read after a job sees the entities as
        ' the job left them.
        Dim Db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim Found As New List(Of Entity)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            Dim Ms As BlockTableRecord = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            For Each Id As ObjectId In Ms
                Found.Add(Tr.GetObject(Id, OpenMode.ForRead))
            Next
            Tr.Commit()
        End Using
        Return Found
    End Function

    ''' <summary>The vertices rounded to 6 places: figure jobs read 3d polylines a hair inside their ends.</summary>
    Function Rounded(ent As Entity) As Point3d()
        Return Vertices(ent).Select(Function(p) New Point3d(Math.Round(p.X, 6), Math.Round(p.Y, 6), Math.Round(p.Z, 6))).ToArray()
    End Function

    Function OfType(Of T As Entity)() As List(Of T)
        Return Entities().OfType(Of T)().ToList()
    End Function

    ''' <summary>The entity of a handle, read after the job.</summary>
    Function ByHandle(handle As String) As Entity
        ' First throws when no entity has the handle, for example after a job has replaced the
        ' object.
        Return Entities().First(Function(e) e.Handle.ToString() = handle)
    End Function

    ''' <summary>The vertices of a curve (polyline or 3d polyline) as points.</summary>
    Function Vertices(ent As Entity) As List(Of Point3d)
        Dim Pts As New List(Of Point3d)
        ' A line gives its two ends, and a light polyline gives its vertices at its elevation.
        If TypeOf ent Is Line Then
            Pts.Add(CType(ent, Line).StartPoint) : Pts.Add(CType(ent, Line).EndPoint)
        ElseIf TypeOf ent Is Polyline Then
            Dim Pl As Polyline = ent
            For I As Integer = 0 To Pl.NumberOfVertices - 1
                Pts.Add(Pl.GetPoint3dAt(I))
            Next
        Else
            ' Any other entity is cast to Polyline3d, so other types throw. Its vertices are
            ' opened by id in a transaction on the entity's own database.
            Dim Db As Database = ent.Database
            Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                For Each Id As ObjectId In CType(ent, Polyline3d)
                    Pts.Add(CType(Tr.GetObject(Id, OpenMode.ForRead), PolylineVertex3d).Position)
                Next
                Tr.Commit()
            End Using
        End If
        Return Pts
    End Function

    ''' <summary>A tool-strip button of a form by its designer name (Find sees controls only).</summary>
    Function Tool(form As System.Windows.Forms.Control, name As String) As System.Windows.Forms.ToolStripItem
        ' Every tool strip nested at any depth is searched, and dropdown items are searched too.
        ' Nothing is returned when no item matches, so calling PerformClick on the result would
        ' throw.
        For Each Strip As System.Windows.Forms.ToolStrip In AllControls(form).OfType(Of System.Windows.Forms.ToolStrip)()
            Dim Found As System.Windows.Forms.ToolStripItem() = Strip.Items.Find(name, True)
            If Found.Length > 0 Then Return Found(0)
        Next
        Return Nothing
    End Function

    Private Function AllControls(parent As System.Windows.Forms.Control) As IEnumerable(Of System.Windows.Forms.Control)
        ' Descends depth first, yielding each control before its children.
        Return parent.Controls.Cast(Of System.Windows.Forms.Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The output holds the text (the whole output is shown when it does not).</summary>
    Sub Has(output As String, part As String)
        ' The whole output goes into the failure message, so a missing line can be seen against
        ' everything the job printed.
        Assert.True(output.Contains(part), "missing """ & part & """ in:" & vbLf & output)
    End Sub

    Sub Near(expected As Double, actual As Double, Optional tol As Double = 0.001)
        ' The tolerance is inclusive and defaults to 0.001.
        Assert.True(Math.Abs(expected - actual) <= tol, "expected " & expected & " got " & actual)
    End Sub

End Module

''' <summary>The figure jobs (FigCmdUtils), each behind its licence check, on figures drawn for it.</summary>
Public Class FigureJobsTests

    <Fact>
    Public Sub MarkDrawsMarkersAtTheCentroidsAndTheElevationCrossings()
        NewDrawing()
        ' This 10 by 10 square has its centroid at (5,5).
        Pline(True, 0, 0, 10, 0, 10, 10, 0, 10)
        Dim Edt As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        ' Plus signs: each marker is two strokes crossing at its point.
        Dim Marks As Func(Of Point3d()) = Function() Edt.DrawnVectors.Select(Function(v) New Point3d(Math.Round((v.Item1.X + v.Item2.X) / 2, 6), Math.Round((v.Item1.Y + v.Item2.Y) / 2, 6), Math.Round(v.Item1.Z, 6))).Distinct().ToArray()
        Behind(Job("FigCmdUtils.Mark"), "all", "Type", "Point", "10")
        ' The first run sets the marker style. The second run marks centroids, and the square's
        ' only marker is at (5,5).
        Behind(Job("FigCmdUtils.Mark"), "all", "Centroids")
        Assert.Equal({New Point3d(5, 5, 0)}, Marks())
        ' A new run clears the last markers; a flat figure has no crossing.
        Pline3d(False, 0, 0, 100, 10, 0, 110, 20, 0, 100)
        Behind(Job("FigCmdUtils.Mark"), "all", "Elevation", "105")
        Assert.Equal({New Point3d(5, 0, 105), New Point3d(15, 0, 105)}, Marks())
    End Sub

    <Fact>
    Public Sub AreaSlideMovesTheSideToMeetTheTargetArea()
        NewDrawing()
        ' The 100 by 100 square starts with an area of 10,000.
        Dim H As String = Pline(True, 0, 0, 100, 0, 100, 100, 0, 100)
        ' The pick at 50,100 falls on the top side. Reaching 12000 on a base 100 wide takes 20
        ' more of height.
        Dim Out As String = Behind(Job("FigCmdUtils.AreaSlide"), "50,100", "12000")
        Has(Out, "Current Area: 10,000.0000")
        Has(Out, "Final Area 1")
        Near(12000, CType(ByHandle(H), Polyline).Area, 0.01)
    End Sub

    <Fact>
    Public Sub AuditFindsDuplicateVertices()
        NewDrawing()
        ' The second and third vertices both sit at (10,0), which makes the duplicate the audit
        ' reports.
        Dim H As String = Pline(False, 0, 0, 10, 0, 10, 0, 10, 10)
        Has(Behind(Job("FigCmdUtils.Audit"), H, "Duplicates"), "GMCLEAR")
        NewDrawing()
        Pline(False, 0, 0, 10, 0, 10, 10)
        Has(Behind(Job("FigCmdUtils.Audit"), "all", "Duplicates"), "No errors detected")
    End Sub

    <Fact>
    Public Sub AuditIntersectsFlagsACrossingButNotNeighboursMeetingAtAVertex()
        NewDrawing()
        ' Neighbouring segments only share their ends, so no crossing is reported.
        Pline(False, 0, 0, 10, 0, 10, 10, 0, 10)
        Has(Behind(Job("FigCmdUtils.Audit"), "all", "Intersects"), "No errors detected")
        NewDrawing()
        ' The first segment, (0,0)-(10,10), and the third, (10,0)-(0,10), cross at (5,5).
        Dim H As String = Pline(False, 0, 0, 10, 10, 10, 0, 0, 10)
        Has(Behind(Job("FigCmdUtils.Audit"), H, "Intersects"), "GMCLEAR")
    End Sub

    <Fact>
    Public Sub BreakByDistanceCutsTheFigureEveryStep()
        NewDrawing()
        Pline(False, 0, 0, 25, 0)
        Behind(Job("FigCmdUtils.Break"), "all", "Distance", "10")
        Dim Parts As List(Of Curve) = OfType(Of Curve)()
        Assert.Equal(3, Parts.Count)
        ' The lengths are sorted before comparing, so the order of the pieces in model space does
        ' not matter.
        Assert.Equal({10.0, 10.0, 5.0}, Parts.Select(Function(c) Math.Round(c.GetDistanceAtParameter(c.EndParam), 6)).OrderByDescending(Function(d) d).ToArray())
    End Sub

    <Fact>
    Public Sub CloseStandardClosesAnOpenFigure()
        NewDrawing()
        Dim H As String = Pline(False, 0, 0, 10, 0, 10, 10)
        Behind(Job("FigCmdUtils.Close"), H, "Standard")
        Assert.True(CType(ByHandle(H), Polyline).Closed)
    End Sub

    <Fact>
    Public Sub ConvertTurnsA2dPolylineIntoA3dPolyline()
        NewDrawing()
        Pline(False, 0, 0, 10, 0, 10, 10)
        ' The new 3d polyline keeps the plan vertices with Z = 0.
        Behind(Job("FigCmdUtils.Convert"), "all", "3dPoly")
        Dim P3 As Polyline3d = OfType(Of Polyline3d)().Single()
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(10, 10, 0)}, Vertices(P3).ToArray())
    End Sub

    <Fact>
    Public Sub DifferenceReportsPlanAndVerticalDistancesToASecondFigure()
        NewDrawing()
        ' Figure B runs 2 off figure A in plan and sits 2 higher (12 against 10), which is where
        ' the 2.000 deviation and vertical differences come from.
        Dim A As String = Pline3d(False, 0, 0, 10, 10, 0, 10, 20, 0, 10)
        Dim B As String = Pline3d(False, 0, 2, 12, 20, 2, 12)
        Dim Out As String = Behind(Job("FigCmdUtils.Difference"), A, "Figure", B)
        Has(Out, "Deviation 2.000 Minimum, 2.000 Maximum, 2.000 Average")
        Has(Out, "Elevation 10.000 Minimum, 12.000 Maximum, 11.000 Average")
        Has(Out, "VertDiffs 2.000 Minimum, 2.000 Maximum")
    End Sub

    <Fact>
    Public Sub ElevationsRaiseLiftsEveryVertex()
        NewDrawing()
        Dim H As String = Pline3d(False, 0, 0, 100, 10, 0, 101)
        ' Raising by 2.5 takes the vertices from 100 and 101 to 102.5 and 103.5.
        Behind(Job("FigCmdUtils.Elevations"), H, "Raise", "2.5")
        Assert.Equal({102.5, 103.5}, Vertices(ByHandle(H)).Select(Function(p) Math.Round(p.Z, 6)).ToArray())
    End Sub

    <Fact>
    Public Sub ElevationsPointsGivesEveryVertexItsPointsElevation()
        PointDrawing.NewWithPoints("1,0,0,100,EP", "2,40,30,110,EP", "3,90,30,98,EP")
        ' Each vertex sits in plan on one of the points and starts at Z 0, so any elevation
        ' afterwards comes from that point.
        Dim H As String = Pline3d(False, 0, 0, 0, 40, 30, 0, 90, 30, 0)
        Behind(Job("FigCmdUtils.Elevations"), H, "Points")
        Assert.Equal({100.0, 110.0, 98.0}, Vertices(ByHandle(H)).Select(Function(p) Math.Round(p.Z, 6)).ToArray())
    End Sub


    <Fact>
    Public Sub GradeInterpolatesElevationsByDistanceAlongTheFigure()
        NewDrawing()
        Dim H As String = Pline3d(False, 0, 0, 0, 25, 0, 0, 100, 0, 0)
        ' The vertices lie at 0, 25 and 100 along the figure. With end elevations 10 and 12, the
        ' middle one gets 10 + 2 × 25/100 = 10.5.
        Behind(Job("FigCmdUtils.Grade"), H, "Elevations", "", "", "10", "12")
        Assert.Equal({10.0, 10.5, 12.0}, Vertices(ByHandle(H)).Select(Function(p) Math.Round(p.Z, 6)).ToArray())
    End Sub


    <Fact>
    Public Sub OffsetsDrawsAParallelFigureAtTheDistance()
        NewDrawing()
        Pline3d(False, 0, 0, 5, 100, 0, 5)
        ' The new figure is the second entity in model space. It lies 10 off the flat line at Z 5,
        ' and the result is expected at Z 4.
        Behind(Job("FigCmdUtils.Offsets"), "all", "10", "-1", "Normal")
        Dim Made As Entity = Entities().Skip(1).Single()
        Dim Pts As List(Of Point3d) = Vertices(Made)
        Assert.Equal(10.0, Math.Abs(Pts(0).Y), 6)
        Assert.Equal(4.0, Pts(0).Z, 6)
    End Sub

    <Fact>
    Public Sub OriginStartsAClosedFigureAtThePickedVertex()
        NewDrawing()
        Dim H As String = Pline(True, 0, 0, 10, 0, 10, 10, 0, 10)
        ' The closed square is turned so that the picked corner (10,10) becomes vertex 0.
        Behind(Job("FigCmdUtils.Origin"), H, "10,10")
        Assert.Equal(New Point3d(10, 10, 0), Vertices(ByHandle(H))(0))
    End Sub

    <Fact>
    Public Sub OutputTabulatesStationsCoordinatesAndArcRadius()
        NewDrawing()
        Dim Pl As New Polyline()
        ' A bulge of 1 makes the first segment a half circle on the chord (0,0)-(10,0), which
        ' gives radius 5. The total length is 5π + 20 ≈ 35.708.
        Pl.AddVertexAt(0, New Point2d(0, 0), 1, 0, 0)
        Pl.AddVertexAt(1, New Point2d(10, 0), 0, 0, 0)
        Pl.AddVertexAt(2, New Point2d(10, 20), 0, 0, 0)
        Add(Pl)
        Behind(Job("FigCmdUtils.Output"), "all", "Table", "0,100")
        Dim Tbl As Table = OfType(Of Table)().Single()
        Dim Cells As New List(Of String)
        For R As Integer = 0 To Tbl.Rows.Count - 1
            For C As Integer = 0 To Tbl.Columns.Count - 1
                Cells.Add(Tbl.Cells(R, C).TextString)
            Next
        Next
        Assert.Contains("5", Cells)
        Assert.Contains(Cells, Function(t) t.StartsWith("35.70"))
    End Sub

    <Fact>
    Public Sub RemoveArcsReplacesTheBulgeWithChords()
        NewDrawing()
        Dim Pl As New Polyline()
        ' The half circle on the chord (0,0)-(20,0) has its centre at (10,0) and radius 10, so
        ' every chord point must lie 10 from that centre.
        Pl.AddVertexAt(0, New Point2d(0, 0), 1, 0, 0)
        Pl.AddVertexAt(1, New Point2d(20, 0), 0, 0, 0)
        Dim H As String = Add(Pl)
        Behind(Job("FigCmdUtils.RemoveArcs"), H, "0.25")
        Dim Done As Polyline = ByHandle(H)
        Assert.True(Done.NumberOfVertices > 5)
        For I As Integer = 0 To Done.NumberOfVertices - 1
            Assert.Equal(0.0, Done.GetBulgeAt(I))
            Near(10, Done.GetPoint2dAt(I).GetDistanceTo(New Point2d(10, 0)), 0.000001)
        Next
    End Sub

    <Fact>
    Public Sub RestoreArcsTurnsChordsBackIntoAnArc()
        NewDrawing()
        Dim Xy As New List(Of Double)
        For I As Integer = 0 To 40
            Dim A As Double = Math.PI * I / 40
            Xy.Add(100 - 50 * Math.Cos(A)) : Xy.Add(50 * Math.Sin(A))
        Next
        Xy.AddRange({150, -30, 150, -60})
        Dim H As String = Pline(False, Xy.ToArray())
        ' A quarter circle of 30 chords after a straight segment.
        Dim Qu As New List(Of Double)({100, 300})
        For I As Integer = 0 To 30
            ' The chord points run about centre (160,340) with radius 40, from (160,300) to
            ' (200,340).
            Qu.Add(160 + 40 * Math.Sin(Math.PI * I / 60)) : Qu.Add(340 - 40 * Math.Cos(Math.PI * I / 60))
        Next
        Qu.AddRange({200, 400})
        Dim H2 As String = Pline(False, Qu.ToArray())
        Behind(Job("FigCmdUtils.RestoreArcs"), "all")
        Dim Done As Polyline = ByHandle(H)
        ' The run of 40 chords becomes one half circle from the first point; the straight end stays whole.
        Assert.Equal(New Point2d(50, 0), Done.GetPoint2dAt(0))
        Assert.Equal(4, Done.NumberOfVertices)
        ' A bulge of -1 is a half circle turning clockwise, as this run from (50,0) over the top
        ' to (150,0) does.
        Near(-1, Done.GetBulgeAt(0), 0.0001)
        Assert.Equal(New Point2d(150, -60), Done.GetPoint2dAt(3))
        Dim Quarter As Polyline = ByHandle(H2)
        Assert.Equal(4, Quarter.NumberOfVertices)
        ' The quarter circle keeps vertices (100,300), (160,300), (200,340) and (200,400). Its
        ' bulge is tan(90°/4) = tan(π/8).
        Near(Math.Tan(Math.PI / 8), Quarter.GetBulgeAt(1), 0.0001)
    End Sub

    <Fact>
    Public Sub ReverseRunsAnOpenFigureFromItsOtherEnd()
        NewDrawing()
        Dim H As String = Pline3d(False, 0, 0, 1, 10, 0, 2, 10, 10, 3)
        Behind(Job("FigCmdUtils.Reverse"), H)
        ' The open figure's vertices come back in reverse order, elevations included.
        Assert.Equal({New Point3d(10, 10, 3), New Point3d(10, 0, 2), New Point3d(0, 0, 1)}, Rounded(ByHandle(H)))
        ' A closed one keeps its three corners: its closing course adds no vertex.
        Dim C As String = Pline3d(True, 0, 0, 1, 10, 0, 2, 10, 10, 3)
        Behind(Job("FigCmdUtils.Reverse"), C)
        Assert.Equal({New Point3d(10, 10, 3), New Point3d(10, 0, 2), New Point3d(0, 0, 1)}, Rounded(ByHandle(C)))
    End Sub

    <Fact>
    Public Sub ScaleByAreaAndByLengthAboutTheBasePoint()
        NewDrawing()
        Dim H As String = Pline(True, 0, 0, 10, 0, 10, 10, 0, 10)
        ' Reaching area 400 from 100 takes a linear factor of 2 about (0,0).
        Behind(Job("FigCmdUtils.Scale"), H, "0,0", "Area", "400")
        Near(400, CType(ByHandle(H), Polyline).Area, 0.01)
        Dim Open As String = Pline(False, 10, 0, 40, 0, 40, 20)
        ' The open figure is 30 + 20 = 50 long. Scaling it to 100 about (10,0) doubles it and
        ' leaves its first vertex where it was.
        Behind(Job("FigCmdUtils.Scale"), Open, "10,0", "Length", "100")
        Dim Pl As Polyline = ByHandle(Open)
        Near(100, Pl.Length, 0.000001)
        Assert.Equal(New Point2d(10, 0), Pl.GetPoint2dAt(0))
    End Sub

    <Fact>
    Public Sub SegmentSetsThe3dLengthOfThePickedEndSegment()
        NewDrawing()
        Dim H As String = Pline3d(False, 0, 0, 0, 10, 0, 0, 20, 0, 0)
        ' The pick at 18,0 chooses the end segment from (10,0) to (20,0). Setting its length from
        ' 10 to 15 moves the last vertex to (25,0,0).
        Dim Out As String = Behind(Job("FigCmdUtils.Segment"), "18,0", "Distance", "15")
        Has(Out, "Current Segment (3D): 10.000")
        Assert.Equal(New Point3d(25, 0, 0), Rounded(ByHandle(H))(2))
        ' A sloped line, picked by a point in plan: the end nearer the pick takes the elevation at
        ' the line's grade; picked by its handle, it is adjusted again.
        Dim L As String = Add(New Line(New Point3d(0, 50, 100), New Point3d(30, 90, 103)))
        Behind(Job("FigCmdUtils.Segment"), "15,70", "Elevation", "106")
        ' The line rises 3 over a plan length of 50, a grade of 0.06. Reaching 106 needs a rise of
        ' 6, which is 100 in plan, so the end moves to (0,50) + (60,80) = (60,130).
        Assert.Equal(New Point3d(60, 130, 106), Rounded(ByHandle(L))(1))
        Behind(Job("FigCmdUtils.Segment"), L, "Elevation", "103")
        ' Picked by handle, the start now moves back along the same grade from (60,130,106).
        ' Dropping 3 to reach 103 covers 50 in plan and lands at (30,90).
        Assert.Equal(New Point3d(30, 90, 103), Rounded(ByHandle(L))(0))
    End Sub

    <Fact>
    Public Sub SelectByLengthPicksOnlyFiguresInTheRange()
        NewDrawing()
        Dim A As String = Pline(False, 0, 0, 5, 0)
        Dim B As String = Pline(False, 0, 10, 50, 10)
        ' Only the figure 50 long lies in the length range 10 to 100. The figure 5 long is left
        ' out.
        Dim Out As String = Behind(Job("FigCmdUtils.SelectBy"), "all", "Length", "10", "100")
        Has(Out, "Total of (1) Figures Selected")
        Dim Picked As ObjectId() = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.SelectImplied().Value.GetObjectIds()
        Assert.Equal({B}, Picked.Select(Function(i) i.Handle.ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub SetClockwiseReversesOnlyCounterclockwiseFigures()
        NewDrawing()
        ' Ccw runs counterclockwise and Cw runs clockwise. After reversal Ccw keeps its first
        ' vertex, and the remaining vertices come in the opposite order.
        Dim Ccw As String = Pline(True, 0, 0, 10, 0, 10, 10, 0, 10)
        Dim Cw As String = Pline(True, 20, 0, 20, 10, 30, 10, 30, 0)
        Dim Out As String = Behind(Job("FigCmdUtils.SetClkWise"), "all", "clockWise")
        Has(Out, "Processed (1) Closed Figures, (0) Open Figures.")
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(0, 10, 0), New Point3d(10, 10, 0), New Point3d(10, 0, 0)}, Vertices(ByHandle(Ccw)).ToArray())
        Assert.Equal(New Point3d(20, 10, 0), Vertices(ByHandle(Cw))(1))
    End Sub

    <Fact>
    Public Sub StatisticsReportsVertexCountBoxAndSegments()
        NewDrawing()
        Pline3d(False, 50, 0, 0, 60, 0, 1, 70, 5, 2)
        Pline(True, 0, 0, 40, 0, 40, 10, 0, 10)
        Behind(Job("FigCmdUtils.Statistics"), "all", "Report", "Table", "0,100")
        ' There is one row per figure, in the order the figures were drawn, so the last row is the
        ' closed 40 by 10 rectangle and the one before it is the 3d polyline.
        Dim Tbl As Table = OfType(Of Table)().Single()
        Dim Row As New List(Of String)
        For C As Integer = 0 To Tbl.Columns.Count - 1
            Row.Add(Tbl.Cells(Tbl.Rows.Count - 1, C).TextString)
        Next
        Assert.Equal("4", Row(1))
        Assert.StartsWith("40", Row(3))
        Assert.StartsWith("10", Row(4))
        Assert.StartsWith("40", Row(8))
        ' An open 3d polyline of three vertices has one gap, from its first vertex to its last.
        Assert.Equal({"3", "20.616", "20.616"}, {Tbl.Cells(Tbl.Rows.Count - 2, 1).TextString, Tbl.Cells(Tbl.Rows.Count - 2, 5).TextString, Tbl.Cells(Tbl.Rows.Count - 2, 6).TextString})
    End Sub

    <Fact>
    Public Sub StraightenDropsTheVerticesBetweenTheTwoPoints()
        NewDrawing()
        Dim H As String = Pline3d(False, 0, 0, 0, 5, 3, 0, 8, -2, 0, 10, 0, 0, 20, 0, 0)
        ' The vertices (5,3) and (8,-2) lie between the two picks and are dropped.
        Behind(Job("FigCmdUtils.Straighten"), H, "0,0", "10,0")
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(20, 0, 0)}, Rounded(ByHandle(H)))
    End Sub

    <Fact>
    Public Sub TraverseDrawsLegsByDirectionAndCloses()
        NewDrawing()
        ' The first leg of 10 runs from 0,0 to (0,10). Each "Right" turns the next leg 90 degrees,
        ' and "Close" joins the last vertex back to the first.
        Behind(Job("FigCmdUtils.Traverse"), "0,0", "10", "Right", "10", "Right", "10", "Close")
        Dim Pl As Polyline = OfType(Of Polyline)().Single()
        Assert.True(Pl.Closed)
        ' The values are rounded to 9 places because legs worked out by trigonometry leave tiny
        ' errors.
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(0, 10, 0), New Point3d(10, 10, 0), New Point3d(10, 0, 0)}, Vertices(Pl).Select(Function(p) New Point3d(Math.Round(p.X, 9), Math.Round(p.Y, 9), 0)).ToArray())
    End Sub

    <Fact>
    Public Sub VertexDensifyAddsVerticesAtTheTargetDistance()
        NewDrawing()
        Dim H As String = Pline3d(False, 0, 0, 0, 30, 0, 0)
        Behind(Job("FigCmdUtils.VertexDensify"), H, "10")
        Assert.Equal({0.0, 10.0, 20.0, 30.0}, Rounded(ByHandle(H)).Select(Function(p) p.X).Distinct().ToArray())
    End Sub

    <Fact>
    Public Sub VertexEditRaisesTheVerticesFromPickToPickAndPutsOsnapBack()
        NewDrawing()
        ' OSMODE is set to 35 before the job runs, so the end of the test can check that the job
        ' put it back.
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", CShort(35))
        Dim H As String = Pline3d(False, 0, 0, 1, 10, 0, 2, 20, 0, 3, 30, 0, 4)
        Behind(Job("FigCmdUtils.VertexEdit"), H, "20,0,3", "10,0,2", "Vertical", "1.5")
        ' The picks at (20,0,3) and (10,0,2) bound the vertices to raise. A vertical change of 1.5
        ' takes them to 4.5 and 3.5, and the end vertices stay at 1 and 4.
        Assert.Equal({1.0, 3.5, 4.5, 4.0}, Rounded(ByHandle(H)).Select(Function(p) p.Z).ToArray())
        Assert.Equal(35, CInt(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("OSMODE")))
    End Sub

    <Fact>
    Public Sub VertexInsertByDistanceAddsAVertexOnTheFigure()
        NewDrawing()
        Dim H As String = Pline3d(False, 0, 0, 0, 20, 0, 10)
        ' Five along a plan length of 20 that rises 10 gives Z = 10 × 5/20 = 2.5. The blank answer
        ' ends the job.
        Behind(Job("FigCmdUtils.VertexInsert"), H, "Distance", "5", "")
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(5, 0, 2.5), New Point3d(20, 0, 10)}, Rounded(ByHandle(H)))
    End Sub

    <Fact>
    Public Sub VertexInsertRelativeAddsTheVertexAtTheFiguresElevation()
        NewDrawing()
        Dim H As String = Pline3d(False, 0, 0, 0, 20, 0, 10)
        ' Measured 5 from the point 0,0, the new vertex gets the figure's own elevation there,
        ' 2.5.
        Behind(Job("FigCmdUtils.VertexInsert"), H, "Relative", "0,0", "5", "")
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(5, 0, 2.5), New Point3d(20, 0, 10)}, Rounded(ByHandle(H)))
    End Sub

    <Fact>
    Public Sub VertexLinearDropsVerticesThatDoNotBend()
        NewDrawing()
        ' With a tolerance of 1, the vertices (10,0) and (20,0.01) are near enough to straight to
        ' drop. The corner (30,0) bends, so it stays.
        Dim H As String = Pline(False, 0, 0, 10, 0, 20, 0.01, 30, 0, 30, 10)
        Behind(Job("FigCmdUtils.VertexLinear"), H, "1")
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(30, 0, 0), New Point3d(30, 10, 0)}, Vertices(ByHandle(H)).ToArray())
    End Sub

    <Fact>
    Public Sub VertexTagEditSetsTheElevationOfTheTaggedVertex()
        NewDrawing()
        Dim H As String = Add(New Line(New Point3d(0, 0, 1), New Point3d(10, 0, 2)))
        Dim Tag As String = (Convert.ToInt64(H, 16) + 3).ToString("X")
        Dim Out As String = Behind(Job("FigCmdUtils.VertexTagEdit"), H, Tag, "7.5", "eXit")
        ' The tagged vertex is the line's end, and its elevation changes from 2 to 7.5.
        Assert.True(CType(ByHandle(H), Line).EndPoint.Z = 7.5, Out)
        ' No text is left behind after "eXit".
        Assert.Empty(OfType(Of MText)())
    End Sub

    <Fact>
    Public Sub VertexWeedThinsVerticesWithinTheLimits()
        NewDrawing()
        ' There are eight vertices: seven in a straight row along y = 0 and a corner at (6,6).
        Dim H As String = Pline(False, 0, 0, 1, 0, 2, 0, 3, 0, 4, 0, 5, 0, 6, 0, 6, 6)
        Dim Out As String = Behind(Job("FigCmdUtils.VertexWeed"), H, "5", "0", "100")
        Assert.True(Vertices(ByHandle(H)).Count < 8, Out)
        ' The end corner has to stay even while the middle vertices are thinned.
        Assert.Equal(New Point3d(6, 6, 0), Vertices(ByHandle(H)).Last())
    End Sub

    <Fact>
    Public Sub DetailReportCopiesTheCoursesAreaAndClosureOfAFigure()
        NewDrawing()
        ' The courses of the triangle are 30 east, 40 north and a closing 50 back to the start.
        ' Its area is 30 × 40 / 2 = 600 and its perimeter is 120.
        Dim Fig As String = Pline(True, 0, 0, 30, 0, 30, 40)
        Dim Rep As String = ""
        PtDialog(NewForm("FigDetReport"),
                 Sub(f)
                     Tool(f, "FigSel").PerformClick()
                     Tool(f, "TbrCpy").PerformClick()
                     Rep = System.Windows.Forms.Clipboard.GetText()
                 End Sub, {Fig})
        ' The closing course's bearing is rounded to the second, which leaves a closure error under 0.001.
        Dim Lin As String() = Rep.Split({vbCrLf}, StringSplitOptions.None)
        ' The closing bearing comes from atan(30/40) ≈ 36.8699°, which is 36°52'11.6" and shows as
        ' 36°52'12".
        Assert.Equal({"Bearing" & vbTab & "Distance", "N 90°00'00"" E" & vbTab & "30.000", "N 0°00'00"" E" & vbTab & "40.000", "S 36°52'12"" W" & vbTab & "50.000",
                      "Vertices:" & vbTab & "4", "Area:" & vbTab & "600.000", "Perimeter:" & vbTab & "120.000"}, Lin.Skip(4).Take(7))
        Assert.Equal({"Closure Error:" & vbTab & "0.000", "Closure Ratio:" & vbTab & "1/1000000+"}, Lin.Skip(12))
    End Sub

    <Fact>
    Public Sub DetailReportSendsItsCoursesToExcelAndWord()
        NewDrawing()
        Dim Fig As String = Pline(True, 0, 0, 30, 0, 30, 40)
        Dim Office As String = IO.Path.Combine(IO.Path.GetTempPath(), "OfficeApps")
        ' The folder is cleared before the run, so Written reads only files from this test.
        If IO.Directory.Exists(Office) Then IO.Directory.Delete(Office, True)
        PtDialog(NewForm("FigDetReport"),
                 Sub(f)
                     Tool(f, "FigSel").PerformClick()
                     Tool(f, "TbrExl").PerformClick()
                     Tool(f, "TbrWrd").PerformClick()
                 End Sub, {Fig})
        ' All files under an application's folder are concatenated in the order the file system
        ' returns them.
        Dim Written As Func(Of String, String) = Function(app) String.Join("", IO.Directory.GetFiles(IO.Path.Combine(Office, app), "*", IO.SearchOption.AllDirectories).Select(AddressOf IO.File.ReadAllText))
        ' The header row names the columns; a CSV cell that holds a quote is quoted, its quotes doubled.
        Assert.StartsWith("Bearing,Distance" & vbCrLf, Written("Excel"))
        Assert.Contains(String.Join(vbCrLf, {"""N 90°00'00"""" E"",30.000", """N 0°00'00"""" E"",40.000", """S 36°52'12"""" W"",50.000"}), Written("Excel"))
        Assert.StartsWith("Bearing" & vbTab & "Distance" & vbCrLf, Written("Word"))
        Assert.Contains(String.Join(vbCrLf, {"N 90°00'00"" E" & vbTab & "30.000", "N 0°00'00"" E" & vbTab & "40.000", "S 36°52'12"" W" & vbTab & "50.000"}), Written("Word"))
    End Sub

    <Fact>
    Public Sub SummaryReportListsEachFiguresLengthsAndElevations()
        NewDrawing()
        ' From (0,0,10) to (30,40,20) the plan length is 50 and the 3d length is √(2500 + 100).
        ' The mean elevation is 15 and the highest is 20.
        Pline3d(False, 0, 0, 10, 30, 40, 20)
        Dim Rep As System.Data.DataTable = Nothing
        ShownDialog(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(NewForm("FigSumReport")),
                    Sub(f)
                        Tool(f, "FigAll").PerformClick()
                        Tool(f, "RepGen").PerformClick()
                        ' The report's table, as the browser pane shows it.
                        Rep = f.GetType().GetField("RepTbl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                        ' Closing the form ends the modal dialog, so the test can carry on.
                        f.Close()
                    End Sub)
        Dim Fig As System.Data.DataRow = Rep.Rows(0)
        Near(50, Fig("Length2D"), 0.000001)
        Near(Math.Sqrt(2600), Fig("Length3D"), 0.000001)
        Near(15, Fig("AvgElev"), 0.000001)
        Near(20, Fig("MaxElev"), 0.000001)
        ' The row after the figure is the summary row.
        Assert.Equal("{SUM}", Rep.Rows(1)("Name"))
    End Sub

    <Fact>
    Public Sub ConnectJoinsPointsOfADescriptionNearestFirst()
        PointDrawing.NewWithPoints("1,20,0,3,EP", "2,0,0,1,EP", "3,10,0,2,EP", "4,5,50,9,TREE")
        ' Starting nearest -1,0, the EP points are joined in x order 0, 10, 20. The TREE point has
        ' another description and is left out.
        Behind(Job("FigCmdUtils.Connect"), "All", "-1,0", "EP")
        Dim Fig As Polyline3d = OfType(Of Polyline3d)().Single()
        Assert.Equal({New Point3d(0, 0, 1), New Point3d(10, 0, 2), New Point3d(20, 0, 3)}, Rounded(Fig))
    End Sub

    <Fact>
    Public Sub PointReportListsPointsWithinTheOffsetsOfAFigure()
        PointDrawing.NewWithPoints("1,10,3,5,A", "2,30,-8,6,B", "3,50,40,7,C")
        Dim H As String = Pline(False, 0, 0, 60, 0, 60, 40)
        Behind(Job("FigCmdUtils.PointReport"), H, "All", "1", "5", "Yes", "Table", "0,100")
        ' Point 1 lies 3 off at station 10; points 2 (8 off) and 3 (10 off) are left out.
        Dim Drawn As Line = OfType(Of Line)().Single()
        Assert.Equal(New Point3d(10, 3, 5), Drawn.StartPoint)
        ' The drawn line runs from the point to its foot on the figure's first segment.
        Assert.Equal(New Point3d(10, 0, 0), Rounded(Drawn)(1))
        Dim Tbl As Table = OfType(Of Table)().Single()
        Dim Cells As New List(Of String)
        For R As Integer = 0 To Tbl.Rows.Count - 1
            For C As Integer = 0 To Tbl.Columns.Count - 1
                Cells.Add(Tbl.Cells(R, C).TextString)
            Next
        Next
        Assert.Contains("3.000", Cells)
        Assert.Contains("10.000", Cells)
        Assert.DoesNotContain("B", Cells)
    End Sub

    <Fact>
    Public Sub VertexSnapMovesVerticesOntoNearbyPoints()
        PointDrawing.NewWithPoints("1,10.2,0.1,7,X")
        Dim H As String = Pline3d(False, 0, 0, 0, 10, 0, 0, 20, 0, 0)
        Behind(Job("FigCmdUtils.VertexSnap"), H, "0.5", "No")
        ' The point lies about 0.22 off the middle vertex in plan, inside 0.5. That vertex moves
        ' onto it, elevation included.
        Assert.Equal(New Point3d(10.2, 0.1, 7), Rounded(ByHandle(H))(1))
    End Sub

    <Fact>
    Public Sub DeleteLabelsErasesOnlyTheLabelsOfTheSelectedFigures()
        NewDrawing()
        Dim A As String = Pline(False, 0, 0, 10, 0)
        Dim B As String = Pline(False, 0, 10, 10, 10)
        Dim Db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            ' The application name is registered so that xdata under that name can be written on
            ' the labels.
            TorneTix.SupExtDatabase.RegAppAdd(Db, "DSMW_UPDATE")
            Tr.Commit()
        End Using
        Dim Labels As New List(Of String)
        For Each Fig As String In {A, B}
            Dim Lab As New MText() With {.Contents = "10.00"}
            ' The xdata uses group codes 1001 for the application name, 1000 for a string and 1005
            ' for a handle. Here the handle ties each label to its figure.
            Lab.XData = New ResultBuffer(New TypedValue(1001, "DSMW_UPDATE"), New TypedValue(1000, "GSL"), New TypedValue(1005, Fig))
            Labels.Add(Add(Lab))
        Next
        ' Only figure A is selected, so only the label whose handle points to A is erased.
        Behind(Job("FigCmdUtils.DeleteLabels"), A)
        Dim Left As List(Of String) = OfType(Of MText)().Select(Function(m) m.Handle.ToString()).ToList()
        Assert.Equal({Labels(1)}, Left)
    End Sub

    <Fact>
    Public Sub VertexCommitTurnsAFittedPolylineIntoASimpleOneUnderTheSameHandle()
        NewDrawing()
        Dim Pts As New Point3dCollection({New Point3d(0, 0, 0), New Point3d(10, 5, 0), New Point3d(20, 0, 0)})
        ' A curve-fit 2d polyline through three points.
        Dim H As String = Add(New Polyline2d(Poly2dType.FitCurvePoly, Pts, 0, False, 0, 0, Nothing))
        Behind(Job("FigCmdUtils.VertexCommit"), H)
        Dim Done As Polyline = Assert.IsType(Of Polyline)(ByHandle(H))
        ' The same handle now belongs to a light polyline whose vertices are the three fit points.
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(10, 5, 0), New Point3d(20, 0, 0)}, Rounded(Done))
        Assert.Empty(OfType(Of Polyline2d)())
    End Sub

    <Fact>
    Public Sub SubdivideSplitsAFourSidedFigureIntoRowsAndColumns()
        NewDrawing()
        ' The 40 by 20 rectangle has area 800. Two rows by two columns should give four parts of
        ' 200 each.
        Dim H As String = Pline(True, 0, 0, 40, 0, 40, 20, 0, 20)
        ShownDialog(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(NewForm("FigSubdivide")),
                    Sub(f)
                        Find(Of System.Windows.Forms.RadioButton)(f, "BndPln").Checked = True
                        Find(Of System.Windows.Forms.Button)(f, "SelObj").PerformClick()
                        Find(Of System.Windows.Forms.TextBox)(f, "NumRow").Text = "2"
                        Find(Of System.Windows.Forms.TextBox)(f, "NumCol").Text = "2"
                        Find(Of System.Windows.Forms.RadioButton)(f, "GenPln").Checked = True
                        Find(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
                    End Sub, {H})
        ' The parts are the polylines other than the source rectangle.
        Dim Parts As List(Of Polyline) = OfType(Of Polyline)().Where(Function(p) p.Handle.ToString() <> H).ToList()
        Assert.Equal(4, Parts.Count)
        Assert.All(Parts, Sub(p) Near(200, p.Area, 0.000001))
    End Sub


    <Fact>
    Public Sub VertexDeleteRemovesTheVertexNearestEachPick()
        NewDrawing()
        Dim H As String = Pline3d(False, 0, 0, 1, 10, 0, 2, 20, 0, 3, 30, 0, 4)
        ' The picks at 11,1 and 29,-1 lie nearest the vertices at x = 10 and x = 30. The blank
        ' answer ends the picking.
        Behind(Job("FigCmdUtils.VertexDelete"), H, "11,1", "29,-1", "")
        Assert.Equal({New Point3d(0, 0, 1), New Point3d(20, 0, 3)}, Rounded(ByHandle(H)))
    End Sub
End Class

''' <summary>The arc rules the figure and curve jobs rest on (TorneTix.ExtCircularArc).</summary>
Public Class CircularArcRuleTests

    <Fact>
    Public Sub ArcLengthAndChordPointsOfAHalfCircle()
        ' The arc through (0,0), (10,10) and (20,0) has its centre at (10,0) and radius 10. Its
        ' length is 10π and its bulge is ±1.
        Dim Half As New CircularArc3d(New Point3d(0, 0, 0), New Point3d(10, 10, 0), New Point3d(20, 0, 0))
        Near(Math.PI * 10, TorneTix.ExtCircularArc.ArcLength3D(Half), 0.000001)
        Near(1, Math.Abs(TorneTix.ExtCircularArc.BulgeFactor(Half)), 0.000001)
        ' Chords whose middle ordinate is 0.25: each spans 2R acos((R - 0.25) / R) of arc at most.
        Dim Pts As List(Of Point3d) = TorneTix.ExtCircularArc.Points(Half, 0.25)
        ' With R = 10, (R − 0.25)/R = 0.975, which makes the span about 4.482.
        Dim Span As Double = 20 * Math.Acos(0.975)
        ' 10π / 4.482 ≈ 7.01, which truncates to 7. That means 7 chords, so the arc's ends are not
        ' among the points and 6 points are expected.
        Assert.Equal(CInt(Fix(Math.PI * 10 / Span)) - 1, Pts.Count)
        Assert.All(Pts, Sub(p) Near(10, p.DistanceTo(New Point3d(10, 0, 0)), 0.000001))
    End Sub


    <Fact>
    Public Sub CurveSolvedFromAnyTwoPartsAgrees()
        ' A 90 degree curve of radius 100, given by each pair of its parts.
        For Each Given As ExtCurveX In {New ExtCurveX("DR", 90, 100), New ExtCurveX("CR", 200 * Math.Sin(Math.PI / 4), 100),
                                         New ExtCurveX("LR", 50 * Math.PI, 100), New ExtCurveX("RT", 100, 100),
                                         New ExtCurveX("DL", 90, 50 * Math.PI), New ExtCurveX("BC", Math.Tan(Math.PI / 8), 200 * Math.Sin(Math.PI / 4))}
            ' For a 90° curve of radius 100 the chord is 2R sin 45° ≈ 141.42, the arc is 50π, the
            ' tangent is R tan 45° = 100 and the bulge is tan(90°/4). Each pair of parts given has
            ' to give back every other part, including the middle ordinate R(1 − cos 45°) ≈ 29.29.
            Assert.True(Given.CrvSol)
            Near(100, Given.Radius, 0.000001)
            Near(90, Given.TotDeg, 0.000001)
            Near(50 * Math.PI, Given.ArcLen, 0.000001)
            Near(100, Given.TanLen, 0.000001)
            Near(100 * (1 - Math.Cos(Math.PI / 4)), Given.MidOrd, 0.000001)
        Next
    End Sub

End Class
