Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The surface drawing the surface and LiDAR tests build: a plane sampled on a grid, as points in
''' the drawing or as a TIN made by the plug-in, and what the jobs left behind.
''' </summary>
Friend Module SurDwg

    ''' <summary>The test plane: z = 100 + 0.1x + 0.05y.</summary>
    Function SdPlane(x As Double, y As Double) As Double
        ' At (0,0) this gives 100 and at (40,40) 100 + 4 + 2 = 106, so every sample lies in
        ' 100..106. A planar TIN or grid reproduces a plane exactly, so the tests can compare the
        ' plug-in's interpolated elevations against this function at any point inside the extent.
        Return 100 + 0.1 * x + 0.05 * y
    End Function

    ''' <summary>The plane sampled every 10 units over 0..40 by 0..40 (25 points).</summary>
    Function SdPlanePoints() As List(Of Point3d)
        ' X is the outer loop and Y the inner one, so the point in grid column i and row j sits at
        ' index i*5 + j. The ArcInfo conversion test relies on this order when it numbers its
        ' nodes.
        Dim Pts As New List(Of Point3d)
        For X As Integer = 0 To 40 Step 10
            For Y As Integer = 0 To 40 Step 10
                Pts.Add(New Point3d(X, Y, SdPlane(X, Y)))
            Next
        Next
        Return Pts
    End Function

    ''' <summary>A new drawing holding the plane as a TIN named name, made by the plug-in.</summary>
    Sub SdPlaneTin(name As String)
        ' The drawing is made first, so the TIN goes into a drawing with no earlier surfaces. The
        ' tests that later call GetNameDict().Single() rely on that.
        NewDrawing()
        Behind(Sub() Surfaces.QuickMakeTin(SdPlanePoints(), name))
    End Sub

    ''' <summary>Adds an entity to model space; gives its handle as typed at a prompt.</summary>
    Function SdAdd(ent As Entity) As String
        ' Works on whichever document is active, so a drawing must have been made or opened before
        ' any entity is added.
        Dim Db As Database = AcApp.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            ' The block table is only read, but model space is opened for write because
            ' AppendEntity needs its owner open that way.
            Dim Ms As BlockTableRecord = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Ms.AppendEntity(ent)
            ' Hands the new entity to the transaction, so it becomes part of the database and is
            ' closed with the commit rather than left to the caller.
            Tr.AddNewlyCreatedDBObject(ent, True)
            Tr.Commit()
        End Using
        ' The handle is assigned when the entity is appended, so it can still be read after the
        ' transaction has closed.
        Return ent.Handle.ToString()
    End Function

    ''' <summary>The plane's points drawn as points.</summary>
    Sub SdDrawPlanePoints()
        For Each P As Point3d In SdPlanePoints()
            ' Each point goes through its own SdAdd call, and so its own transaction, in the
            ' list's x-then-y order.
            SdAdd(New DBPoint(P))
        Next
    End Sub

    ''' <summary>The plane's triangles, as the plug-in builds them, drawn as 3D faces (32).</summary>
    Sub SdDrawPlaneFaces()
        ' The TIN is only a source of triangles here. It is built in memory and never stored, so
        ' the drawing receives faces and no surface.
        Dim Src As New TinSurface
        Behind(Sub()
                   Src.SetPoints(SdPlanePoints())
                   ' Built from the 25 grid points. The tests expect 32 triangles from it: two for
                   ' each of the 16 ten-unit cells.
                   Src.Build(True)
               End Sub)
        For Each Tri As Triangle In Src.GetTrianglesBasic()
            ' A Face has four corners. Repeating PointA as the fourth corner makes it a triangle,
            ' and the tests read back only vertices 0 to 2.
            Dim Fac As New Face
            Fac.SetVertexAt(0, Tri.PointA)
            Fac.SetVertexAt(1, Tri.PointB)
            Fac.SetVertexAt(2, Tri.PointC)
            Fac.SetVertexAt(3, Tri.PointA)
            SdAdd(Fac)
        Next
    End Sub

    ''' <summary>A light polyline through x,y pairs at an elevation.</summary>
    Function SdPline(closed As Boolean, elev As Double, ParamArray xy As Double()) As String
        ' Reads xy two values at a time: vertex I \ 2 takes xy(I) and xy(I + 1). So SdPline(False,
        ' 110, 0, 10, 40, 10) gives vertices (0,10) and (40,10). xy must have an even length.
        Dim Pl As New Polyline()
        For I As Integer = 0 To xy.Length - 1 Step 2
            Pl.AddVertexAt(I \ 2, New Point2d(xy(I), xy(I + 1)), 0, 0, 0)
        Next
        ' Bulges and widths are all zero, so the segments are straight. A light polyline has a
        ' single elevation, so every vertex lies at elev.
        Pl.Closed = closed
        Pl.Elevation = elev
        Return SdAdd(Pl)
    End Function

    ''' <summary>Every entity of model space, in the order they were added.</summary>
    Function SdEntities() As List(Of Entity)
        Dim Db As Database = AcApp.DocumentManager.MdiActiveDocument.Database
        Dim Found As New List(Of Entity)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            ' Model space is only read here. Each entity is opened for read and returned so
            ' callers can check properties such as Layer, Area or Elevation.
            Dim Ms As BlockTableRecord = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            For Each Id As ObjectId In Ms
                Found.Add(Tr.GetObject(Id, OpenMode.ForRead))
            Next
            Tr.Commit()
        End Using
        Return Found
    End Function

    ''' <summary>
    ''' Filters SdEntities by runtime type and keeps model-space order. For example, Polyline
    ''' matches light polylines only, because Polyline3d is a separate type.
    ''' </summary>
    Function SdOfType(Of T As Entity)() As List(Of T)
        Return SdEntities().OfType(Of T)().ToList()
    End Function

    ''' <summary>The TIN stored in the drawing under a surface name.</summary>
    Function SdStoredTin(name As String) As TinSurface
        Dim Tin As TinSurface = Nothing
        ' The stored TIN is opened by the key that Surfaces.KeyName derives from the surface name,
        ' not by the name itself.
        Behind(Sub() Tin = New TinSurface(Surfaces.KeyName(name)))
        Return Tin
    End Function

    ''' <summary>
    ''' A fresh scratch folder under one root in the temp folder. Folders are kept: the file
    ''' dialogs reopen in the last folder used, which must still exist.
    ''' </summary>
    Function SdScratch() As String
        ' The first eight hex digits of a new GUID name the folder, so each call gets its own
        ' folder under the shared root and files from earlier tests cannot collide.
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "TorneTix.SurfaceTests", Guid.NewGuid().ToString("N").Substring(0, 8))
        ' CreateDirectory also makes the shared root and the temp subfolder when they do not exist
        ' yet.
        Directory.CreateDirectory(Dir)
        Return Dir
    End Function

    ''' <summary>Answers a file dialog (the form Mono shows for it) with a file name, as typed and confirmed.</summary>
    Function SdAnswerFile(f As Form, fileName As String) As Boolean
        ' The form Mono shows for a file dialog keeps its FileDialog in a private field named
        ' owner. A missing field, or one holding something else, means the form is another window,
        ' and False lets callers close or answer it some other way.
        Dim OwnFld As FieldInfo = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
        If OwnFld Is Nothing OrElse Not TypeOf OwnFld.GetValue(f) Is FileDialog Then Return False
        Dim Dlg As Object = OwnFld.GetValue(f)
        Dim Flg As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' Fills the dialog's private file-name box and clicks its open/save button, as a user
        ' would. If either field is absent, GetField gives Nothing and this line throws, which
        ' SdShown reports as a failed drive.
        CType(GetType(FileDialog).GetField("fileNameComboBox", Flg).GetValue(Dlg), ComboBox).Text = fileName
        CType(GetType(FileDialog).GetField("openSaveButton", Flg).GetValue(Dlg), Button).PerformClick()
        ' True tells SdFiles that a name was used up, so the next file dialog gets the next name.
        Return True
    End Function

    ''' <summary>
    ''' ShownDialog whose drive, when it throws, closes the dialog it was given (so no dialog is left
    ''' open for the next test) and hands the failure on once the job has returned.
    ''' </summary>
    Function SdShown(job As Action, drive As Action(Of Form), Optional answers As String() = Nothing) As Type
        ' Only the first failure is kept, so the exception reported is the earliest one even if
        ' closing the form triggers more.
        Dim Failed As Exception = Nothing
        Dim Shown As Type = ShownDialog(job, Sub(f)
                                                 Try
                                                     drive(f)
                                                 Catch Ex As Exception
                                                     If Failed Is Nothing Then Failed = Ex
                                                     ' Closing the form ends the modal dialog, so the job
                                                     ' can return instead of waiting on a dialog that no
                                                     ' step will answer.
                                                     f.Close()
                                                 End Try
                                             End Sub, answers)
        ' Thrown only after ShownDialog has returned, so the job has finished first. The driving
        ' failure is attached as the inner exception.
        If Failed IsNot Nothing Then Throw New Exception("Driving the dialog failed", Failed)
        Return Shown
    End Function

    ''' <summary>Answers the file dialogs the job opens, one name each, in turn; closes any other (a message).</summary>
    Function SdFiles(ParamArray names As String()) As Action(Of Form)
        ' The returned lambda captures Nxt, so the count persists across calls: the first file
        ' dialog gets names(0), the next names(1), and so on.
        Dim Nxt As Integer = 0
        Return Sub(f)
                   ' When the names run out, or SdAnswerFile finds no file dialog (for example a
                   ' message box), the form is closed instead. A third file dialog after two names
                   ' is therefore closed, not answered.
                   If Nxt < names.Length AndAlso SdAnswerFile(f, names(Nxt)) Then Nxt += 1 Else f.Close()
               End Sub
    End Function

    ''' <summary>
    ''' A LAS file of the plane's 25 points (or of the points given), class 2, written by the plug-in's
    ''' point cloud file.
    ''' </summary>
    Function SdLas(fileName As String, Optional pts As List(Of Point3d) = Nothing) As String
        Behind(Sub()
                   Using Cf As New CloudFile
                       ' Writes the points given, or the plane's 25 points when pts is Nothing.
                       Cf.AddList(If(pts, SdPlanePoints()))
                       ' Every point gets class 2, the same class SdLasPoints keeps when it reads
                       ' a file back.
                       Cf.SetClassValue(2)
                       Cf.Export(fileName)
                   End Using
               End Sub)
        ' Returns the name it was given, so a test can create the file and keep its path in one
        ' statement.
        Return fileName
    End Function

    ''' <summary>A TIN file of the plane, built and written by the plug-in's TIN surface.</summary>
    Function SdTinFile(fileName As String) As String
        Behind(Sub()
                   Dim Tin As New TinSurface
                   Tin.SetPoints(SdPlanePoints())
                   ' Build runs before SaveFile, so the file holds triangles and not only points.
                   ' The import and conversion tests expect 32 triangles from it.
                   Tin.Build(True)
                   Tin.SaveFile(fileName)
               End Sub)
        Return fileName
    End Function

    ''' <summary>The points of a LAS file, read by the plug-in's point cloud file.</summary>
    Function SdLasPoints(fileName As String) As List(Of Point3d)
        Dim Pts As List(Of Point3d) = Nothing
        Behind(Sub()
                   Using Cf As New CloudFile
                       ' Only class 2 is read, matching what SdLas writes. Points of any other
                       ' class in the file are left out of the list.
                       Cf.ClassLimits = New List(Of Byte)({2})
                       Cf.Import(fileName)
                       ' The points are taken before the Using block disposes the cloud file.
                       Pts = Cf.Points()
                   End Using
               End Sub)
        Return Pts
    End Function

    ''' <summary>
    ''' Runs a click that opens file dialogs from inside a dialog being driven, answering them in
    ''' turn with the names given (a timer of its own, since the driving one is busy meanwhile).
    ''' </summary>
    Sub SdNested(click As Action, ParamArray names As String())
        ' Answer is created once, so its name counter carries across every file dialog that the
        ' click opens.
        Dim Answer As Action(Of Form) = SdFiles(names)
        ' Forms already open, including the dialog being driven, go into Seen at the start, so the
        ' timer never answers them.
        Dim Seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        ' The timer polls every 100 ms. The click blocks inside the nested dialog's modal loop,
        ' and that loop still dispatches the timer's ticks.
        Using Tmr As New Timer With {.Interval = 100}
            AddHandler Tmr.Tick, Sub()
                                     For Each Frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                         ' The open forms are copied with ToList so that closing
                                         ' one inside Answer does not change the list being
                                         ' walked. Seen.Add is True only the first time a form is
                                         ' met, so each modal, visible form is answered once. Exit
                                         ' For limits a tick to one form.
                                         If Frm.Modal AndAlso Frm.Visible AndAlso Seen.Add(Frm) Then Answer(Frm) : Exit For
                                     Next
                                 End Sub
            ' The timer starts before the click, because the click does not return until the
            ' dialogs it opens have been closed.
            Tmr.Start()
            ' Once click returns, leaving the Using block disposes the timer, so it stops
            ' answering forms in later steps.
            click()
        End Using
    End Sub

    ''' <summary>A tool strip item of the dialog by its designer name.</summary>
    Function SdItem(f As Form, name As String) As ToolStripItem
        ' Items.Find with True also searches drop-down items. First throws when no tool strip has
        ' an item of that name.
        Return SdAllControls(f).OfType(Of ToolStrip)().SelectMany(Function(b) b.Items.Find(name, True)).First()
    End Function

    ''' <summary>Clicks a button or a tool strip item of the dialog by its designer name.</summary>
    Sub SdClick(f As Form, name As String)
        ' Ordinary controls are searched first. A match there is cast to Button, and the cast
        ' throws if it is another kind of control. Tool strip items are searched only when no
        ' control matches.
        Dim Found As Control() = f.Controls.Find(name, True)
        If Found.Length > 0 Then
            CType(Found(0), Button).PerformClick()
            Return
        End If
        For Each Bar As ToolStrip In SdAllControls(f).OfType(Of ToolStrip)()
            Dim Itm As ToolStripItem() = Bar.Items.Find(name, True)
            If Itm.Length > 0 Then Itm(0).PerformClick() : Return
        Next
        ' Reached only when neither a control nor a tool strip item has the name.
        Throw New ArgumentException("No control " & name)
    End Sub

    ''' <summary>The control beside a label in a dialog laid out in rows (DialogRows).</summary>
    Function SdRow(Of T As Control)(f As Control, label As String) As T
        ' The label text must match exactly, colon included, as in "Minor Interval:". First throws
        ' when no label matches.
        Dim Lbl As Label = SdAllControls(f).OfType(Of Label)().First(Function(l) l.Text = label)
        ' The label's parent is taken to be the row table. The wanted control sits one column to
        ' the right, in the same row.
        Dim Tbl As TableLayoutPanel = Lbl.Parent
        Dim Pos As TableLayoutPanelCellPosition = Tbl.GetPositionFromControl(Lbl)
        ' An empty cell gives Nothing, and a control of another type makes the cast throw.
        Return CType(Tbl.GetControlFromPosition(Pos.Column + 1, Pos.Row), T)
    End Function

    ''' <summary>A button by its caption.</summary>
    Function SdButtonOf(f As Control, caption As String) As Button
        ' The caption must match exactly. The first button in depth-first control order wins.
        Return SdAllControls(f).OfType(Of Button)().First(Function(b) b.Text = caption)
    End Function

    ''' <summary>
    ''' Depth-first: each control is followed by all of its descendants before its next sibling, so
    ''' controls nested in panels, tab pages and tool strips are all found.
    ''' </summary>
    Function SdAllControls(f As Control) As List(Of Control)
        Dim Lst As New List(Of Control)
        For Each C As Control In f.Controls
            Lst.Add(C)
            Lst.AddRange(SdAllControls(C))
        Next
        Return Lst
    End Function

End Module

''' <summary>The surface jobs (Sur* commands), each run behind its licence check on a surface built here.</summary>
Public Class SurfaceJobsTests

    ''' <summary>
    ''' Builds a TIN from the drawn points alone, with breaklines and boundary off, and stores it in
    ''' the drawing under the name typed into EmbNam.
    ''' </summary>
    <Fact>
    Public Sub SurTinMak_BuildsAndEmbedsTinFromDrawnPoints()
        NewDrawing()
        SdDrawPlanePoints()
        ' The answer "all" goes to the selection prompt that the SrcSel button opens.
        Dim Shown As Type = SdShown(Sub() AcApp.ShowModalDialog(New SurTinCreate),
                                        Sub(f)
                                            Find(Of CheckBox)(f, "AppBrk").Checked = False
                                            Find(Of CheckBox)(f, "AppBnd").Checked = False
                                            Find(Of RadioButton)(f, "StoEmb").Checked = True
                                            Find(Of Button)(f, "SrcSel").PerformClick()
                                            Find(Of ComboBox)(f, "EmbNam").Text = "Ground"
                                            Find(Of Button)(f, "Accept").PerformClick()
                                        End Sub, {"all"})
        ' The dialog that ShownDialog reports must be the one the job was asked to open.
        Assert.Equal(GetType(SurTinCreate), Shown)
        Dim Tin As TinSurface = SdStoredTin("Ground")
        Assert.Equal(25, Tin.Points.Count)
        ' A 5 by 5 grid of points has 16 cells, and each cell splits into 2 triangles: 32.
        Assert.Equal(32, Tin.GetTriangleIds.Count)
        ' (13,27) lies inside a triangle, not on a vertex, so this checks interpolation: 100 + 1.3
        ' + 1.35 = 102.65.
        Assert.Equal(SdPlane(13, 27), Tin.ElevationAt(New Point3d(13, 27, 0)), 6)
    End Sub

    <Fact>
    Public Sub SurQuiMak_MakesTinFromSelection()
        NewDrawing()
        SdDrawPlanePoints()
        ' "all" selects every point, and "Standard" answers the job's next prompt. The check
        ' against the plane shows that this choice keeps the drawn elevations.
        Behind(Sub() SurCmdUtils.QuickMake(), "all", "Standard")
        Dim Names As Dictionary(Of String, String) = Nothing
        Behind(Sub() Names = Surfaces.GetNameDict())
        ' Single fails unless the job made exactly one surface, and that surface's type must be
        ' TIN.
        Assert.Equal("TIN", Names.Values.Single())
        Dim Tin As TinSurface = SdStoredTin(Names.Keys.Single())
        Assert.Equal(25, Tin.Points.Count)
        ' At (31,4) the plane gives 100 + 3.1 + 0.2 = 103.3.
        Assert.Equal(SdPlane(31, 4), Tin.ElevationAt(New Point3d(31, 4, 0)), 6)
    End Sub

    <Fact>
    Public Sub SurQuiMak_DensityMultipliesElevationsByNeighbourCount()
        NewDrawing()
        SdDrawPlanePoints()
        ' Within 10 a corner point has 2 neighbours, a middle one 4.
        Behind(Sub() SurCmdUtils.QuickMake(), "all", "Density", "10", "Multiply")
        Dim Names As Dictionary(Of String, String) = Nothing
        Behind(Sub() Names = Surfaces.GetNameDict())
        Dim Pts As List(Of Point3d) = SdStoredTin(Names.Keys.Single()).Points
        ' The corner (0,0) has neighbours (10,0) and (0,10) within 10, so its z of 100 becomes
        ' 200.
        Assert.Equal(SdPlane(0, 0) * 2, Pts.Single(Function(p) p.X = 0 AndAlso p.Y = 0).Z, 6)
        ' (20,20) has four neighbours 10 away. The diagonal ones are 14.14 away and outside the
        ' radius, so 104 becomes 416.
        Assert.Equal(SdPlane(20, 20) * 4, Pts.Single(Function(p) p.X = 20 AndAlso p.Y = 20).Z, 6)
    End Sub

    <Fact>
    Public Sub SurDrwBnd_OutlinesTheSurface()
        SdPlaneTin("Ground")
        ' Polylines are counted before the job runs, so Skip(Before) leaves only what the job
        ' added, and Single requires exactly one.
        Dim Before As Integer = SdOfType(Of Polyline)().Count
        Behind(Sub() SurCmdUtils.DrawBoundary())
        Dim Outline As Polyline = SdOfType(Of Polyline)().Skip(Before).Single()
        Assert.True(Outline.Closed)
        ' The outline encloses the 40 by 40 extent, 1600. Abs makes the check independent of the
        ' outline's direction.
        Assert.Equal(1600, Math.Abs(Outline.Area), 3)
    End Sub

    <Fact>
    Public Sub SurConGen_DrawsContoursOnThePlane()
        SdPlaneTin("Ground")
        ' Only the minor interval is set, and every other field keeps the dialog's default. The
        ' layer names and the major level checked below come from those defaults.
        SdShown(Sub() AcApp.ShowModalDialog(New SurContour),
                    Sub(f)
                        SdRow(Of TextBox)(f, "Minor Interval:").Text = "1"
                        SdButtonOf(f, "Accept").PerformClick()
                    End Sub)
        ' Contours are the polylines on layers whose names start with CONTOUR.
        Dim Lines As List(Of Polyline) = SdOfType(Of Polyline)().Where(Function(p) p.Layer.StartsWith("CONTOUR")).ToList()
        Assert.Contains(Lines, Function(p) p.Elevation = 101 AndAlso p.Layer = "CONTOUR-MINOR")
        ' With interval 1 over 100..106, levels 101 to 105 cross the plane. 105 must be on the
        ' major layer and 101 on the minor one.
        Assert.Contains(Lines, Function(p) p.Elevation = 105 AndAlso p.Layer = "CONTOUR-MAJOR")
        ' Levels that pass through the plane's points give no contour that collapses onto one.
        Assert.All(Lines, Sub(p) Assert.True(p.Length > 0.001, "zero-length contour at " & p.Elevation))
        ' Every vertex of a 103 contour must satisfy 100 + 0.1x + 0.05y = 103, for example (30,0)
        ' or (10,40).
        For Each Con As Polyline In Lines.Where(Function(p) p.Elevation = 103)
            For I As Integer = 0 To Con.NumberOfVertices - 1
                Dim V As Point2d = Con.GetPoint2dAt(I)
                Assert.Equal(103, SdPlane(V.X, V.Y), 6)
            Next
        Next
    End Sub

    <Fact>
    Public Sub SurConGen_RunsTheContourOnThroughCornersOnTheLevel()
        NewDrawing()
        ' The four square corners are at 100, 110, 120 and 110, and two inner points are at 112
        ' and 108. The 110 level therefore passes exactly through the corners (1100,5000) and
        ' (1000,5100).
        Behind(Sub() Surfaces.QuickMakeTin(New List(Of Point3d) From {New Point3d(1000, 5000, 100), New Point3d(1100, 5000, 110),
            New Point3d(1100, 5100, 120), New Point3d(1000, 5100, 110), New Point3d(1050, 5050, 112), New Point3d(1070, 5020, 108)}, "Corners"))
        SdShown(Sub() AcApp.ShowModalDialog(New SurContour),
                    Sub(f)
                        SdRow(Of TextBox)(f, "Minor Interval:").Text = "5"
                        SdButtonOf(f, "Accept").PerformClick()
                    End Sub)
        Dim Con As Polyline = SdOfType(Of Polyline)().Single(Function(p) p.Elevation = 110)
        ' Vertices are compared as two-decimal text, which absorbs tiny floating-point
        ' differences.
        Dim Pts As List(Of String) = Enumerable.Range(0, Con.NumberOfVertices).Select(Function(i) Con.GetPoint2dAt(i).X.ToString("0.00") & "," & Con.GetPoint2dAt(i).Y.ToString("0.00")).ToList()
        ' The contour may run in either direction, so it is reversed when it does not start at
        ' (1100,5000).
        If Pts(0) <> "1100.00,5000.00" Then Pts.Reverse()
        ' Each inner vertex is where 110 crosses an edge linearly. From (1050,5050,112) to
        ' (1070,5020,108) the level is halfway along, at (1060,5035). From (1050,5050,112) to
        ' (1000,5000,100) it is 2/12 of the way, at (1041.67,5041.67).
        Assert.Equal({"1100.00,5000.00", "1075.00,5033.33", "1060.00,5035.00", "1041.67,5041.67", "1000.00,5100.00"}, Pts)
    End Sub

    <Fact>
    Public Sub SurTinGrd_WritesGridFileOfTheTin()
        SdPlaneTin("Ground")
        Dim OutFil As String = Path.Combine(SdScratch(), "ground.grd")
        ' The answers 10, 0,0 and 40,40 go to the job's prompts in order, and the save dialog is
        ' answered with OutFil.
        SdShown(Sub() SurCmdUtils.TinToGrid(), Sub(f) SdAnswerFile(f, OutFil), {"10", "0,0", "40,40"})
        Assert.True(File.Exists(OutFil))
        Dim Grd As New GridSurface
        Behind(Sub() Grd.LoadFile(OutFil))
        ' (20,30) is a node of the 10-unit grid: 100 + 2 + 1.5 = 103.5, checked to 4 places.
        Assert.Equal(SdPlane(20, 30), Grd.ElevationAt(New Point3d(20, 30, 0)), 4)
    End Sub

    <Fact>
    Public Sub SurExpPts_WritesSelectedVerticesAsCsv()
        NewDrawing()
        SdDrawPlanePoints()
        Dim OutFil As String = Path.Combine(SdScratch(), "pts.csv")
        SdShown(Sub() SurCmdUtils.ExportPts(), Sub(f) SdAnswerFile(f, OutFil), {"all"})
        Dim Lines As String() = File.ReadAllLines(OutFil)
        ' One line per drawn point and no header line: 25 in all.
        Assert.Equal(25, Lines.Length)
        ' Parsed with the invariant culture so the decimal point reads the same on any machine
        ' locale.
        Dim Xyz As Double() = Lines(0).Split(","c).Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()
        Assert.Equal(SdPlane(Xyz(0), Xyz(1)), Xyz(2), 6)
    End Sub

    <Fact>
    Public Sub SurFilImp_ImportsTinFile()
        NewDrawing()
        ' The file's base name, Hill, is the name SdStoredTin loads the imported surface under.
        Dim TinFil As String = SdTinFile(Path.Combine(SdScratch(), "Hill.mst"))
        SdShown(Sub() SurCmdUtils.Import(), Sub(f) SdAnswerFile(f, TinFil))
        Dim Tin2 As TinSurface = SdStoredTin("Hill")
        Assert.Equal(32, Tin2.GetTriangleIds.Count)
        ' At (7,22) the plane gives 100 + 0.7 + 1.1 = 101.8.
        Assert.Equal(SdPlane(7, 22), Tin2.ElevationAt(New Point3d(7, 22, 0)), 6)
    End Sub

    <Fact>
    Public Sub SurVolCal_FillBetweenStoredTinAndRaisedPlane()
        SdPlaneTin("Ground")
        Dim Res As DataGridView = Nothing
        SdShown(Sub() AcApp.ShowModalDialog(New SurVolumes),
                    Sub(f)
                        Dim Bas As TabControl = Find(Of TabControl)(f, "BasCon")
                        ' On the base page the first grid row is selected. Ground is the drawing's
                        ' only surface, so it is the base.
                        Bas.SelectedTab = Bas.TabPages("BasPg4")
                        Dim BasGrd As DataGridView = Find(Of DataGridView)(f, "BasGrd")
                        BasGrd.Rows(0).Cells(0).Selected = True
                        BasGrd.Rows(0).Cells(1).Selected = True
                        Dim Cmp As TabControl = Find(Of TabControl)(f, "CmpCon")
                        ' The comparison surface is a flat plane at elevation 110 over the window
                        ' 0,0 to 40,40, the TIN's full extent.
                        Cmp.SelectedTab = Cmp.TabPages("CmpPg3")
                        Find(Of TextBox)(f, "CmpLlx").Text = "0"
                        Find(Of TextBox)(f, "CmpLly").Text = "0"
                        Find(Of TextBox)(f, "CmpUrx").Text = "40"
                        Find(Of TextBox)(f, "CmpUry").Text = "40"
                        Find(Of NumericUpDown)(f, "CmpElv").Value = 110
                        Find(Of CheckBox)(f, "AppBrk").Checked = False
                        Find(Of Control)(f, "LinUni").Text = "Feet"
                        ' The cut factor 1.30 and fill factor 0.90 feed the net volume checked
                        ' below.
                        Find(Of TextBox)(f, "CutFac").Text = "1.30"
                        Find(Of TextBox)(f, "FilFac").Text = "0.90"
                        Find(Of ToolStrip)(f, "TooStr").Items("CalVol").PerformClick()
                        ' The result grid is kept so it can be read after the dialog has closed.
                        Res = Find(Of DataGridView)(f, "ResGrd")
                    End Sub)
        ' Rows are keyed by the caption in the first column, such as "Fill Volume:". The empty new
        ' row is skipped so it adds no Nothing key to the dictionary.
        Dim Rows As Dictionary(Of String, Object) = Res.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).ToDictionary(Function(r) CStr(r.Cells(0).Value), Function(r) r.Cells(1).Value)
        ' The plane at 110 lies above the ground (100..106, mean 103) by 7 on average over 1600.
        Assert.Equal(1600 * 7, CDbl(Rows("Fill Volume:")) - CDbl(Rows("Cut Volume:")), 3)
        ' The net volume takes the fill at its shrink factor and the cut at its swell factor.
        Assert.Equal(0.9 * CDbl(Rows("Fill Volume:")) - 1.3 * CDbl(Rows("Cut Volume:")), CDbl(Rows("Net Volume:")), 3)
    End Sub

    <Fact>
    Public Sub SurLidMak_WritesLidarFileOfDrawingObjects()
        NewDrawing()
        SdDrawPlanePoints()
        Dim OutFil As String = Path.Combine(SdScratch(), "made.las")
        ' The answers Objects and all go to the job's prompts. SdFiles answers the save dialog
        ' with OutFil and closes any other form.
        SdShown(Sub() SurLidarUtils.DrawingMake(), SdFiles(OutFil), {"Objects", "all"})
        Dim Pts As List(Of Point3d) = SdLasPoints(OutFil)
        Assert.Equal(25, Pts.Count)
        ' LAS stores coordinates at a scale, so a distance within 0.01 stands in for equality.
        Assert.Contains(Pts, Function(p) p.DistanceTo(New Point3d(30, 20, SdPlane(30, 20))) < 0.01)
    End Sub

    <Fact>
    Public Sub SurLidTil_DrawsFootprintOfFile()
        NewDrawing()
        Dim Las As String = SdLas(Path.Combine(SdScratch(), "t.las"))
        ' The first prompt is answered No, and the three empty answers take each later prompt's
        ' default.
        SdShown(Sub() SurLidarUtils.DrawTiles(), SdFiles(Las), {"No", "", "", ""})
        Dim Frame As Polyline = SdOfType(Of Polyline)().Single()
        Assert.True(Frame.Closed)
        ' The frame spans the points' 40 by 40 extent.
        Assert.Equal(1600, Math.Abs(Frame.Area), 3)
        ' The frame's elevation equals 106, the plane at (40,40) and the highest z in the file.
        Assert.Equal(SdPlane(40, 40), Frame.Elevation, 3)
    End Sub

    <Fact>
    Public Sub SurLidPlt_PlotsChosenClassInsideWindow()
        NewDrawing()
        Dim Las As String = SdLas(Path.Combine(SdScratch(), "p.las"))
        SdShown(Sub() SurLidarUtils.PlotPoints(),
                Sub(f)
                    ' The file dialog gets the LAS name. Any other form is answered with its Yes
                    ' button.
                    If Not SdAnswerFile(f, Las) Then SdButtonOf(f, "Yes").PerformClick()
                End Sub, {"2", "5,5", "25,25", "", "", ""})
        Dim Pts As List(Of DBPoint) = SdOfType(Of DBPoint)()
        Assert.NotEmpty(Pts)
        Assert.All(Pts, Sub(p)
                            ' The answers chose class 2 and the window 5,5 to 25,25, so every
                            ' plotted x must fall within it.
                            Assert.InRange(p.Position.X, 5, 25)
                            ' Two places allow for the scaling of z in the LAS file.
                            Assert.Equal(SdPlane(p.Position.X, p.Position.Y), p.Position.Z, 2)
                        End Sub)
    End Sub

    <Fact>
    Public Sub SurFilExp_WritesChosenTinToFolder()
        SdPlaneTin("Ground")
        Dim Dir As String = SdScratch()
        SdShown(Sub() AcApp.ShowModalDialog(New SurFileExport),
                Sub(f)
                    Find(Of TextBox)(f, "FolNam").Text = Dir
                    Dim Fmt As ComboBox = Find(Of ComboBox)(f, "TinFmt")
                    ' FindIndex gives the first format whose text mentions *.mst.
                    Fmt.SelectedIndex = Fmt.Items.Cast(Of Object)().ToList().FindIndex(Function(i) CStr(i).Contains("*.mst"))
                    ' Ground is the only stored TIN, so it is item 0.
                    Find(Of ListBox)(f, "TinLst").SetSelected(0, True)
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub)
        Dim Back As New TinSurface
        ' The exported file is named after the surface, with the .mst extension, in the chosen
        ' folder.
        Behind(Sub() Back.LoadFile(Path.Combine(Dir, "Ground.mst")))
        Assert.Equal(25, Back.Points.Count)
        Assert.Equal(SdPlane(17, 33), Back.ElevationAt(New Point3d(17, 33, 0)), 6)
    End Sub

    <Fact>
    Public Sub SurDrpObj_DrapesPolylineOntoSurface()
        SdPlaneTin("Ground")
        ' The three vertices lie at z 0. The checks below require each one to be lifted onto the
        ' plane.
        Dim Pts As New Point3dCollection({New Point3d(5, 5, 0), New Point3d(35, 15, 0), New Point3d(25, 35, 0)})
        Dim Hnd As String = SdAdd(New Polyline3d(Poly3dType.SimplePoly, Pts, False))
        SdShown(Sub() AcApp.ShowModalDialog(New SurDrape),
                Sub(f)
                    Find(Of Button)(f, "SelObj").PerformClick()
                    Find(Of TextBox)(f, "VerOfs").Text = "0"
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {Hnd, ""})
        ' Exactly one 3D polyline must remain in model space after the drape.
        Dim Pl As Polyline3d = SdOfType(Of Polyline3d)().Single()
        Using Tr As Transaction = Pl.Database.TransactionManager.StartTransaction()
            ' Iterating a Polyline3d gives the ObjectIds of its vertices. For example, (5,5) must
            ' end up at 100 + 0.5 + 0.25 = 100.75.
            For Each Id As ObjectId In Pl
                Dim V As Point3d = CType(Tr.GetObject(Id, OpenMode.ForRead), PolylineVertex3d).Position
                Assert.Equal(SdPlane(V.X, V.Y), V.Z, 6)
            Next
            Tr.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub SurConLab_LabelsContoursCrossedAtTheInterval()
        NewDrawing()
        ' Three horizontal lines at y 10, 20 and 30, at elevations 110, 115 and 120.
        SdPline(False, 110, 0, 10, 40, 10)
        SdPline(False, 115, 0, 20, 40, 20)
        SdPline(False, 120, 0, 30, 40, 30)
        ' The label line from (20,0) to (20,40) crosses all three lines. With interval 10, only
        ' 110 at y 10 and 120 at y 30 are multiples of 10, so the line at 115 gets no label.
        Behind(Sub() SurCmdUtils.ContourLabels(), "Multiple", "20,0", "20,40", "10")
        Dim Labels As List(Of MText) = SdOfType(Of MText)()
        Assert.Equal({10.0, 30.0}, Labels.Select(Function(t) t.Location.Y).OrderBy(Function(y) y).ToArray())
        ' Each label sits where x = 20 crosses its contour.
        Assert.All(Labels, Sub(t) Assert.Equal(20, t.Location.X, 6))
    End Sub

    <Fact>
    Public Sub SurTagBnd_TagsBoundaryAndIdentifiesIt()
        NewDrawing()
        ' A closed triangle (10,10), (30,10), (30,30) at elevation 0. Its handle is the object
        ' picked at the prompts.
        Dim Hnd As String = SdPline(True, 0, 10, 10, 30, 10, 30, 30)
        ' The answers assign the Interior tag, identify the same object, then exit. The returned
        ' text is the command output.
        Dim Output As String = Behind(Sub() SurCmdUtils.TagFigures("BND"), "Assign", "Interior", Hnd, "Identify", Hnd, "eXit")
        Assert.Contains("Object Tagged as Interior", Output)
        Dim Tagged As List(Of KeyValuePair(Of Integer, List(Of Point3d))) = Nothing
        Behind(Sub() Tagged = Surfaces.GetTaggedData(SdOfType(Of Polyline)().Select(Function(p) p.ObjectId).ToList(), "DSMW_BOUNDTAG"))
        ' Exactly one tagged figure must come back, and its key is 2 after being tagged Interior.
        Assert.Equal(2, Tagged.Single().Key)
    End Sub

    <Fact>
    Public Sub SurTagBrk_RemovedTagIsNoLongerReported()
        NewDrawing()
        Dim Hnd As String = SdPline(False, 0, 0, 0, 40, 40)
        ' Assigns, identifies, removes and identifies again, so both reports must appear in the
        ' one output.
        Dim Output As String = Behind(Sub() SurCmdUtils.TagFigures("BRK"), "Assign", "Soft", Hnd, "Identify", Hnd, "Remove", Hnd, "Identify", Hnd, "eXit")
        Assert.Contains("Object Tagged as Soft Breakline", Output)
        Assert.Contains("Object Has No Tag Designation", Output)
    End Sub

    <Fact>
    Public Sub SurGrdMak_GridsDrawnPointsIntoDrawing()
        NewDrawing()
        SdDrawPlanePoints()
        SdShown(Sub() AcApp.ShowModalDialog(New SurGridCreate),
                Sub(f)
                    Dim Tab As TabControl = Find(Of TabControl)(f, "TabCon")
                    Tab.SelectedTab = Tab.TabPages("SngPag")
                    Find(Of RadioButton)(f, "SngObj").Checked = True
                    ' Triangulation reproduces a plane exactly, so the 4-place check below holds
                    ' at any node.
                    Find(Of RadioButton)(f, "MthTri").Checked = True
                    Find(Of CheckBox)(f, "AppBrk").Checked = False
                    Find(Of CheckBox)(f, "AppBnd").Checked = False
                    Find(Of Button)(f, "SrcSel").PerformClick()
                    ' Cell size 5. The grid is kept in the drawing under Grid1, not written to a
                    ' file.
                    Find(Of TextBox)(f, "CelSiz").Text = "5"
                    Find(Of RadioButton)(f, "SngDwg").Checked = True
                    Find(Of ComboBox)(f, "SngNam").Text = "Grid1"
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"all"})
        Dim Kind As String = Nothing, Elev As Double
        Behind(Sub()
                   Kind = Surfaces.GetNameDict()("Grid1")
                   Elev = Surfaces.ElevAtPoint(New Point3d(15, 25, 0), "Grid1")
               End Sub)
        Assert.Equal("GRID", Kind)
        ' At (15,25) the plane gives 100 + 1.5 + 1.25 = 102.75.
        Assert.Equal(SdPlane(15, 25), Elev, 4)
    End Sub

    <Fact>
    Public Sub SurGrdMak_InverseDistanceFillsNodesBelowZero()
        ' The plane lowered by 200 (-100 to -94): a node between the points still gets their weighted mean.
        NewDrawing()
        For Each P As Point3d In SdPlanePoints()
            ' Each sample is lowered by 200, so z runs from -100 to -94.
            SdAdd(New DBPoint(New Point3d(P.X, P.Y, P.Z - 200)))
        Next
        SdShown(Sub() AcApp.ShowModalDialog(New SurGridCreate),
                Sub(f)
                    Dim Tab As TabControl = Find(Of TabControl)(f, "TabCon")
                    Tab.SelectedTab = Tab.TabPages("SngPag")
                    Find(Of RadioButton)(f, "SngObj").Checked = True
                    Find(Of RadioButton)(f, "MthInv").Checked = True
                    Find(Of ComboBox)(f, "InvVal").Text = "2"
                    Find(Of TextBox)(f, "InvRad").Text = ""
                    Find(Of CheckBox)(f, "AppBnd").Checked = False
                    Find(Of Button)(f, "SrcSel").PerformClick()
                    Find(Of TextBox)(f, "CelSiz").Text = "5"
                    Find(Of RadioButton)(f, "SngDwg").Checked = True
                    Find(Of ComboBox)(f, "SngNam").Text = "Low"
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"all"})
        Dim Grd As New GridSurface
        Behind(Sub() Grd.LoadGrid(Surfaces.KeyName("Low")))
        ' A weighted mean of values that all lie in -100..-94 must also lie in that range.
        Assert.InRange(Grd.ElevationAt(New Point3d(5, 5, 0)), -100.0, -94.0)
    End Sub

    <Fact>
    Public Sub SurGrdMak_GridsTinFileOverItsExtents()
        NewDrawing()
        Dim Src As String = SdTinFile(Path.Combine(SdScratch(), "hill.mst"))
        SdShown(Sub() AcApp.ShowModalDialog(New SurGridCreate),
                Sub(f)
                    Dim Tab As TabControl = Find(Of TabControl)(f, "TabCon")
                    Tab.SelectedTab = Tab.TabPages("SngPag")
                    Find(Of RadioButton)(f, "SngTin").Checked = True
                    ' The TIN file is named directly in the source box, so no prompt answers are
                    ' needed.
                    Find(Of TextBox)(f, "SrcInf").Text = Src
                    Find(Of TextBox)(f, "CelSiz").Text = "5"
                    Find(Of RadioButton)(f, "SngDwg").Checked = True
                    Find(Of ComboBox)(f, "SngNam").Text = "TinGrid"
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub)
        Dim Elev As Double
        Behind(Sub() Elev = Surfaces.ElevAtPoint(New Point3d(15, 25, 0), "TinGrid"))
        ' (15,25) falls on a 5-unit node: 102.75.
        Assert.Equal(SdPlane(15, 25), Elev, 4)
    End Sub

    ''' <summary>Rebuilds the drawing's objects (all chosen) into a TIN stored under name, in the TIN rebuild dialog.</summary>
    Private Sub RebuildTin(name As String)
        ' "all" answers the selection that ObjSel opens, and the output goes into a stored surface
        ' named name.
        SdShown(Sub() AcApp.ShowModalDialog(New SurTinRecon),
                Sub(f)
                    Find(Of Button)(f, "ObjSel").PerformClick()
                    Find(Of RadioButton)(f, "OutSur").Checked = True
                    Find(Of Control)(f, "SurNam").Text = name
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"all"})
    End Sub

    <Fact>
    Public Sub SurTinRec_RebuildsTinFromFaces()
        NewDrawing()
        SdDrawPlaneFaces()
        RebuildTin("Rebuilt")
        Dim Tin As TinSurface = SdStoredTin("Rebuilt")
        ' The 32 faces give back 32 triangles and the 25 corners they share.
        Assert.Equal(32, Tin.GetTriangleIds.Count)
        Assert.Equal(25, Tin.Points.Count)
        Assert.Equal(SdPlane(21, 9), Tin.ElevationAt(New Point3d(21, 9, 0)), 6)
    End Sub

    <Fact>
    Public Sub SurTinRec_PolylineAmongFacesAddsNoTriangle()
        NewDrawing()
        SdDrawPlaneFaces()
        ' A two-vertex 3D polyline whose ends are surface points. The rebuilt TIN must still have
        ' exactly 32 triangles.
        SdAdd(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 100), New Point3d(40, 40, 106)}), False))
        RebuildTin("Rebuilt")
        Assert.Equal(32, SdStoredTin("Rebuilt").GetTriangleIds.Count)
    End Sub

    <Fact>
    Public Sub SurManDia_DeletesChosenSurfaceAndItsBlock()
        SdPlaneTin("Ground")
        SdShown(Sub() AcApp.ShowModalDialog(New SurManager),
                Sub(f)
                    Dim Grd As DataGridView = Find(Of DataGridView)(f, "SurGrd")
                    ' Makes the Ground row current, so the SurDel button acts on it.
                    Grd.CurrentCell = Grd.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Ground").Cells(0)
                    SdClick(f, "SurDel")
                    ' The dialog is closed directly once the delete has run.
                    f.Close()
                End Sub)
        Dim Names As Dictionary(Of String, String) = Nothing
        Dim Blk As BlockTableRecord = Nothing
        Behind(Sub()
                   Names = Surfaces.GetNameDict()
                   Blk = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, "Ground", OpenMode.ForRead)
               End Sub)
        Assert.False(Names.ContainsKey("Ground"))
        ' The Ground block may be gone or present but erased; either passes.
        Assert.True(Blk Is Nothing OrElse Blk.IsErased)
    End Sub

    <Fact>
    Public Sub SurManDia_RenamesTheStoredNameInWhateverCaseItIsGiven()
        SdPlaneTin("GROUND")
        ' A second TIN is named TIN, so two surfaces with all-capital names exist.
        Behind(Sub() Surfaces.QuickMakeTin(SdPlanePoints(), "TIN"))
        Dim Renamed As Boolean, Names As Dictionary(Of String, String) = Nothing
        Behind(Sub()
                   ' And, not AndAlso, so both renames always run, and Renamed is True only if
                   ' both succeed. "ground" differs only in case from the stored GROUND.
                   Renamed = Surfaces.Rename("ground", "Hill") And Surfaces.Rename("TIN", "Top")
                   Names = Surfaces.GetNameDict()
               End Sub)
        Assert.True(Renamed)
        ' Names are sorted before comparing, so the dictionary's own order does not matter.
        Assert.Equal({"Hill", "Top"}, Names.Keys.OrderBy(Function(n) n).ToArray())
        Assert.All(Names.Values, Sub(t) Assert.Equal("TIN", t))
    End Sub

    <Fact>
    Public Sub SurManDia_DuplicateNameIsRenamedInTheDrawingOnce()
        SdPlaneTin("Pond")
        Dim First As List(Of String) = Nothing, Second As List(Of String) = Nothing, GrdKey As String = ""
        Behind(Sub()
                   ' A grid named POND over 0..40 with cell 10. It shares its name with the TIN
                   ' Pond apart from case.
                   Dim Grd As New GridSurface("POND", New Extents3d(New Point3d(0, 0, 0), New Point3d(40, 40, 0)), 10)
                   SdPlanePoints().ForEach(Sub(p) Grd.SetValue(p))
                   Grd.IsValid = True
                   Grd.SaveGrid("POND")
                   First = Surfaces.GetNameDict().Keys.ToList()
                   ' Two reads in a row must list the same names: the clash is settled in the
                   ' drawing on the first read and not again on the second.
                   Second = Surfaces.GetNameDict().Keys.ToList()
                   ' The grid is the name that is not Pond, and its key name must begin with GRD[.
                   GrdKey = Surfaces.KeyName(First.Single(Function(n) n <> "Pond"))
               End Sub)
        Assert.Equal(First, Second)
        Assert.StartsWith("GRD[", GrdKey)
    End Sub

    <Fact>
    Public Sub SurManDia_ExportsNoTinIntoAGridFile()
        SdPlaneTin("Ground")
        Dim FilNam As String = Path.Combine(SdScratch(), "Ground.asc")
        Dim Done As Boolean = True
        ' Done starts True, so the assertion below shows that Export itself returned False.
        Behind(Sub() Done = Surfaces.Export("Ground", FilNam, 0))
        Assert.False(Done)
        Assert.False(File.Exists(FilNam))
    End Sub

    <Fact>
    Public Sub SurFacCmd_ExplodesFacesIntoSharedEdges()
        NewDrawing()
        SdDrawPlaneFaces()
        ' The answers eXplode and all turn every face into lines.
        Behind(Sub() SurCmdUtils.FaceCmds(), "eXplode", "all")
        Assert.Empty(SdOfType(Of Face)())
        ' A 4 by 4 cell grid has 40 cell sides and 16 diagonals, each drawn once.
        Dim Lines As List(Of Line) = SdOfType(Of Line)()
        Assert.Equal(56, Lines.Count)
        ' Every line end is a surface point, so its z matches the plane to 9 places.
        Assert.All(Lines, Sub(l) Assert.Equal(SdPlane(l.EndPoint.X, l.EndPoint.Y), l.EndPoint.Z, 9))
    End Sub

    <Fact>
    Public Sub SurPndSpl_FindsLowestPointInWindow()
        SdPlaneTin("Ground")
        ' The two points give the window, and two cancels end the job's following prompts.
        Dim Output As String = Behind(Sub() SurCmdUtils.SpillPoint(), "10,10", "30,30", "*cancel*", "*cancel*")
        ' The plane rises in both x and y, so the window's lowest point is its corner (10,10): 100
        ' + 1 + 0.5 = 101.5.
        Assert.Contains("Lowest Point (10.00", Output)
        Assert.Contains(SdPlane(10, 10).ToString("0.00"), Output)
    End Sub

    <Fact>
    Public Sub SurGrdRec_WritesGridOfPointsOnCells()
        NewDrawing()
        SdDrawPlanePoints()
        Dim OutFil As String = Path.Combine(SdScratch(), "cells.asc")
        SdShown(Sub() AcApp.ShowModalDialog(New SurGridRecon),
                Sub(f)
                    ' The cell size is typed once the points are chosen; leaving the boxes sets the counts.
                    Find(Of Button)(f, "ObjSel").PerformClick()
                    Find(Of TextBox)(f, "CelWid").Text = "10"
                    Find(Of TextBox)(f, "CelHgt").Text = "10"
                    ' ValidateChildren raises the boxes' validation as leaving them would, so the
                    ' counts are set before Accept.
                    f.ValidateChildren()
                    Find(Of TextBox)(f, "TarFil").Text = OutFil
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"all"})
        ' 10-unit cells over 0..40 give 5 columns, one per sample column.
        Assert.StartsWith("ncols 5", File.ReadAllText(OutFil))
        Dim Grd As New GridSurface
        Behind(Sub() Grd.LoadFile(OutFil))
        Assert.Equal(SdPlane(20, 30), Grd.ElevationAt(New Point3d(20, 30, 0)), 4)
        ' (15,25) lies between nodes, so the grid interpolates: 102.75.
        Assert.Equal(SdPlane(15, 25), Grd.ElevationAt(New Point3d(15, 25, 0)), 4)
    End Sub

    ' Converts one TIN surface file into another (or the target type TarBtn) through SurConvert's single-file page.
    Private Shared Sub ConvertTin(Src As String, Tar As String, Optional TarBtn As String = "TarTin")
        SdShown(Sub() AcApp.ShowModalDialog(New SurConvert),
                Sub(f)
                    Dim Tab As TabControl = Find(Of TabControl)(f, "TabCon")
                    Tab.SelectedTab = Tab.TabPages("CnvSng")
                    ' PerformClick checks each radio button and also runs its Click handlers.
                    Find(Of RadioButton)(f, "SrcTin").PerformClick()
                    Find(Of RadioButton)(f, TarBtn).PerformClick()
                    Find(Of TextBox)(f, "SrcFil").Text = Src
                    Find(Of TextBox)(f, "TarFil").Text = Tar
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub)
    End Sub

    <Fact>
    Public Sub SurFilCvt_ConvertsTinFileToLandXml()
        NewDrawing()
        Dim Dir As String = SdScratch()
        Dim Src As String = SdTinFile(Path.Combine(Dir, "hill.mst"))
        ' The target name contains an apostrophe and a space, and the file must still load back.
        Dim Tar As String = Path.Combine(Dir, "Lee's hill.xml")
        ConvertTin(Src, Tar)
        Dim Back As New TinSurface
        Behind(Sub() Back.LoadFile(Tar))
        Assert.Equal(32, Back.GetTriangleIds.Count)
        Assert.Equal(SdPlane(26, 14), Back.ElevationAt(New Point3d(26, 14, 0)), 4)
    End Sub

    <Fact>
    Public Sub SurFilCvt_WritesTinPointsForCsvTarget()
        NewDrawing()
        Dim Dir As String = SdScratch()
        Dim Tar As String = Path.Combine(Dir, "hill.txt")
        ' TarCsv sets a text points target, so one line per TIN point is expected.
        ConvertTin(SdTinFile(Path.Combine(Dir, "hill.mst")), Tar, "TarCsv")
        Dim Pts As String()() = File.ReadAllLines(Tar).Select(Function(l) l.Split(","c)).ToArray()
        Assert.Equal(25, Pts.Length)
        ' Val reads a period as the decimal point whatever the locale.
        Assert.All(Pts, Sub(p) Assert.Equal(SdPlane(Val(p(0)), Val(p(1))), Val(p(2)), 6))
    End Sub

    <Fact>
    Public Sub SurFilCvt_ConvertsArcInfoTinWhoseNodeLiesOutsideElevationRange()
        NewDrawing()
        Dim Dir As String = SdScratch()
        ' The plane's nodes as ArcInfo TIN files (big-endian, numbered from 1), with a node at z 0,
        ' below the envelope's 100..106, as the 14th; two triangles per 10-unit cell.
        Dim Pts As List(Of Point3d) = SdPlanePoints()
        ' Inserted at index 13, after the grid points 0..12, so every later grid point moves up
        ' one place.
        Pts.Insert(13, New Point3d(45, 45, 0))
        ' BitConverter gives the machine's byte order, and reversing it gives big-endian on a
        ' little-endian machine.
        Dim Big As Func(Of Byte(), Byte()) = Function(b) b.Reverse().ToArray()
        ' The node number for column x, row y is index x*5 + y, plus 1 to count from 1, plus 1
        ' more from index 13 on to step over the inserted node. For example, (2,2) gives 13 and
        ' (2,3) gives 15, leaving 14 to the inserted node.
        Dim Num As Func(Of Integer, Integer, Byte()) = Function(x, y) Big(BitConverter.GetBytes(x * 5 + y + If(x * 5 + y >= 13, 2, 1)))
        Using Xy As New BinaryWriter(File.Create(Path.Combine(Dir, "tnxy.adf"))), Z As New BinaryWriter(File.Create(Path.Combine(Dir, "tnz.adf"))),
              Nod As New BinaryWriter(File.Create(Path.Combine(Dir, "tnod.adf"))), Env As New BinaryWriter(File.Create(Path.Combine(Dir, "tdenv.adf")))
            For Each P As Point3d In Pts
                ' X and Y are written as doubles and z as single precision.
                Xy.Write(Big(BitConverter.GetBytes(P.X))) : Xy.Write(Big(BitConverter.GetBytes(P.Y))) : Z.Write(Big(BitConverter.GetBytes(CSng(P.Z))))
            Next
            For X As Integer = 0 To 3
                For Y As Integer = 0 To 3
                    ' Each cell gives two triangles that share the diagonal from (x,y) to
                    ' (x+1,y+1). The 16 cells give 32 triangles, and none uses the inserted node.
                    For Each T As Byte()() In {({Num(X + 1, Y + 1), Num(X + 1, Y), Num(X, Y)}), ({Num(X, Y + 1), Num(X + 1, Y + 1), Num(X, Y)})}
                        For Each B As Byte() In T : Nod.Write(B) : Next
                    Next
                Next
            Next
            For Each I As Integer In {26, 32, 0, 0, 0, 0, 0} : Env.Write(Big(BitConverter.GetBytes(I))) : Next
            Env.Write(Big(BitConverter.GetBytes(100.0F))) : Env.Write(Big(BitConverter.GetBytes(106.0F))) : Env.Write(0)
            For Each D As Double In {0, 0, 40, 40} : Env.Write(Big(BitConverter.GetBytes(D))) : Next
            Env.Write(New Byte(31) {})
        End Using
        Dim Tar As String = Path.Combine(Dir, "arc.xml")
        ' The conversion is given the set's tdenv.adf file as its source.
        ConvertTin(Path.Combine(Dir, "tdenv.adf"), Tar)
        Dim Back As New TinSurface
        Behind(Sub() Back.LoadFile(Tar))
        Assert.Equal(32, Back.GetTriangleIds.Count)
        Assert.Equal(SdPlane(26, 14), Back.ElevationAt(New Point3d(26, 14, 0)), 4)
        ' (33,37) lies in a cell whose nodes all have shifted numbers: 100 + 3.3 + 1.85 = 105.15.
        Assert.Equal(SdPlane(33, 37), Back.ElevationAt(New Point3d(33, 37, 0)), 4)
    End Sub

    <Fact>
    Public Sub SurFilCvt_MultipleWritesChosenFormatIntoOutputFolder()
        NewDrawing()
        Dim Dir As String = SdScratch(), OutDir As String = SdScratch()
        Dim Src As String = Path.Combine(Dir, "plane.asc")
        Behind(Sub()
                   Dim Tin As New TinSurface
                   Tin.SetPoints(SdPlanePoints())
                   Tin.Build(True)
                   ' A grid named plane over the TIN's extents with cell 10. ApplyTriangulation
                   ' fills its nodes from the TIN.
                   Dim Grd As New GridSurface("plane", Tin.Extents, 10)
                   Grd.ApplyTriangulation(Tin)
                   Grd.IsValid = True
                   Grd.SaveFile(Src)
               End Sub)
        SdShown(Sub() AcApp.ShowModalDialog(New SurConvert),
                Sub(f)
                    Dim Tab As TabControl = Find(Of TabControl)(f, "TabCon")
                    Tab.SelectedTab = Tab.TabPages("CnvMul")
                    ' One row: the file name, then its folder with a trailing separator.
                    Find(Of DataGridView)(f, "MulGrd").Rows.Add("plane.asc", Dir & Path.DirectorySeparatorChar)
                    Find(Of ComboBox)(f, "ExpFmt").Text = "LandXML Surface (*.xml)"
                    Find(Of TextBox)(f, "OutFol").Text = OutDir
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub)
        Dim Back As New TinSurface
        Behind(Sub() Back.LoadFile(Path.Combine(OutDir, "plane.xml")))
        ' The output keeps the source's base name, plane, with the .xml extension.
        Assert.Equal(SdPlane(26, 14), Back.ElevationAt(New Point3d(26, 14, 0)), 4)
    End Sub

    <Fact>
    Public Sub SurColRng_ColoursFacesByAverageElevation()
        NewDrawing()
        SdDrawPlaneFaces()
        SdShown(Sub() AcApp.ShowModalDialog(New SurColorRange),
                Sub(f)
                    Find(Of Button)(f, "SelObj").PerformClick()
                    Find(Of RadioButton)(f, "ElvAvg").Checked = True
                    SdItem(f, "MinVal").Text = "100"
                    SdItem(f, "MaxVal").Text = "103"
                    ' Minimum 100, maximum 103 and interval 3, with blue at the low end and red at
                    ' the high end.
                    SdItem(f, "IntVal").Text = "3"
                    SdItem(f, "RngMin").BackColor = Drawing.Color.Blue
                    SdItem(f, "RngMax").BackColor = Drawing.Color.Red
                    SdItem(f, "RngBld").PerformClick()
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"all"})
        Dim Faces As List(Of Face) = SdOfType(Of Face)()
        Dim Zs = Function(fc As Face) Enumerable.Range(0, 3).Select(Function(i) fc.GetVertexAt(i).Z).ToList()
        Dim Reds As List(Of Face) = Faces.Where(Function(fc) fc.Color.Red = 255 AndAlso fc.Color.Blue = 0).ToList()
        Dim Blues As List(Of Face) = Faces.Where(Function(fc) fc.Color.Blue = 255 AndAlso fc.Color.Red = 0).ToList()
        ' Every face must come out either pure red or pure blue.
        Assert.Equal(32, Reds.Count + Blues.Count)
        Assert.NotEmpty(Reds)
        Assert.NotEmpty(Blues)
        Assert.All(Reds, Sub(fc) Assert.True(Zs(fc).Max() >= 103))
        ' The checks allow faces that straddle 103: a red face must reach 103 somewhere, and a
        ' blue face must dip below it somewhere.
        Assert.All(Blues, Sub(fc) Assert.True(Zs(fc).Min() < 103))
    End Sub

    <Fact>
    Public Sub SurColRng_BuildsNoRangeFromANonNumericOrZeroInterval()
        NewDrawing()
        SdShown(Sub() AcApp.ShowModalDialog(New SurColorRange),
                Sub(f)
                    SdItem(f, "MinVal").Text = "100"
                    SdItem(f, "MaxVal").Text = "103"
                    ' A non-numeric interval and a zero interval are each tried with the same
                    ' range.
                    For Each Txt As String In {"x", "0"}
                        SdItem(f, "IntVal").Text = Txt
                        SdItem(f, "RngBld").PerformClick()
                    Next
                    ' After both attempts the work grid must still have only one row.
                    Assert.Equal(1, Find(Of DataGridView)(f, "WrkGrd").RowCount)
                    f.Close()
                End Sub)
    End Sub

    <Fact>
    Public Sub SurColRng_SortOrdersBuiltRowsByValue()
        NewDrawing()
        Dim Vals As List(Of Double) = Nothing
        SdShown(Sub() AcApp.ShowModalDialog(New SurColorRange),
                Sub(f)
                    SdItem(f, "MinVal").Text = "5"
                    SdItem(f, "MaxVal").Text = "15"
                    SdItem(f, "IntVal").Text = "5"
                    SdItem(f, "RngBld").PerformClick()
                    ' 5 to 15 in steps of 5 builds three rows, which TbrSrt then sorts.
                    SdItem(f, "TbrSrt").PerformClick()
                    Vals = Find(Of DataGridView)(f, "WrkGrd").Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CDbl(r.Cells(0).Value)).ToList()
                    f.Close()
                End Sub)
        Assert.Equal({5.0, 10.0, 15.0}, Vals)
    End Sub

    <Fact>
    Public Sub SurGrdEdt_AddsToSelectedCellsAndSavesGrid()
        SdPlaneTin("Ground")
        Dim Dir As String = SdScratch()
        Dim Src As String = Path.Combine(Dir, "src.grd")
        Dim Tar As String = Path.Combine(Dir, "raised.grd")
        ' A grid file of the stored TIN is written first, so the editor has a file to load.
        SdShown(Sub() SurCmdUtils.TinToGrid(), Sub(f) SdAnswerFile(f, Src), {"10", "0,0", "40,40"})
        SdShown(Sub() AcApp.ShowModalDialog(New SurGridEdit),
                Sub(f)
                    ' FilLod opens a file dialog from inside the driven dialog, so SdNested
                    ' answers it with Src.
                    SdNested(Sub() SdItem(f, "FilLod").PerformClick(), Src)
                    Find(Of DataGridView)(f, "WrkGrd").SelectAll()
                    CType(SdItem(f, "FacOpt"), ToolStripComboBox).Text = "Add"
                    SdItem(f, "FacVal").Text = "10"
                    ' Adds 10 to every selected cell.
                    SdItem(f, "FacPrc").PerformClick()
                    SdNested(Sub() SdItem(f, "FilSav").PerformClick(), Tar)
                    f.Close()
                End Sub)
        Dim Grd As New GridSurface
        Behind(Sub() Grd.LoadFile(Tar))
        ' The saved grid must be the plane raised by 10: 103.5 + 10 at (20,30).
        Assert.Equal(SdPlane(20, 30) + 10, Grd.ElevationAt(New Point3d(20, 30, 0)), 4)
        Assert.Equal(SdPlane(35, 5) + 10, Grd.ElevationAt(New Point3d(35, 5, 0)), 4)
    End Sub

    <Fact>
    Public Sub SurGrdEdt_TakesBadNumbersAsNullAndEditsAddedRows()
        SdPlaneTin("Ground")
        Dim Dir As String = SdScratch()
        Dim Src As String = Path.Combine(Dir, "src.grd")
        Dim Tar As String = Path.Combine(Dir, "edited.grd")
        SdShown(Sub() SurCmdUtils.TinToGrid(), Sub(f) SdAnswerFile(f, Src), {"10", "0,0", "40,40"})
        SdShown(Sub() AcApp.ShowModalDialog(New SurGridEdit),
                Sub(f)
                    SdNested(Sub() SdItem(f, "FilLod").PerformClick(), Src)
                    Dim Grd As DataGridView = Find(Of DataGridView)(f, "WrkGrd")
                    ' Edits a cell as a user would: make it current, begin editing with the text
                    ' selected, type, then end the edit so the value is committed.
                    Dim Edit = Sub(col As Integer, row As Integer, txt As String)
                                   Grd.CurrentCell = Grd(col, row)
                                   Grd.BeginEdit(True)
                                   Grd.EditingControl.Text = txt
                                   Grd.EndEdit()
                               End Sub
                    ' A factor that is no number is not applied.
                    Grd.SelectAll()
                    CType(SdItem(f, "FacOpt"), ToolStripComboBox).Text = "Add"
                    SdItem(f, "FacVal").Text = "x"
                    SdItem(f, "FacPrc").PerformClick()
                    ' Cells blanked, then cleared or given text, are null elevations.
                    Grd.ClearSelection()
                    Grd(0, 0).Selected = True
                    Grd(1, 0).Selected = True
                    CType(SdItem(f, "FacOpt"), ToolStripComboBox).Text = "Blank"
                    SdItem(f, "FacPrc").PerformClick()
                    Edit(0, 0, "")
                    Edit(1, 0, "abc")
                    ' The option is set back to Add before the last factor step.
                    CType(SdItem(f, "FacOpt"), ToolStripComboBox).Text = "Add"
                    ' A row added at the bottom takes an edit and a factor; a cell cut is null.
                    SdItem(f, "RowAdd").PerformClick()
                    ' The new row is the grid's last row, and its first cell gets 5.
                    Edit(0, Grd.RowCount - 1, "5")
                    Grd.ClearSelection()
                    Grd(2, 0).Selected = True
                    SdItem(f, "ClpCut").PerformClick()
                    ' The selected cells are the new row's first cell and cell (3,0). The factor 2
                    ' is then added to both.
                    For Each Cel As DataGridViewCell In {Grd(0, Grd.RowCount - 1), Grd(3, 0)}
                        Cel.Selected = True
                    Next
                    SdItem(f, "FacVal").Text = "2"
                    SdItem(f, "FacPrc").PerformClick()
                    SdNested(Sub() SdItem(f, "FilSav").PerformClick(), Tar)
                    f.Close()
                End Sub)
        Dim Old As New GridFile, Back As New GridFile
        Behind(Sub()
                   Old.Import(Src)
                   Back.Import(Tar)
               End Sub)
        ' The editor's first row is the file's last row, and the row added at the bottom becomes
        ' file row 0. So the new row's 5 plus 2 is Back row 0 = 7, and editor cells (0..3, 0) map
        ' to file row Top.
        Dim Top As Integer = Old.RowCount
        Assert.Equal(Old.RowCount + 1, Back.RowCount)
        Assert.Equal(7, Back.Elevations(0, 0), 4)
        Assert.Equal(Enumerable.Repeat(Back.NullValue, 3), Enumerable.Range(0, 3).Select(Function(c) Back.Elevations(Top, c)))
        ' Editor cell (3,0) held Old's last-row value, and only the factor 2 was added to it: the
        ' "x" factor changed nothing.
        Assert.Equal(Old.Elevations(Top - 1, 3) + 2, Back.Elevations(Top, 3), 4)
    End Sub

    <Fact>
    Public Sub SurDatRep_ReportsFaceSlopesAndAreas()
        NewDrawing()
        Dim Help As String = ""
        SdDrawPlaneFaces()
        SdShown(Sub() AcApp.ShowModalDialog(New SurDataReport),
                Sub(f)
                    Find(Of TextBox)(f, "MinVal").Text = "0"
                    Find(Of TextBox)(f, "MaxVal").Text = "20"
                    Find(Of TextBox)(f, "IntVal").Text = "10"
                    ' The range is built before any objects are chosen.
                    Find(Of Button)(f, "RngBld").PerformClick()
                    SdItem(f, "ObjSel").PerformClick()
                    SdItem(f, "RepGen").PerformClick()
                    SdItem(f, "TbrMtx").PerformClick()
                    ' Capture collects what the help button writes, which is then checked for the
                    ' command name.
                    Help = Capture(Sub() SdItem(f, "ShoHlp").PerformClick())
                    f.Close()
                End Sub, {"all", "0,0"})
        Assert.Contains("Help [SurDatRep]", Help)
        ' The plane rises 0.1 in x and 0.05 in y: every face slopes sqrt(0.0125) = 11.18 %.
        Dim Report As String = SdOfType(Of MText)().Single().Contents
        Assert.Contains("Maximum Slope:^I11.18", Report)
        Assert.Contains("Minimum Slope:^I11.18", Report)
        ' The pattern accepts 1600.00 with or without a thousands separator.
        Assert.Matches("Total Area 2D:\^I1,?600\.00", Report)
    End Sub

    <Fact>
    Public Sub SurSolSpl_SplitsSolidIntoTopAndBottomTins()
        NewDrawing()
        Dim Sol As New Solid3d
        ' A frustum of height 10 with all radii 20, centred on the origin: its top face is at z 5
        ' and its bottom at -5.
        Sol.CreateFrustum(10, 20, 20, 20)
        Dim Hnd As String = SdAdd(Sol)
        ' The solid's handle and 0 answer the job's prompts.
        Dim Output As String = Behind(Sub() SurCmdUtils.SplitSolid(), Hnd, "0")
        Assert.Contains("Top Surface", Output)
        Assert.Contains("Bottom Surface", Output)
        Dim Names As List(Of String) = Nothing
        Behind(Sub() Names = Surfaces.GetNameDict().Keys.ToList())
        ' The two TINs are told apart by their name endings, -TOP and -BOT.
        Dim Top As TinSurface = SdStoredTin(Names.Single(Function(n) n.EndsWith("-TOP")))
        Dim Bot As TinSurface = SdStoredTin(Names.Single(Function(n) n.EndsWith("-BOT")))
        ' (3,4) is 5 from the axis, well inside radius 20, so it lies on the flat top.
        Assert.Equal(5, Top.ElevationAt(New Point3d(3, 4, 0)), 9)
        Assert.Equal(-5, Bot.ElevationAt(New Point3d(3, 4, 0)), 9)
    End Sub

    <Fact>
    Public Sub SurPntEdt_SetsTinPointsInsideBoundary()
        SdPlaneTin("Ground")
        ' The square 15..25 encloses only the TIN point (20,20).
        Dim Bnd As String = SdPline(True, 0, 15, 15, 25, 15, 25, 25, 15, 25)
        ' The answers pick Boundary, give the square, choose Absolute and set z to 50.
        Behind(Sub() SurCmdUtils.PointEdit(), "Boundary", Bnd, "Absolute", "50")
        Dim Pts As List(Of Point3d) = SdStoredTin("Ground").Points
        Assert.Equal(50, Pts.Single(Function(p) p.X = 20 AndAlso p.Y = 20).Z)
        ' (30,20) lies outside the square and keeps 100 + 3 + 1 = 104.
        Assert.Equal(SdPlane(30, 20), Pts.Single(Function(p) p.X = 30 AndAlso p.Y = 20).Z, 9)
    End Sub

    <Fact>
    Public Sub SurSolMak_BuildsSolidMeshDownToBase()
        SdPlaneTin("Ground")
        SdShown(Sub() AcApp.ShowModalDialog(New SurMakeSolid),
                Sub(f)
                    SdRow(Of TextBox)(f, "Base Elevation:").Text = "90"
                    SdButtonOf(f, "Accept").PerformClick()
                End Sub)
        Dim Msh As PolyFaceMesh = SdOfType(Of PolyFaceMesh)().Single()
        Dim Zs As New List(Of Double)
        Using Tr As Transaction = Msh.Database.TransactionManager.StartTransaction()
            For Each Id As ObjectId In Msh
                ' TryCast skips the mesh's face records, so only vertices are counted.
                Dim V As PolyFaceMeshVertex = TryCast(Tr.GetObject(Id, OpenMode.ForRead), PolyFaceMeshVertex)
                If V IsNot Nothing Then Zs.Add(V.Position.Z)
            Next
            Tr.Commit()
        End Using
        ' Each of the 32 triangles gives three top and three base corners.
        Assert.Equal(32 * 6, Zs.Count)
        ' Half of the corners sit at the base elevation of 90.
        Assert.Equal(32 * 3, Zs.Where(Function(z) z = 90).Count())
        ' The highest top corner is 106, at (40,40).
        Assert.Equal(SdPlane(40, 40), Zs.Max(), 9)
    End Sub

    <Fact>
    Public Sub SurMulPrc_ConvertsTinFilesToChosenFormat()
        NewDrawing()
        Dim Dir As String = SdScratch()
        Dim Src As String = SdTinFile(Path.Combine(Dir, "hill.mst"))
        Dim OutDir As String = Directory.CreateDirectory(Path.Combine(Dir, "out")).FullName
        SdShown(Sub() AcApp.ShowModalDialog(New SurMultiProc),
                Sub(f)
                    ' The file is added straight to the list, so no file dialog is used.
                    SdRow(Of ListBox)(f, "Files:").Items.Add(Src)
                    Dim Fmt As ComboBox = SdRow(Of ComboBox)(f, "Output Format:")
                    Fmt.SelectedIndex = Fmt.Items.Cast(Of Object)().ToList().FindIndex(Function(i) CStr(i).StartsWith("LandXML"))
                    SdRow(Of TextBox)(f, "Output Folder:").Text = OutDir
                    SdButtonOf(f, "Accept").PerformClick()
                End Sub)
        Dim Back As New TinSurface
        ' The output keeps the source's base name, hill, with the .xml extension.
        Behind(Sub() Back.LoadFile(Path.Combine(OutDir, "hill.xml")))
        Assert.Equal(32, Back.GetTriangleIds.Count)
        ' At (3,38) the plane gives 100 + 0.3 + 1.9 = 102.2.
        Assert.Equal(SdPlane(3, 38), Back.ElevationAt(New Point3d(3, 38, 0)), 4)
    End Sub


    <Fact>
    Public Sub SurDisBlk_DrawsTheTickedPartsOnTheirLayersAfterEmptyingThem()
        SdPlaneTin("Ground")
        ' A point far from the surface. With PntEmp ticked, the SPOTS layer is emptied first, so
        ' this point must be gone afterwards.
        Dim Stale As New DBPoint(New Point3d(500, 500, 0))
        ' The layer id is set on the point before SdAdd appends it.
        Behind(Sub() Stale.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, "SPOTS", -1))
        SdAdd(Stale)
        PtDialog(New SurDisplayBlock,
                 Sub(f)
                     Find(Of CheckBox)(f, "PntTog").Checked = True
                     Find(Of TextBox)(f, "PntLay").Text = "SPOTS"
                     Find(Of CheckBox)(f, "PntEmp").Checked = True
                     Find(Of CheckBox)(f, "BdrTog").Checked = True
                     Find(Of CheckBox)(f, "MajTog").Checked = True
                     Find(Of TextBox)(f, "MajLay").Text = "MAJOR"
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub)
        Dim Ents As List(Of Entity) = SdEntities()
        ' The sort key orders points by x, then y, because y stays below 1000. For example,
        ' (10,40) gives 10040.
        Dim Order As Func(Of Point3d, Double) = Function(p) p.X * 1000 + p.Y
        ' The SPOTS points must be exactly the 25 plane points, with the stale point at (500,500)
        ' gone.
        Assert.Equal(SdPlanePoints().OrderBy(Order), Ents.OfType(Of DBPoint)().Where(Function(p) p.Layer = "SPOTS").Select(Function(p) p.Position).OrderBy(Order))
        ' The border must be a single closed 3D polyline.
        Assert.True(Ents.OfType(Of Polyline3d)().Single().Closed)
        ' The plane rises from 100 to 106: the major contour (every fifth of the 1 interval) is 105.
        Assert.Equal({105.0}, Ents.OfType(Of Polyline)().Where(Function(p) p.Layer = "MAJOR").Select(Function(p) p.Elevation).Distinct())
    End Sub
End Class
