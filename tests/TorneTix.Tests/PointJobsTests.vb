Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports TorneTix

''' <summary>
''' A drawing holding survey points, set up as the program sets it up: the point symbol
''' (MapDefault.PntSymNam, MWPOINT) is loaded by Points.Add from the drawing of that name in the
''' point folder setting (MapDefault.GenPntFol, by default Data\Points beside TorneTix.dll, where
''' the build ships it). Files the tests write go in a temp folder.
''' </summary>
Friend Module PointDrawing

    ''' <summary>
    ''' A fixed folder under the temp path, so PtFile overwrites or deletes files left by an earlier
    ''' run instead of adding beside them.
    ''' </summary>
    Public ReadOnly PtFolder As String = Path.Combine(Path.GetTempPath(), "TorneTix_PointJobs")

    ''' <summary>A new drawing with the points "name,x,y,z,desc" added through Points.Add.</summary>
    Public Sub NewWithPoints(ParamArray pnts As String())
        ' With no points given, the loop below is skipped and the drawing gets no points.
        NewDrawing()
        PtAddPoints("", pnts)
    End Sub

    ''' <summary>Adds the points "name,x,y,z,desc" through Points.Add, into the group when one is named.</summary>
    Public Sub PtAddPoints(group As String, ParamArray pnts As String())
        Dim Lst As New List(Of SurveyPoint)
        For Each Txt As String In pnts
            ' The fields are name, x, y, z and an optional description. x is the easting and y the
            ' northing, and Val reads text that is not a number as 0.
            Dim F As String() = Txt.Split(","c)
            ' A line with four fields gets an empty description, and every point goes on layer
            ' "0".
            Lst.Add(New SurveyPoint(New Point3d(Val(F(1)), Val(F(2)), Val(F(3)))) With {.Point = F(0), .RawDescription = If(F.Length > 4, F(4), ""), .Layer = "0"})
        Next
        ' Points.Add runs inside the transaction PtTrans opens, so the points exist once it
        ' commits.
        PtTrans(Sub() Points.Add(Lst, False, group))
    End Sub

    Public Sub PtTrans(job As Action)
        ' The transaction is committed only when job returns. If job throws, Using disposes the
        ' transaction uncommitted and its changes are dropped.
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            job()
            Trn.Commit()
        End Using
    End Sub

    ''' <summary>The points in the drawing as "name x,y,z desc", in point order.</summary>
    Public Function PtAll() As List(Of String)
        Dim Res As New List(Of String)
        PtTrans(Sub()
                    For Each P As SurveyPoint In Points.GetAll()
                        ' "0.###" drops trailing zeros and rounds to three decimals, so 100.0
                        ' prints as 100 and 2.5 as 2.5.
                        Res.Add(P.Point & " " & P.Easting.ToString("0.###") & "," & P.Northing.ToString("0.###") & "," & P.Elevation.ToString("0.###") & " " & P.RawDescription)
                    Next
                End Sub)
        Return Res
    End Function

    ''' <summary>Adds the entity to model space through the host API; returns its handle.</summary>
    Public Function PtEntity(ent As Entity) As String
        Dim Hnd As String = ""
        PtTrans(Sub()
                    ' The entity is appended and registered with the top transaction, the one
                    ' PtTrans opened, so the commit keeps it.
                    SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite).AppendEntity(ent)
                    SupExtDatabase.ActDbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(ent, True)
                    ' The handle is read once the entity is in the database.
                    Hnd = ent.Handle.ToString()
                End Sub)
        Return Hnd
    End Function

    ''' <summary>The point of that name as "x,y,z desc layer" (Nothing when missing).</summary>
    Public Function PtAt(name As String) As String
        Dim Res As String = Nothing
        PtTrans(Sub()
                    For Each P As SurveyPoint In Points.GetAll()
                        ' When two points share the name, the last one in GetAll's order wins.
                        ' When none match, Nothing is returned.
                        If P.Point = name Then Res = P.Easting.ToString("0.###") & "," & P.Northing.ToString("0.###") & "," & P.Elevation.ToString("0.###") & " " & P.RawDescription & " " & P.Layer
                    Next
                End Sub)
        Return Res
    End Function

    ''' <summary>A part of the form that is no control (a tool strip item), by its designer name.</summary>
    Public Function PtPart(Of T)(form As Form, name As String) As T
        ' Tool strip items are not in Controls, so Find cannot reach them. The item is read
        ' through a property of that name on the form's type, public or not.
        Return CType(form.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(form), T)
    End Function

    ''' <summary>Inserts a block of its own name (a circle and one attribute a tag) with those attribute values.</summary>
    Public Function PtBlock(name As String, pos As Point3d, ParamArray tagValues As String()) As String
        Dim Hnd As String = ""
        PtTrans(Sub()
                    Dim Dbs As Database = SupExtDatabase.ActDbs
                    Dim Trn As Transaction = Dbs.TransactionManager.TopTransaction
                    Dim Tbl As BlockTable = CType(Trn.GetObject(Dbs.BlockTableId, OpenMode.ForWrite), BlockTable)
                    Dim Def As New BlockTableRecord With {.Name = name}
                    Tbl.Add(Def) : Trn.AddNewlyCreatedDBObject(Def, True)
                    ' The definition draws a circle of radius 0.5 at its origin, so the block can
                    ' exist without attributes.
                    Dim Cir As New Circle(Point3d.Origin, Vector3d.ZAxis, 0.5)
                    Def.AppendEntity(Cir) : Trn.AddNewlyCreatedDBObject(Cir, True)
                    ' The insert goes into model space at pos.
                    Dim Ref As New BlockReference(pos, Def.ObjectId)
                    SupExtDatabase.ModelSpace(Dbs, OpenMode.ForWrite).AppendEntity(Ref) : Trn.AddNewlyCreatedDBObject(Ref, True)
                    For Each Tv As String In tagValues
                        ' Each "TAG=VALUE" is split at "=". The part before is the tag of a new
                        ' definition at the block origin, and the part after is its value.
                        Dim Att As New AttributeDefinition(Point3d.Origin, "", Tv.Split("="c)(0), "", ObjectId.Null)
                        Def.AppendEntity(Att) : Trn.AddNewlyCreatedDBObject(Att, True)
                        Dim AttRef As New AttributeReference()
                        ' SetAttributeFromBlock places the attribute through the insert's
                        ' transform, so it follows the insert's position.
                        AttRef.SetAttributeFromBlock(Att, Ref.BlockTransform)
                        AttRef.TextString = Tv.Split("="c)(1)
                        Ref.AttributeCollection.AppendAttribute(AttRef) : Trn.AddNewlyCreatedDBObject(AttRef, True)
                    Next
                    ' The insert's handle is returned, so a test can pick it by handle.
                    Hnd = Ref.Handle.ToString()
                End Sub)
        Return Hnd
    End Function

    ''' <summary>
    ''' Shows the dialog as the command shows it (Application.ShowModalDialog) and, once it is
    ''' loaded and shown, drives it as a user would; a dialog still open after that is closed, as
    ''' is any message box it raises (a file dialog goes to answerFile when one is given). Driving
    ''' after the form's Shown event, not from a timer, keeps the drive out of the DoEvents calls
    ''' that the dialogs make while they load.
    ''' </summary>
    Public Sub PtDialog(Of T As Form)(form As T, drive As Action(Of T), Optional answers As String() = Nothing, Optional answerFile As Func(Of Form, Boolean) = Nothing)
        Dim Failed As Exception = Nothing
        Dim Driven As Boolean = False
        ' Shown fires once the form is loaded and on screen. The flag keeps a second Shown from
        ' driving the form twice.
        AddHandler form.Shown, Sub()
                                   If Driven Then Return
                                   Driven = True
                                   ' BeginInvoke posts the drive to the form's message queue. It
                                   ' then runs after the Shown handlers return, inside the modal
                                   ' loop.
                                   form.BeginInvoke(New MethodInvoker(Sub()
                                                                          Try
                                                                              drive(form)
                                                                          Catch Ex As Exception
                                                                              ' The failure is held instead of thrown, since an
                                                                              ' exception here would reach the message loop
                                                                              ' instead of the test.
                                                                              Failed = Ex
                                                                          End Try
                                                                          ' A dialog the drive left open is closed, so
                                                                          ' ShowModalDialog returns and the test goes on.
                                                                          If Not form.IsDisposed AndAlso form.Visible Then form.Close()
                                                                      End Sub))
                               End Sub
        ' Every 100 ms, any other visible modal form is closed, such as a message box or prompt
        ' the drive raised. A form that answerFile returns True for is left to it.
        Using Closer As New Timer With {.Interval = 100}
            AddHandler Closer.Tick, Sub()
                                        For Each Frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            If Frm IsNot form AndAlso Frm.Modal AndAlso Frm.Visible AndAlso (answerFile Is Nothing OrElse Not answerFile(Frm)) Then Frm.Close()
                                        Next
                                    End Sub
            Closer.Start()
            ' Behind feeds the answers to any command-line prompts the dialog raises while it is
            ' open.
            Behind(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(form), If(answers, New String() {}))
        End Using
        ' ExceptionDispatchInfo rethrows the drive's failure with its own stack trace, so the test
        ' reports where the drive broke.
        If Failed IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failed).Throw()
    End Sub

    ''' <summary>A file in the fixture's temp folder, written with the lines given.</summary>
    Public Function PtFile(name As String, ParamArray lines As String()) As String
        Directory.CreateDirectory(PtFolder)
        Dim Fil As String = Path.Combine(PtFolder, name)
        ' With no lines, the file is removed. A test can then use the name as an output and read
        ' only what the job wrote.
        If lines.Length > 0 Then File.WriteAllLines(Fil, lines) Else If File.Exists(Fil) Then File.Delete(Fil)
        Return Fil
    End Function

End Module

''' <summary>The point jobs (Pnt*, PN2, PN3), each run as its command runs it behind the licence check.</summary>
Public Class PointJobsTests

    <Fact>
    Public Sub PntInqInvReportsDistanceAndBearingBetweenTwoPoints()
        ' Point 2 lies 30 east and 40 north of point 1.
        NewWithPoints("1,100,100,10,IP", "2,130,140,14,IP")
        ' "Normal" answers the first prompt, the two numbers pick the points, and the empty answer
        ' ends the job.
        Dim Out As String = Behind(Sub() PntCmdUtils.Inverse(), "Normal", "1", "2", "")
        Assert.Contains("Point: 1  N: 100.0000  E: 100.0000  Z: 10.0000", Out)
        ' The distance is the root of 30 squared plus 40 squared, 50. The rise is 14 - 10 = 4.
        Assert.Contains("Distance: 50.0000", Out)
        Assert.Contains("Rise: 4.0000", Out)
    End Sub

    <Fact>
    Public Sub PntInqLstPrintsEachSelectedPoint()
        NewWithPoints("1,100,200,10,IP", "2,130,240,14,CP")
        Dim Out As String = Behind(Sub() PntCmdUtils.List(), "All")
        ' The listing gives northing before easting: point 1, at easting 100 and northing 200,
        ' prints 200 then 100.
        Assert.Matches("1  200\.0+  100\.0+  10\.0+", Out)
        Assert.Matches("2  240\.0+  130\.0+  14\.0+", Out)
    End Sub

    <Fact>
    Public Sub PntAddLinAddsPointsAlongTheLineWithInterpolatedElevation()
        NewWithPoints("1,0,0,0,A", "2,100,0,10,B")
        ' Points 1 and 2, then a distance of 25 along the line between them. The empty answer
        ' stops the asking.
        Behind(Sub() PntCmdUtils.OnLine(), "1", "2", "25", "")
        ' 25 of the 100 along a line rising from elevation 0 to 10 gives 2.5. The new point takes
        ' the next number, 3, a description naming both ends and the distance, and layer 0.
        Assert.Equal("25,0,2.5 1:2@25.00 0", PtAt("3"))
    End Sub

    <Fact>
    Public Sub PntAddOfsAddsLeftAndRightOffsetPoints()
        NewWithPoints("1,0,0,5,A", "2,0,100,5,B")
        ' Station 50 along a baseline running north from point 1, then a left offset of 10 and a
        ' right offset of 12.
        Behind(Sub() PntCmdUtils.Offset(), "1", "2", "50", "10", "12", "")
        ' Facing north, the left offset lies west at x = -10 and the right one east at x = 12.
        ' Both take the level elevation 5.
        Assert.StartsWith("-10,50,5 ", PtAt("3"))
        Assert.StartsWith("12,50,5 ", PtAt("4"))
    End Sub

    <Fact>
    Public Sub PntAddOfsOffsetsSquareToTheBaselineAtStationZero()
        NewWithPoints("1,0,0,5,A", "2,0,100,5,B")
        ' At station 0 the offsets are still square to the baseline, beside point 1 at y = 0.
        Behind(Sub() PntCmdUtils.Offset(), "1", "2", "0", "10", "12", "")
        Assert.StartsWith("-10,0,5 ", PtAt("3"))
        Assert.StartsWith("12,0,5 ", PtAt("4"))
    End Sub

    <Fact>
    Public Sub PntAddSlpAddsPointAtGradeFromTheBeginPoint()
        NewWithPoints("1,0,0,100,A", "2,50,0,0,B")
        ' A grade of 10 over the 50 from point 1 to below point 2 gives 50 x 10 / 100 = 5, so 100
        ' + 5 = 105. Point 2's own elevation of 0 plays no part.
        Behind(Sub() PntCmdUtils.OnSlope(), "1", "2", "10")
        Assert.StartsWith("50,0,105 ", PtAt("3"))
    End Sub

    <Fact>
    Public Sub PntIntBrgAddsPointAtBearingBearingIntersection()
        NewWithPoints("1,0,0,0,A", "2,100,0,0,B")
        ' Bearing 45 from (0,0) and bearing 135 from (100,0) lie on y = x and y = 100 - x, which
        ' cross at (50,50). 12 is the elevation and IX the description.
        Behind(Sub() PntCmdUtils.IsectBrgBrg(), "1", "45", "2", "135", "12", "IX")
        Assert.StartsWith("50,50,12 IX", PtAt("3"))
    End Sub

    <Fact>
    Public Sub PntIntBrdAddsPointAtBearingDistanceIntersectionNearestThePick()
        NewWithPoints("1,0,0,0,A", "2,50,30,0,B")
        ' The result lies on y = 0, where the circle of radius 50 about point 2 at (50,30) is met
        ' at x = 10 and x = 90. The pick at (85,0) chooses 90.
        Behind(Sub() PntCmdUtils.IsectBrgDis(), "1", "0", "2", "50", "85,0", "7", "BD")
        Assert.StartsWith("90,0,7 BD", PtAt("3"))
    End Sub

    <Fact>
    Public Sub PntIntDisAddsPointAtDistanceDistanceIntersectionNearestThePick()
        NewWithPoints("1,0,0,0,A", "2,60,0,0,B")
        ' Circles of radius 50 about (0,0) and (60,0) meet at (30,40) and (30,-40). The pick at
        ' (30,35) chooses the upper one.
        Behind(Sub() PntCmdUtils.IsectDisDis(), "1", "50", "2", "50", "30,35", "3", "DD")
        Assert.StartsWith("30,40,3 DD", PtAt("3"))
    End Sub

    <Fact>
    Public Sub PntIntPtsAddsPointWhereTwoPointPairsCross()
        NewWithPoints("1,0,0,0,A", "2,100,100,0,B", "3,0,100,0,C", "4,100,0,0,D")
        ' The diagonals 1-2 and 3-4 of the 100 square cross at its middle. The new point is number
        ' 5, the next after 4.
        Behind(Sub() PntCmdUtils.Isect4Points(), "1", "2", "3", "4", "9", "X")
        Assert.StartsWith("50,50,9 X", PtAt("5"))
    End Sub

    <Fact>
    Public Sub PntAddCenAddsPointAtCentroidOfSelectedObject()
        NewWithPoints()
        Dim Pl As New Polyline()
        For Each V As Point2d In {New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 20), New Point2d(0, 20)}
            Pl.AddVertexAt(Pl.NumberOfVertices, V, 0, 0, 0)
        Next
        Pl.Closed = True
        PtEntity(Pl)
        ' "all" selects the polyline, and "Extents" answers the prompt that follows.
        Behind(Sub() PntCmdUtils.Centroids(), "all", "Extents")
        ' The 10 x 20 rectangle's centroid is (5,10). The drawing held no points, so the new one
        ' is number 1, with no description and elevation 0.
        Assert.Equal({"1 5,10,0 "}, PtAll())
    End Sub

    <Fact>
    Public Sub PntEdtAvgMovesRetainedPointToTheMeanAndErasesTheOthers()
        NewWithPoints("1,0,0,0,A", "2,10,0,2,B", "3,2,6,4,C")
        ' The mean of (0,0,0), (10,0,2) and (2,6,4) is (4,2,2). Point 2, the one retained, moves
        ' there and keeps its description, while 1 and 3 are erased.
        Behind(Sub() PntCmdUtils.Average(), "All", "2")
        Assert.Equal({"2 4,2,2 B"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntEdtAvgErasesNothingWhenTheRetainedPointIsNotSelected()
        NewWithPoints("1,0,0,0,A", "2,10,0,2,B", "3,50,50,4,C")
        ' Points 1 and 2 are selected by number and 3 is named to retain. Because 3 is not among
        ' those selected, nothing moves and nothing is erased.
        Behind(Sub() PntCmdUtils.Average(), "Numbers", "1", "2", "3")
        Assert.Equal({"1 0,0,0 A", "2 10,0,2 B", "3 50,50,4 C"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntEdtPrpMovesSelectedPointsToANewLayer()
        NewWithPoints("1,0,0,0,A", "2,10,0,2,B")
        ' "All", then the Layer property and its new value. PtAt ends with the layer name.
        Behind(Sub() PntCmdUtils.Properties(), "All", "Layer", "SURVEY")
        Assert.EndsWith(" SURVEY", PtAt("1"))
        Assert.EndsWith(" SURVEY", PtAt("2"))
    End Sub

    <Fact>
    Public Sub PntEdtRenRenumbersTheDrawingFromAStartNumber()
        NewWithPoints("1,0,0,0,A", "2,10,0,2,B")
        ' Renumbering follows point order: 1 becomes 101 and 2 becomes 102.
        Behind(Sub() PntCmdUtils.Renumber(), "Database", "101")
        Assert.Equal({"101 0,0,0 A", "102 10,0,2 B"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntEdtSclScalesPointsAboutTheBasePoint()
        NewWithPoints("1,10,10,5,A", "2,20,10,5,B")
        ' Scaled by 2 about (10,10,0), point 2, 10 east of the base, goes to 20 east, x = 30, and
        ' point 1 on the base stays. "Yes" scales elevations too, so 5 above the base's 0 becomes
        ' 10.
        Behind(Sub() PntCmdUtils.Scale(), "All", "10,10,0", "2", "Yes")
        Assert.Equal({"1 10,10,10 A", "2 30,10,10 B"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntEdtRotTurnsPointsToTheGeometryPlusTheRelativeDegrees()
        NewWithPoints("1,0,0,0,A")
        ' The host stand-in snaps to nothing, so the geometry is the point itself: 270 degrees.
        Behind(Sub() PntCmdUtils.Rotate(), "All", "Yes", "45")
        ' 270 + 45 = 315 degrees, compared in radians as the insert holds its rotation.
        CivNear(315 * Math.PI / 180, CivEntities().OfType(Of BlockReference)().Single().Rotation)
    End Sub

    <Fact>
    Public Sub PntInqStaPrintsCountRangeAndNextNumber()
        NewWithPoints("1,0,0,1,A", "2,10,20,3,B", "5,5,5,2,C")
        Dim Out As String = Behind(Sub() PntCmdUtils.Status())
        ' There are three points, and the next number is one past the highest: 5 + 1 = 6, with
        ' gaps 3 and 4 left unused. Northings run from 0 to 20.
        Assert.Contains("Points in Drawing: 3", Out)
        Assert.Contains("Next Point Number: 6", Out)
        Assert.Contains("Northing: 0.000 to 20.000", Out)
    End Sub

    <Fact>
    Public Sub PntInqZomReportsThePointZoomedTo()
        NewWithPoints("7,12,34,5,A")
        ' The report gives northing before easting, with three decimals.
        Assert.Contains("Point 7  N: 34.000  E: 12.000  Z: 5.000", Behind(Sub() PntCmdUtils.ZoomTo(), "7"))
    End Sub

    <Fact>
    Public Sub PN3TypesThePointsCoordinatesAtTheCommandLine()
        NewWithPoints("7,12,34,5,A")
        Assert.Contains("Command: 12,34,5", Behind(Sub()
                                                       ' TransCmd(3) asks for the point. The empty command
                                                       ' afterwards lets the host show what was put on the
                                                       ' command line: x,y,z.
                                                       PntCmdUtils.TransCmd(3)
                                                       CadHost.Runner.Execute("")
                                                   End Sub, "7"))
    End Sub

    <Fact>
    Public Sub PntDrwWrpDrawsTheHullOfTheSelectedPoints()
        NewWithPoints("1,0,0,0,A", "2,10,0,0,B", "3,10,10,0,C", "4,0,10,0,D", "5,5,5,0,E")
        ' "Graham" answers the method prompt after all points are selected.
        Behind(Sub() PntCmdUtils.Shrink(), "All", "Graham")
        Dim Verts As New List(Of String)
        PtTrans(Sub()
                    ' The hull is looked for as a 3D polyline in model space, and its vertices are
                    ' read one by one.
                    For Each Id As ObjectId In SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)
                        Dim P3 As Polyline3d = TryCast(Id.GetObject(OpenMode.ForRead), Polyline3d)
                        If P3 Is Nothing Then Continue For
                        For Each Vid As ObjectId In P3
                            Dim V As PolylineVertex3d = CType(Vid.GetObject(OpenMode.ForRead), PolylineVertex3d)
                            Verts.Add(V.Position.X & "," & V.Position.Y)
                        Next
                    Next
                End Sub)
        ' The hull holds the four square corners. (5,5), inside the square, is not a vertex.
        Assert.Equal(4, Verts.Count)
        Assert.DoesNotContain("5,5", Verts)
    End Sub

    <Fact>
    Public Sub PntEdtSnpMovesPointsOntoTheSelectedLine()
        NewWithPoints("1,3,4,7,A")
        Dim Ln As String = PtEntity(New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)))
        ' "Line", then the line's handle, gives the object to snap to.
        Behind(Sub() PntCmdUtils.Snap(), "All", "Line", Ln)
        ' (3,4) goes square onto the x axis at (3,0), and its elevation 7 is kept.
        Assert.Equal({"1 3,0,7 A"}, PtAll())
    End Sub

    ' Imports the file through PntFilImp. With match boxes given (the lowest and highest easting and
    ' northing, then the number range), the match is applied; with none, it is off.
    Private Sub ImportFile(Fil As String, ParamArray Boxes() As String)
        ' The same dialog is used for every import, so the match settings are set each time before
        ' the file is added.
        PtDialog(New PntFileImport(),
                 Sub(F)
                     ' The match is applied only when boxes are given, so a call without them
                     ' imports the whole file.
                     Find(Of CheckBox)(F, "MatApp").Checked = Boxes.Length > 0
                     For I As Integer = 0 To Boxes.Length - 1
                         ' The box names follow the order of the arguments.
                         Find(Of Control)(F, {"EasMin", "EasMax", "NorMin", "NorMax", "NumRng"}(I)).Text = Boxes(I)
                     Next
                     ' Each grid row is a file name plus its folder with a trailing separator.
                     Find(Of DataGridView)(F, "PrcGrd").Rows.Add(Path.GetFileName(Fil), Path.GetDirectoryName(Fil) & Path.DirectorySeparatorChar)
                     ' Accept runs the import over the rows in the grid.
                     Find(Of Button)(F, "Accept").PerformClick()
                 End Sub)
    End Sub

    <Fact>
    Public Sub PntFilImpPostsThePointsOfATextFile()
        NewWithPoints()
        ImportFile(PtFile("imp.txt", "1,200,100,10,IP", "2,240,130,14,CP"))
        ' A .txt line holds northing before easting, so "1,200,100" becomes easting 100, northing
        ' 200.
        Assert.Equal({"1 100,200,10 IP", "2 130,240,14 CP"}, PtAll())
        ' Each point is an insert of the symbol shipped in Data\Points beside TorneTix.dll.
        Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(Run("LIST", "all"), " INSERT .*Name=""MWPOINT""").Count)
    End Sub

    <Fact>
    Public Sub PntFilImpSkipsABlankLineOfATextFile()
        NewWithPoints()
        ' Blank lines between and after points are passed over, and the points keep the names in
        ' the file.
        ImportFile(PtFile("blank.txt", "1,200,100,10,IP", "", "2,240,130,14,CP", ""))
        Assert.Equal({"1 100,200,10 IP", "2 130,240,14 CP"}, PtAll())
        ' A .CAL file skips a blank line and a line without a colon alike.
        NewWithPoints()
        ' A .CAL file has KEY:VALUE lines. PN names a point, XX gives the easting, YY the
        ' northing, ZZ the elevation and PD the description.
        ImportFile(PtFile("blank.cal", "AC:PD", "PN:1", "XX:100", "YY:200", "ZZ:10", "PD:IP", "", "NOTE", "PN:2", "XX:130", "YY:240", "ZZ:14", "PD:CP"))
        Assert.Equal({"1 100,200,10 IP", "2 130,240,14 CP"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntFilImpReadsATextLineWithoutADescription()
        NewWithPoints()
        ImportFile(PtFile("nodes.txt", "1,200,100,10", "2,240,130,14,CP"))
        ' The missing description reads as empty, leaving just the trailing space in PtAll's text.
        Assert.Equal({"1 100,200,10 ", "2 130,240,14 CP"}, PtAll())
        ' A .DAT line (easting first) without a description reads alike.
        NewWithPoints()
        ' A .dat line holds easting first, so "1,100,200" gives the same point as the .txt line
        ' above.
        ImportFile(PtFile("nodes.dat", "1,100,200,10", "2,130,240,14,CP"))
        Assert.Equal({"1 100,200,10 ", "2 130,240,14 CP"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntFilImpMovesTheSelectedFileToTheBottom()
        NewWithPoints()
        Dim Order As String() = Nothing
        PtDialog(New PntFileImport(),
                 Sub(F)
                     Dim Grd As DataGridView = Find(Of DataGridView)(F, "PrcGrd")
                     ' Three rows naming files that need not exist, since only their order is
                     ' checked.
                     For Each Nam As String In {"a.txt", "b.txt", "c.txt"} : Grd.Rows.Add(Nam, PtFolder) : Next
                     ' Only the first row, a.txt, is selected when TbrBot is pressed.
                     Grd.ClearSelection() : Grd.Rows(0).Selected = True
                     PtPart(Of ToolStripButton)(F, "TbrBot").PerformClick()
                     Order = Grd.Rows.Cast(Of DataGridViewRow)().Select(Function(R) CStr(R.Cells(0).Value)).ToArray()
                 End Sub)
        ' The selected row moves to the end, and the others keep their order.
        Assert.Equal({"b.txt", "c.txt", "a.txt"}, Order)
    End Sub

    <Fact>
    Public Sub PntFilExpWritesTheDrawingsPointsToAFile()
        NewWithPoints("1,100,200,10,IP", "2,130,240,14,CP")
        ' With no lines given, any earlier exp.dat is removed, so the read below sees only the
        ' export.
        Dim Fil As String = PtFile("exp.dat")
        PtDialog(New PntFileExport(),
                    Sub(F)
                        ' "_All Points" exports every point, not a single group.
                        Find(Of ComboBox)(F, "GrpLst").Text = "_All Points"
                        Find(Of TextBox)(F, "OutFil").Text = Fil
                        Find(Of Button)(F, "Accept").PerformClick()
                    End Sub)
        ' The .dat output puts easting first and the description last.
        Assert.Equal({"1,100,200,10,IP", "2,130,240,14,CP"}, File.ReadAllLines(Fil))
    End Sub

    <Fact>
    Public Sub PntFilImpTakesOnlyPointsThatPassEveryFilledMatchBox()
        NewWithPoints()
        Dim Fil As String = PtFile("match.txt", "1,200,100,10,IP", "2,240,130,14,CP", "3,245,135,15,CP")
        ' A window around points 2 and 3 with a number range of 1 and 2 leaves point 2 alone.
        ImportFile(Fil, "120", "140", "230", "250", "1,2")
        Assert.Equal({"2 130,240,14 CP"}, PtAll())
        ' A number range with no window takes the numbers in it.
        NewWithPoints()
        ' Blank window boxes are not applied, so the range "1" alone keeps point 1.
        ImportFile(Fil, "", "", "", "", "1")
        Assert.Equal({"1 100,200,10 IP"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntFilCnvWritesEachFileInTheChosenFormat()
        NewWithPoints()
        Dim Fil As String = PtFile("cnv.auf", "1,200,100,10,IP", "2,240,130,14,CP")
        ' The converted file is read under the input's name with a .dat extension. It is deleted
        ' first, so only this run's output is read.
        Dim Dat As String = PtFile("cnv.dat")
        PtDialog(New PntFileConvert(),
                    Sub(F)
                        Find(Of ComboBox)(F, "ExpFmt").Text = "ASCII Data File (*.dat)"
                        Find(Of DataGridView)(F, "PrcGrd").Rows.Add(Path.GetFileName(Fil), Path.GetDirectoryName(Fil) & Path.DirectorySeparatorChar)
                        Find(Of Button)(F, "Accept").PerformClick()
                    End Sub)
        ' The .auf line "1,200,100" comes out as "1,100,200": the .auf file holds northing first
        ' and the .dat easting first.
        Assert.Equal({"1,100,200,10,IP", "2,130,240,14,CP"}, File.ReadAllLines(Dat))
    End Sub

    <Fact>
    Public Sub PntFilCmbMergesFilesWithLaterPointsReplacingEarlier()
        NewWithPoints()
        Dim One As String = PtFile("cmb1.auf", "1,200,100,10,IP", "2,240,130,14,CP")
        ' Point 2 is in both files, and the second file's values (250,131,15,CX) replace the
        ' first's.
        Dim Two As String = PtFile("cmb2.auf", "2,250,131,15,CX", "3,260,140,16,TP")
        Dim Out As String = PtFile("cmb.auf")
        PtDialog(New PntFileCombine(),
                    Sub(F)
                        Find(Of TextBox)(F, "OutFil").Text = Out
                        For Each Fil As String In {One, Two}
                            Find(Of DataGridView)(F, "PrcGrd").Rows.Add(Path.GetFileName(Fil), Path.GetDirectoryName(Fil) & Path.DirectorySeparatorChar)
                        Next
                        Find(Of Button)(F, "Accept").PerformClick()
                    End Sub)
        ' Each point appears once, in the order 1, 2, 3, with point 3 taken only from the second
        ' file.
        Assert.Equal({"1,200,100,10,IP", "2,250,131,15,CX", "3,260,140,16,TP"}, File.ReadAllLines(Out))
    End Sub

    <Fact>
    Public Sub PntFilCmpListsTheDifferencesBetweenTwoFiles()
        NewWithPoints()
        Dim Pri As String = PtFile("cmpp.auf", "1,200,100,10,IP", "2,240,130,14,CP")
        ' Point 1 is the same in both files, point 2 has moved by 4 and 3, and point 9 is only in
        ' the secondary file.
        Dim Sec As String = PtFile("cmps.auf", "1,200,100,10,IP", "2,244,133,14,CP", "9,1,1,1,X")
        Dim Rows As New List(Of String)
        PtDialog(New PntFileCompare(),
                    Sub(F)
                        Find(Of TextBox)(F, "PriFil").Text = Pri
                        Find(Of TextBox)(F, "SecFil").Text = Sec
                        ' Two decimals in CmpDec and one in RepDec. The values below show one
                        ' decimal.
                        Find(Of Control)(F, "CmpDec").Text = "2"
                        PtPart(Of ToolStripComboBox)(F, "RepDec").Text = "1"
                        Find(Of Button)(F, "Process").PerformClick()
                        For Each R As DataGridViewRow In Find(Of DataGridView)(F, "ResGrd").Rows
                            ' A cell with no value joins as an empty string, so empty columns show
                            ' as "||".
                            Rows.Add(String.Join("|", R.Cells.Cast(Of DataGridViewCell).Select(Function(C) C.Value)))
                        Next
                    End Sub)
        Assert.Equal(3, Rows.Count)
        ' An unchanged point fills both coordinate sets and leaves every difference cell empty.
        Assert.Equal("1|200.0|100.0|10.0|200.0|100.0|10.0|||||", Rows(0))
        ' Point 2's differences are 3 and 4 and its elevation difference is empty. The direction
        ' is 36°52', the angle whose tangent is 3/4.
        Assert.StartsWith("2|240.0|130.0|14.0|244.0|133.0|14.0|3.0|4.0||36" & ChrW(176) & "52", Rows(1))
        ' The last cell is the distance moved: the root of 3 squared plus 4 squared, 5.
        Assert.EndsWith("|5.0", Rows(1))
        ' A point only in the secondary file has empty primary cells and no differences.
        Assert.Equal("9||||1.0|1.0|1.0|||||", Rows(2))
    End Sub

    <Fact>
    Public Sub PN2TypesThePointsPlanCoordinatesAtTheCommandLine()
        NewWithPoints("7,12,34,5,A")
        Dim Out As String = Behind(Sub()
                                       PntCmdUtils.TransCmd(2)
                                       ' As with PN3, the empty command lets the host show what
                                       ' PN2 typed.
                                       CadHost.Runner.Execute("")
                                   End Sub, "7")
        ' Only easting and northing come before the line feed, with no elevation.
        Assert.Contains("Command: 12,34" & vbLf, Out)
    End Sub

    <Fact>
    Public Sub PntAddIntAddsPointsAtWholeElevationsBetweenTwoPoints()
        NewWithPoints("1,0,0,100.5,A", "2,100,0,105.5,B")
        ' From 100.5 to 105.5 over 100 east, the whole elevations 101 to 105 at step 1 add five
        ' points, numbered 3 to 7.
        Behind(Sub() PntCmdUtils.Interp(), "1", "2", "101", "1")
        Assert.Equal(7, PtAll().Count)
        ' 101 is 0.5 of the 5 rise, so it lies 0.5 / 5 x 100 = 10 east. 105 is 4.5 of it, so 90
        ' east.
        Assert.StartsWith("10,0,101 ", PtAt("3"))
        Assert.StartsWith("90,0,105 ", PtAt("7"))
    End Sub

    <Fact>
    Public Sub PntEdtElvRaisesSelectedPointsByAVerticalOffset()
        NewWithPoints("1,0,0,10,A", "2,10,0,12,B")
        ' "Vertical" adds 2.5 to each elevation: 10 becomes 12.5 and 12 becomes 14.5.
        Behind(Sub() PntCmdUtils.Elevation(), "All", "Vertical", "2.5")
        Assert.Equal({"1 0,0,12.5 A", "2 10,0,14.5 B"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntEdtDupErasesPointsThatRepeatAnother()
        ' Points 1 and 2 agree in position, elevation and description. 3 shares the position but
        ' not the elevation, and 4 stands apart.
        NewWithPoints("1,5,5,1,A", "2,5,5,1,A", "3,5,5,2,A", "4,9,9,1,B")
        Dim Out As String = Behind(Sub() PntCmdUtils.Duplicates(), "All", "Yes", "Yes")
        Assert.Contains("Removing Duplicates: 2", Out)
        ' Point 2, the repeat of 1, is erased. Point 3 stays because its elevation differs.
        Assert.Equal({"1 5,5,1 A", "3 5,5,2 A", "4 9,9,1 B"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntGrpCmdListsTheNumbersOfEachGroup()
        NewWithPoints("1,0,0,0,A")
        ' Points 5 to 7 are added to the TOPO group, while point 1 stays outside it.
        PtAddPoints("TOPO", "5,1,1,1,T", "6,2,2,2,T", "7,3,3,3,T")
        ' The consecutive numbers 5, 6 and 7 are shown as the range 5-7.
        Assert.Contains("DS> TOPO: 5-7", Behind(Sub() PntCmdUtils.GroupCommands(), "Numbers", "TOPO"))
    End Sub

    <Fact>
    Public Sub PntCnvNodConvertsCirclesAndNodesToPoints()
        NewWithPoints()
        ' A circle gives its centre, (5,6,7), and a point node gives its position, (8,9,1).
        PtEntity(New Circle(New Point3d(5, 6, 7), Vector3d.ZAxis, 1))
        PtEntity(New DBPoint(New Point3d(8, 9, 1)))
        Behind(Sub() PntCmdUtils.ConvertNodes(), "all")
        ' The results are sorted, since the order the two are numbered in is not checked.
        Assert.Equal({"1 5,6,7 ", "2 8,9,1 "}, PtAll().OrderBy(Function(S) S).ToArray())
    End Sub

    <Fact>
    Public Sub PntDrwLinDrawsAPolylineThroughPickedPoints()
        NewWithPoints("1,0,0,0,A", "2,10,0,0,B", "3,10,10,0,C")
        ' "Polyline", then points 1, 2 and 3. The empty answer ends the picking.
        Behind(Sub() PntCmdUtils.DrawLinear(), "Polyline", "1", "2", "3", "")
        Dim Verts As String = ""
        PtTrans(Sub()
                    For Each Id As ObjectId In SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)
                        Dim Pl As Polyline = TryCast(Id.GetObject(OpenMode.ForRead), Polyline)
                        If Pl Is Nothing Then Continue For
                        For I As Integer = 0 To Pl.NumberOfVertices - 1
                            Verts &= Pl.GetPoint2dAt(I).X & "," & Pl.GetPoint2dAt(I).Y & ";"
                        Next
                    Next
                End Sub)
        ' One lightweight polyline, with its vertices in picking order.
        Assert.Equal("0,0;10,0;10,10;", Verts)
    End Sub

    <Fact>
    Public Sub PntAddSngAddsTheTypedPoint()
        NewWithPoints("1,0,0,0,A")
        PtDialog(New PntAddDialog(),
                    Sub(F)
                        ' PntNor takes the northing and PntEas the easting. PtAt prints easting
                        ' first, so the point reads 120,250.
                        Find(Of Control)(F, "PntNor").Text = "250"
                        Find(Of Control)(F, "PntEas").Text = "120"
                        Find(Of Control)(F, "PntElv").Text = "33.5"
                        Find(Of Control)(F, "PntDes").Text = "MH"
                        Find(Of Button)(F, "Process").PerformClick()
                    End Sub)
        ' The typed point gets the next number, 2, after point 1, and goes on layer 0.
        Assert.Equal("120,250,33.5 MH 0", PtAt("2"))
    End Sub

    <Fact>
    Public Sub PntAddRadAddsPointsAroundTheHubAtEachAngle()
        NewWithPoints("1,100,100,10,HUB")
        PtDialog(New PntAddRadial(),
                    Sub(F)
                        ' HubPik asks at the command line, where the answer "1" names the hub
                        ' point.
                        Find(Of Button)(F, "HubPik").PerformClick()
                        Find(Of Control)(F, "HorDis").Text = "10"
                        Find(Of Control)(F, "BegAzi").Text = "0"
                        ' Azimuths from 0 to 180 at steps of 90 give three points, at 0, 90 and
                        ' 180.
                        Find(Of Control)(F, "EndAzi").Text = "180"
                        Find(Of Control)(F, "IncAng").Text = "90"
                        Find(Of Control)(F, "PntElv").Text = "4"
                        Find(Of Control)(F, "PntDes").Text = "RAD"
                        Find(Of Button)(F, "Accept").PerformClick()
                    End Sub, {"1"})
        ' At 10 from the hub: azimuth 0 runs north to (100,110), 90 east to (110,100) and 180
        ' south to (100,90), each at elevation 4.
        Assert.Equal({"1 100,100,10 HUB", "2 100,110,4 RAD", "3 110,100,4 RAD", "4 100,90,4 RAD"}, PtAll())
    End Sub

    ' Adds the grid of points PntAddGrd makes from the low northing and easting, the high northing and
    ' easting, the vertical and horizontal intervals, and the points' elevation and description.
    Private Sub AddGrid(ParamArray Boxes() As String)
        PtDialog(New PntAddGrid(),
                    Sub(F)
                        For I As Integer = 0 To Boxes.Length - 1
                            ' The box names follow the order of the arguments.
                            Find(Of Control)(F, {"LowNor", "LowEas", "HghNor", "HghEas", "IntVer", "IntHor", "PntElv", "PntDes"}(I)).Text = Boxes(I)
                        Next
                        Find(Of Button)(F, "Accept").PerformClick()
                    End Sub)
    End Sub

    <Fact>
    Public Sub PntAddGrdAddsAGridOfPoints()
        NewWithPoints()
        ' Northings 0 to 10 and eastings 0 to 20, at intervals of 10, give 2 rows of 3 points.
        AddGrid("0", "0", "10", "20", "10", "10", "5", "G")
        ' Numbering runs along each row by easting, then moves to the next northing.
        Assert.Equal({"1 0,0,5 G", "2 10,0,5 G", "3 20,0,5 G", "4 0,10,5 G", "5 10,10,5 G", "6 20,10,5 G"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntAddGrdReachesTheHighValueOnADecimalInterval()
        NewWithPoints()
        ' Northings 0 to 0.3 at 0.1 with a single easting. Adding 0.1 three times in doubles comes
        ' out a hair above 0.3, and the fourth point shows the high value is still reached.
        AddGrid("0", "0", "0.3", "0", "0.1", "1", "5", "G")
        Assert.Equal({"1 0,0,5 G", "2 0,0.1,5 G", "3 0,0.2,5 G", "4 0,0.3,5 G"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntEdtTrnTranslatesTheGroupFromReferenceToTargetPoint()
        NewWithPoints("9,100,50,3,TARGET")
        ' The two points to move go in the MOVE group, and the target 9 stays outside it.
        PtAddPoints("MOVE", "1,0,0,0,A", "2,10,0,1,B")
        PtDialog(New PntEditTransform(),
                    Sub(F)
                        Find(Of ComboBox)(F, "GrpLst").Text = "MOVE"
                        ' TrnOpt picks translation, and AdjElv off keeps elevations as they are.
                        Find(Of RadioButton)(F, "TrnOpt").Checked = True
                        Find(Of CheckBox)(F, "AdjElv").Checked = False
                        Find(Of Control)(F, "TrnRef").Text = "1"
                        Find(Of Control)(F, "TrnTar").Text = "9"
                        ' TrnPrc, then TbrMtx, then Accept, in that order. The answer "0,200" goes
                        ' to the command-line prompt raised along the way.
                        Find(Of Button)(F, "TrnPrc").PerformClick()
                        PtPart(Of ToolStripButton)(F, "TbrMtx").PerformClick()
                        Find(Of Button)(F, "Accept").PerformClick()
                    End Sub, {"0,200"})
        ' Moving point 1 at (0,0) onto point 9 at (100,50) shifts each point by (100,50), so point
        ' 2 goes from (10,0) to (110,50). Elevations stay 0 and 1.
        Assert.Equal({"1 100,50,0 A", "2 110,50,1 B", "9 100,50,3 TARGET"}, PtAll())
        ' Send To Mtext wrote the results: a header line and one line a point.
        Dim Mtx As String = CivEntities().OfType(Of MText)().Single().Contents
        Assert.StartsWith("Point^IOld North^I", Mtx)
        ' "\P" is the MText paragraph break, so one header line and two point lines split into 3
        ' pieces.
        Assert.Equal(3, Mtx.Split({"\P"}, StringSplitOptions.None).Length)
    End Sub

    <Fact>
    Public Sub PntInqStkReportsAngleAndDistanceFromTheOccupiedPoint()
        NewWithPoints("1,0,0,0,OCC", "2,0,100,0,BS", "3,30,40,5,STK")
        Dim Rep As String = PtFile("stk.htm")
        PtDialog(New PntInqStakeout(),
                    Sub(F)
                        ' Point 1 is occupied and point 2, due north of it, is the backsight.
                        Find(Of Control)(F, "OccNam").Text = "1"
                        Find(Of Control)(F, "BakNam").Text = "2"
                        PtPart(Of ToolStripButton)(F, "GenRep").PerformClick()
                        ' The report is copied from the browser window into the file read below.
                        SupExtWebBrowser.SaveAsFile(Find(Of WebBrowser)(F, "WebWin"), Rep)
                    End Sub)
        Dim Html As String = File.ReadAllText(Rep)
        Assert.Contains("P:1 N:0.0000 E:0.0000", Html)
        ' Point 3 at (30,40) lies at the angle from north whose tangent is 30/40, 36°52'12", and
        ' 50 away. The HTML encodes the degree, minute and second marks.
        Assert.Contains("<tr><td>3</td><td>36&#176;52&#39;12&quot;</td><td align=""right"">50.00</td>", Html)
    End Sub

    <Fact>
    Public Sub PntInqRepTabulatesTheGroupsPoints()
        NewWithPoints("1,100,200,10,IP", "2,130,240,14,CP")
        Dim Rep As String = PtFile("rep.htm")
        PtDialog(New PntInqReport(),
                    Sub(F)
                        PtPart(Of ToolStripButton)(F, "GenRep").PerformClick()
                        SupExtWebBrowser.SaveAsFile(Find(Of WebBrowser)(F, "WebWin"), Rep)
                    End Sub)
        Dim Html As String = File.ReadAllText(Rep)
        Assert.Contains("<td>1</td>", Html)
        ' The row for point 2 holds northing 240, easting 130 and elevation 14, in that order.
        Assert.Matches("<td>2</td>.*240\.0+.*130\.0+.*14\.0+", Html)
    End Sub

    <Fact>
    Public Sub PntInqRepGivesEachPointItsOwnLatitudeAndLongitude()
        ' A drawing with a projected coordinate system, so latitude and longitude can be worked
        ' out from easting and northing.
        PrjKit.Drawing("UTM84-15N")
        ' Points 1 and 3 share a position and 2 stands apart. Point 2 is added first, so it is not
        ' also first in number.
        PtAddPoints("", "2,510000,4990000,0,B", "1,500000,4983000,0,A", "3,500000,4983000,0,C")
        Dim Rep As String = PtFile("latlon.htm")
        ' Ticks or unticks the latitude and longitude rows of the field grid, found by their label
        ' in the first column.
        Dim Tick = Sub(F As Form, Chk As Boolean)
                       For Each Row As DataGridViewRow In Find(Of DataGridView)(F, "FldGrd").Rows
                           If {"PntLat:", "PntLon:"}.Contains(Row.Cells(0).Value) Then Row.Cells(1).Value = Chk
                       Next
                   End Sub
        PtDialog(New PntInqReport(),
                    Sub(F)
                        Tick(F, True)
                        PtPart(Of ToolStripButton)(F, "GenRep").PerformClick()
                        SupExtWebBrowser.SaveAsFile(Find(Of WebBrowser)(F, "WebWin"), Rep)
                        Tick(F, False)
                    End Sub)
        ' The expected text uses the same conversion and formatting as the report, HTML-encoded,
        ' with the two values in adjacent cells.
        Dim Geo As Point3d = Project.ToLatLon(New Point3d(500000, 4983000, 0))
        Dim LatLon As String = Net.WebUtility.HtmlEncode(DotNetSupp.GenFormat.FmtLatitude(Geo.Y, 2) & "|" & DotNetSupp.GenFormat.FmtLongitude(Geo.X, 2)).Replace("|", "</td><td>")
        ' [^\n]* keeps the match inside the row's own line, so points 1 and 3 must each carry that
        ' latitude and longitude.
        Assert.Matches("<td>1</td>[^\n]*" & System.Text.RegularExpressions.Regex.Escape(LatLon), File.ReadAllText(Rep))
        Assert.Matches("<td>3</td>[^\n]*" & System.Text.RegularExpressions.Regex.Escape(LatLon), File.ReadAllText(Rep))
    End Sub

    <Fact>
    Public Sub PntInqRepShowsTwoCheckedFieldsThatShareAHeader()
        NewDrawing()
        ' The extended field named "Description" has the same header as the raw description
        ' column.
        PtTrans(Sub() Points.Add(New List(Of SurveyPoint) From {New SurveyPoint(New Point3d(100, 200, 10)) With {.Point = "1", .RawDescription = "IP", .Layer = "0", .Extended = New Dictionary(Of String, String) From {{"Description", "Iron pin"}}}}, False, ""))
        Dim Rep As String = PtFile("samehdr.htm")
        PtDialog(New PntInqReport(),
                    Sub(F)
                        For Each Row As DataGridViewRow In Find(Of DataGridView)(F, "FldGrd").Rows
                            ' Only rows tagged "X" are ticked.
                            If "X".Equals(Row.Tag) Then Row.Cells(1).Value = True
                        Next
                        PtPart(Of ToolStripButton)(F, "GenRep").PerformClick()
                        SupExtWebBrowser.SaveAsFile(Find(Of WebBrowser)(F, "WebWin"), Rep)
                    End Sub)
        ' Both headers appear, and the row holds the raw description IP before the extended value
        ' Iron pin.
        Assert.Matches("<th>Description</th>.*<th>Description</th>[^\n]*\n<tr><td>1</td>.*<td>IP</td>.*<td>Iron pin</td>", File.ReadAllText(Rep))
    End Sub

    <Fact>
    Public Sub PntInqRepExportsTheTableInTheChosenFormat()
        NewWithPoints("1,100,200,10,IP", "2,130,240,14,CP")
        ' The save dialog's file types: 0 all supported (by extension), 1 CSV, 2 dBase, 3 XML.
        Dim Export = Function(Typ As Integer, Nam As String) As String
                         ' PtFile removes any earlier file of that name, so an old export cannot
                         ' pass.
                         Dim Fil As String = PtFile(Nam)
                         PtDialog(New PntInqReport(),
                                  Sub(F)
                                      PtPart(Of ToolStripButton)(F, "GenRep").PerformClick()
                                      PtPart(Of ToolStripButton)(F, "TbrExp").PerformClick()
                                  End Sub,
                                  answerFile:=Function(D)
                                                  Dim Flg As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                                                  ' The form shown is checked for an owning file
                                                  ' dialog. Other forms go straight to
                                                  ' PrjKit.AnswerFile.
                                                  Dim Own As Object = D.GetType().GetField("owner", Flg)?.GetValue(D)
                                                  ' The file type list is set by index through a
                                                  ' non-public field, before the name is answered.
                                                  If TypeOf Own Is FileDialog Then CType(GetType(FileDialog).GetField("fileTypeComboBox", Flg).GetValue(Own), ComboBox).SelectedIndex = Typ
                                                  Return PrjKit.AnswerFile(D, Fil)
                                              End Function)
                         Return If(File.Exists(Fil), File.ReadAllText(Fil), "")
                     End Function
        ' For CSV, a first line containing a comma, then a line for point 2.
        Assert.Matches("(?s)^[^\n]*,.*\n2,", Export(1, "exp.csv"))
        ' A dBase file begins with a version byte in its header, and that first character is
        ' checked.
        Assert.Equal(ChrW(3), Export(2, "exp.dbf")(0))
        Assert.StartsWith("<", Export(3, "exp.xml"))
        ' With all supported types, the .xml extension alone selects XML.
        Assert.StartsWith("<", Export(0, "all.xml"))
    End Sub

    <Fact>
    Public Sub PntCnvBlkConvertsAttributedBlocksToPoints()
        NewWithPoints()
        ' The block carries the number, elevation and code as attributes.
        PtBlock("OLDPT", New Point3d(12, 34, 0), "NUMBER=77", "ELEVATION=5.5", "CODE=FH")
        PtDialog(New PntConvBlock(),
                    Sub(F)
                        Find(Of CheckBox)(F, "BlkObt").Checked = True
                        Find(Of CheckBox)(F, "BlkDel").Checked = True
                        Find(Of Button)(F, "BlkSel").PerformClick()
                        Find(Of Button)(F, "Accept").PerformClick()
                    End Sub, {"all"})
        ' The point takes the insert's position, the elevation attribute 5.5, the number 77 and
        ' the code FH.
        Assert.Equal({"77 12,34,5.5 FH"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntCnvBlkPlacesAPointAtTheLeaderTipOfABlockWithoutAttributes()
        NewWithPoints()
        PtTrans(Sub()
                    Dim Dbs As Database = SupExtDatabase.ActDbs
                    Dim Trn As Transaction = Dbs.TransactionManager.TopTransaction
                    Dim Tbl As BlockTable = CType(Trn.GetObject(Dbs.BlockTableId, OpenMode.ForWrite), BlockTable)
                    Dim Def As New BlockTableRecord With {.Name = "TAGPT"}
                    Tbl.Add(Def) : Trn.AddNewlyCreatedDBObject(Def, True)
                    Dim Ldr As New Leader()
                    ' The leader tip is at (1,2) in block coordinates. The two texts carry "105"
                    ' and "IP".
                    Ldr.AppendVertex(New Point3d(1, 2, 0)) : Ldr.AppendVertex(New Point3d(4, 6, 0))
                    Dim Parts As New List(Of Entity) From {Ldr, New DBText With {.Position = New Point3d(4, 6, 0), .TextString = "105", .Height = 1},
                                                           New DBText With {.Position = New Point3d(4, 7, 0), .TextString = "IP", .Height = 1}}
                    For Each Part As Entity In Parts
                        Def.AppendEntity(Part) : Trn.AddNewlyCreatedDBObject(Part, True)
                    Next
                    ' The insert puts the block origin at (100,200,5).
                    Dim Ref As New BlockReference(New Point3d(100, 200, 5), Def.ObjectId)
                    SupExtDatabase.ModelSpace(Dbs, OpenMode.ForWrite).AppendEntity(Ref) : Trn.AddNewlyCreatedDBObject(Ref, True)
                End Sub)
        PtDialog(New PntConvBlock(),
                    Sub(F)
                        Find(Of ComboBox)(F, "BlkPos").Text = "Leader Tip"
                        Find(Of Button)(F, "BlkSel").PerformClick()
                        Find(Of Button)(F, "Accept").PerformClick()
                    End Sub, {"all"})
        ' The tip (1,2) plus the insert point gives (101,202). The elevation 5 comes from the
        ' insert, and the number and description from the texts.
        Assert.Equal({"105 101,202,5 IP"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntCnvTxtMakesAPointAtEachElevationText()
        NewWithPoints()
        ' The text's value, 123.45, becomes the elevation, and its position gives the plan
        ' coordinates.
        PtEntity(New DBText With {.Position = New Point3d(10, 20, 0), .TextString = "123.45", .Height = 1})
        PtDialog(New PntConvText(),
                    Sub(F)
                        Find(Of RadioButton)(F, "OthNon").Checked = True
                        Find(Of RadioButton)(F, "TxtEl1").Checked = True
                        Find(Of Button)(F, "GeoSel").PerformClick()
                        Find(Of Button)(F, "Accept").PerformClick()
                    End Sub, {"all"})
        ' The new point is number 1, with no description.
        Assert.Equal({"1 10,20,123.45 "}, PtAll())
    End Sub

    ' Writes the drawing's points to the shape file through PntShpWrt; returns a line a record, as Row
    ' makes it from the record's point and data fields.
    Private Function ShapeRows(Shp As String, Row As Func(Of Point3d, Dictionary(Of String, String), String)) As List(Of String)
        PtDialog(New PntShapeWrite(),
                    Sub(F)
                        ' The output file is typed into OutFil, and Accept writes it.
                        Find(Of Control)(F, "OutFil").Text = Shp
                        Find(Of Button)(F, "Accept").PerformClick()
                    End Sub)
        Dim Got As New List(Of String)
        Using Esri As New ShapeFile
            Esri.Open(Shp)
            ' Count is unsigned, hence CInt. Records are read by index, in file order.
            For I As Integer = 0 To CInt(Esri.Count) - 1
                Dim P As Point3d = Esri.ReadPoint(I)
                Got.Add(Row(P, Esri.ReadData(I)))
            Next
        End Using
        Return Got
    End Function

    <Fact>
    Public Sub PntShpWrtWritesTheGroupAsAPointShapeFile()
        NewWithPoints("1,100,200,10,IP", "2,130,240,14,CP")
        ' The shape's z comes back as 0, and the elevation is in the ELEVATION field. Field names
        ' are used exactly as the file holds them.
        Dim Got As List(Of String) = ShapeRows(PtFile("pnts.shp"), Function(P, Dat) Dat("POINT").Trim() & " " & P.X & "," & P.Y & "," & P.Z & " " & Dat("RAWDEPTION").Trim() & " " & Dat("ELEVATION").Trim())
        Assert.Equal({"1 100,200,0 IP 10", "2 130,240,0 CP 14"}, Got)
    End Sub

    <Fact>
    Public Sub PntShpWrtLeavesTheFieldEmptyForAPointThatLacksItsData()
        NewWithPoints("1,100,200,10,IP")
        ' Only point 2 carries the PIPE|SIZE field, so point 1 has no value for that column.
        PtTrans(Sub() Points.Add(New List(Of SurveyPoint) From {New SurveyPoint(New Point3d(130, 240, 14)) With {
                    .Point = "2", .RawDescription = "CP", .Layer = "0",
                    .Extended = New Dictionary(Of String, String) From {{"PIPE|SIZE", "300"}}}}, False))
        ' The extended key "PIPE|SIZE" is written as the field PIPESIZE, with its bar dropped.
        Dim Got As List(Of String) = ShapeRows(PtFile("size.shp"), Function(P, Dat) Dat("POINT").Trim() & " " & Dat("PIPESIZE").Trim())
        ' Point 1 has no value for that field, so its column is empty.
        Assert.Equal({"1 ", "2 300"}, Got)
    End Sub

    ' The group's number range after PntGrpMgr runs the command on it, with the tool strip's first and
    ' second fields filled as given and the answers to the command's prompts.
    Private Function GroupRangeAfter(Grp As String, Cmd As String, Answers() As String, ParamArray Fields() As String) As String
        PtDialog(New PntGroupMgr(),
                    Sub(F)
                        ' The group is chosen in the list and the command in the tool strip.
                        ' CmdBeg runs it, and Accept closes the dialog.
                        Find(Of ListBox)(F, "GrpLst").Text = Grp
                        PtPart(Of ToolStripComboBox)(F, "CmdLst").Text = Cmd
                        For I As Integer = 0 To Fields.Length - 1
                            PtPart(Of ToolStripTextBox)(F, {"FldOne", "FldTwo"}(I)).Text = Fields(I)
                        Next
                        PtPart(Of ToolStripButton)(F, "CmdBeg").PerformClick()
                        PtPart(Of ToolStripButton)(F, "Accept").PerformClick()
                    End Sub, Answers)
        Dim Rng As String = ""
        ' GroupRange gives the group's numbers as text, such as "2,4" or "2".
        PtTrans(Sub() Rng = Points.GroupRange(Grp))
        Return Rng
    End Function

    <Fact>
    Public Sub PntGrpMgrAddsThePointsInAnElevationRangeToTheGroup()
        NewWithPoints("1,0,0,5,A", "2,1,0,15,B", "3,2,0,25,C", "4,3,0,12,D")
        PtTrans(Sub() Points.GroupAdd("MID"))
        ' Elevations 15 and 12 lie within 10 to 20, while 5 and 25 do not, so points 2 and 4 join.
        ' Because they are not consecutive, they show as "2,4".
        Assert.Equal("2,4", GroupRangeAfter("MID", "Add Elevation Range", Nothing, "10", "20"))
    End Sub

    <Fact>
    Public Sub PntGrpMgrAddsThePointsInsideAnObjectToTheGroup()
        NewWithPoints("1,0,0,5,A", "2,5,5,15,B", "3,20,20,25,C")
        PtTrans(Sub() Points.GroupAdd("IN"))
        Dim Pl As New Polyline()
        For Each V As Point2d In {New Point2d(2, 2), New Point2d(10, 2), New Point2d(10, 10), New Point2d(2, 10)}
            Pl.AddVertexAt(Pl.NumberOfVertices, V, 0, 0, 0)
        Next
        Pl.Closed = True
        Dim Hnd As String = PtEntity(Pl)
        ' Only point 2, at (5,5), lies inside the square from (2,2) to (10,10). The answer is the
        ' polyline's handle.
        Assert.Equal("2", GroupRangeAfter("IN", "Add Inside Object", {Hnd}))
    End Sub

    <Fact>
    Public Sub PntEdtSprWritesEditedCellsBackToThePoints()
        NewWithPoints("1,0,0,5,A", "2,1,0,15,B")
        PtDialog(New PntEditSpread(),
                    Sub(F)
                        Dim Grd As DataGridView = Find(Of DataGridView)(F, "WrkGrd")
                        ' The row is found by the point name in column 0.
                        Dim Row As DataGridViewRow = Grd.Rows.Cast(Of DataGridViewRow).First(Function(R) CStr(R.Cells(0).Value) = "2")
                        ' Column 3 holds the elevation and column 4 the description, going by the
                        ' assert below.
                        Row.Cells(3).Value = 16.25
                        Row.Cells(4).Value = "BX"
                        PtPart(Of ToolStripButton)(F, "Accept").PerformClick()
                    End Sub)
        Assert.Equal({"1 0,0,5 A", "2 1,0,16.25 BX"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntEdtSprSelectsDuplicateLocationsAndANumberRange()
        ' A point that is not a number (A5) lies in no number range.
        NewWithPoints("1,0,0,5,A", "2,1,0,15,B", "A5,3,0,0,E", "3,0,0,7,C", "4,2,0,0,D")
        Dim Dup As String() = Nothing, Rng As String() = Nothing, Added As String() = Nothing
        PtDialog(New PntEditSpread(),
                    Sub(F)
                        Dim Grd As DataGridView = Find(Of DataGridView)(F, "WrkGrd")
                        Dim Picked As Func(Of String()) = Function() Grd.Rows.Cast(Of DataGridViewRow).Where(Function(R) R.Selected).Select(Function(R) CStr(R.Cells(0).Value)).OrderBy(Function(S) S).ToArray()
                        Grd.ClearSelection()
                        ' SelDup picks points that share a location: 1 and 3 both sit at (0,0).
                        PtPart(Of ToolStripMenuItem)(F, "SelDup").PerformClick()
                        Dup = Picked()
                        Grd.ClearSelection()
                        ' SelRng takes its range from the answers "2" and "3".
                        PtPart(Of ToolStripMenuItem)(F, "SelRng").PerformClick()
                        Rng = Picked()
                        ' Add to Point renumbers the picked points; A5, picked too, is no number and stays.
                        Grd.Rows.Cast(Of DataGridViewRow).First(Function(R) CStr(R.Cells(0).Value) = "A5").Selected = True
                        PtPart(Of ToolStripComboBox)(F, "ActLst").Text = "Add to Point"
                        PtPart(Of ToolStripTextBox)(F, "ValOne").Text = "10"
                        PtPart(Of ToolStripButton)(F, "CmdBeg").PerformClick()
                        ' The names are sorted as text after the add.
                        Added = Grd.Rows.Cast(Of DataGridViewRow).Select(Function(R) CStr(R.Cells(0).Value)).OrderBy(Function(S) S).ToArray()
                    End Sub, {"2", "3"})
        Assert.Equal({"1", "3"}, Dup)
        Assert.Equal({"2", "3"}, Rng)
        ' 2 and 3 became 12 and 13. A5 and the unpicked 1 and 4 keep their names.
        Assert.Equal({"1", "12", "13", "4", "A5"}, Added)
    End Sub

    <Fact>
    Public Sub PntInqSelSelectsThePointsInANumberRange()
        NewWithPoints("1,0,0,0,A", "2,1,0,0,B", "3,2,0,0,C", "4,3,0,0,D")
        ' Points 2 and 3 fall in the range 2 to 3.
        Assert.Contains("Total of [2] Points Found/Selected.", Behind(Sub() PntCmdUtils.Selects(), "Number", "2", "3"))
        Dim Names As New List(Of String)
        PtTrans(Sub()
                    ' The selection is read back from the pickfirst set that SelectImplied
                    ' returns.
                    For Each Id As ObjectId In SupExtEditor.ActEdt.SelectImplied().Value.GetObjectIds()
                        Names.Add(Points.Block2Survey(CType(Id.GetObject(OpenMode.ForRead), BlockReference)).Point)
                    Next
                End Sub)
        Assert.Equal({"2", "3"}, Names.OrderBy(Function(S) S).ToArray())
    End Sub

    <Fact>
    Public Sub PntInqHypLinksEachPointToTheImageItsDescriptionNames()
        NewWithPoints("1,0,0,0,PHOTO-IMG1", "2,1,0,0,PHOTO-NONE")
        Dim Img As String = PtFile("IMG1.jpg", "image")
        ' The image folder, description as the source, a pattern and the extension are stored
        ' before the job runs.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntHypDes", "ImgFol", PtFolder)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntHypDes", "UseTyp", "Desc")
        ' "[^-]+$" takes the text after the last hyphen: "PHOTO-IMG1" gives IMG1 and "PHOTO-NONE"
        ' gives NONE.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntHypDes", "RegStr", "[^-]+$")
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntHypDes", "ImgExt", "Jpg")
        Dim Out As String = Behind(Sub() PntCmdUtils.HyperLink(), "Relative", "No", "", "All")
        ' NONE.jpg does not exist in the folder, so it is reported missing and gets no link.
        Assert.Contains("NONE.jpg] Not Found", Out)
        Dim Links As New List(Of String)
        PtTrans(Sub()
                    For Each P As SurveyPoint In Points.GetAll()
                        For Each Lnk As HyperLink In CType(P.ObjectId.GetObject(OpenMode.ForRead), Entity).Hyperlinks
                            Links.Add(P.Point & " " & Lnk.Name & " " & Lnk.Description)
                        Next
                    Next
                End Sub)
        ' Only point 1 carries a link: the full path to IMG1.jpg, described as IMG1.
        Assert.Equal({"1 " & PtFolder & "\IMG1.jpg IMG1"}, Links)
    End Sub

    <Fact>
    Public Sub PntLabNeaDimensionsThePointsInNearestNeighbourOrder()
        NewWithPoints("1,0,0,0,A", "2,30,0,0,B", "3,10,0,0,C")
        ' Starting from (-1,0), the nearest point is 1 at x = 0, then 3 at 10, then 2 at 30.
        Behind(Sub() PntCmdUtils.LabelNear(), "All", "-1,0")
        Dim Dims As New List(Of String)
        PtTrans(Sub()
                    For Each Id As ObjectId In SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)
                        Dim D As AlignedDimension = TryCast(Id.GetObject(OpenMode.ForRead), AlignedDimension)
                        If D IsNot Nothing Then Dims.Add(D.XLine1Point.X & ">" & D.XLine2Point.X)
                    Next
                End Sub)
        ' Each dimension joins neighbours in that order, 0 to 10 and then 10 to 30, not in number
        ' order.
        Assert.Equal({"0>10", "10>30"}, Dims)
    End Sub

    <Fact>
    Public Sub PntCnvLeaMakesAPointAtEachLeaderFromTheTextBesideIt()
        NewWithPoints()
        ' The leader runs from (10,10) to (20,20).
        Dim Ldr As New Leader()
        Ldr.AppendVertex(New Point3d(10, 10, 0))
        Ldr.AppendVertex(New Point3d(20, 20, 0))
        PtEntity(Ldr)
        ' Two texts near the leader's end at (20,20): "101" just above it and "ELEV 55.5" just
        ' below.
        PtEntity(New DBText With {.Position = New Point3d(21, 21, 0), .TextString = "101", .Height = 1})
        PtEntity(New DBText With {.Position = New Point3d(21, 19.5, 0), .TextString = "ELEV 55.5", .Height = 1})
        ' "0.75" answers the prompt that follows the selection.
        Behind(Sub() PntCmdUtils.ConvertLeaders(), "all", "0.75")
        ' The point sits at the leader's start, (10,10), numbered 101, with elevation 55.5 read
        ' from the second text. Its description is "101".
        Assert.Equal({"101 10,10,55.5 101"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntEdtAttMovesThePickedAttribute()
        NewWithPoints("1,0,0,0,A")
        Dim Pick As String = ""
        PtTrans(Sub()
                    Dim Blk As BlockReference = CType(Points.GetAll()(0).ObjectId.GetObject(OpenMode.ForRead), BlockReference)
                    For Each AttId As ObjectId In Blk.AttributeCollection
                        ' The pick names the insert and its DESC attribute as two handles joined
                        ' by ">".
                        If CType(AttId.GetObject(OpenMode.ForRead), AttributeReference).Tag = "DESC" Then Pick = Blk.Handle.ToString() & ">" & AttId.Handle.ToString()
                    Next
                End Sub)
        ' "Position", then the new place, (5,6).
        Behind(Sub() PntCmdUtils.Attribute(), Pick, "Position", "5,6")
        Dim Pos As Point3d
        ' The attribute's handle is parsed back from hex text, the form Handle.ToString writes.
        PtTrans(Sub() Pos = CType(SupExtDatabase.ActDbs.GetObjectId(False, New Handle(Convert.ToInt64(Pick.Split(">"c)(1), 16)), 0).GetObject(OpenMode.ForRead), AttributeReference).Position)
        Assert.Equal("5,6", Pos.X & "," & Pos.Y)
    End Sub

    ' Runs PntEdtClu with a radius of 1 on all points, the radio buttons named checked and the
    ' description match toggled on and off; then, when one is named, switches to that group.
    Private Sub MergeClusters(Grp As String, ParamArray Radios() As String)
        PtDialog(New PntEditClusters(),
               Sub(F)
                   ' A search radius of 1.
                   Find(Of Control)(F, "FndRad").Text = "1"
                   For Each Nam As String In Radios
                       Find(Of RadioButton)(F, Nam).Checked = True
                   Next
                   Find(Of ComboBox)(F, "GrpLst").Text = "_All Points"
                   ' Flipping the box and then clearing it runs its change once, whatever state it
                   ' opened in, and leaves the description match off.
                   Find(Of CheckBox)(F, "DesMat").Checked = Not Find(Of CheckBox)(F, "DesMat").Checked
                   Find(Of CheckBox)(F, "DesMat").Checked = False
                   ' The group is changed last, after "_All Points" was set.
                   If Grp IsNot Nothing Then Find(Of ComboBox)(F, "GrpLst").Text = Grp
                   Find(Of Button)(F, "Accept").PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub PntEdtCluMergesPointsCloserThanTheRadiusIntoTheLowestNumber()
        NewWithPoints("1,0,0,10,A", "2,0.2,0,12,B", "3,50,50,5,C")
        MergeClusters(Nothing, "CrdAvg", "ElvAvg", "PntLow", "DesLon")
        ' Points 1 and 2 lie 0.2 apart, inside the radius. They merge into number 1 at the mean
        ' (0.1,0), with elevation (10 + 12) / 2 = 11, while point 3, far off, stays.
        Assert.Equal({"1 0.1,0,11 A", "3 50,50,5 C"}, PtAll())
    End Sub

    <Fact>
    Public Sub PntEdtCluChangesNothingAfterSwitchingToAnEmptyGroup()
        NewWithPoints("1,0,0,10,A", "2,0.2,0,12,B", "3,50,50,5,C")
        PtTrans(Sub() Points.GroupAdd("EMPTY"))
        MergeClusters("EMPTY", "PntLow")
        ' With the empty group chosen, no point is merged or moved.
        Assert.Equal({"1 0,0,10 A", "2 0.2,0,12 B", "3 50,50,5 C"}, PtAll())
    End Sub

    ' The rows PntFilTxt's grid shows for a file, with the header lines to skip and the columns of
    ' the point, easting, northing, elevation and description boxes.
    Private Function TextRows(Fil As String, ParamArray Boxes() As String) As List(Of String)
        Dim Rows As New List(Of String)
        PtDialog(New PntFileText(),
               Sub(F)
                   Find(Of Control)(F, "PriFil").Text = Fil
                   ' The file is opened before the boxes are filled.
                   Find(Of Button)(F, "Open").PerformClick()
                   For I As Integer = 0 To Boxes.Length - 1
                       Find(Of Control)(F, {"HdrIgn", "PntFld", "EasFld", "NorFld", "ElvFld", "DesFld"}(I)).Text = Boxes(I)
                   Next
                   ' Process fills ResGrd, and each row is then joined with "|".
                   Find(Of Button)(F, "Process").PerformClick()
                   For Each R As DataGridViewRow In Find(Of DataGridView)(F, "ResGrd").Rows
                       Rows.Add(String.Join("|", R.Cells.Cast(Of DataGridViewCell).Select(Function(C) C.Value)))
                   Next
               End Sub)
        Return Rows
    End Function

    <Fact>
    Public Sub PntFilTxtParsesTheColumnsOfADelimitedFile()
        NewWithPoints()
        ' One header line to skip, then columns 1 to 5 for point, easting, northing, elevation and
        ' description.
        Dim Fil As String = PtFile("cols.txt", "ID,EAST,NORTH,Z,CODE", "11,300.5,400.25,5,MH", "12,310,420,6,TC")
        ' Each row reads point, northing, easting, elevation and description, for example 11,
        ' 400.25, 300.5, 5, MH.
        Assert.Equal({"11|400.25|300.5|5|MH", "12|420|310|6|TC"}, TextRows(Fil, "1", "1", "2", "3", "4", "5"))
    End Sub

    <Fact>
    Public Sub PntFilTxtNumbersByLineAndReadsTheNamedDescriptionFieldWhenBoxesAreBlank()
        NewWithPoints()
        ' No header and no point column: easting in column 1, northing in 2 and description in 3,
        ' with elevation left blank.
        Dim Fil As String = PtFile("short.txt", "300.5,400.25,MH", "310,420,TC")
        ' Points are numbered by line, 1 and 2, and the missing elevation shows as 0.00.
        Assert.Equal({"1|400.25|300.5|0.00|MH", "2|420|310|0.00|TC"}, TextRows(Fil, "0", "", "1", "2", "", "3"))
    End Sub

    <Fact>
    Public Sub PntSetNxtKeepsTheSetNumberUntilThePointsPassIt()
        NewWithPoints("1,0,0,0,A", "2,10,0,0,B", "3,20,0,0,C", "4,30,0,0,D")
        ' The next number is set to 25, past the highest point, 4.
        Behind(Sub() PntCmdUtils.SetNext(), "25")
        ' The set number holds while no point reaches it.
        Assert.Contains("Next Point Number: 25", Behind(Sub() PntCmdUtils.Status()))
        PtAddPoints("", "40,40,0,0,E")
        ' Point 40 passes 25, so the next number becomes 41.
        Assert.Contains("Next Point Number: 41", Behind(Sub() PntCmdUtils.Status()))
    End Sub
End Class
