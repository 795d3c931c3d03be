' Runs AutoCAD commands that work on lidar point files in LAS and LAZ form. Each public Sub is a
' self-contained command: it picks files with a Windows dialog and asks for options at the editor
' prompt. It then either streams the points one by one through a LidarReader or a laszip reader
' and writes a new .laz file through LidarWriter or CloudFile, or it draws entities into model
' space inside a transaction. The commands share no fields; the only state that carries between
' them is the prompt defaults saved in the registry under "MapWorks", with a separate subkey for
' each command. Two orders of calls recur throughout: reader Open, then one GetPoint per record
' before that record's properties are read, then Close; and editor ProgressInit, then
' ProgressBump, then ProgressStop, with DoEvents between steps so the command line repaints during
' long loops.
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

''' <summary>
''' The module holds only public command subs and no module-level variables, so each command starts
''' from its own locals and the registry-stored defaults; nothing read or built by one command is
''' visible to another.
''' </summary>
Public Module SurLidarUtils
#Region "Building Pads"
    ''' <summary>
    ''' Reads one lidar file and keeps only its class 2 points. It triangulates them into a TIN,
    ''' takes the triangles that TinSurface.Triangles returns for the minimum length, and merges
    ''' those triangles with a Clipper union into outline polygons. Each outline whose area reaches
    ''' the minimum area is added to model space as a closed polyline.
    ''' </summary>
    Public Sub BuildingPads()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Registry subkey for this command's saved prompt defaults; it keeps the minimum length
        ' and area separate from the settings of the other lidar commands.
        Const MyCodeKey As String = "SurLidPad"

        Using tOFD As New OpenFileDialog
            ' The first filter entry lists both extensions, so the dialog opens showing .las and
            ' .laz files together; the other two entries narrow the view to one format.
            tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                          "Lidar Format File (*.las)|*.las|" & _
                          "Lidar Compressed File (*.laz)|*.laz"
            tOFD.Title = "Select Lidar File"
            tOFD.Multiselect = False
            ' Cancelling the dialog ends the command before any prompt is shown or any registry
            ' value is touched.
            If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

            '----------------------------------------------------------------------------------------------------
            ' Get Minimum Distance & Area
            '----------------------------------------------------------------------------------------------------
            Dim MinLenOpts As New PromptDoubleOptions(vbCrLf & "DS> Minimum Length:")
            ' The saved value is offered as the default, falling back to 5.0 the first time the
            ' command runs on a machine.
            MinLenOpts.DefaultValue = GenRegistry.RegGetValue("MapWorks", MyCodeKey, "MinLen", 5.0#)
            Dim MinLenResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MinLenOpts)
            If MinLenResult.Status <> PromptStatus.OK Then Exit Sub

            Dim MinAreOpts As New PromptDoubleOptions(vbCrLf & "DS> Minimum Area:")
            ' Same pattern as the length prompt, with 100.0 as the first-run default for the area.
            MinAreOpts.DefaultValue = GenRegistry.RegGetValue("MapWorks", MyCodeKey, "MinAre", 100.0#)
            Dim MinAreResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MinAreOpts)
            If MinAreResult.Status <> PromptStatus.OK Then Exit Sub

            ' Both values are saved only after both prompts succeed, so cancelling the area prompt
            ' leaves the previously saved length untouched as well.
            GenRegistry.RegPutValue("MapWorks", MyCodeKey, "MinLen", MinLenResult.Value)
            GenRegistry.RegPutValue("MapWorks", MyCodeKey, "MinAre", MinAreResult.Value)

            '----------------------------------------------------------------------------------------------------
            ' Read Lidar Data
            '----------------------------------------------------------------------------------------------------
            Dim PntList As New List(Of Point3d)
            ' Timing pattern used throughout the module: echo the task name without a line break,
            ' do the work, then echo the same text with the elapsed seconds and a line break.
            Dim CmdTim As DateTime = Now
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Lidar File ... ", False)
            ' DoEvents lets the command line repaint so the message shows before the long read
            ' starts.
            GenSystem.DoEvents()

            Using tLR As New LidarReader
                ' If the file cannot be opened, PntList stays empty and the later steps run on no
                ' points.
                If tLR.Open(tOFD.FileName) Then
                    Dim LidPntCnt As UInt32 = tLR.PointCount
                    ' GetPoint advances the reader to the next record; Classification, Easting,
                    ' Northing and Elevation read after it refer to that record, so GetPoint must
                    ' come before any of them.
                    For LidPntIdx As UInt32 = 0 To LidPntCnt - 1 : tLR.GetPoint()
                        ' Only class 2 points go into the triangulation; DrawingMake labels class
                        ' 2 as Ground. Every other class is skipped without being stored.
                        If tLR.Classification <> 2 Then Continue For
                        PntList.Add(New Point3d(tLR.Easting, tLR.Northing, tLR.Elevation))
                    Next
                End If
                ' The reader is closed explicitly before the Using block disposes of it, whether
                ' or not Open succeeded.
                tLR.Close()
            End Using
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Lidar File ... " & _
                                    Now.Subtract(CmdTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()

            ' All polylines are added inside this one transaction, so none of them appear in the
            ' drawing until the Commit at the end of the block.
            Using tTR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                ' Model space is opened for write once and receives every accepted polyline.
                Dim tBTR As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                '----------------------------------------------------------------------------------------------------
                ' Build Points
                '----------------------------------------------------------------------------------------------------
                Dim TriangleList As New List(Of Triangle)
                ' The TIN is built from the filtered points, and only the triangle list it hands
                ' back is used; the surface object itself is released right after.
                Dim tTS As New TinSurface
                tTS.SetPoints(PntList)
                tTS.Build(True)
                ' The minimum length entered at the prompt is passed straight to Triangles, which
                ' decides which triangles come back.
                TriangleList = tTS.Triangles(MinLenResult.Value)
                tTS = Nothing

                '----------------------------------------------------------------------------------------------------
                ' Add Figure Objects
                '----------------------------------------------------------------------------------------------------
                Dim PlyTim As DateTime = Now
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Polygon Analysis/Drawing ... ", False)
                ' The echo and DoEvents mark the start of the union and drawing phase, which is
                ' timed separately from the file read.
                GenSystem.DoEvents()

                ' Clipper works on integer coordinates, so each X and Y is multiplied by 10000 and
                ' rounded, keeping four decimal places. For example, X = 1234.56789 becomes
                ' 12345678.9, rounds to 12345679, and is divided back to 1234.5679 when the vertex
                ' is drawn.
                Const MltFac As Double = 10000.0#
                Dim tCLR As New ClipperLib.Clipper(0)
                ' Each triangle becomes one closed three-vertex path in integer coordinates; its Z
                ' values are dropped because the outlines are drawn flat.
                For Each tGT As Triangle In TriangleList
                    Dim tLip As New List(Of ClipperLib.IntPoint)
                    tLip.Add(New ClipperLib.IntPoint(Math.Round(tGT.PointA.X * MltFac), _
                                                     Math.Round(tGT.PointA.Y * MltFac)))
                    tLip.Add(New ClipperLib.IntPoint(Math.Round(tGT.PointB.X * MltFac), _
                                                     Math.Round(tGT.PointB.Y * MltFac)))
                    tLip.Add(New ClipperLib.IntPoint(Math.Round(tGT.PointC.X * MltFac), _
                                                     Math.Round(tGT.PointC.Y * MltFac)))
                    ' Every triangle is added as a subject with no clip paths, so the union only
                    ' merges the subjects with one another, turning adjacent triangles into larger
                    ' outlines.
                    tCLR.AddPath(tLip, ClipperLib.PolyType.ptSubject, True)
                Next

                Dim tLiPL As New List(Of List(Of ClipperLib.IntPoint))
                ' With even-odd filling, an area covered by an even number of subject paths counts
                ' as outside. The union therefore relies on the TIN triangles meeting at shared
                ' edges without overlapping.
                If tCLR.Execute(ClipperLib.ClipType.ctUnion, _
                                tLiPL, _
                                ClipperLib.PolyFillType.pftEvenOdd) = True Then
                    ' The result is a flat list of paths, so hole outlines come back as separate
                    ' paths. The loop below draws them the same way as outer outlines if they pass
                    ' the area test.
                    If tLiPL.Count > 0 Then
                        For Each tLIP2 As List(Of ClipperLib.IntPoint) In tLiPL
                            ' A new lightweight polyline is built for each result path, one vertex
                            ' per Clipper point.
                            Dim tPLN As New Polyline
                            For tIdx As Integer = 0 To tLIP2.Count - 1
                                ' Each vertex is divided by the same factor to return to drawing
                                ' units. Bulge and both widths are zero, so every segment is
                                ' straight and unwidened.
                                tPLN.AddVertexAt(tIdx, _
                                                 New Point2d(tLIP2(tIdx).X / MltFac, _
                                                             tLIP2(tIdx).Y / MltFac), _
                                                 0.0#, 0.0#, 0.0#)
                            Next
                            ' The polyline is closed so that Area measures the enclosed region and
                            ' the last vertex joins the first.
                            tPLN.Closed = True
                            ' Outlines smaller than the minimum are discarded. For example, with a
                            ' minimum of 100 an 8 by 12 outline (area 96) is dropped and a 10 by
                            ' 12 outline (area 120) is drawn.
                            If tPLN.Area >= MinAreResult.Value Then
                                ' Database defaults (layer, color and the like) are applied only
                                ' to polylines that are kept, just before they are appended.
                                tPLN.SetDatabaseDefaults()
                                tBTR.AppendEntity(tPLN)
                                ' After AddNewlyCreatedDBObject the transaction owns the polyline
                                ' and closes it on commit.
                                tTR.AddNewlyCreatedDBObject(tPLN, True)
                            Else
                                ' A rejected polyline was never added to the database or the
                                ' transaction, so it is disposed of here explicitly.
                                tPLN.Dispose()
                            End If
                        Next
                    End If
                End If
                tCLR = Nothing
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Polygon Analysis/Drawing ... " & _
                                        Now.Subtract(PlyTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                GenSystem.DoEvents()

                ' The commit makes every appended polyline permanent; leaving the Using block
                ' without it would discard them all.
                tTR.Commit()
            End Using

        End Using

    End Sub
#End Region

#Region "Classify Ground"
    ''' <summary>
    ''' Writes a "(Grounded)" copy of each selected lidar file that holds only the points judged to
    ''' be ground. A reference surface is built from web elevation points gathered around the file's
    ''' extents and sampled onto a grid. Each point outside the optional building outlines is
    ''' compared with the grid height, and points less than the tolerance above it are written as
    ''' class 2. Points inside an outline, points where the grid gives no height, and points at or
    ''' above the tolerance are left out of the output.
    ''' </summary>
    Public Sub ClassGround()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Registry subkey that holds this command's saved elevation tolerance.
        Const MyCodeKey As String = "SurLidGnd"

        Dim tOFD As New OpenFileDialog
        tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                      "Lidar Format File (*.las)|*.las|" & _
                      "Lidar Compressed File (*.laz)|*.laz"
        tOFD.Title = "Select Lidar Files"
        ' Several files can be chosen; they all share the same building outlines and tolerance and
        ' are processed one after another.
        tOFD.Multiselect = True
        If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

        '--- Point Areas
        Dim BldBndLst As New List(Of List(Of Point3d))

        '--- Optionally Select Existing Boundaries
        Dim tLPO As New List(Of TypedValue)
        ' Group code 0 filters on entity type, so the selection only accepts lightweight
        ' polylines.
        tLPO.Add(New TypedValue(0, "LwPolyline"))
        Dim tSFR As SelectionFilter = New SelectionFilter(tLPO.ToArray)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                "DS> Class 0 (Buildings) Closed Figures " & _
                                "<Enter for None>...", True)
        ' Pressing Enter or cancelling gives a non-OK status, which leaves BldBndLst empty; every
        ' point is then evaluated against the surface.
        Dim tPSR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(tSFR)
        If tPSR.Status = PromptStatus.OK Then
            '--- Get Boundary Points
            Using tTR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' Each selected outline is turned into a point list once, before any file is read,
                ' so the enclosure tests later need no database access.
                For Each tOID As ObjectId In tPSR.Value.GetObjectIds
                    ' The selection filter only admits lightweight polylines, so the cast to
                    ' Polyline holds for every selected id.
                    Dim tPLN As Polyline = tOID.GetObject(OpenMode.ForRead)
                    Dim tPLP As List(Of Point3d) = SupExtCurve.Points(tPLN)
                    BldBndLst.Add(tPLP)
                Next
                ' Nothing is changed; the commit only ends the read-only transaction.
                tTR.Commit()
            End Using
        End If

        '--- Elevation Tolerance
        Dim ElvTolOpts As New PromptDoubleOptions(vbCrLf & "DS> Elevation Tolerance:")
        ' The saved tolerance is offered as the default, 1.0 on first use.
        ElvTolOpts.DefaultValue = GenRegistry.RegGetValue("MapWorks", MyCodeKey, "ElvTol", 1.0#)
        Dim ElvTolResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ElvTolOpts)
        If ElvTolResult.Status <> PromptStatus.OK Then Exit Sub
        ' The tolerance is saved before any file is processed, so it is kept even if processing
        ' stops part way.
        GenRegistry.RegPutValue("MapWorks", MyCodeKey, "ElvTol", ElvTolResult.Value)

        '--- Process Files
        For Each SrcFilePth As String In tOFD.FileNames

            '----------------------------------------------------------------------------------------------------
            ' Prepare Source File
            '----------------------------------------------------------------------------------------------------
            Dim CmdTim As DateTime = Now
            ' The file name is echoed without a line break; the closing echo after the analysis
            ' adds the total time for this file.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing [" & Path.GetFileNameWithoutExtension(SrcFilePth) & "] ... ", False)
            GenSystem.DoEvents()
            ' The output sits next to the source, named from FileNameAppended with the "
            ' (Grounded)" suffix and a .laz extension.
            Dim OutFilePth As String = GenSystem.FileNameAppended(SrcFilePth, " (Grounded)", ".laz")
            ' Any earlier output is deleted first; File.Delete raises no error when the file does
            ' not exist.
            File.Delete(OutFilePth)
            Using tLRR As New LidarReader
                Dim Origin As New Point
                ' If the source cannot be opened, this file is skipped and the loop moves to the
                ' next one.
                If tLRR.Open(SrcFilePth) Then

                    ' The reference area starts from the lidar file's extents and is widened by 20
                    ' divided by the drawing's unit scale, so the web points reach past the file's
                    ' edges.
                    Dim PntCrdFndEnd As Extents3d = tLRR.Extents
                    PntCrdFndEnd = SupExtExtents3d.ExpandBy(PntCrdFndEnd, 20.0# / SupExtUnits.UnitScale(2, -1))
                    Dim tWE As ComWebElev = Nothing
                    Dim F16Pts As List(Of Point3d) = Nothing

                    '----------------------------------------------------------------------------------------------------
                    ' Obtain Points around File
                    '----------------------------------------------------------------------------------------------------
                    Dim WebTim As DateTime = Now
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Web Elevations ... ", False)
                    GenSystem.DoEvents()

                    ' The elevation service object is created with WebProvider.None and is used
                    ' only to produce tile points for the widened area.
                    tWE = New ComWebElev(ComWebElev.WebProvider.None)
                    Dim DstSysCod As String = Project.DwgCodeGet
                    ' The widened extents are transformed from the drawing's coordinate system
                    ' code to the "LL84" code before being handed to TilePoints.
                    Dim Ext3dLLWGS84 As Extents3d = Project.TransformExtents(DstSysCod, "LL84", PntCrdFndEnd)
                    ' TilePoints returns points inside the transformed extents; the 15 is passed
                    ' as given.
                    Dim PntCrdLatLons As List(Of Point3d) = tWE.TilePoints(Ext3dLLWGS84, 15)
                    ' The returned points are converted back into drawing coordinates so they can
                    ' be compared with the lidar coordinates.
                    F16Pts = Project.FromLatLon(PntCrdLatLons, 2)     '2=CurrentDrawing 

                    '--- Report Results
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                            "DS> Obtaining Web Elevations ... " & _
                                            Now.Subtract(WebTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                    GenSystem.DoEvents()
                    ' The count is reported before the size check, so a file that is skipped still
                    ' shows how many reference points were found.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                            "DS> Total of (" & F16Pts.Count & ") Reference Surface Points Obtained.", True)

                    '--- Get Ground Reference or Skip
                    tWE = Nothing
                    ' At least four reference points are needed to build a surface. With three or
                    ' fewer, the file gets no output at all; its old output has already been
                    ' deleted above.
                    If F16Pts.Count > 3 Then

                        Dim tBldDwyPth As String = GenDateTime.DateTimeKey(Nothing)
                        ' The transaction only provides a database context for the surface work;
                        ' it is aborted at the end and nothing is added to the drawing.
                        Using tTR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                            '----------------------------------------------------------------------------------------------------
                            ' Build F16Pts
                            '----------------------------------------------------------------------------------------------------
                            Dim tTS As New TinSurface()
                            ' The TIN is built from the reference points, not from the lidar
                            ' points, so it stands for the ground independently of the file being
                            ' classified.
                            tTS.SetPoints(F16Pts)
                            tTS.Build(True)

                            '--- Grid Mesh Spacing
                            Dim PrjObj As Project.PrjDatRec = Project.SystemDetails("")
                            ' The grid spacing is 2.0 in drawings whose project unit is meters and
                            ' 5.0 otherwise; IIf returns an Object that is converted to Double on
                            ' assignment.
                            Dim GrdMshSpc As Double = IIf(PrjObj.UniVal = SupExtUnits.UnitEnum.Meter, 2.0#, 5.0#)

                            '----------------------------------------------------------------------------------------------------
                            ' Analyze... figure out the buildings.
                            '----------------------------------------------------------------------------------------------------
                            '--- Build Initial Grid
                            Dim GrdSur As New GridSurface(GenDateTime.DateTimeKey(Nothing), tLRR.Extents, GrdMshSpc)
                            ' ApplyTriangulation takes the grid heights from the reference TIN;
                            ' ElevationAt below reads those heights.
                            GrdSur.ApplyTriangulation(tTS)

                            ' CntCnt counts only the points written to the output as ground;
                            ' "Other" in the summary is the total minus this.
                            Dim CntCnt As UInt32 = 0
                            Dim GndDist As Double = 0.0#
                            Dim GndHgt As Double = 0.0#
                            Dim SrcElvTim As DateTime = Now
                            ' SrcElvLst collects the height above the surface of every kept point,
                            ' for the statistics line.
                            Dim SrcElvLst As New List(Of Double)
                            Dim LidPntCnt As UInt32 = tLRR.PointCount
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Comparing Lidar Elevations ... ", False)
                            GenSystem.DoEvents()
                            Dim ProgCur As Integer
                            Dim ProgOld As Integer
                            Using tLWR As New LidarWriter
                                ' Intensity and color are turned on before any point is added, so
                                ' both are carried into the output.
                                tLWR.HasIntensity = True
                                tLWR.HasColor = True
                                ' The bar is set up for 100 steps and moved by whole percentages
                                ' below, not once per point.
                                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Analyzing: ", 100)
                                ' The points are read strictly in file order, one GetPoint per
                                ' pass.
                                For PntFctIdx As UInt32 = 0 To LidPntCnt - 1
                                    tLRR.GetPoint()

                                    '--- Ignore Points Within Polygons
                                    Dim BldFnd As Boolean = False
                                    Dim tPP3d As New Point3d(tLRR.Easting, _
                                                             tLRR.Northing, _
                                                             tLRR.Elevation)
                                    ' Boundary testing runs only when outlines were selected, and
                                    ' stops at the first outline that encloses the point.
                                    If BldBndLst.Count > 0 Then
                                        For Each tLPL As List(Of Point3d) In BldBndLst
                                            ' Encloses tests the point against the outline's
                                            ' vertex list; a point inside any outline is excluded
                                            ' from the output.
                                            If SupExtPoint3d.Encloses(tLPL, tPP3d) = True Then
                                                BldFnd = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    '--- Only Evaluate Points Outside Polygons
                                    If BldFnd = False Then
                                        '--- Save to Grid
                                        GndHgt = GrdSur.ElevationAt(tPP3d)
                                        ' Grid heights at or below -32000 are not compared, so
                                        ' those points are left out of the output.
                                        If GndHgt > -32000.0# Then
                                            ' A positive difference means the lidar point lies
                                            ' above the reference surface.
                                            GndDist = tPP3d.Z - GndHgt
                                            ' Only points less than the tolerance above the
                                            ' surface are kept. For example, with a tolerance of
                                            ' 1.0 and a grid height of 100.0, a point at 100.6
                                            ' (difference 0.6) is kept, a point at 101.5 (1.5) is
                                            ' dropped, and a point at 90.0 (-10.0) is kept,
                                            ' because any point below the surface passes.
                                            If GndDist < ElvTolResult.Value Then
                                                ' Kept points get class 2 whatever class they had
                                                ' before; their position, intensity and color are
                                                ' copied unchanged.
                                                tLWR.SetPoint(tLRR.Easting, tLRR.Northing, tLRR.Elevation)
                                                tLWR.SetClass(2)
                                                tLWR.SetIntensity(tLRR.Intensity)
                                                tLWR.SetColor(tLRR.Color)
                                                ' AddPoint commits the values set above as one
                                                ' record; the setters must all be called before it.
                                                tLWR.AddPoint()
                                                SrcElvLst.Add(GndDist)
                                                CntCnt = CntCnt + 1
                                            End If
                                        End If
                                    End If

                                    '--- Identify Progress
                                    ProgCur = CInt((PntFctIdx / LidPntCnt) * 100)
                                    ' The percentage is recomputed for each point, but the bar is
                                    ' bumped only when the whole percentage changes. For example,
                                    ' with 2,000,000 points it moves about once every 20,000
                                    ' points.
                                    If ProgCur <> ProgOld Then
                                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                        ProgOld = ProgCur
                                        GenSystem.DoEvents()
                                    End If
                                Next PntFctIdx
                                ' The bar is stopped before saving, so the save and any error box
                                ' happen after the bar is gone.
                                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                '--- Save File
                                If tLWR.SaveAs(OutFilePth) = False Then
                                    ' A failed save only shows a message box; the statistics are
                                    ' still echoed and the next file is processed.
                                    MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(SrcFilePth).ToUpper & "]", MsgBoxStyle.Critical)
                                End If

                            End Using 'tLWR

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Comparing Lidar Elevations ... " & _
                                                    Now.Subtract(SrcElvTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                            GenSystem.DoEvents()

                            ' "Other" counts every point not written, whether it lay inside an
                            ' outline, had no grid height or lay too far above the surface.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                                    "DS> File: [" & Path.GetFileNameWithoutExtension(SrcFilePth) & _
                                                    String.Format("] Ground: {0}, Other: {1}", CntCnt, LidPntCnt - CntCnt), True)
                            GenSystem.DoEvents()

                            ' The statistics cover only the kept points, using the height
                            ' difference of each point above the surface.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                                    "DS> Stats: " & _
                                                    String.Format("Min: {0}, Max: {1}, Avg: {2}, Med: {3}", _
                                                                  GenDouble.Minimum(SrcElvLst).ToString("0.00"), _
                                                                  GenDouble.Maximum(SrcElvLst).ToString("0.00"), _
                                                                  GenDouble.Average(SrcElvLst).ToString("0.00"), _
                                                                  GenDouble.Median(SrcElvLst).ToString("0.00")), True)
                            GenSystem.DoEvents()

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                                    "DS> Processing [" & Path.GetFileNameWithoutExtension(SrcFilePth) & "] ... " & _
                                                    Now.Subtract(CmdTim).TotalSeconds.ToString("0.00 Seconds"), True)
                            ' The per-file time includes the web lookup, the surface build and the
                            ' point comparison.
                            GenSystem.DoEvents()

                            ' Both surfaces are released before the transaction is aborted and
                            ' before the next file starts.
                            GrdSur = Nothing
                            tTS = Nothing
                            '----------------------------------------------------------------------------------------------------
                            ' End of Analysis
                            '----------------------------------------------------------------------------------------------------

                            tTR.Abort()
                        End Using 'TransactionManager
                    End If
                End If

                ' The reader is closed for every file, including those that were skipped for
                ' having too few reference points.
                tLRR.Close()
            End Using 'tLRR
        Next

    End Sub
#End Region

#Region "Coloring"
    ''' <summary>
    ''' Writes a "(Colored)" copy of each selected lidar file. Points that fall inside the footprint
    ''' of a selected raster image take the color of the image pixel under them; all other points
    ''' keep their own color. Class, intensity and position are copied unchanged.
    ''' </summary>
    Public Sub ColorByImage()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' The command stops at once when the drawing has no images, before any dialog is shown.
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) = False Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
            Exit Sub
        End If

        Dim tOFD As New OpenFileDialog
        tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                      "Lidar Format File (*.las)|*.las|" & _
                      "Lidar Compressed File (*.laz)|*.laz"
        tOFD.Title = "Select Lidar Files"
        tOFD.Multiselect = True
        ' Files are chosen before the image, so cancelling the image pick discards the file
        ' choice.
        If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim tPEO As New PromptEntityOptions(vbLf & "Select Image:")
        tPEO.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True means only objects of exactly the RasterImage class can be picked.
        tPEO.AddAllowedClass(GetType(RasterImage), True)
        Dim tPER As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(tPEO)
        If tPER.Status <> PromptStatus.OK Then Exit Sub

        ' The transaction only reads the image and its definition; nothing is added to model
        ' space.
        Using tTR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim tBTR As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim tRI As RasterImage = tPER.ObjectId.GetObject(OpenMode.ForRead)
            Dim tRID As RasterImageDef = tRI.ImageDefId.GetObject(OpenMode.ForRead)
            ' The image's corner points in drawing coordinates serve as the polygon that decides
            ' which points get recolored.
            Dim tPtL As List(Of Point3d) = SupExtRasterRef.Corners(tRI)
            Dim tImg As String = tRID.SourceFileName
            ' The bitmap is loaded from the file the image definition points to; PixelCoord
            ' results must index into this bitmap.
            Dim tBmp As Bitmap = GenImage.LoadByStream(tImg)
            For Each tSrc As String In tOFD.FileNames
                ' Each source gets its own output name with the " (Colored)" suffix and a .laz
                ' extension.
                Dim tDst As String = GenSystem.FileNameAppended(tSrc, " (Colored)", ".laz")
                Using tLRR As New LidarReader
                    Dim Origin As Point = Nothing
                    If tLRR.Open(tSrc) Then
                        Using tLWR As New LidarWriter
                            tLWR.HasIntensity = True

                            '--- Identify Progress
                            Dim ProgCur As Integer, ProgOld As Integer
                            Dim tClr As System.Drawing.Color
                            Dim tPnt As Point3d
                            Dim PntCnt As UInt32
                            tLWR.HasColor = True
                            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Analyzing: ", 100)
                            PntCnt = tLRR.PointCount
                            For PntIdx As UInt32 = 0 To PntCnt - 1

                                '--- Get Next Point
                                tLRR.GetPoint()
                                ' The point's original color is the default and is kept whenever
                                ' the point lies outside the image.
                                tClr = tLRR.Color
                                tPnt = New Point3d(tLRR.Easting, tLRR.Northing, tLRR.Elevation)
                                ' PixelCoord and GetPixel are reached only for points inside the
                                ' corners, so pixel lookups stay within the area the image covers.
                                If SupExtPoint3d.Encloses(tPtL, tPnt) = True Then
                                    '--- Find Pixel of Interest
                                    Origin = SupExtRasterRef.PixelCoord(tRI, tPnt)
                                    ' GetPixel takes the X and Y from PixelCoord as column and row
                                    ' of the loaded bitmap.
                                    tClr = tBmp.GetPixel(Origin.X, Origin.Y)
                                End If

                                '--- Set Points
                                tLWR.SetPoint(tLRR.Easting, tLRR.Northing, tLRR.Elevation)
                                ' Class and intensity come straight from the source record.
                                tLWR.SetClass(tLRR.Classification)
                                tLWR.SetIntensity(tLRR.Intensity)
                                tLWR.SetColor(tClr)
                                tLWR.AddPoint()

                                '--- Identify Progress
                                ProgCur = CInt((PntIdx / PntCnt) * 100)
                                ' The percentage is recomputed for each point, and the bar moves
                                ' only when the whole percentage changes.
                                If ProgCur <> ProgOld Then
                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                    ProgOld = ProgCur
                                    GenSystem.DoEvents()
                                End If
                            Next PntIdx

                            '--- Save File
                            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                            ' A failed save only shows a message box; the loop goes on to the next
                            ' file.
                            If tLWR.SaveAs(tDst) = False Then
                                MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(tSrc).ToUpper & "]", MsgBoxStyle.Critical)
                            End If
                        End Using
                    End If

                    tLRR.Close()
                End Using
            Next
            ' The bitmap reference is dropped once every file has been colored.
            tBmp = Nothing

            ' The commit only closes the transaction; the drawing itself is unchanged.
            tTR.Commit()
        End Using

    End Sub
#End Region

#Region "Combine Files"
    ''' <summary>
    ''' Merges every selected lidar file into one .laz file. A single writer stays open across all
    ''' sources, receives their points in dialog order with class, intensity and color copied, and
    ''' saves once at the end.
    ''' </summary>
    Public Sub CombineFiles()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' The subkey constant is declared, but this command reads and writes no registry value.
        Const MyCodeKey As String = "SurLidCom"
        Using tOFD As New OpenFileDialog
            tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                          "Lidar Format File (*.las)|*.las|" & _
                          "Lidar Compressed File (*.laz)|*.laz"
            tOFD.Title = "Select Source Lidar Files"
            tOFD.Multiselect = True
            If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub
            Using tSFD As New SaveFileDialog
                ' The output is always .laz, since the save dialog offers only that filter.
                tSFD.Filter = "Lidar Compressed File (*.laz)|*.laz"
                tSFD.Title = "Output Lidar File"
                If tSFD.ShowDialog <> DialogResult.OK Then Exit Sub

                ' Only one writer is created, so its SaveAs at the end sees the points of every
                ' source.
                Using tLWR As New LidarWriter
                    tLWR.HasIntensity = True
                    tLWR.HasColor = True
                    ' The bar has one step per selected file and is bumped after each file,
                    ' whether or not that file opened.
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", tOFD.FileNames.Length)
                    For Each SrcFP As String In tOFD.FileNames
                        Using tLRR As New LidarReader
                            ' A file that fails to open adds no points but does not stop the
                            ' merge.
                            If tLRR.Open(SrcFP) = True Then
                                Dim PntCnt As UInt32
                                PntCnt = tLRR.PointCount
                                ' Every record of the source is copied with no filtering, so the
                                ' output count is the sum of the sources' counts.
                                For PntIdx As UInt32 = 0 To PntCnt - 1
                                    tLRR.GetPoint()
                                    tLWR.SetPoint(tLRR.Easting, tLRR.Northing, tLRR.Elevation)
                                    tLWR.SetClass(tLRR.Classification)
                                    tLWR.SetIntensity(tLRR.Intensity)
                                    tLWR.SetColor(tLRR.Color)
                                    tLWR.AddPoint()
                                Next PntIdx
                            End If
                            tLRR.Close()
                        End Using
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        GenSystem.DoEvents()
                    Next

                    ' The bar is stopped before the single save, so one failure message covers the
                    ' whole merged output.
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                    '--- Save joined File
                    If tLWR.SaveAs(tSFD.FileName) = False Then
                        MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(tSFD.FileName).ToUpper & "]", MsgBoxStyle.Critical)
                    End If

                End Using
            End Using
        End Using

    End Sub
#End Region

#Region "Convert Files"
    ''' <summary>
    ''' Converts each selected surface file into a .laz file beside it. .las files go through
    ''' LidarConverter; cloud formats are imported and exported through CloudFile; grid and TIN
    ''' formats are imported and their points are written as class 2. For grid files, an integer
    ''' step value saved in the registry is passed to the grid's indexer when taking points.
    ''' </summary>
    Public Sub ConvertFiles()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Registry subkey that holds this command's saved grid step value.
        Const MyCodeKey As String = "SurLidCnv"
        Dim tOFD As New OpenFileDialog

        Dim FltLst As New List(Of String)
        ' The dialog filter merges the import filters of the cloud, grid and TIN support modules
        ' into one sorted list.
        FltLst.AddRange(CloudSupport.CldImportFilters.ToArray)
        FltLst.AddRange(GridSupport.GrdImportFilters.ToArray)
        FltLst.AddRange(TinSupport.TinImportFilters.ToArray)
        FltLst.Sort()
        ' ExtFilters turns the list into the dialog's filter string.
        tOFD.Filter = GenSystem.ExtFilters(FltLst)
        tOFD.Title = "Select Surface Files"
        tOFD.Multiselect = True

        '--- Get Drawing's Coordinate System Code
        Dim tDCC As String = Project.DwgCodeGet

        ' The drawing's coordinate code is read before the dialog opens, so the dialog shows even
        ' when no code is set.
        If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

        '--- Check For Raster Files
        Dim tRSP As Boolean = False
        ' The saved step defaults to 1 and is used unchanged when no grid file is selected or the
        ' step prompt is cancelled.
        Dim tStpVal As Integer = GenRegistry.RegGetValue("MapWorks", MyCodeKey, "IntVal", 1)
        ' Each selected extension is compared with the grid filter entries to decide whether the
        ' step prompt is needed at all.
        For Each tIFP As String In tOFD.FileNames
            Dim tIfn As String = Path.GetExtension(tIFP)
            tIfn = tIfn.Replace(".", "").ToUpper
            For Each tTyp As String In GridSupport.GrdImportFilters
                ' An entry matches when its uppercase text ends with the extension plus a closing
                ' bracket. For example, a .tif file is found by an entry ending in ".TIF)".
                If tTyp.ToUpper.EndsWith("." & tIfn & ")") = True Then
                    tRSP = True
                    Exit For
                End If
            Next
        Next

        ' The step prompt appears only when at least one grid file is among the selection.
        If tRSP = True Then
            '--- Determine Grid Step Keyword
            Dim StpOpts As New PromptIntegerOptions(vbCrLf & "DS> Grid Step Value:")
            ' Zero and negative steps are refused by the prompt itself.
            StpOpts.AllowZero = False
            StpOpts.AllowNegative = False
            StpOpts.DefaultValue = tStpVal
            Dim StpResult As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(StpOpts)
            ' A cancelled step prompt keeps the saved value, and the conversion still goes ahead.
            If StpResult.Status = PromptStatus.OK Then
                tStpVal = StpResult.Value
                GenRegistry.RegPutValue("MapWorks", MyCodeKey, "IntVal", StpResult.Value)
            End If
        End If

        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", tOFD.FileNames.GetUpperBound(0))
        For Each tSFP As String In tOFD.FileNames
            ' The target replaces the source extension with .laz in the same folder.
            Dim tCFP As String = Path.ChangeExtension(tSFP, ".laz")
            ' A source that is already .laz maps onto itself, so it is skipped; the comparison
            ' ignores case.
            If (tSFP.ToUpper.Equals(tCFP.ToUpper) = True) Then Continue For

            Dim CmdTim As DateTime = Now
            Dim SrcFilNam As String = Path.GetFileNameWithoutExtension(tSFP)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Converting [" & SrcFilNam & "] ... ", False)
            GenSystem.DoEvents()

            ' .las is checked first, so a .las file never goes through CloudFile even if the cloud
            ' filters also list it.
            If Path.GetExtension(tSFP).ToUpper = ".LAS" Then
                LidarConverter.ProcessFile(tSFP, tCFP)
            ElseIf GenSystem.ExtContains(CloudSupport.CldImportFilters, Path.GetExtension(tSFP)) = True Then
                Using tCF As New CloudFile
                    tCF.Import(tSFP, False)
                    tCF.Export(tCFP)
                End Using
            ElseIf GenSystem.ExtContains(GridSupport.GrdImportFilters, Path.GetExtension(tSFP)) = True Then
                ' The grid file is imported and then sampled through its indexer with the step
                ' value.
                Dim tGF As New GridFile
                tGF.Import(tSFP, False)
                Using tCF As New CloudFile
                    ' With a step above 1 the name gets " (N Steps)" added. For example, a step of
                    ' 3 appends " (3 Steps)", while a step of 1 leaves the target name as it was.
                    tCFP = IIf(tStpVal > 1, GenSystem.FileNameAppended(tCFP, " (" & tStpVal & " Steps)", ""), tCFP)
                    ' The grid's indexer takes the step and yields the point list that is added to
                    ' the cloud.
                    tCF.AddList(tGF(tStpVal))
                    ' Grid and TIN points have no lidar class of their own, so every exported
                    ' point is set to class 2.
                    tCF.SetClassValue(2)
                    tCF.Export(tCFP)
                End Using
                tGF = Nothing
            ElseIf GenSystem.ExtContains(TinSupport.TinImportFilters, Path.GetExtension(tSFP)) = True Then
                Dim tTF As New TinFile
                tTF.Import(tSFP, False)
                Using tCF As New CloudFile
                    ' TIN files contribute only their points; the triangles are not written.
                    tCF.AddList(tTF.Points)
                    tCF.SetClassValue(2)
                    tCF.Export(tCFP)
                End Using
                tTF = Nothing
            End If
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Converting [" & SrcFilNam & "] ... " & _
                                    Now.Subtract(CmdTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()

            ' The bar is bumped once per converted file; files skipped as already .laz do not bump
            ' it.
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next tSFP
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

    End Sub
#End Region

#Region "Crop to Boundary"
    ''' <summary>
    ''' Writes a "(Cropped)" copy of one lidar file that keeps only the points inside a selected
    ''' closed object, judged in plan by the object's point list. Class, intensity and color are
    ''' copied unchanged.
    ''' </summary>
    Public Sub CropBoundary()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Using tOFD As New OpenFileDialog
            tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                          "Lidar Format File (*.las)|*.las|" & _
                          "Lidar Compressed File (*.laz)|*.laz"
            tOFD.Title = "Select Lidar File"
            tOFD.Multiselect = False
            If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

            Dim tSrcPth As String = tOFD.FileName
            ' The target name is built and echoed before the boundary is picked, so the user sees
            ' where the output will go.
            Dim tTgtPth As String = GenSystem.FileNameAppended(tSrcPth, " (Cropped)", ".laz")
            '--- Confirm Source & Target
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Target File: " & tTgtPth, True)
            GenSystem.DoEvents()

            Dim tPEO As New PromptEntityOptions(vbLf & "DS> Select Closed Object: ")
            tPEO.SetRejectMessage(vbLf & "DS> Selection Error !")
            Dim tPER As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(tPEO)
            ' Cancelling the pick ends the command with nothing written.
            If tPER.Status <> PromptStatus.OK Then Exit Sub

            Using tTR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim tPNT As Point3d
                Dim tEn3 As Entity = tPER.ObjectId.GetObject(OpenMode.ForRead)
                ' SupExtEntity.Points turns the picked entity into the vertex list used as the
                ' crop polygon.
                Dim tEnPtsLst As List(Of Point3d) = SupExtEntity.Points(tEn3, -1.0#)
                ' Fewer than three points cannot enclose an area, so the command jumps to the
                ' commit and writes nothing.
                If tEnPtsLst.Count <= 2 Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Insufficient Points in Selected Object !!!", True) : GoTo SkipMod
                ' The bounding box of the outline gives a cheap first test before the slower
                ' polygon test.
                Dim tEn3Ext As Extents3d = SupExtPoint3d.Extents(tEnPtsLst)

                Using tLRR As New LidarReader
                    Dim Origin As New Point
                    Dim tTmp As String = tOFD.FileName
                    If tLRR.Open(tTmp) Then
                        Using tLWR As New LidarWriter
                            tLWR.HasIntensity = True
                            Dim tClr As System.Drawing.Color
                            tLWR.HasColor = True
                            Dim ProgCur As Integer, ProgOld As Integer
                            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Analyzing: ", 100)
                            Dim PntCnt As UInt32 = tLRR.PointCount
                            For PntIdx As UInt32 = 0 To PntCnt - 1

                                '--- Get Next Point
                                tLRR.GetPoint()
                                ' The color is read right after GetPoint so it belongs to the same
                                ' record as the coordinates.
                                tClr = tLRR.Color
                                tPNT = New Point3d(tLRR.Easting, tLRR.Northing, tLRR.Elevation)
                                ' Points outside the box are rejected without a polygon test; only
                                ' points inside the box are checked against the outline.
                                If SupExtExtents3d.Encloses(tEn3Ext, tPNT, True) = True Then
                                    ' Points that pass both tests are written with their original
                                    ' class, intensity and color.
                                    If SupExtPoint3d.Encloses(tEnPtsLst, tPNT) = True Then
                                        tLWR.SetPoint(tLRR.Easting, tLRR.Northing, tLRR.Elevation)
                                        tLWR.SetClass(tLRR.Classification)
                                        tLWR.SetIntensity(tLRR.Intensity)
                                        tLWR.SetColor(tClr)
                                        tLWR.AddPoint()
                                    End If
                                End If

                                '--- Identify Progress
                                ProgCur = CInt((PntIdx / PntCnt) * 100)
                                ' The bar moves only when the whole percentage of points read
                                ' changes.
                                If ProgCur <> ProgOld Then
                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                    ProgOld = ProgCur
                                    GenSystem.DoEvents()
                                End If
                            Next PntIdx

                            '--- Save File
                            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                            ' A failed save shows a message box naming the source file.
                            If tLWR.SaveAs(tTgtPth) = False Then
                                MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(tSrcPth).ToUpper & "]", MsgBoxStyle.Critical)
                            End If

                        End Using 'tLWR
                    End If
                    tLRR.Close()
                End Using 'tLRR
SkipMod:
                ' The commit closes the read-only transaction; the selected object is not changed.
                tTR.Commit()
            End Using 'TransactionManager
        End Using 'tOFD

    End Sub
#End Region

#Region "Create Drawing"
    ''' <summary>
    ''' Gathers points from the selected drawing objects, removes duplicates and zero points, and
    ''' writes them all as class 2 to a new .laz file chosen in a save dialog.
    ''' </summary>
    Public Sub DrawingMake()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim tSFD As New SaveFileDialog
        tSFD.Filter = "Lidar Compressed File (*.laz)|*.laz"
        tSFD.Title = "Output Lidar File"
        If tSFD.ShowDialog <> DialogResult.OK Then Exit Sub

        ' The note appears before any points are gathered, since every exported point gets class 2
        ' whatever its source.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> NOTE: All Points Export with Classification 2 (Ground)", True)

        Dim tPKO As New PromptKeywordOptions(vbCrLf & "DS> Data Source:")
        tPKO.Keywords.Add("Objects")
        ' "Objects" is the only data source and also the default, so pressing Enter selects it.
        tPKO.Keywords.Default = "Objects"
        tPKO.AllowNone = True
        Dim tPKR As PromptResult = SupExtEditor.ActEdt.GetKeywords(tPKO)
        ' Both OK and Keyword statuses continue; any other status ends the command.
        If tPKR.Status <> PromptStatus.OK _
        And tPKR.Status <> PromptStatus.Keyword Then Exit Sub

        Dim Pnts As New List(Of Point3d)
        ' Only the "Objects" case gathers points; any other result leaves the list empty and ends
        ' at the empty check below.
        Select Case tPKR.StringResult
            Case "Objects"
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Surface Objects ...", True)
                ' The selection has no filter, so any entity type can be picked; each one is
                ' turned into points by SupExtEntity.Points.
                Dim tPSR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
                If tPSR.Status = PromptStatus.OK Then

                    Dim tTDID As New List(Of ObjectId)(tPSR.Value.GetObjectIds)
                    Using tTR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        For Each tOID As ObjectId In tPSR.Value.GetObjectIds
                            Dim tEnt As Entity = tOID.GetObject(OpenMode.ForRead)
                            ' Points from all selected objects go into one list before any
                            ' cleanup.
                            Pnts.AddRange(SupExtEntity.Points(tEnt, -1.0#))
                        Next
                        tTR.Commit()
                    End Using

                    ' Duplicates and zero points are removed from the combined list, so a point
                    ' shared by two objects is written once.
                    SupExtPoint3d.PurgeDups(Pnts, False)
                    SupExtPoint3d.PurgeZero(Pnts)
                End If
        End Select

        '--- Bail if No Points
        If Pnts.Count <= 0 Then
            ' An empty list ends the command before any file is created.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Points Collected !!!", True)
            GenSystem.DoEvents()
            Exit Sub
        End If

        Dim CmdTim As DateTime = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating Lidar File ... ", False)
        GenSystem.DoEvents()
        Using tCF As New CloudFile
            ' The class value is set after the points are added and before Export, which writes
            ' the file named in the save dialog.
            tCF.AddList(Pnts)
            tCF.SetClassValue(2)
            tCF.Export(tSFD.FileName)
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating Lidar File ... " & _
            Now.Subtract(CmdTim).TotalSeconds.ToString("0.00 Seconds"), True)
        GenSystem.DoEvents()

    End Sub
#End Region

#Region "Draw Tiles"
    ''' <summary>
    ''' Draws a footprint for each selected lidar file using only the file header read through
    ''' laszip. Each footprint is a closed rectangle extruded from the file's top elevation down to
    ''' its bottom, converted into the drawing's coordinate system when the file's system differs.
    ''' An MText label in the middle lists the file name, format version, creation date, projection,
    ''' sizes and point counts, and optionally per-class and colored-point counts from a full point
    ''' read. Labels are scaled to the width of their tiles, then all set to the smallest resulting
    ''' height, and the view zooms to all footprints.
    ''' </summary>
    Public Sub DrawTiles()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Registry subkey that holds this command's saved Yes/No choice for counting classes.
        Const MyCodeKey As String = "SurLidTil"
        Dim tOFD As New OpenFileDialog
        tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                      "Lidar Format File (*.las)|*.las|" & _
                      "Lidar Compressed File (*.laz)|*.laz"
        tOFD.Title = "Select Lidar Files"
        tOFD.Multiselect = True
        If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub
        ' The active document's database is used directly for the transaction and for model space.
        Dim tDB As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Dim tPKO As New PromptKeywordOptions(vbCrLf & "DS> Include Point Class Counts (Slower)")
        tPKO.Keywords.Add("Yes")
        tPKO.Keywords.Add("No")
        ' The saved answer is offered as the default, "Yes" on first use.
        tPKO.Keywords.Default = GenRegistry.RegGetValue("MapWorks", MyCodeKey, "IncCls", "Yes")
        tPKO.AllowNone = True
        Dim tPKR As PromptResult = SupExtEditor.ActEdt.GetKeywords(tPKO)
        If tPKR.Status <> PromptStatus.OK _
        And tPKR.Status <> PromptStatus.Keyword Then Exit Sub

        ' PntTot sums header point counts across files for the grand total echoed at the end.
        Dim PntTot As UInt32 = 0
        Dim ExtsAll As New Extents3d
        Dim tMTLst As New List(Of ObjectId)

        ' LenMax starts at the largest Double, so the first label's height always replaces it
        ' through Math.Min.
        Dim LenMax As Double = Double.MaxValue
        ' One laszip object is reused for every file; each file is opened and then closed before
        ' the next one.
        Dim tLS As New laszip.net.LASzip
        GenRegistry.RegPutValue("MapWorks", MyCodeKey, "IncCls", tPKR.StringResult)
        ' The class count is done only for an answer of "Yes"; any other keyword skips the full
        ' point read.
        Dim DoCnt As Boolean = IIf(tPKR.StringResult = "Yes", True, False)
        Using tTR As Transaction = tDB.TransactionManager.StartTransaction
            ' Model space is opened for write once for all footprints and labels.
            Dim tBTR As BlockTableRecord = SymbolUtilityServices.GetBlockModelSpaceId(tDB).GetObject(OpenMode.ForWrite)

            Dim CmdTim As DateTime = Now
            Dim ProjSysCod As String = Project.DwgCodeGet
            ' FilIdx starts at 1 so the status line reads "File 1 of N" for the first file.
            Dim FilIdx As Integer = 1, FilCnt As Integer = tOFD.FileNames.Length
            For Each SrcPth As String In tOFD.FileNames

                SupExtEditor.SetStatus(SupExtEditor.ActEdt, "DS> File " & FilIdx & " of " & FilCnt)
                GenSystem.DoEvents()

                '--- Get Projection
                Dim SrcProjSysCod As String = Project.FindProjection(SrcPth)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing: " & _
                                        "[" & Path.GetFileName(SrcPth) & "]  " & _
                                        "CGEOCS: [" & SrcProjSysCod & "]", True)
                ' Only the header is needed for the footprint; points are read later only when
                ' counting classes.
                tLS.open_reader(SrcPth, True)

                '--- Get Lidar Corners
                Dim PntCrdFirCrnr As Point3d = New Point3d(tLS.header.min_x, tLS.header.min_y, tLS.header.min_z)
                Dim PntCrdSecCrnr As Point3d = New Point3d(tLS.header.max_x, tLS.header.max_y, tLS.header.max_z)
                Dim ExtFound As New Extents3d()
                ExtFound.AddPoint(PntCrdFirCrnr)
                ExtFound.AddPoint(PntCrdSecCrnr)
                ' Points2D gives the four plan corners of the box used as the footprint vertices.
                Dim tPNTS As List(Of Point3d) = SupExtExtents3d.Points2D(ExtFound)

                Dim PntCnt As UInt32 = tLS.header.number_of_point_records
                ' In LAS 1.4 files the legacy 32-bit count may be zero while the extended count
                ' holds the total, so the extended count is used, cast to UInt32.
                If PntCnt = 0 Then PntCnt = CType(tLS.header.extended_number_of_point_records, UInt32)

                '--- Create Footprint
                If GenStrings.IsValid(ProjSysCod) And _
                   GenStrings.IsValid(SrcProjSysCod) Then
                    ' The footprint is transformed only when both codes are valid and differ,
                    ' ignoring case; otherwise it is drawn in the file's own coordinates.
                    If ProjSysCod.ToUpper.Equals(SrcProjSysCod.ToUpper) = False Then
                        ' The two corners are transformed as well, because the label position, the
                        ' sizes and the extrusion below use them.
                        PntCrdFirCrnr = Project.TransformPoint(SrcProjSysCod, ProjSysCod, PntCrdFirCrnr)
                        PntCrdSecCrnr = Project.TransformPoint(SrcProjSysCod, ProjSysCod, PntCrdSecCrnr)

                        'Translate from Other to Current
                        tPNTS = Project.TransformPoints(SrcProjSysCod, ProjSysCod, tPNTS)
                    End If
                End If

                '--- Draw TileFrame Polyline
                Dim tPLN As New Polyline(4)
                tPLN.SetDatabaseDefaults()
                For VtxIdx As Integer = 0 To 3
                    ' The four corners become the four vertices in the order Points2D returned
                    ' them.
                    tPLN.AddVertexAt(VtxIdx, SupExtPoint3d.To2D(tPNTS(VtxIdx)), 0.0#, 0.0#, 0.0#)
                Next
                ' The polyline sits at the top elevation with a negative thickness, so it extrudes
                ' down to the bottom. For example, Z from 95.2 to 130.7 gives an elevation of
                ' 130.7 and a thickness of -35.5.
                tPLN.Elevation = PntCrdSecCrnr.Z
                tPLN.Thickness = -(PntCrdSecCrnr.Z - PntCrdFirCrnr.Z)
                tPLN.Closed = True
                tBTR.AppendEntity(tPLN)
                tTR.AddNewlyCreatedDBObject(tPLN, True)
                ' Each footprint's extents grow the combined box used for the final zoom.
                ExtsAll.AddExtents(tPLN.GeometricExtents)

                ' The name without extension plus the extension gives the file name as shown on
                ' disk.
                Dim tMSG As String = Path.GetFileNameWithoutExtension(SrcPth) & Path.GetExtension(SrcPth)
                tMSG &= vbCrLf & "LAS " & tLS.header.version_major & "." & tLS.header.version_minor & " Format"
                ' LAS headers hold the creation year and the day within that year; the date is
                ' built by adding that day count to January 1. A year of zero means no date is
                ' stored, and the line is skipped.
                If tLS.header.file_creation_year > 0 Then _
                    tMSG &= vbCrLf & "DATE: " & New Date(tLS.header.file_creation_year, 1, 1).AddDays(tLS.header.file_creation_day)
                If GenStrings.IsValid(SrcProjSysCod) Then _
                    tMSG &= vbCrLf & "PROJ: " & SrcProjSysCod
                ' Width, height and depth come from the corners after any transform, so they are
                ' in drawing units.
                Dim strW As String = Format((PntCrdSecCrnr.X - PntCrdFirCrnr.X), "0.00")
                Dim strH As String = Format((PntCrdSecCrnr.Y - PntCrdFirCrnr.Y), "0.00")
                Dim strD As String = Format((PntCrdSecCrnr.Z - PntCrdFirCrnr.Z), "0.00")
                tMSG &= vbCrLf & "(" & strW & "w " & strH & "h " & strD & "d)"
                ' The elevation range line is added only when the file has some vertical extent.
                If PntCrdSecCrnr.Z - PntCrdFirCrnr.Z > 0.0# Then _
                    tMSG &= vbCrLf & Format(PntCrdFirCrnr.Z, "0.00") & " to " & Format(PntCrdSecCrnr.Z, "0.00")

                ' Files whose header reports no points get no count lines and no point read.
                If PntCnt > 0 Then
                    tMSG &= vbCrLf & Format(PntCnt, "0") & " Total Points"

                    Dim tCBINS As SortedDictionary(Of Byte, UInt32)
                    Dim tClrCnt As UInt32 = 0
                    If DoCnt = True Then
                        ' A SortedDictionary keeps the class counts in ascending class order for
                        ' the label.
                        tCBINS = New SortedDictionary(Of Byte, UInt32)

                        Dim ProgCur As Integer, ProgOld As Integer
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Analyzing: ", 100)
                        ' Every point is read once to count classes and colors; this is the slow
                        ' part the prompt warns about.
                        For PntCur As Integer = 0 To PntCnt - 1
                            '--- Get Next Point
                            tLS.read_point()

                            '--- Count Types
                            If tCBINS.ContainsKey(tLS.point.classification) = False Then
                                ' The first point of a class adds its key with a count of 1; later
                                ' points increase that count.
                                tCBINS.Add(tLS.point.classification, 1)
                            Else
                                tCBINS(tLS.point.classification) += 1
                            End If

                            '--- Count Color
                            Dim tRGB() As UShort = tLS.point.rgb
                            ' A point counts as colored when its red, green and blue add up to
                            ' more than zero. CLng on the first term makes the sum a Long, so
                            ' three large 16-bit values such as 40000 each (total 120000) cannot
                            ' overflow.
                            If CLng(tRGB(0)) + tRGB(1) + tRGB(2) > 0 Then tClrCnt += 1

                            '--- Identify Progress
                            ProgCur = CInt((PntCur / PntCnt) * 100)
                            ' The bar moves only when the whole percentage of points read changes.
                            If ProgCur <> ProgOld Then
                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                ProgOld = ProgCur
                                GenSystem.DoEvents()
                            End If
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                        For Each tKVP As KeyValuePair(Of Byte, UInt32) In tCBINS
                            ' Each class line shows the count, the class name from CldClassString
                            ' and the class number in brackets.
                            tMSG &= vbCrLf & tKVP.Value & " " & CloudSupport.CldClassString(tKVP.Key) & " (" & tKVP.Key & ")"
                        Next

                        tMSG &= vbCrLf & "(" & Format(tClrCnt, "0") & ") Colored Points"

                    End If

                End If

                '--- Draw MText
                Dim tMTX As New MText
                tMTX.SetDatabaseDefaults()
                ' Middle-center attachment puts the label's center on the location below, the
                ' middle of the footprint box.
                tMTX.Attachment = AttachmentPoint.MiddleCenter
                tMTX.Location = New Point3d(PntCrdFirCrnr.X + ((PntCrdSecCrnr.X - PntCrdFirCrnr.X) * 0.5), _
                                            PntCrdFirCrnr.Y + ((PntCrdSecCrnr.Y - PntCrdFirCrnr.Y) * 0.5), _
                                            PntCrdFirCrnr.Z + ((PntCrdSecCrnr.Z - PntCrdFirCrnr.Z) * 0.5))
                ' Line breaks become "\P", the MText paragraph break, so each piece of information
                ' sits on its own line.
                tMTX.Contents = tMSG.Replace(vbCrLf, "\P")
                tBTR.AppendEntity(tMTX)
                tTR.AddNewlyCreatedDBObject(tMTX, True)

                '--- Scale Larger
                Dim ActScl As Double = (PntCrdSecCrnr.X - PntCrdFirCrnr.X) / tMTX.ActualWidth * 0.75
                tMTX.TransformBy(Matrix3d.Scaling(ActScl, tMTX.Location))
                ' LenMax keeps the smallest scaled text height across all labels, which becomes
                ' the shared height below.
                LenMax = Math.Min(LenMax, tMTX.TextHeight)
                ' The label ids are kept so their heights can be reset after every file is done.
                tMTLst.Add(tMTX.ObjectId)

                '--- Must close each reader to avoid file locks!
                tLS.close_reader()

                '--- Bump Up to Track Grand Total
                PntTot += PntCnt
                ' FilIdx only feeds the status text; it does not index the file list.
                FilIdx += 1
            Next
            ' The status line is cleared once all files are drawn.
            SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")

            '--- Standardize Text Height
            If LenMax > 1.0# Then
                ' When the smallest height is above 1.0, every label is reset to it so all tiles
                ' show the same text height; otherwise the scaled heights are kept.
                For Each tMSI As ObjectId In tMTLst
                    Dim tMTX As MText = tMSI.GetObject(OpenMode.ForWrite)
                    tMTX.TextHeight = LenMax
                Next
            End If

            tTR.Commit()

        End Using

        ' The zoom covers the combined extents of every footprint drawn in this run.
        SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, ExtsAll.MinPoint, ExtsAll.MaxPoint, 0.05F)

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Grand Total (All Files) = " & PntTot.ToString & " Points", True)

    End Sub
#End Region

#Region "Extract Options"
    ''' <summary>
    ''' Builds or loads a point index for one lidar file and then runs a loop of options on the
    ''' active class. The index comes from a .tmp cache beside the file when one exists, or else
    ''' from all point coordinates and classes of the file. Drape moves the vertices of selected
    ''' objects to nearby lidar points, Profile samples points along a picked line and draws them as
    ''' a profile block, and Spots places elevation markers at nearest or picked points. The loop
    ''' runs until eXit or cancel.
    ''' </summary>
    Public Sub ExtractOpts()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Registry subkey that holds this command's saved search radius and profile interval.
        Const MyKey As String = "SurLidExt"

        Using tOFD As New OpenFileDialog
            tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                          "Lidar Format File (*.las)|*.las|" & _
                          "Lidar Compressed File (*.laz)|*.laz"
            tOFD.Title = "Select Lidar File"
            If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub
            Dim SrcPth As String = tOFD.FileName

            Using tIPL As New IndexedPointList
                ' The cache has the lidar file's name with a .tmp extension, in the same folder.
                Dim tBinFlnPth As String = Path.ChangeExtension(SrcPth, ".tmp")
                '--- Load Index
                If File.Exists(tBinFlnPth) = True Then
                    Dim CmdTim As DateTime = Now
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Loading Cached Data ... ", False)
                    GenSystem.DoEvents()
                    tIPL.BinaryRead(tBinFlnPth)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Loading Cached Data ... " & _
                        Now.Subtract(CmdTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                Else
                    Dim CmdTim As DateTime = Now
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Building Data Index ... ", False)
                    GenSystem.DoEvents()
                    Using tLRR As New LidarReader
                        If tLRR.Open(SrcPth) Then
                            ' Coordinates and classes come from the same reader, so the index
                            ' holds both; the class data is set after the coordinates are added.
                            tIPL.AddList(tLRR.AllPointCoords)
                            tIPL.SetTypeData(tLRR.AllPointClass)

                            tIPL.Audit()
                            ' The cache is written after the index is built, so the next run on this
                            ' file takes the cached branch above. A file that could not be opened
                            ' leaves no cache and is read again on the next run.
                            tIPL.BinaryWrite(tBinFlnPth)
                        End If
                        tLRR.Close()
                    End Using
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Building Data Index ... " & _
                        Now.Subtract(CmdTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                End If

                ' Class 2 is the active class when the loop starts.
                Dim atype As Integer = 2
                Dim tDne As Boolean = False
                While tDne = False
                    ' PointType is set at the top of every pass, so a class chosen under "Class"
                    ' takes effect from the next option onward.
                    tIPL.PointType = atype
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Current Class: {0}", atype), True)

                    '--- Primary Option
                    Dim tPKO As New PromptKeywordOptions(vbCrLf & "DS> Primary Option:")
                    ' With AllowNone, pressing Enter takes the default "eXit" and ends the loop.
                    tPKO.AllowNone = True
                    tPKO.Keywords.Add("Class")
                    tPKO.Keywords.Add("Drape")
                    tPKO.Keywords.Add("Profile")
                    tPKO.Keywords.Add("Spots")
                    tPKO.Keywords.Add("eXit")
                    tPKO.Keywords.Default = "eXit"
                    Dim tPKR As PromptResult = SupExtEditor.ActEdt.GetKeywords(tPKO)
                    If tPKR.Status = PromptStatus.OK _
                    Or tPKR.Status = PromptStatus.Keyword Then
                        Select Case tPKR.StringResult
                            Case "Class"
                                '--- Get Class Number
                                Dim ActCls As New PromptIntegerOptions(vbCrLf & "DS> Active Class:")
                                ' Zero and negative class numbers are refused by the prompt.
                                ActCls.AllowZero = False
                                ActCls.AllowNegative = False
                                ActCls.DefaultValue = atype
                                Dim tPIR As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(ActCls)
                                ' A cancelled class prompt keeps the current class.
                                If tPIR.Status <> PromptStatus.OK Then
                                    ' Do Nothing... Continue on to next keyword set
                                Else
                                    atype = tPIR.Value
                                End If
                            Case "Drape"
                                SupExtEditor.ActEdt.WriteMessage("DS> Select Objects ...")
                                ' Any object type can be selected; its vertices come from
                                ' SupExtTransform.GetPoints.
                                Dim tPSR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
                                If tPSR.Status <> PromptStatus.OK Then
                                    ' Do Nothing... Continue on to next keyword set
                                Else
                                    Dim tPD As New PromptDoubleOptions(vbCrLf & "DS> Search Radius:")
                                    tPD.AllowNone = True
                                    ' The radius default is shared with Profile and Picked under
                                    ' the same "SrcRad" value, so a change in one option carries
                                    ' over to the others.
                                    tPD.DefaultValue = GenRegistry.RegGetValue("MapWorks", MyKey, "SrcRad", 20.0#)
                                    Dim tPDR As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(tPD)
                                    If tPDR.Status <> PromptStatus.OK Then
                                        ' Do Nothing... Continue on to next keyword set
                                    Else
                                        '--- Drape 3dPln Start
                                        Dim CmdTim As DateTime = Now
                                        ' The radius is saved only once the drape actually runs.
                                        GenRegistry.RegPutValue("MapWorks", MyKey, "SrcRad", tPDR.Value)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Draping Objects ... ", False)
                                        GenSystem.DoEvents()

                                        Using tTR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                            Dim tENT As Entity
                                            Dim tLID As ObjectId
                                            Dim tLSL As List(Of ObjectId) = _
                                                New List(Of ObjectId)(tPSR.Value.GetObjectIds)

                                            '--- Show Progress
                                            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating:", tLSL.Count)

                                            '--- Process Selected Objects
                                            For Each tLID In tLSL
                                                ' Each object is opened for write because its
                                                ' vertices are replaced in place.
                                                tENT = tLID.GetObject(OpenMode.ForWrite)
                                                ' The new vertex list is pre-sized to match the old
                                                ' one, one output vertex per input vertex.
                                                Dim tVL As List(Of Point3d) = SupExtTransform.GetPoints(tENT.ObjectId)
                                                Dim tLP As List(Of Point3d) = New List(Of Point3d)(tVL.Count)

                                                Dim tCtrPnt As Point3d
                                                For Each tSrcPnt As Point3d In tVL
                                                    ' PointAt looks up the indexed point for the vertex
                                                    ' within the search radius; a vertex with no valid
                                                    ' result keeps its original position.
                                                    tCtrPnt = tIPL.PointAt(tSrcPnt, tPDR.Value)
                                                    If SupExtPoint3d.IsValid(tCtrPnt) = True Then
                                                        tLP.Add(tCtrPnt)
                                                    Else
                                                        tLP.Add(tSrcPnt)
                                                    End If
                                                Next
                                                ' SetPoints writes the new vertex list back to the
                                                ' same object.
                                                SupExtTransform.SetPoints(tENT.ObjectId, tLP, 1.0#)

                                                '--- Bump Progress
                                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                            Next

                                            '--- Cease Progress
                                            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                            ' The commit makes all draped vertices permanent at
                                            ' once.
                                            tTR.Commit()
                                        End Using

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Draping Objects ... " & _
                                            Now.Subtract(CmdTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                                        GenSystem.DoEvents()
                                    End If
                                End If
                            Case "Profile"
                                '--- Beginning Point
                                Dim GetFrm As New PromptPointOptions(vbCrLf & "DS> First Point:")
                                Dim tPPR As PromptPointResult = SupExtEditor.ActEdt.GetPoint(GetFrm)
                                If tPPR.Status <> PromptStatus.OK Then
                                    ' Do Nothing... Continue on to next keyword set
                                Else
                                    '--- Ending Point
                                    Dim GetTru As New PromptPointOptions(vbCrLf & "DS> First Point:")
                                    ' The base point makes the second pick rubber-band from the
                                    ' first.
                                    GetTru.BasePoint = tPPR.Value
                                    GetTru.UseBasePoint = True
                                    Dim tSCR As PromptPointResult = SupExtEditor.ActEdt.GetPoint(GetTru)
                                    If tSCR.Status <> PromptStatus.OK Then
                                        ' Do Nothing... Continue on to next keyword set
                                    Else
                                        Dim tLIN As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Sample Interval:")
                                        ' The samples step by this interval, so it must be above zero.
                                        tLIN.AllowZero = False
                                        tLIN.AllowNegative = False
                                        tLIN.DefaultValue = GenRegistry.RegGetValue("MapWorks", MyKey, "ProInt", 50.0#)
                                        Dim tLDR As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(tLIN)
                                        If tLDR.Status <> PromptStatus.OK Then
                                            ' Do Nothing... Continue on to next keyword set
                                        Else
                                            Dim tRAD As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Search Radius:")
                                            tRAD.AllowNone = True
                                            tRAD.DefaultValue = GenRegistry.RegGetValue("MapWorks", MyKey, "SrcRad", 20.0#)
                                            Dim tRDR As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(tRAD)
                                            If tRDR.Status <> PromptStatus.OK Then
                                                ' Do Nothing... Continue on to next keyword set
                                            Else
                                                ' Radius and interval are saved only after all four
                                                ' profile inputs are given.
                                                GenRegistry.RegPutValue("MapWorks", MyKey, "SrcRad", tRDR.Value)
                                                GenRegistry.RegPutValue("MapWorks", MyKey, "ProInt", tLDR.Value)

                                                Dim tCurPnt As Point3d
                                                Dim tProPnt As Point3d
                                                Dim ProfileArray As New List(Of Point2d)
                                                Dim ProfileIndex As Point2d
                                                ' The line's direction and length come from the two
                                                ' picked points; the length is rounded by the
                                                ' interval through RoundBy.
                                                Dim tRotAng As Double = SupExtMath.Azimuth(tPPR.Value, tSCR.Value)
                                                Dim tLenTot As Double = GenDouble.RoundBy(SupExtMath.Distance(tPPR.Value, tSCR.Value, False), tLDR.Value)
                                                ' Samples run from 0 to the rounded length
                                                ' inclusive. For example, a rounded length of 250
                                                ' with an interval of 50 gives six samples: 0, 50,
                                                ' 100, 150, 200 and 250.
                                                For tLenAct As Double = 0.0# To tLenTot Step tLDR.Value
                                                    '--- Create Trace Reference Point 
                                                    tProPnt = SupExtMath.PntPolar(tPPR.Value, tRotAng, tLenAct, 0.0#)
                                                    ' PointAt searches the index within the radius;
                                                    ' samples with no valid result add nothing to the
                                                    ' profile.
                                                    tCurPnt = tIPL.PointAt(tProPnt, tRDR.Value)
                                                    If SupExtPoint3d.IsValid(tCurPnt) Then
                                                        ' A profile point is the distance along the line as
                                                        ' X and the lidar elevation as Y.
                                                        ProfileIndex = New Point2d(tLenAct, tCurPnt.Z)
                                                        ' Repeated distance-elevation pairs are dropped, and
                                                        ' DrawDot marks each new sample on screen.
                                                        If ProfileArray.Contains(ProfileIndex) = False Then
                                                            SupExtEditor.DrawDot(SupExtEditor.ActEdt, tCurPnt, 5)
                                                            ProfileArray.Add(ProfileIndex)
                                                        End If
                                                    End If
                                                Next
                                                Using tTR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                                    Dim tMSP As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                                    ' BlockAudit runs on the database before the profile
                                                    ' block is built.
                                                    SupExtDatabase.BlockAudit(SupExtDatabase.ActDbs)
                                                    ' The date-time key names the layers and is also the
                                                    ' block name looked up for the insert, so the
                                                    ' ComDrawing calls below are expected to define a
                                                    ' block under this key.
                                                    Dim tLYR As String = GenDateTime.DateTimeKey(Nothing)
                                                    Dim tMUP As Point3d
                                                    Dim tMLP As Point3d
                                                    ' The minimums start at the largest Double and the
                                                    ' maximums at the smallest, so the first profile
                                                    ' point sets all four.
                                                    Dim tMNX As Double = Double.MaxValue
                                                    Dim tMXX As Double = Double.MinValue
                                                    Dim tMNY As Double = Double.MaxValue
                                                    Dim tMXY As Double = Double.MinValue
                                                    For Each tPNT As Point2d In ProfileArray
                                                        tMNX = Math.Min(tMNX, tPNT.X)
                                                        tMXX = Math.Max(tMXX, tPNT.X)
                                                        tMNY = Math.Min(tMNY, tPNT.Y)
                                                        tMXY = Math.Max(tMXY, tPNT.Y)
                                                    Next
                                                    ' The grid and text layers use color indexes 8 and
                                                    ' 7.
                                                    SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, tLYR & "-GRID", 8)
                                                    SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, tLYR & "-TEXT", 7)
                                                    ' The padding multiple is twice the sample interval,
                                                    ' 100 for an interval of 50; the low bounds are
                                                    ' rounded with its negative and the high bounds with
                                                    ' its positive value.
                                                    Dim tPRJ As Double = tLDR.Value * 2.0#
                                                    tMLP = New Point3d(GenDouble.RoundBy(tMNX, -tPRJ), GenDouble.RoundBy(tMNY, -tPRJ), 0.0#)
                                                    tMUP = New Point3d(GenDouble.RoundBy(tMXX, +tPRJ), GenDouble.RoundBy(tMXY, +tPRJ), 0.0#)
                                                    '--- Draw Limits
                                                    ComDrawing.DrawInit(tLYR, 1.0#)
                                                    ' The drawing parameters use the editor's current
                                                    ' text size for labels.
                                                    ComDrawing.DrawSetParms(tLYR & "-GRID", tLYR & "-TEXT", SupExtEditor.TextSize(SupExtEditor.ActEdt))
                                                    ' The grid lines are drawn at 10 units in both
                                                    ' directions between the rounded bounds.
                                                    ComDrawing.DrawGrid(tLYR, tMLP, tMUP, New Point3d(10.0#, 10.0#, 0.0#))
                                                    ' The profile line takes the database's current
                                                    ' color index and the "Continuous" linetype.
                                                    ComDrawing.DrawView(tLYR, ProfileArray, SupExtDatabase.ActDbs.Cecolor.ColorIndex, ObjectId.Null, "Continuous")
                                                    GenSystem.DoEvents()

                                                    '--- Insert Title
                                                    Dim tPPO As New PromptPointOptions(vbCrLf & "DS> Pick Lower Left Point:")
                                                    ' A cancelled pick skips only the insert; the commit
                                                    ' below still keeps the layers and the block
                                                    ' definition.
                                                    Dim tPPR3d As PromptPointResult = SupExtEditor.ActEdt.GetPoint(tPPO)
                                                    If tPPR3d.Status <> PromptStatus.OK Then
                                                        ' Nothing to See Here ... Move Along !!!
                                                    Else
                                                        Dim BlkTbl As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                                                        ' The block is looked up by the same date-time key
                                                        ' used above.
                                                        Dim BlkTbr As BlockTableRecord = BlkTbl.Item(tLYR).GetObject(OpenMode.ForRead, False)
                                                        Using tBRF As New BlockReference(tPPR3d.Value, BlkTbl.Item(tLYR))
                                                            tBRF.SetDatabaseDefaults()
                                                            ' The insert uses a scale of 1 on all axes, so
                                                            ' profile units map directly to drawing units.
                                                            tBRF.ScaleFactors = New Scale3d(1.0#, 1.0#, 1.0#)
                                                            tMSP.AppendEntity(tBRF)
                                                            tTR.AddNewlyCreatedDBObject(tBRF, True)
                                                        End Using
                                                    End If

                                                    ' The commit keeps the layers, the block and any
                                                    ' insert.
                                                    tTR.Commit()
                                                End Using

                                            End If
                                        End If
                                    End If
                                End If
                            Case "Spots"
                                ' "Picked" is the default, so pressing Enter chooses the
                                ' radius-based search.
                                Dim tPNO As New PromptKeywordOptions(vbCrLf & "DS> Secondary Option:")
                                tPNO.AllowNone = True
                                tPNO.Keywords.Add("Nearest")
                                tPNO.Keywords.Add("Picked")
                                tPNO.Keywords.Default = "Picked"
                                Dim tPNR As PromptResult = SupExtEditor.ActEdt.GetKeywords(tPNO)
                                If tPNR.Status <> PromptStatus.OK _
                                And tPNR.Status <> PromptStatus.Keyword Then
                                    ' Do Nothing... Continue on to next keyword set
                                Else
                                    Select Case tPNR.StringResult
                                        Case "Nearest"
                                            ' Nearest mode picks points repeatedly until Enter or
                                            ' cancel, then places markers for all of them at once.
                                            Dim tSpotCompleted As Boolean = False
                                            Dim tNearSPTLst As New List(Of Point3d)
                                            While tSpotCompleted = False
                                                Dim GetNear As New PromptPointOptions(vbCrLf & "DS> Near Point")
                                                GetNear.AllowNone = True
                                                Dim tPPR As PromptPointResult = SupExtEditor.ActEdt.GetPoint(GetNear)
                                                If tPPR.Status <> PromptStatus.OK Then
                                                    tSpotCompleted = True
                                                Else
                                                    ' PointNear takes no radius, so each pick gets a
                                                    ' result unless it returns an invalid point.
                                                    Dim tLpfPnt As Point3d = tIPL.PointNear(tPPR.Value)
                                                    '--- Identify Closest Point
                                                    If SupExtPoint3d.IsValid(tLpfPnt) = True Then
                                                        ' A lidar point returned twice is marked only once.
                                                        If tNearSPTLst.Contains(tLpfPnt) = False Then
                                                            SupExtEditor.DrawDot(SupExtEditor.ActEdt, tLpfPnt, 5)
                                                            tNearSPTLst.Add(tLpfPnt)
                                                        End If
                                                    End If
                                                End If
                                            End While

                                            '--- Only Draw if Something
                                            If tNearSPTLst.Count > 0 Then
                                                ' The temporary dots are cleared before the
                                                ' permanent markers are added.
                                                SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                                                Using tTR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                                    Dim tBTR As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                                    For Each tPT3d As Point3d In tNearSPTLst
                                                        ' Each marker is labeled with its elevation to three
                                                        ' decimals. For example, a Z of 123.45678 shows as
                                                        ' "123.457".
                                                        Dim tOID As ObjectId = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = tPT3d, _
                                                                                                                            .TxtStr = tPT3d.Z.ToString("0.000"), _
                                                                                                                            .NotStr = ""})
                                                    Next
                                                    tTR.Commit()
                                                End Using
                                            End If
                                        Case "Picked"
                                            '--- Determine Settings Keyword
                                            Dim RadOpts As New PromptDistanceOptions(vbCrLf & "DS> Search Radius:")
                                            RadOpts.AllowNone = True
                                            RadOpts.DefaultValue = GenRegistry.RegGetValue("MapWorks", MyKey, "SrcRad", 20.0#)
                                            Dim RadResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(RadOpts)
                                            If RadResult.Status <> PromptStatus.OK Then
                                                ' Do Nothing... Continue on to next keyword set
                                            Else
                                                ' The radius is saved before the picks start.
                                                GenRegistry.RegPutValue("MapWorks", MyKey, "SrcRad", RadResult.Value)

                                                Dim tSpotCompleted As Boolean = False
                                                Dim tExactSPTLst As New List(Of Point3d)
                                                While tSpotCompleted = False
                                                    Dim GetExact As New PromptPointOptions(vbCrLf & "DS> Exact Point")
                                                    GetExact.AllowNone = True
                                                    Dim tPPR As PromptPointResult = SupExtEditor.ActEdt.GetPoint(GetExact)
                                                    If tPPR.Status <> PromptStatus.OK Then
                                                        tSpotCompleted = True
                                                    Else
                                                        ' A pick with no valid point within the radius adds
                                                        ' no marker.
                                                        Dim tLpfPnt As Point3d = tIPL.PointAt(tPPR.Value, RadResult.Value)
                                                        If SupExtPoint3d.IsValid(tLpfPnt) = True Then
                                                            ' A lidar point returned twice is marked only once.
                                                            If tExactSPTLst.Contains(tLpfPnt) = False Then
                                                                SupExtEditor.DrawDot(SupExtEditor.ActEdt, tLpfPnt, 5)
                                                                tExactSPTLst.Add(tLpfPnt)
                                                            End If
                                                        End If
                                                    End If
                                                End While

                                                '--- Only Draw if Something
                                                If tExactSPTLst.Count > 0 Then
                                                    ' The temporary dots are cleared before the markers
                                                    ' are written.
                                                    SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                                                    Using tTR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                                        Dim tBTR As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                                        For Each tPT3d As Point3d In tExactSPTLst
                                                            ' Markers are labeled with the elevation to three
                                                            ' decimals, as in Nearest mode.
                                                            Dim tOID As ObjectId = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = tPT3d, _
                                                                                                                                .TxtStr = tPT3d.Z.ToString("0.000"), _
                                                                                                                                .NotStr = ""})
                                                        Next
                                                        tTR.Commit()
                                                    End Using
                                                End If
                                            End If
                                    End Select
                                End If
                            Case "eXit"
                                ' eXit ends the loop; the index is disposed of when its Using
                                ' block ends.
                                tDne = True
                        End Select
                    ElseIf tPKR.Status = PromptStatus.Cancel Then
                        ' Only cancel ends the loop this way; any other non-keyword status brings
                        ' the option prompt back.
                        tDne = True
                    End If
                End While 'tDne = False
            End Using
        End Using

    End Sub
#End Region

#Region "List Report"
    ''' <summary>
    ''' Writes an HTML report of the selected lidar files and opens it. Files are listed in sorted
    ''' order, one row each with size, date, version, flight, point count, coordinate code, extents
    ''' and, optionally, class counts. A final row holds the totals across all files. The report is
    ''' written as LidarReport.htm in the folder of the first selected file.
    ''' </summary>
    Public Sub ListReport()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Registry subkey that holds this command's saved Yes/No choice for counting classes.
        Const MyKey As String = "SurLidLst"
        Dim tOFD As New OpenFileDialog
        tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                      "Lidar Format File (*.las)|*.las|" & _
                      "Lidar Compressed File (*.laz)|*.laz"
        tOFD.Title = "Select Lidar Files"
        tOFD.Multiselect = True
        If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim tPKO As New PromptKeywordOptions(vbCrLf & "DS> Include Point Class Counts (Slower)")
        tPKO.AllowNone = True
        tPKO.Keywords.Add("Yes")
        tPKO.Keywords.Add("No")
        ' The saved answer is offered as the default, "Yes" on first use.
        tPKO.Keywords.Default = GenRegistry.RegGetValue("MapWorks", MyKey, "IncCls", "Yes")
        Dim tPKR As PromptResult = SupExtEditor.ActEdt.GetKeywords(tPKO)
        If tPKR.Status <> PromptStatus.OK _
        And tPKR.Status <> PromptStatus.Keyword Then Exit Sub

        Dim ExtsAll As New Extents3d
        ' Class counts are gathered only for an answer of "Yes"; they need a full read of every
        ' point.
        Dim DoCnt As Boolean = IIf(tPKR.StringResult = "Yes", True, False)
        Dim GenTim As DateTime = Now
        GenRegistry.RegPutValue("MapWorks", MyKey, "IncCls", tPKR.StringResult)

        ' The folder of the first file in dialog order sets both the "Path" row and where the
        ' report is written.
        Dim TitDir As String = Path.GetDirectoryName(tOFD.FileNames(0))
        ' Every cell's text is wrapped in the font tag built from the MapDefault settings.
        Dim tFNT As String = "<font face='" & MapDefault.HtmFntNam & _
                             "' size='" & MapDefault.HtmFntSiz & "'>"
        Dim tNFT As String = "</font>"
        ' The header and data prefixes and suffixes wrap each value in non-breaking-space padding;
        ' later Replace calls add attributes to the opening tag.
        Dim tHL0 As String = "<th>" & tFNT & "&nbsp;"
        Dim tHL1 As String = "&nbsp;" & tNFT & "</th>"
        Dim tDL0 As String = "<td>" & tFNT & "&nbsp;"
        Dim tDL1 As String = "&nbsp;" & tNFT & "</td>"
        ' The builder starts with room for 100000 characters, so large file lists grow it less
        ' often.
        Dim sb As New StringBuilder(100000)
        sb.Append("<html><body style='background-color: " & MapDefault.HtmBakCol & "; " & _
                                           "color: " & MapDefault.HtmForCol & ";'>")
        sb.Append("<title>Lidar File Report</title>")
        sb.Append(tFNT & "<b>Lidar File Report</b>" & tNFT & "<br><br>")

        '--- Path & Date
        sb.Append("<table style='border-collapse: collapse' border='1' bordercolor='" & MapDefault.HtmBdrCol & "' cellpadding='2'>")
        sb.Append("<tr>")
        ' Replacing "<td>" adds right alignment to this one label cell without a second prefix
        ' string.
        sb.Append(tDL0.Replace("<td>", "<td align='right'>") & "Path:" & tDL1)
        sb.Append(tDL0 & TitDir & tDL1)
        sb.Append("</tr>")
        sb.Append("<tr>")
        sb.Append(tDL0.Replace("<td>", "<td align='right'>") & "Date:" & tDL1)
        sb.Append(tDL0 & Now.ToString & tDL1)
        sb.Append("</tr>")
        sb.Append("</table>")

        '--- Files
        sb.Append("<br>")
        sb.Append("<table style='border-collapse: collapse' border='1' bordercolor='" & MapDefault.HtmBdrCol & "' cellspacing='0' cellpadding='2'>")
        sb.Append("<tr>")
        sb.Append(tHL0 & "Name" & tHL1)
        sb.Append(tHL0 & "Size" & tHL1)
        sb.Append(tHL0 & "Date" & tHL1)
        sb.Append(tHL0 & "Vers" & tHL1)
        sb.Append(tHL0 & "Flight" & tHL1)
        sb.Append(tHL0 & "Points" & tHL1)
        sb.Append(tHL0 & "CrdSys" & tHL1)
        sb.Append(tHL0 & "NorMin" & tHL1)
        sb.Append(tHL0 & "EasMin" & tHL1)
        sb.Append(tHL0 & "NorMax" & tHL1)
        sb.Append(tHL0 & "EasMax" & tHL1)
        sb.Append(tHL0 & "ElvMin" & tHL1)
        sb.Append(tHL0 & "ElvMax" & tHL1)
        ' The class column header is added only when counts are gathered, so header and data
        ' columns stay in step.
        If DoCnt = True Then sb.Append(tHL0 & "Classifications" & tHL1)
        sb.Append("</tr>")

        ' tCBINS holds the class counts summed over all files for the totals row.
        Dim tCBINS As New SortedDictionary(Of Byte, UInt32)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Selected Files ... ", False)
        GenSystem.DoEvents()
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating:", tOFD.FileNames.Length)
        ' A sorted copy of the file list sets the row order; the sort uses the default string
        ' comparison.
        Dim FilLst As New List(Of String)(tOFD.FileNames)
        FilLst.Sort()
        ' The totals are UInt64 so the sums cannot overflow across many large files.
        Dim TotLen As UInt64 = 0, TotPnt As UInt64 = 0
        For Each FilFulNam As String In FilLst
            Dim tFilInfo As New FileInfo(FilFulNam)
            ' The coordinate code is looked up from the file itself and shown as given.
            Dim SrcPrjCod As String = Project.FindProjection(FilFulNam)
            Using tLD As New LidarReader
                Dim tExts As String = ""
                If tLD.Open(FilFulNam) = True Then
                    ' Each file's extents grow ExtsAll, which feeds the totals row.
                    Dim ExtsFnd As Extents3d = tLD.Extents
                    '--- Update Extents
                    ExtsAll.AddExtents(ExtsFnd)

                    ' Files that report no points skip the class read but still get a row.
                    If tLD.PointCount > 0 Then
                        '----------------------------------------------------------------------------------------------------
                        ' Evaluate Classifications
                        '----------------------------------------------------------------------------------------------------
                        If DoCnt = True Then
                            ' Each file gets its own class table, merged into the summary once the
                            ' file is counted.
                            Dim tCBINX As New SortedDictionary(Of Byte, UInt32)
                            For tPntGet As Integer = 0 To tLD.PointCount - 1
                                '--- Fetch Point
                                tLD.GetPoint()
                                '--- Append or Count Byte Type
                                If tCBINX.ContainsKey(tLD.Classification) = False Then
                                    tCBINX.Add(tLD.Classification, 1)
                                Else
                                    tCBINX(tLD.Classification) += 1
                                End If
                            Next tPntGet
                            For Each tKVP As KeyValuePair(Of Byte, UInt32) In tCBINX
                                ' Lines after the first are joined with "<br>", so the class list
                                ' shows one class per line in the cell.
                                tExts &= IIf(tExts.Length > 0, "<br>", "")
                                tExts &= tKVP.Value & "&nbsp;" & _
                                         CloudSupport.CldClassString(tKVP.Key).Replace(" ", "&nbsp;") & _
                                         "&nbsp;(" & tKVP.Key & ")"
                                '--- Update Summary Counts
                                If tCBINS.ContainsKey(tKVP.Key) = False Then
                                    tCBINS.Add(tKVP.Key, tKVP.Value)
                                Else
                                    tCBINS(tKVP.Key) += tKVP.Value
                                End If
                            Next tKVP
                        End If
                    End If

                    sb.Append("<tr>")
                    sb.Append(tDL0.Replace("<td>", "<td valign='top'>") & Path.GetFileName(FilFulNam) & tDL1)
                    ' The size is shown in kilobytes with thousands separators. For example,
                    ' 3,456,789 bytes / 1024 = 3375.77, shown as "3,376KB".
                    sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & (tFilInfo.Length / 1024.0#).ToString("N0") & "KB" & tDL1)
                    sb.Append(tDL0.Replace("<td>", "<td valign='top'>") & tFilInfo.LastWriteTime.ToString & tDL1)
                    sb.Append(tDL0.Replace("<td>", "<td valign='top'>") & tLD.Version.Major & "." & tLD.Version.Minor & tDL1)
                    sb.Append(tDL0.Replace("<td>", "<td valign='top'>") & tLD.Flight & tDL1)
                    sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & tLD.PointCount.ToString("N0") & tDL1)
                    sb.Append(tDL0.Replace("<td>", "<td valign='top'>") & SrcPrjCod & tDL1)
                    ' Y is written before X to match the header order NorMin, EasMin, NorMax,
                    ' EasMax.
                    sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsFnd.MinPoint.Y.ToString("0.00") & tDL1)
                    sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsFnd.MinPoint.X.ToString("0.00") & tDL1)
                    sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsFnd.MaxPoint.Y.ToString("0.00") & tDL1)
                    sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsFnd.MaxPoint.X.ToString("0.00") & tDL1)
                    sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsFnd.MinPoint.Z.ToString("0.00") & tDL1)
                    sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsFnd.MaxPoint.Z.ToString("0.00") & tDL1)
                    ' The &nbsp; padding is stripped from this cell so its multi-line class list
                    ' sits against the cell edges.
                    If DoCnt = True Then _
                        sb.Append(tDL0.Replace("<td>", "<td valign='top'>").Replace("&nbsp;", "") & _
                                  tExts & _
                                  tDL1.Replace("&nbsp;", ""))
                    ' A row is written only for files that opened; failures are echoed instead.
                    sb.Append("</tr>")

                    '--- Update Totals
                    TotLen += CType(tFilInfo.Length, Decimal)
                    ' Size and point totals include only files that opened.
                    TotPnt += tLD.PointCount
                Else
                    ' A file that cannot be opened gets no row and adds nothing to the totals.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Reading [" & FilFulNam & "] !!!", True)
                End If
                tLD.Close()
            End Using

            '--- Bump Progress
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            GenSystem.DoEvents()
        Next FilFulNam
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        sb.Append("<tr>")
        ' Blank cells fill the columns that have no total, keeping the totals row in line with the
        ' headers.
        sb.Append("<td>&nbsp;</td>")
        sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & (TotLen / 1024.0#).ToString("N0") & "KB" & tDL1)
        sb.Append("<td>&nbsp;</td>")
        sb.Append("<td>&nbsp;</td>")
        sb.Append("<td>&nbsp;</td>")
        sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & TotPnt.ToString("N0") & tDL1)
        sb.Append("<td>&nbsp;</td>")
        ' The totals row shows the extents that cover every file that opened.
        sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsAll.MinPoint.Y.ToString("0.00") & tDL1)
        sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsAll.MinPoint.X.ToString("0.00") & tDL1)
        sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsAll.MaxPoint.Y.ToString("0.00") & tDL1)
        sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsAll.MaxPoint.X.ToString("0.00") & tDL1)
        sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsAll.MinPoint.Z.ToString("0.00") & tDL1)
        sb.Append(tDL0.Replace("<td>", "<td align='right' valign='top'>") & ExtsAll.MaxPoint.Z.ToString("0.00") & tDL1)
        If DoCnt = True Then
            Dim tExts As String = ""
            For Each tKVP As KeyValuePair(Of Byte, UInt32) In tCBINS
                tExts &= IIf(tExts.Length > 0, "<br>", "")
                tExts &= tKVP.Value & "&nbsp;" & _
                         CloudSupport.CldClassString(tKVP.Key).Replace(" ", "&nbsp;") & _
                         "&nbsp;(" & tKVP.Key & ")"
            Next
            ' The summary class cell drops the padding, the same way as the per-file class cells.
            sb.Append(tDL0.Replace("<td>", "<td valign='top'>").Replace("&nbsp;", "") & _
                      tExts & _
                      tDL1.Replace("&nbsp;", ""))
        End If
        sb.Append("</tr>")

        sb.Append("</table>")

        sb.Append("</body></html>")
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Selected Files ... " & _
                                Now.Subtract(GenTim).TotalSeconds.ToString("0.00 Seconds"), True)
        GenSystem.DoEvents()

        ' The report name is fixed, so each run overwrites the last report in that folder.
        Dim hPth As String = TitDir & "\LidarReport.htm"
        ' Append is False, so the file is replaced; Encoding.Default writes it in the system's
        ' default code page.
        Using tSW As New StreamWriter(hPth, False, System.Text.Encoding.Default)
            tSW.Write(sb.ToString)
            tSW.Close()
        End Using
        ' Process.Start opens the report with whatever program the system links to .htm files.
        Process.Start(hPth)

    End Sub
#End Region

#Region "Plot Points"
    ''' <summary>
    ''' Adds lidar points as drawing points inside a picked window. Only files whose header box
    ''' overlaps the window are read. Each point is kept when its class is in the requested list and
    ''' its transformed X and Y fall inside the window. Kept points take their RGB color when the
    ''' file supplies one, or else a color index equal to their class, and all are added to model
    ''' space in one transaction.
    ''' </summary>
    Public Sub PlotPoints()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '--- Confirm Operation
        Dim OperCtrNot As MsgBoxResult
        Dim tNotStr As String = ""
        tNotStr = tNotStr & "Beware that CAD engines tend to slow down significantly and/or become unresponsive or unstable with massive amounts of points.  A separate session is highly recommended." & vbCrLf & vbCrLf
        tNotStr = tNotStr & "Are you sure you want to continue?"
        ' Only a Yes answer continues; No or closing the box ends the command before any file
        ' dialog.
        OperCtrNot = MsgBox(tNotStr, MsgBoxStyle.YesNo, "Lidar Tools")
        If OperCtrNot <> MsgBoxResult.Yes Then Exit Sub

        Dim tOFD As New OpenFileDialog
        tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                      "Lidar Format File (*.las)|*.las|" & _
                      "Lidar Compressed File (*.laz)|*.laz"
        tOFD.Title = "Select Lidar Files"
        tOFD.Multiselect = True
        If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim tDB As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim ExtPnt As Extents3d
        Dim ClsLst As List(Of String)

        '--- Prepare Classes
        Dim ClsOpt As New PromptStringOptions(vbCrLf & "DS> Classes (Comma Separated):")
        ' The default list is "2", so pressing Enter plots only class 2 points.
        ClsOpt.DefaultValue = "2"
        Dim ClsRes As PromptResult = SupExtEditor.ActEdt.GetString(ClsOpt)
        ClsLst = New List(Of String)
        ' An asterisk fills the list with every number in the loop range, so any class value
        ' passes the class test.
        If ClsRes.StringResult = "*" Then
            For ClsAdd As Integer = 0 To 256
                ClsLst.Add(ClsAdd)
            Next
        Else
            ' Entries are matched as text against the class number, so "2,6" selects classes 2 and
            ' 6 while "2, 6" leaves " 6" unmatched.
            ClsLst.AddRange(ClsRes.StringResult.Split(","c))
        End If

        '--- Prepare Bounds
        ExtPnt = New Extents3d
        Dim FstPntOpt As New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim FstPntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(FstPntOpt)
        If FstPntRes.Status <> PromptStatus.OK Then Exit Sub
        Dim SndPntRes As PromptPointResult
        Dim SndPntOpt As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", FstPntRes.Value)
        SndPntRes = SupExtEditor.ActEdt.GetCorner(SndPntOpt)
        If SndPntRes.Status <> PromptStatus.OK Then Exit Sub
        ' Adding both picks to the extents gives the same window whichever corner was picked
        ' first.
        ExtPnt.AddPoint(FstPntRes.Value)
        ExtPnt.AddPoint(SndPntRes.Value)

        Dim tCmdTim As DateTime = Now
        ' tGrdLst holds the kept points, and the two dictionaries map a point's index in that list
        ' to its color or its class.
        Dim tGrdLst As List(Of Point3d) = New List(Of Point3d)
        Dim tGrdAtr As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        Dim tGrdCls As Dictionary(Of Integer, System.Drawing.Color) = New Dictionary(Of Integer, System.Drawing.Color)
        Dim DstPrjCod As String = Project.DwgCodeGet
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Qualifying Points ... ", False)
        GenSystem.DoEvents()

        Dim TrgIdx As Integer
        Dim FirPoint As Point3d
        Dim SecPoint As Point3d
        Dim PntExte As Extents3d
        Dim LasRdr As laszip.net.LASzip
        Dim TrgCls As Byte
        Dim SrcPrjCod As String
        Dim PrjXFrm As ProjectX
        Dim PntCrds() As Double
        Dim rgbArray() As UShort
        Dim TotPnts As UInt32
        Dim tDB2006 As Database
        Dim LayerNam As String
        Dim tLimTim As DateTime

        '--- Collect Grid Spaced Points
        For Each FilFulNam As String In tOFD.FileNames

            '--- Get Source Projection
            SrcPrjCod = Project.FindProjection(FilFulNam)

            '--- Initialize
            PrjXFrm = Nothing
            ' A transformer is made only when both codes are valid and differ, ignoring case;
            ' AndAlso stops at the first false test.
            If GenStrings.IsValid(SrcPrjCod) AndAlso _
               GenStrings.IsValid(DstPrjCod) AndAlso _
               SrcPrjCod.ToUpper.Equals(DstPrjCod.ToUpper) = False Then
                PrjXFrm = New ProjectX(SrcPrjCod, DstPrjCod)
            End If

            '--- Fetch File Info
            LasRdr = New laszip.net.LASzip()
            ' A new reader is opened for each file and closed at the end of that file's pass.
            LasRdr.open_reader(FilFulNam, True)

            '--- Use Extents to Avoid Files Outside Search Limits
            FirPoint = New Point3d(LasRdr.header.min_x, _
                                   LasRdr.header.min_y, _
                                   LasRdr.header.min_z)
            SecPoint = New Point3d(LasRdr.header.max_x, _
                                   LasRdr.header.max_y, _
                                   LasRdr.header.max_z)

            '--- Transform Extents Points if Specified
            If PrjXFrm IsNot Nothing Then
                ' The header corners are transformed first so that the overlap test compares
                ' drawing coordinates with the window.
                PrjXFrm.TransformPoint(FirPoint)
                PrjXFrm.TransformPoint(SecPoint)
            End If

            '--- Check for Intersection
            PntExte = New Extents3d(FirPoint, SecPoint)
            ' Files whose box does not touch the window are skipped without reading a single
            ' point.
            If SupExtExtents3d.Overlaps(PntExte, ExtPnt, True) Then
                TrgCls = 0
                ' ReDim makes room for the three coordinates that get_coordinates fills on each
                ' read.
                ReDim PntCrds(2)

                '--- Prepare Point Limits
                TotPnts = LasRdr.header.number_of_point_records
                ' When the legacy count is zero, the extended count supplies the total, as in
                ' DrawTiles.
                If TotPnts = 0 Then TotPnts = CType(LasRdr.header.extended_number_of_point_records, UInt32)
                For PntIdx As Integer = 0 To TotPnts - 1

                    '--- Get Next Point
                    LasRdr.read_point()
                    ' get_coordinates fills the array with the point's real X, Y and Z from the
                    ' header's scale and offset.
                    LasRdr.get_coordinates(PntCrds)
                    ' The raw classification byte is mapped through CloudSupport.ClassValue before
                    ' the list test.
                    TrgCls = CloudSupport.ClassValue(LasRdr.point.classification)
                    If ClsLst.Contains(TrgCls.ToString) = False Then Continue For

                    '--- Transform Point's Projection if Specified
                    If PrjXFrm IsNot Nothing Then PrjXFrm.TransformXYZ(PntCrds(0), PntCrds(1), PntCrds(2))

                    '--- Discard Outside Extents
                    If PntCrds(0) < ExtPnt.MinPoint.X Then Continue For
                    If PntCrds(0) > ExtPnt.MaxPoint.X Then Continue For
                    If PntCrds(1) < ExtPnt.MinPoint.Y Then Continue For
                    If PntCrds(1) > ExtPnt.MaxPoint.Y Then Continue For

                    '--- Add to Valid Point List
                    tGrdLst.Add(New Point3d(PntCrds(0), PntCrds(1), PntCrds(2)))

                    '--- Gather Colors
                    rgbArray = LasRdr.point.rgb
                    ' LAS colors are 16-bit, so when any channel exceeds 256 all three are divided
                    ' by 256. For example, 51200, 25600, 0 becomes 200, 100, 0.
                    If rgbArray(0) > 256 OrElse rgbArray(1) > 256 OrElse rgbArray(2) > 256 Then
                        rgbArray(0) = CUShort(rgbArray(0) / 256.0#)
                        rgbArray(1) = CUShort(rgbArray(1) / 256.0#)
                        rgbArray(2) = CUShort(rgbArray(2) / 256.0#)
                    End If

                    ' The fourth element of the rgb array is included in the test for whether the
                    ' point has any color.
                    If rgbArray(0) + rgbArray(1) + rgbArray(2) + rgbArray(3) > 0 Then
                        ' Each channel is clamped to 255, since Color.FromArgb accepts only 0 to
                        ' 255; a channel of exactly 256 was not divided and becomes 255 here.
                        rgbArray(0) = Math.Min(rgbArray(0), 255)
                        rgbArray(1) = Math.Min(rgbArray(1), 255)
                        rgbArray(2) = Math.Min(rgbArray(2), 255)
                        ' The dictionaries are keyed by the point's index in tGrdLst, which is
                        ' Count - 1 right after the point is added.
                        tGrdCls.Add(tGrdLst.Count - 1, Color.FromArgb(rgbArray(0), rgbArray(1), rgbArray(2)))
                    Else
                        tGrdAtr.Add(tGrdLst.Count - 1, TrgCls)
                    End If
                Next
            End If ' specified area check
            '--- Zap Variables
            LasRdr.close_reader()
            ' The reader and transformer are released before the next file, so each file gets its
            ' own.
            LasRdr = Nothing
            If PrjXFrm IsNot Nothing Then
                PrjXFrm.Dispose()
                PrjXFrm = Nothing
            End If

        Next FilFulNam

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Qualifying Points ... " & _
                                        Now.Subtract(tCmdTim).TotalSeconds.ToString("0.00 Seconds"), True)
        GenSystem.DoEvents()

        '--- Plot Collected Points
        If tGrdLst.Count > 0 Then
            tLimTim = Now
            LayerNam = GenDateTime.DateTimeKey(Nothing)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Plotting (" & tGrdLst.Count & " Points) ... ", False)
            GenSystem.DoEvents()
            tDB2006 = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

            ' All points are added in one transaction and become visible together on commit.
            Using tTR2006 As Transaction = tDB2006.TransactionManager.StartTransaction
                Dim Blk2006 As BlockTableRecord = SymbolUtilityServices.GetBlockModelSpaceId(tDB).GetObject(OpenMode.ForWrite)

                For TrgIdx = 0 To tGrdLst.Count - 1
                    Dim DbPnt As New DBPoint(tGrdLst(TrgIdx))
                    ' When any kept point had a color, only the color map is checked, so in that
                    ' run points without a color keep the default color instead of a class index.
                    If tGrdCls.Count > 0 Then
                        If tGrdCls.ContainsKey(TrgIdx) Then DbPnt.Color = SupExtColor.System2Color(tGrdCls(TrgIdx))
                    Else
                        If tGrdAtr.Count > 0 Then
                            ' The class number is used directly as the color index; for example, a
                            ' class 2 point gets color index 2.
                            If tGrdAtr.ContainsKey(TrgIdx) Then DbPnt.ColorIndex = tGrdAtr(TrgIdx)
                        End If
                    End If
                    DbPnt.SetDatabaseDefaults()
                    Blk2006.AppendEntity(DbPnt)
                    tTR2006.AddNewlyCreatedDBObject(DbPnt, True)
                Next TrgIdx
                tTR2006.Commit()
            End Using

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Plotting (" & tGrdLst.Count & " Points) ... " & _
                                    Now.Subtract(tLimTim).TotalSeconds.ToString("0.00 Seconds"), True)
            GenSystem.DoEvents()
        End If

    End Sub
#End Region

#Region "Project To..."
    ''' <summary>
    ''' Transforms every point of each selected lidar file from a typed source system code to a
    ''' typed target code through one ProjectX object. Each output keeps class, intensity and color
    ''' and is named after the source with "(source code)" removed and the target code added in
    ''' brackets.
    ''' </summary>
    Public Sub ProjectTo()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim tOFD As New OpenFileDialog
        tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                      "Lidar Format File (*.las)|*.las|" & _
                      "Lidar Compressed File (*.laz)|*.laz"
        tOFD.Title = "Select Lidar Files"
        tOFD.Multiselect = True
        If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

        '--- Determine Source Projection
        Dim tSPO As New PromptStringOptions(vbCrLf & "DS> Source File(s) System Code:")
        Dim tSPR As PromptResult = SupExtEditor.ActEdt.GetString(tSPO)
        ' Cancelling either code prompt ends the command before anything is read.
        If tSPR.Status <> PromptStatus.OK Then Exit Sub

        Dim tTPO As New PromptStringOptions(vbCrLf & "DS> Target File(s) System Code:")
        Dim tTPR As PromptResult = SupExtEditor.ActEdt.GetString(tTPO)
        If tTPR.Status <> PromptStatus.OK Then Exit Sub

        ' Both codes are uppercased for ProjectX and for the name match, but the output name uses
        ' the target code as typed. For example, with "abc" and "xyz", "Site (ABC).las" becomes
        ' "Site (xyz).laz".
        Dim FrmCod As String = tSPR.StringResult.ToUpper
        Dim ToCod As String = tTPR.StringResult.ToUpper
        ' One transformer serves every file and is disposed of when the block ends.
        Using ProXfm As New ProjectX(FrmCod, ToCod)

            Dim tFiNamXfm As String
            For Each tSFP As String In tOFD.FileNames

                '--- Define Source File
                tFiNamXfm = Path.GetDirectoryName(tSFP) & "\" & _
                            Path.GetFileNameWithoutExtension(tSFP)
                '--- Check if Has Code in Name
                If tFiNamXfm.Contains("(" & FrmCod & ")") Then
                    ' Removing the bracketed source code and trimming keeps the old code out of
                    ' the new name.
                    tFiNamXfm = tFiNamXfm.Replace("(" & FrmCod & ")", "").Trim
                End If
                '--- Define Target File
                Dim tTFP As String = tFiNamXfm & " (" & tTPR.StringResult & ").laz"

                '--- Transform File
                Using tLR As New LidarReader
                    Dim Origin As Point = Nothing
                    ' A file that cannot be opened gets no output; the loop moves to the next one.
                    If tLR.Open(tSFP) Then
                        Using tLW As New LidarWriter
                            tLW.HasIntensity = True
                            tLW.HasColor = True

                            '--- Prepare Progress
                            Dim ProgCur As Integer, ProgOld As Integer
                            Dim LidPntCnt As UInt32
                            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Analyzing: ", 100)

                            '--- Prepare Transform
                            Dim xLplx84 As Double, xLply84 As Double, xLplz84 As Double
                            LidPntCnt = tLR.PointCount
                            ' GetPoint comes first on each pass so the coordinates read next
                            ' belong to the current record.
                            For LidPntIdx As UInt32 = 0 To LidPntCnt - 1 : tLR.GetPoint()
                                xLplx84 = tLR.Easting
                                xLply84 = tLR.Northing
                                xLplz84 = tLR.Elevation
                                ' The three variables are passed to TransformXYZ, and their values
                                ' afterwards are the ones written.
                                ProXfm.TransformXYZ(xLplx84, xLply84, xLplz84)
                                tLW.SetPoint(xLplx84, xLply84, xLplz84)
                                tLW.SetClass(tLR.Classification)
                                tLW.SetIntensity(tLR.Intensity)
                                tLW.SetColor(tLR.Color)
                                tLW.AddPoint()

                                '--- Identify Progress
                                ProgCur = CInt((LidPntIdx / LidPntCnt) * 100)
                                ' The bar moves only when the whole percentage of points read
                                ' changes.
                                If ProgCur <> ProgOld Then
                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                    ProgOld = ProgCur
                                    GenSystem.DoEvents()
                                End If
                            Next LidPntIdx
                            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                            '--- Save File
                            If tLW.SaveAs(tTFP) = False Then
                                ' A failed save shows a message box naming the source file; the
                                ' remaining files are still processed.
                                MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(tSFP).ToUpper & "]", MsgBoxStyle.Critical)
                            End If
                        End Using
                    End If

                    tLR.Close()
                End Using
            Next tSFP

        End Using

    End Sub
#End Region

#Region "Rotate Files"
    ''' <summary>
    ''' Rotates every point of each selected lidar file about a picked base point by adding the
    ''' entered angle to the point's azimuth from that point, keeping its plan distance and
    ''' elevation. The output is a "(Rotated)" .laz beside each source.
    ''' </summary>
    Public Sub Rotate()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim tOFD As New OpenFileDialog
        tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                      "Lidar Format File (*.las)|*.las|" & _
                      "Lidar Compressed File (*.laz)|*.laz"
        tOFD.Title = "Select Lidar Files"
        tOFD.Multiselect = True
        Dim tDim As String = "All"
        If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

        '--- Determine Base Point
        Dim tPPO As New PromptPointOptions(vbCrLf & "DS> Base Point:")
        Dim tPPR As PromptPointResult = SupExtEditor.ActEdt.GetPoint(tPPO)
        ' Cancelling the base point ends the command before the angle prompt.
        If tPPR.Status <> PromptStatus.OK Then Exit Sub

        '--- Determine Rotation
        Dim tPDO As New PromptDoubleOptions(vbCrLf & "DS> Clockwise Rotation:")
        Dim tPDR As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(tPDO)
        If tPDR.Status <> PromptStatus.OK Then Exit Sub
        ' An angle of exactly zero would copy the files unchanged, so the command stops with a
        ' message.
        If tPDR.Value.Equals(0.0#) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Rotation Angle = 0.0, Nothing to Do !!!", True)
            Exit Sub
        End If

        '--- Process Each File
        For Each SrcPth As String In tOFD.FileNames
            Dim NewPnt As Point3d
            Dim AzmAdd As Double
            Dim tDist As Double
            Dim tAzm As Double
            ' The target name gets the " (Rotated)" suffix and a .laz extension.
            Dim DstPth As String = GenSystem.FileNameAppended(SrcPth, " (Rotated)", ".laz")
            Using tLR As New LidarReader
                Dim Origin As Point = Nothing
                If tLR.Open(SrcPth) Then
                    Using tLW As New LidarWriter
                        tLW.HasIntensity = True
                        tLW.HasColor = True

                        '--- Prepare Progress
                        Dim ProgCur As Integer, ProgOld As Integer
                        Dim LidPntCnt As UInt32
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Analyzing: ", 100)

                        '--- Prepare Output
                        Dim tIniPnt As Point3d
                        LidPntCnt = tLR.PointCount
                        For LidPntIdx As UInt32 = 0 To LidPntCnt - 1 : tLR.GetPoint()
                            tIniPnt = New Point3d(tLR.Easting, tLR.Northing, tLR.Elevation)
                            ' The azimuth and distance of each point are measured from the base
                            ' point.
                            tAzm = SupExtMath.Azimuth(tPPR.Value, tIniPnt)
                            tDist = SupExtMath.Distance(tPPR.Value, tIniPnt, False)
                            ' The entered angle is added to the azimuth. For example, a point at
                            ' azimuth 45 and distance 100 becomes azimuth 75 at distance 100 for
                            ' an angle of 30.
                            AzmAdd = tAzm + tPDR.Value
                            ' PntPolar rebuilds the point from the base point, the new azimuth and
                            ' the same distance, and keeps the original elevation.
                            NewPnt = SupExtMath.PntPolar(tPPR.Value, AzmAdd, tDist, tIniPnt.Z)
                            tLW.SetPoint(NewPnt.X, NewPnt.Y, NewPnt.Z)
                            tLW.SetClass(tLR.Classification)
                            tLW.SetIntensity(tLR.Intensity)
                            tLW.SetColor(tLR.Color)
                            tLW.AddPoint()

                            '--- Identify Progress
                            ProgCur = CInt((LidPntIdx / LidPntCnt) * 100)
                            ' The bar moves only when the whole percentage of points read changes.
                            If ProgCur <> ProgOld Then
                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                ProgOld = ProgCur
                                GenSystem.DoEvents()
                            End If
                        Next LidPntIdx
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                        '--- Save File
                        If tLW.SaveAs(DstPth) = False Then
                            ' A failed save shows a message box naming the source file.
                            MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(SrcPth).ToUpper & "]", MsgBoxStyle.Critical)
                        End If
                    End Using
                End If

                tLR.Close()
            End Using
        Next

    End Sub
#End Region

#Region "Scale Files"
    ''' <summary>
    ''' Scales every point of each selected lidar file by one factor in plan, in height, or both.
    ''' Plan positions scale about the picked base point and elevations scale about zero. The output
    ''' is a "(Scaled)" .laz beside each source.
    ''' </summary>
    Public Sub Scale()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim tOFD As New OpenFileDialog
        tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                      "Lidar Format File (*.las)|*.las|" & _
                      "Lidar Compressed File (*.laz)|*.laz"
        tOFD.Title = "Select Lidar Files"
        tOFD.Multiselect = True
        Dim tDim As String = "All"
        If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

        '--- Determine Base Point
        Dim tPPO As New PromptPointOptions(vbCrLf & "DS> Base Point:")
        Dim tPPR As PromptPointResult = SupExtEditor.ActEdt.GetPoint(tPPO)
        If tPPR.Status <> PromptStatus.OK Then Exit Sub

        '--- Determine Scale Factor
        Dim tFSO As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
        ' The default of 1.0 is also the value rejected below, so Enter alone produces nothing.
        tFSO.DefaultValue = 1.0#
        Dim tFSR As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(tFSO)
        If tFSR.Status <> PromptStatus.OK Then Exit Sub
        ' A factor of exactly 1.0 would copy the files unchanged, so the command stops with a
        ' message.
        If tFSR.Value.Equals(1.0#) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Scale Factor = 1.00, Nothing to Do !!!", True)
            Exit Sub
        End If

        Dim tDiKO As New PromptKeywordOptions(vbCrLf & "DS> Scale Dimension:")
        tDiKO.Keywords.Add("All")
        tDiKO.Keywords.Add("XY")
        tDiKO.Keywords.Add("Z")
        tDiKO.Keywords.Default = "All"
        ' Enter takes the default "All".
        tDiKO.AllowNone = True
        Dim tDiKR As PromptResult = SupExtEditor.ActEdt.GetKeywords(tDiKO)
        If tDiKR.Status <> PromptStatus.OK _
        And tDiKR.Status <> PromptStatus.Keyword Then Exit Sub

        ' The chosen keyword decides per point which of the two scalings below run.
        tDim = tDiKR.StringResult

        '--- Process Each File
        For Each SrcPth As String In tOFD.FileNames
            Dim TrgPth As String = GenSystem.FileNameAppended(SrcPth, " (Scaled)", ".laz")
            Using tLR As New LidarReader
                Dim Origin As Point = Nothing
                If tLR.Open(SrcPth) Then
                    Using tLW As New LidarWriter
                        tLW.HasIntensity = True
                        tLW.HasColor = True

                        '--- Prepare Progress
                        Dim ProgCur As Integer, ProgOld As Integer
                        Dim LidPntCnt As UInt32
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Analyzing: ", 100)

                        '--- Prepare Output
                        Dim tIniElv As Double
                        Dim tCurElv As Double
                        Dim NewYPnt As Double
                        Dim NewXPnt As Double
                        LidPntCnt = tLR.PointCount
                        For LidPntIdx As UInt32 = 0 To LidPntCnt - 1 : tLR.GetPoint()
                            ' For "All" and "XY", X and Y scale about the base point. For example,
                            ' with base (1000, 2000) and factor 2, a point at (1010, 2005) moves
                            ' to (1020, 2010).
                            If tDim = "All" Or tDim = "XY" Then
                                NewYPnt = tPPR.Value.Y + ((tLR.Northing - tPPR.Value.Y) * tFSR.Value)
                                NewXPnt = tPPR.Value.X + ((tLR.Easting - tPPR.Value.X) * tFSR.Value)
                                tLW.SetPoint(NewXPnt, NewYPnt, tLR.Elevation)
                            Else
                                ' For "Z" alone, the plan position is copied unchanged.
                                tLW.SetPoint(tLR.Easting, tLR.Northing, tLR.Elevation)
                            End If

                            ' For "All" and "Z", the elevation is multiplied about zero, not about
                            ' the base point's Z. For example, 50 becomes 100 at factor 2.
                            If tDim = "All" Or tDim = "Z" Then
                                tIniElv = tLR.Elevation
                                tCurElv = tIniElv * tFSR.Value
                                ' SetElevation replaces the Z already given to SetPoint, so it
                                ' must follow SetPoint.
                                tLW.SetElevation(tCurElv)
                            End If

                            tLW.SetClass(tLR.Classification)
                            tLW.SetIntensity(tLR.Intensity)
                            tLW.SetColor(tLR.Color)
                            tLW.AddPoint()

                            '--- Identify Progress
                            ProgCur = CInt((LidPntIdx / LidPntCnt) * 100)
                            ' The bar moves only when the whole percentage of points read changes.
                            If ProgCur <> ProgOld Then
                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                ProgOld = ProgCur
                                GenSystem.DoEvents()
                            End If
                        Next LidPntIdx
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                        '--- Save File
                        If tLW.SaveAs(TrgPth) = False Then
                            ' A failed save shows a message box naming the source file.
                            MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(SrcPth).ToUpper & "]", MsgBoxStyle.Critical)
                        End If
                    End Using
                End If

                tLR.Close()
            End Using
        Next

    End Sub
#End Region

#Region "Split Files"
    ''' <summary>
    ''' Splits one lidar file into several .laz files, either one per class or one per rectangular
    ''' tile. The class split first finds the distinct classes and then rereads the whole file once
    ''' for each class. The tile split loads every record into memory and then tests each record
    ''' against each tile. Empty outputs are discarded rather than saved.
    ''' </summary>
    Public Sub SplitFile()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Registry subkey that holds the saved split method and tile sizes.
        Const MyCodeKey As String = "SurLidSpl"
        Using tOFD As New OpenFileDialog
            tOFD.Filter = "All Supported Formats|*.las;*.laz|" & _
                          "Lidar Format File (*.las)|*.las|" & _
                          "Lidar Compressed File (*.laz)|*.laz"
            tOFD.Title = "Select Source Lidar File"
            tOFD.Multiselect = False
            If tOFD.ShowDialog <> DialogResult.OK Then Exit Sub

            Dim tPKO As New PromptKeywordOptions(vbCrLf & "DS> Split Method:")
            tPKO.Keywords.Add("Classes")
            tPKO.Keywords.Add("Tiles")
            ' The saved method is offered as the default, "Classes" on first use.
            tPKO.Keywords.Default = GenRegistry.RegGetValue("MapWorks", MyCodeKey, "PriOpt", "Classes")
            tPKO.AllowNone = True
            Dim tPKR As PromptResult = SupExtEditor.ActEdt.GetKeywords(tPKO)
            ' Only an OK status continues; the jump goes to the label at the end of the dialog's
            ' Using block, so the dialog is still disposed of.
            If tPKR.Status <> PromptStatus.OK Then GoTo EndLoop

            ' The method is saved as soon as it is chosen, before any file work.
            GenRegistry.RegPutValue("MapWorks", MyCodeKey, "PriOpt", tPKR.StringResult)
            Select Case tPKR.StringResult
                Case "Classes"
                    Dim tSrcPth As String = tOFD.FileName
                    Using tLRR As New LidarReader
                        '--- Open File & Confirm Classifications
                        If tLRR.Open(tSrcPth) Then
                            Dim tClsTim As DateTime = Now
                            Dim tClsLst As New List(Of Integer)
                            ' The record count read here also bounds the per-class passes below.
                            Dim tPntTot As UInt32 = tLRR.PointCount
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining Classes (" & tPntTot & ") " & _
                                                    "Records ... ", False)
                            GenSystem.DoEvents()

                            ' The first pass reads every record once and gathers the distinct
                            ' classes through CheckAdd.
                            For tPntCur As UInt32 = 0 To tPntTot - 1 : tLRR.GetPoint()
                                GenInteger.CheckAdd(tClsLst, tLRR.Classification)
                            Next tPntCur
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining Classes (" & tPntTot & ") " & _
                                                    "Records ... " & Now.Subtract(tClsTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                            GenSystem.DoEvents()

                            ' A file with only one class would produce a copy of itself, so
                            ' nothing is written.
                            If tClsLst.Count > 1 Then
                                ' Sorting makes the outputs come out in ascending class order.
                                tClsLst.Sort()
                                For Each tCls As Integer In tClsLst

                                    ' Rewind returns the reader to the first record, so each class
                                    ' pass reads the whole file again; n classes mean n further
                                    ' full reads.
                                    tLRR.Rewind()
                                    Dim ClsPntTot As UInt32 = 0
                                    Dim PntOldPrc As Integer, PntNewPrc As Integer
                                    Dim tPrcTim As DateTime = Now
                                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Analyzing: ", 100)
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Class (" & tCls & ") " & _
                                                            "Points ... ", False)
                                    GenSystem.DoEvents()
                                    ' The class number is padded to three digits in the name. For
                                    ' example, class 7 gives " (Class 007)".
                                    Dim tTgtPth As String = GenSystem.FileNameAppended(tSrcPth, " (Class " & tCls.ToString("000") & ")", ".laz")
                                    Using tLWR As New LidarWriter
                                        '--- Prepare Instructions
                                        tLWR.CommandEcho = False
                                        tLWR.HasIntensity = True
                                        tLWR.HasColor = True

                                        Dim tNUMBE As UInt32 = tLRR.PointCount
                                        For tITEMS As UInt32 = 0 To (tPntTot - 1)
                                            tLRR.GetPoint()
                                            If tLRR.Classification = tCls Then
                                                '--- Add Points
                                                tLWR.SetPoint(tLRR.Easting, tLRR.Northing, tLRR.Elevation)
                                                ' The class written is the loop class, which equals
                                                ' the record's class since only matching records get
                                                ' here.
                                                tLWR.SetClass(tCls)
                                                tLWR.SetIntensity(tLRR.Intensity)
                                                tLWR.SetColor(tLRR.Color)
                                                tLWR.AddPoint()
                                                ClsPntTot += 1
                                            End If

                                            '--- Identify Progress
                                            PntNewPrc = CInt((tITEMS / tNUMBE) * 100)
                                            ' The bar moves only when the whole percentage of
                                            ' records read changes, and it restarts for each
                                            ' class.
                                            If PntNewPrc <> PntOldPrc Then
                                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                                PntOldPrc = PntNewPrc
                                                GenSystem.DoEvents()
                                            End If
                                        Next tITEMS

                                        '--- Save File
                                        If ClsPntTot > 0 Then
                                            If tLWR.SaveAs(tTgtPth) = False Then
                                                MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(tTgtPth).ToUpper & "]", MsgBoxStyle.Critical)
                                            End If
                                        Else
                                            tLWR.Abort()
                                        End If

                                    End Using
                                    ' Each class pass reports its own time.
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Class " & _
                                                            "(" & tCls & ") Points ... " & _
                                                            Now.Subtract(tPrcTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                                    GenSystem.DoEvents()

                                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                                Next tCls
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Only One (1) Class Found ... Nothing To Do !!!", True)
                            End If
                        End If

                        tLRR.Close()
                    End Using
                Case "Tiles"
                    Dim tSrcPth As String = tOFD.FileName

                    '--- Determine Tile Size Width
                    Dim tTileXOption As New PromptDoubleOptions(vbCrLf & "DS> Tile Width: ")
                    ' The saved width is offered as the default, 1000.0 on first use.
                    tTileXOption.DefaultValue = GenRegistry.RegGetValue("MapWorks", MyCodeKey, "TilWid", 1000.0#)
                    Dim tTileXResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(tTileXOption)
                    If tTileXResult.Status <> PromptStatus.OK Then GoTo EndLoop

                    '--- Determine Tile Size Height
                    Dim tTileYOption As New PromptDoubleOptions(vbCrLf & "DS> Tile Height: ")
                    tTileYOption.DefaultValue = GenRegistry.RegGetValue("MapWorks", MyCodeKey, "TilHgt", 1000.0#)
                    Dim tTileYResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(tTileYOption)
                    ' Cancelling either size prompt jumps to the end, and neither size is saved.
                    If tTileYResult.Status <> PromptStatus.OK Then GoTo EndLoop
                    ' Both sizes are saved only after both prompts succeed.
                    GenRegistry.RegPutValue("MapWorks", MyCodeKey, "TilWid", tTileXResult.Value)
                    GenRegistry.RegPutValue("MapWorks", MyCodeKey, "TilHgt", tTileYResult.Value)

                    '--- Prepare Point List
                    Dim gFSL As New List(Of CloudSupport.CloudPoint)
                    '--- Load Points
                    Using tLRR As New LidarReader
                        '--- Open File & Gather Points
                        If tLRR.Open(tSrcPth) Then
                            '--- Get General Properties
                            Dim EXTFIL As Extents3d = tLRR.Extents
                            ' The total count bounds the loading loop below.
                            Dim PNTTOT As UInt32 = tLRR.PointCount

                            '--- Prepare Extents
                            Dim NorMIN As Double = GenDouble.RoundBy(EXTFIL.MinPoint.Y, GenDouble.Negative(tTileYResult.Value))
                            Dim EasMIN As Double = GenDouble.RoundBy(EXTFIL.MinPoint.X, GenDouble.Negative(tTileXResult.Value))
                            Dim NorMAX As Double = GenDouble.RoundBy(EXTFIL.MaxPoint.Y, tTileYResult.Value)
                            Dim EasMAX As Double = GenDouble.RoundBy(EXTFIL.MaxPoint.X, tTileXResult.Value)
                            ' The row and column counts come from the rounded bounds. For example,
                            ' NorMIN 4000, NorMAX 7000 and a height of 1000 give 3 rows.
                            Dim TilCNT As Integer = CInt((NorMAX - NorMIN) / tTileYResult.Value)
                            Dim EasCNT As Integer = CInt((EasMAX - EasMIN) / tTileXResult.Value)

                            '--- Get Points
                            Dim tGFL As DateTime = Now
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting (" & PNTTOT & ") Records ... ", False)
                            GenSystem.DoEvents()
                            ' Every record is loaded into memory once, so each tile scans the list
                            ' instead of rereading the file; memory use grows with the point
                            ' count.
                            For tPntCur As UInt32 = 0 To (PNTTOT - 1)
                                gFSL.Add(tLRR.GetRecord)
                            Next
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting (" & PNTTOT & ") Records ... " & _
                                                    Now.Subtract(tGFL).TotalSeconds.ToString("0.0000 Seconds"), True)
                            GenSystem.DoEvents()

                            '--- Report
                            Dim tSTM As DateTime = Now
                            ' The number of cells reported and used for the bar is rows times
                            ' columns.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluaing (" & (TilCNT * EasCNT) & ") Cells ... ", False)
                            GenSystem.DoEvents()
                            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", TilCNT * EasCNT)
                            ' Rows are taken from the top down. For example, with NorMAX 7000 and
                            ' a height of 1000, the rows start at 6000, 5000 and 4000.
                            For TilNOR As Double = NorMAX - tTileYResult.Value To NorMIN Step -tTileYResult.Value
                                ' The row number counts from the top starting at 1. For example,
                                ' the row at 6000 is R001 and the row at 4000 is R003.
                                Dim dTR As Integer = CInt((NorMAX - TilNOR) / tTileYResult.Value)
                                For TilEAS As Double = EasMIN To (EasMAX - tTileXResult.Value) Step tTileXResult.Value
                                    ' The column number counts from the west edge starting at 1,
                                    ' so the tile at EasMIN is C001.
                                    Dim dTC As Integer = CInt(((TilEAS - EasMIN) / tTileXResult.Value) + 1)
                                    ' Each tile file gets the row and column in its name, padded
                                    ' to three digits.
                                    Dim tOutNam As String = GenSystem.FileNameAppended(tSrcPth, " R" & dTR.ToString("000") & " C" & dTC.ToString("000"), ".laz")

                                    Using tLWR As New LidarWriter
                                        ' CommandEcho is off to keep the writer quiet across the
                                        ' many tile writes.
                                        tLWR.CommandEcho = False
                                        tLWR.HasIntensity = True
                                        tLWR.HasColor = True
                                        '--- Add Points
                                        Dim tNumAdd As UInt32 = 0
                                        For tRecIdx As UInt32 = 0 To gFSL.Count - 1
                                            ' Each tile includes its lower and left edges and
                                            ' excludes its upper and right edges, so a point on a
                                            ' shared edge is written to one tile only.
                                            If (gFSL(tRecIdx).Y >= TilNOR AndAlso _
                                                gFSL(tRecIdx).Y < TilNOR + tTileYResult.Value AndAlso _
                                                gFSL(tRecIdx).X >= TilEAS AndAlso _
                                                gFSL(tRecIdx).X < TilEAS + tTileXResult.Value) Then
                                                tLWR.SetPoint(gFSL(CInt(tRecIdx)).X, gFSL(CInt(tRecIdx)).Y, gFSL(CInt(tRecIdx)).Z)
                                                tLWR.SetClass(gFSL(CInt(tRecIdx)).C)
                                                tLWR.SetIntensity(gFSL(CInt(tRecIdx)).I)
                                                tLWR.SetColor(gFSL(CInt(tRecIdx)).R, gFSL(CInt(tRecIdx)).G, gFSL(CInt(tRecIdx)).B)
                                                tLWR.AddPoint()
                                                tNumAdd += 1
                                            End If
                                        Next tRecIdx
                                        ' A tile with no points is aborted instead of saved, so no
                                        ' empty files are created.
                                        If tNumAdd > 0 Then
                                            If tLWR.SaveAs(tOutNam) = False Then
                                                MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(tOutNam).ToUpper & "]", MsgBoxStyle.Critical)
                                            End If
                                        Else
                                            tLWR.Abort()
                                        End If
                                    End Using

                                    '--- Report/Bump/Update
                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                    GenSystem.DoEvents()
                                Next TilEAS
                            Next TilNOR
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluaing (" & (TilCNT * EasCNT) & ") Cells ... " & _
                                Now.Subtract(tSTM).TotalSeconds.ToString("0.0000 Seconds"), True)
                            GenSystem.DoEvents()
                            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        End If

                        tLRR.Close()
                    End Using
            End Select

' Target of the early exits taken on a cancelled prompt; it lies inside the dialog's Using block
' so the dialog is still disposed of.
EndLoop:
        End Using

    End Sub
#End Region

End Module
