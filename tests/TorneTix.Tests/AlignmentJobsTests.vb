Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>
''' A drawing for the alignment, section, parcel and entity-data jobs, built through the
''' plug-in's own code. Alignments, ComSections, ParCmdUtils and AliCmdUtils are Friend modules
''' of the plug-in, so they are reached by name (CivJob).
''' </summary>
Friend Module CivDrawing

    ''' <summary>Calls a method of one of the plug-in's modules by name, as the command calls it.</summary>
    Function CivJob(moduleName As String, method As String, ParamArray args As Object()) As Object
        ' Assembly.GetType with throwOnError True raises TypeLoadException for a module name that
        ' is not in the plug-in, so a misspelt name fails here and not later on a null type; a VB
        ' module becomes a type named namespace.module whose members are static.
        Dim Mdl As Type = GetType(AppStartup).Assembly.GetType("TorneTix." & moduleName, True)
        Try
            ' The target is Nothing because module members are static. OptionalParamBinding lets a
            ' caller leave out trailing Optional parameters. Reflection writes the values of ByRef
            ' parameters back into args, which is how StaOfs and Locate read their results out of
            ' the array they pass.
            Return Mdl.InvokeMember(method, BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.OptionalParamBinding, Nothing, Nothing, args)
        Catch ex As TargetInvocationException
            ' Reflection wraps whatever the invoked method throws, so the method's own exception
            ' is thrown again in its place and a test fails with it.
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Runs the job inside a transaction of the current drawing, as the commands do.</summary>
    Function CivTrans(Of T)(job As Func(Of T)) As T
        ' The result is kept by assigning it to the function name, and Commit follows the job so
        ' that whatever the job opened for write is saved. When the job throws, the transaction is
        ' disposed without a commit, and AutoCAD then aborts it.
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            CivTrans = job()
            Trn.Commit()
        End Using
    End Function

    ''' <summary>Adds an entity to model space; gives its handle as typed at a prompt.</summary>
    Function CivAdd(ent As Entity) As String
        ' The lambda returns 0 only because CivTrans needs a Func with a value.
        CivTrans(Function()
                     Dim Ms As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                     Ms.AppendEntity(ent)
                     ' TopTransaction is the transaction CivTrans has just started; without
                     ' AddNewlyCreatedDBObject that transaction would not take charge of the new
                     ' entity.
                     SupExtDatabase.ActDbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(ent, True)
                     Return 0
                 End Function)
        ' The handle is given by appending the entity, so it can be read after the commit; its hex
        ' text is the same form that CivByHandle compares and that the tests pass as a selection
        ' answer.
        Return ent.Handle.ToString()
    End Function

    ''' <summary>A light polyline through x,y pairs.</summary>
    Function CivPline(closed As Boolean, ParamArray xy As Double()) As String
        Dim Pl As New Polyline()
        For I As Integer = 0 To xy.Length - 1 Step 2
            ' I \ 2 turns the position of a pair into a vertex index, so 0,0, 100,0, 100,50 gives
            ' vertices 0, 1 and 2; the bulge and both widths are 0, which makes each segment
            ' straight.
            Pl.AddVertexAt(I \ 2, New Point2d(xy(I), xy(I + 1)), 0, 0, 0)
        Next
        Pl.Closed = closed
        Return CivAdd(Pl)
    End Function

    ''' <summary>An alignment made as the program makes one (Alignments.CreateFromPoly); its handle.</summary>
    Function CivAlign(name As String, begSta As Double, ParamArray xy As Double()) As String
        Dim Vtx As New List(Of Vertex3d)
        For I As Integer = 0 To xy.Length - 1 Step 2
            Vtx.Add(New Vertex3d(New Point3d(xy(I), xy(I + 1), 0)))
        Next
        ' Info is read late-bound, so HorOid and, in the tests, BegSta, EndSta and ValAli are
        ' looked up by name when the code runs.
        Dim Info As Object = CivJob("Alignments", "CreateFromPoly", Vtx, name, begSta, Nothing)
        Return CType(Info.HorOid, ObjectId).Handle.ToString()
    End Function

    ''' <summary>The alignment's information (Alignments.GetInfo) by name.</summary>
    Function CivAliInfo(name As String) As Object
        ' GetInfo is run inside a transaction of the active drawing, as the commands run it.
        Return CivTrans(Function() CivJob("Alignments", "GetInfo", name))
    End Function

    ''' <summary>Every entity of model space, in the order they were added.</summary>
    Function CivEntities() As List(Of Entity)
        Return CivTrans(Function()
                            Dim Found As New List(Of Entity)
                            ' Model space is enumerated for read inside the transaction, and each
                            ' id is opened for read and kept in Found.
                            For Each Id As ObjectId In SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)
                                Found.Add(Id.GetObject(OpenMode.ForRead))
                            Next
                            Return Found
                        End Function)
    End Function

    Function CivByHandle(handle As String) As Entity
        ' First throws InvalidOperationException when no entity of model space has that handle
        ' text.
        Return CivEntities().First(Function(e) e.Handle.ToString() = handle)
    End Function

    ''' <summary>The attributes of a block reference as TAG=text.</summary>
    Function CivAttributes(blk As BlockReference) As List(Of String)
        Return CivTrans(Function()
                            Dim Res As New List(Of String)
                            ' Each attribute id is opened inside the transaction, and a station
                            ' label comes out as, for example, STATION=10+50.00.
                            For Each Id As ObjectId In blk.AttributeCollection
                                Dim Att As AttributeReference = Id.GetObject(OpenMode.ForRead)
                                Res.Add(Att.Tag & "=" & Att.TextString)
                            Next
                            Return Res
                        End Function)
    End Function

    ''' <summary>The xdata of an application on an entity, as its values.</summary>
    Function CivXdata(ent As Entity, app As String) As List(Of String)
        Dim Rb As ResultBuffer = ent.GetXDataForApplication(app)
        ' An entity with no xdata for the application gives an empty list, so a test compares it
        ' against its expected values instead of stopping on a null.
        If Rb Is Nothing Then Return New List(Of String)
        ' The first value of the buffer is the registered application name itself, which is why
        ' the expected lists begin with DSCS_ALIBLKPLC or DSMW_SECSRC.
        Return Rb.AsArray().Select(Function(t) t.Value.ToString()).ToList()
    End Function

    Sub CivNear(expected As Double, actual As Double, Optional tol As Double = 0.001)
        ' The default tolerance of 0.001 takes rounding in station and coordinate arithmetic; a
        ' failure message shows both the expected and the actual value.
        Assert.True(Math.Abs(expected - actual) <= tol, "expected " & expected & " got " & actual)
    End Sub

    ''' <summary>A scratch folder of these tests.</summary>
    Function CivFolder() As String
        ' The folder name carries the process id, so test processes running side by side each
        ' write to their own folder; CreateDirectory does nothing when the folder is already
        ' there.
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "civjobs_" & Process.GetCurrentProcess().Id)
        Directory.CreateDirectory(Dir)
        Return Dir
    End Function

    ''' <summary>Answers Mono's file dialog (a form that the FileDialog owns) with the file name given.</summary>
    Function CivAnswerFile(f As Form, fileName As String) As Boolean
        Dim Flg As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim OwnFld As FieldInfo = f.GetType().GetField("owner", Flg)
        ' A form whose private owner field does not hold a FileDialog gives False, which is how a
        ' drive callback tells the job's own dialog apart from the file dialog that it opened.
        If OwnFld Is Nothing OrElse Not TypeOf OwnFld.GetValue(f) Is FileDialog Then Return False
        Dim Dlg As Object = OwnFld.GetValue(f)
        ' The file name goes into the combo box and Open or Save is clicked, as a user would type
        ' the name and press the button.
        CType(GetType(FileDialog).GetField("fileNameComboBox", Flg).GetValue(Dlg), ComboBox).Text = fileName
        CType(GetType(FileDialog).GetField("openSaveButton", Flg).GetValue(Dlg), Button).PerformClick()
        Return True
    End Function

    ''' <summary>
    ''' Runs a job whose dialog opens further dialogs (a file dialog from a Browse button). The
    ''' topmost dialog is driven once it has been up for a tick (its Shown work done), and closed
    ''' on a later tick if still open after its drive, so a dialog stays up while one it opened
    ''' is answered.
    ''' </summary>
    Function CivDialogs(job As Action, drive As Action(Of Form), ParamArray answers As String()) As String
        ' Seen records a dialog on the first tick it is up, Driven marks the dialog whose drive
        ' has been posted, and Done marks the dialog whose drive has ended. A dialog is therefore
        ' driven on its second tick, at least 100 ms after it appears, and closed on a later tick
        ' only if it is still the topmost dialog.
        Dim Seen As New HashSet(Of Form), Driven As New HashSet(Of Form), Done As New HashSet(Of Form)
        ' This is the WinForms timer, whose Tick runs on the UI thread whenever a message loop
        ' pumps, and so also inside the modal loops that the job starts.
        Using Ticker As New Timer With {.Interval = 100}
            AddHandler Ticker.Tick, Sub()
                                        ' A tick inside a dialog's Load or Shown (which pump messages) waits:
                                        ' the dialog is driven only from its running modal loop.
                                        If New Diagnostics.StackTrace().GetFrames().Any(Function(fr) fr.GetMethod()?.Name = "SetVisibleCore") Then Return
                                        ' Only the last visible modal form is handled. While a
                                        ' file dialog opened by a drive is up, the dialog beneath
                                        ' it is not touched, and its drive has not ended because
                                        ' it is still inside the click that opened the file
                                        ' dialog.
                                        Dim Top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                        If Top Is Nothing OrElse Seen.Add(Top) Then Return
                                        ' Posted, so the tick ends and further ticks reach a dialog the drive opens;
                                        ' a dialog is closed only once its drive has ended.
                                        If Driven.Add(Top) Then
                                            ' If drive were called directly, this tick would not
                                            ' end while drive waits on a nested dialog, and no
                                            ' further tick could reach that nested dialog.
                                            Top.BeginInvoke(Sub()
                                                                Try
                                                                    drive(Top)
                                                                Finally
                                                                    ' Done is set in Finally, so a drive that throws
                                                                    ' still lets its dialog be closed later and the job
                                                                    ' returns.
                                                                    Done.Add(Top)
                                                                End Try
                                                            End Sub)
                                        ElseIf Done.Contains(Top) Then
                                            ' This is reached when a drive left its dialog open,
                                            ' as in PlcVolCal, which reads the grid but never
                                            ' presses Accept.
                                            Top.Close()
                                        End If
                                    End Sub
            Ticker.Start()
            ' The answers go to Behind together with the job, and the timer is disposed once the
            ' job has returned.
            Return Behind(job, answers)
        End Using
    End Function

    ''' <summary>A tool strip item of a form by its name, in whichever strip holds it.</summary>
    Function CivItem(f As Control, name As String) As ToolStripItem
        For Each Ctl As Control In f.Controls
            Dim Strip As ToolStrip = TryCast(Ctl, ToolStrip)
            ' Items.ContainsKey and Items(name) look up an item by its Name, so the first strip in
            ' control order that holds the name wins.
            If Strip IsNot Nothing AndAlso Strip.Items.ContainsKey(name) Then Return Strip.Items(name)
            ' The search goes depth first through nested containers and gives Nothing when no
            ' strip holds the name.
            Dim Inner As ToolStripItem = CivItem(Ctl, name)
            If Inner IsNot Nothing Then Return Inner
        Next
        Return Nothing
    End Function

    ''' <summary>A tool strip button of a form, pressed.</summary>
    Sub CivPress(f As Form, strip As String, item As String)
        ' The strip is found by name and its item is looked up by key; the item's click runs the
        ' same handler that a mouse press runs.
        PluginHost.Find(Of ToolStrip)(f, strip).Items(item).PerformClick()
    End Sub

End Module

''' <summary>The alignment jobs (Ali*, SO2, SO3), each run as its command runs it behind the licence check.</summary>
Public Class AlignmentJobsTests

    ' An alignment due east from 0,0 to 200,0, stations 1000 to 1200; right of it is south.
    Private Function EastLine() As String
        NewDrawing()
        ' With a begin station of 1000, x = 50 is station 1050, and a point with a negative y lies
        ' south, on the right, where the offset is positive.
        Return CivAlign("CL", 1000, 0, 0, 200, 0)
    End Function

    ' EastLine's drawing with an empty TREE block defined.
    Private Sub EastLineWithTree()
        EastLine()
        CivTrans(Function()
                     ' A block definition needs the block table opened for write, and the new
                     ' record is handed to the open transaction in the same way as in CivAdd.
                     Dim Tbl As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                     Dim Def As New BlockTableRecord() With {.Name = "TREE"}
                     Tbl.Add(Def)
                     SupExtDatabase.ActDbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(Def, True)
                     Return 0
                 End Function)
    End Sub

    <Fact>
    Public Sub AliCnvEntTurnsAPolylineIntoANamedAlignment()
        NewDrawing()
        ' The polyline runs 100 east and then 50 north, 150 in all.
        Dim Src As String = CivPline(False, 0, 0, 100, 0, 100, 50)
        ' The answers are a name, a begin station of 500 and the polyline's handle. The alignment
        ' comes out as Road-001, with a number added to the name, and it ends at 500 + 150 = 650.
        Behind(Sub() CivJob("AliCmdUtils", "ConvertEnts"), "Road", "500", Src)
        Dim Info As Object = CivAliInfo("Road-001")
        Assert.True(Info.ValAli)
        CivNear(500, Info.BegSta)
        CivNear(650, Info.EndSta)
    End Sub

    <Fact>
    Public Sub AliDetRepCopiesTheCoursesAndLengthOfTheAlignment()
        NewDrawing()
        ' The turn at 100,0 is station 1000 + 100 = 1100, which is formatted as 11+00.00, and the
        ' end at 100,50 is 1150.
        CivAlign("CL", 1000, 0, 0, 100, 0, 100, 50)
        Dim Rep As String = ""
        PtDialog(New AliDetReport,
                 Sub(f)
                     CivItem(f, "TbrCpy").PerformClick()
                     ' The clipboard is read inside the drive while the report dialog is still up.
                     Rep = Clipboard.GetText()
                 End Sub)
        ' Each vertex row (station, northing, easting) is followed by the course to the next.
        Dim Lin As String() = Rep.Split({vbCrLf}, StringSplitOptions.None)
        ' The rows list northing before easting, so the vertex at x 100, y 0 gives 0.00 then
        ' 100.00. The leg due north, 50 long, is N 0°00'00" E, and the first leg due east, 100
        ' long, is N 90°00'00" E, for a total of 150.
        Assert.Equal({"11+00.00" & vbTab & "0.00" & vbTab & "100.00", vbTab & vbTab & vbTab & "N 0°00'00"" E" & vbTab & "50.00", "11+50.00" & vbTab & "50.00" & vbTab & "100.00"}, Lin.SkipWhile(Function(l) Not l.StartsWith("11+00.00")).Take(3))
        Assert.Contains(vbTab & vbTab & vbTab & "N 90°00'00"" E" & vbTab & "100.00", Lin)
        Assert.Contains("Total Distance:" & vbTab & "150.00", Lin)
    End Sub

    <Fact>
    Public Sub AliMakPolAddsAPolylineForEachAlignment()
        Dim Ali As String = EastLine()
        Dim Out As String = Behind(Sub() CivJob("AliCmdUtils", "CreatePolys"), Ali)
        Assert.Contains("Total of (1) Polylines added", Out)
        ' Two polylines are 200 long: the one the job added and the alignment's own line from 0,0
        ' to 200,0.
        Assert.Equal(2, CivEntities().OfType(Of Polyline)().Count(Function(p) Math.Abs(p.Length - 200) < 0.001))
    End Sub

    <Fact>
    Public Sub AliLabOfsInsertsAStationOffsetBlock()
        Dim Ali As String = EastLine()
        ' The point 50,-5 is 50 along and 5 to the south, which is right of an eastbound line; the
        ' empty answer ends the prompt loop.
        Behind(Sub() CivJob("AliCmdUtils", "LabelStaOfs"), Ali, "50,-5", "")
        Dim Blk As BlockReference = CivEntities().OfType(Of BlockReference)().Single()
        ' The station 1050 is written as 10+50.00, and the offset 5 is formatted with the
        ' drawing's Luprec precision, so the expected text follows the drawing's settings.
        Assert.Equal({"STATION=10+50.00", "OFFSET=" & (5.0).ToString(DotNetSupp.GenFormat.FormatStr(SupExtDatabase.ActDbs.Luprec, False))}, CivAttributes(Blk))
        Assert.Contains("SO1", CivXdata(Blk, "DSMW_UPDATE"))
    End Sub

    <Fact>
    Public Sub AliPntInvReportsStationsOffsetsAndTheirDifference()
        Dim Ali As String = EastLine()
        ' The second point, 150,3, lies north, on the left, so its offset is negative; the
        ' difference in station is 1150 - 1050 = 100, and *cancel* ends the prompting.
        Dim Out As String = Behind(Sub() CivJob("AliCmdUtils", "PointInverse"), Ali, "50,-5", "150,3", "*cancel*")
        Assert.Contains("S:1050.0000  O:5.0000", Out)
        Assert.Contains("Station Difference: 100.0000", Out)
        Assert.Contains("S:1150.0000  O:-3.0000", Out)
    End Sub

    <Fact>
    Public Sub AliSnpPtsMovesPointsToTheOffsetAtTheirStation()
        PointDrawing.NewWithPoints("1,50,-5,7,A", "2,150,8,9,B")
        Dim Ali As String = CivAlign("CL", 1000, 0, 0, 200, 0)
        ' With offset 2 given, each point keeps its station and elevation and moves to 2 right of
        ' the line, that is to y = -2 on this eastbound alignment.
        Behind(Sub() CivJob("AliCmdUtils", "SnapPoints"), Ali, "All", "2")
        Assert.Equal({"1 50,-2,7 A", "2 150,-2,9 B"}, PointDrawing.PtAll())
    End Sub

    <Fact>
    Public Sub AliPntRotTurnsPointsAlongTheAlignment()
        PointDrawing.NewWithPoints("1,3,50,0,A")
        ' This alignment runs due north from 0,0 to 0,200, a direction of π/2 radians from the x
        ' axis, which the rotated block is expected to take.
        Dim Ali As String = CivAlign("CL", 0, 0, 0, 0, 200)
        Behind(Sub() CivJob("AliCmdUtils", "RotatePts"), "All", Ali)
        Dim Blk As BlockReference = CivEntities().OfType(Of BlockReference)().Single()
        CivNear(Math.PI / 2, Blk.Rotation)
    End Sub

    <Fact>
    Public Sub SO2SendsThePlanPointOfAStationAndOffset()
        Dim Ali As String = EastLine()
        ' The mode is passed as a Short so that reflection can bind it to the job's parameter.
        ' Station 1075 is x 75, and offset 4 to the right is y -4.
        Behind(Sub() CivJob("AliCmdUtils", "StaOffTrans", CShort(2)), Ali, "1075", "4")
        ' The coordinate goes to the command line and runs when the command ends.
        Assert.Contains("Command: 75,-4", Run("LIST", ""))
    End Sub

    <Fact>
    Public Sub SO3SendsThePointWithItsElevation()
        Dim Ali As String = EastLine()
        ' The same station and offset with mode 3 give the same plan point with a third coordinate
        ' added.
        Behind(Sub() CivJob("AliCmdUtils", "StaOffTrans", CShort(3)), Ali, "1075", "4")
        ' The alignment has no profile, so the elevation is 0.
        Assert.Contains("Command: 75,-4,0", Run("LIST", ""))
    End Sub

    <Fact>
    Public Sub AliTagRelTiesAPolylineToTheAlignmentAsAFigure()
        Dim Ali As String = EastLine()
        ' The polyline runs parallel to the alignment, 10 to its left.
        Dim Edge As String = CivPline(False, 0, 10, 200, 10)
        Behind(Sub() CivJob("AliCmdUtils", "TagRelatives"), "Add", Ali, Edge, "EP", "")
        ' RelatedFigures maps each tag to the entity tied under it, and it needs a transaction to
        ' read the alignment.
        Dim Related As Dictionary(Of String, ObjectId) = CivTrans(Function() CivJob("Alignments", "RelatedFigures", CivByHandle(Ali).ObjectId))
        Assert.Equal(Edge, Related("EP").Handle.ToString())
    End Sub

    <Fact>
    Public Sub AliZomStaCentresTheViewOnTheStation()
        Dim Ali As String = EastLine()
        ' Station 1120 on an alignment that starts at 1000 at x 0 lies at 120,0.
        Behind(Sub() CivJob("AliCmdUtils", "ZoomSta"), Ali, "1120", "")
        Using Vue As ViewTableRecord = SupExtEditor.ActEdt.GetCurrentView()
            CivNear(120, Vue.CenterPoint.X)
            CivNear(0, Vue.CenterPoint.Y)
        End Using
    End Sub

    <Fact>
    Public Sub AliSetPrpMakesAPolylineAnAlignment()
        NewDrawing()
        ' This segment is a 3-4-5 triangle's hypotenuse, 50 long, so with a begin station of 2000
        ' the alignment ends at 2050.
        Dim Pl As String = CivPline(False, 0, 0, 30, 40)
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New AliProperties),
                    Sub(f)
                        Find(Of TextBox)(f, "AliNam").Text = "Main"
                        Find(Of TextBox)(f, "AliBeg").Text = "2000"
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub, Pl)
        Dim Info As Object = CivAliInfo("Main")
        ' The alignment's horizontal object is the selected polyline itself, not a copy of it.
        Assert.Equal(Pl, CType(Info.HorOid, ObjectId).Handle.ToString())
        CivNear(2050, Info.EndSta)
    End Sub

    <Fact>
    Public Sub AliPntImpPlacesPointsFromStationOffsetText()
        PointDrawing.NewWithPoints()
        CivAlign("CL", 1000, 0, 0, 200, 0)
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New AliPntImport),
                   Sub(f)
                       Find(Of TextBox)(f, "FldDel").Text = ","
                       Find(Of ComboBox)(f, "HdrIgn").Text = "0"
                       ' An empty point field means the text carries no point numbers, and
                       ' stations, offsets, elevations and descriptions come from columns 1 to 4.
                       For Each Fld As String() In {New String() {"PntFld", ""}, New String() {"StaFld", "1"}, New String() {"OfsFld", "2"}, New String() {"ElvFld", "3"}, New String() {"DesFld", "4"}}
                           Find(Of TextBox)(f, Fld(0)).Text = Fld(1)
                       Next
                       ' With no header lines skipped, both lines are read: 1050 with offset 5
                       ' lands at 50,-5, and 1120 with offset -3, on the left, lands at 120,3.
                       Find(Of TextBox)(f, "RawTxt").Text = "1050,5,101.5,EP" & vbCrLf & "1120,-3,99,CL"
                       ' TbrCal is pressed before Accept.
                       CivItem(f, "TbrCal").PerformClick()
                       Find(Of Button)(f, "Accept").PerformClick()
                   End Sub)
        ' The text up to the first space is the point number, which is cut off so that only
        ' coordinates and description are compared.
        Assert.Equal({"50,-5,101.5 EP", "120,3,99 CL"}, PointDrawing.PtAll().Select(Function(p) p.Substring(p.IndexOf(" "c) + 1)))
    End Sub

    <Fact>
    Public Sub AliBlkPlcPlacesBlocksAtStationsAndOffsets()
        Dim Ali As String = EastLine()
        CivTrans(Function()
                     Dim Tbl As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                     Dim Def As New BlockTableRecord() With {.Name = "TREE"}
                     Tbl.Add(Def)
                     SupExtDatabase.ActDbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(Def, True)
                     ' A circle gives the TREE definition some content, unlike the empty block of
                     ' EastLineWithTree.
                     Dim Cir As New Circle(Point3d.Origin, Vector3d.ZAxis, 1)
                     Def.AppendEntity(Cir)
                     SupExtDatabase.ActDbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(Cir, True)
                     Return 0
                 End Function)
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New AliBlkPlace),
                   Sub(f)
                       ' The row's columns are block, station, offset, scale, rotation, layer and
                       ' attributes, so the block lands at station 1050, offset 5, which is 50,-5,
                       ' with scale 2 on layer TREES.
                       Find(Of DataGridView)(f, "WrkGrd").Rows.Add("TREE", 1050.0, 5.0, 2.0, 30.0, "TREES", "")
                       Find(Of Button)(f, "Accept").PerformClick()
                   End Sub)
        Dim Blk As BlockReference = CivEntities().OfType(Of BlockReference)().Single()
        CivNear(50, Blk.Position.X) : CivNear(-5, Blk.Position.Y)
        CivNear(2, Blk.ScaleFactors.X)
        Assert.Equal("TREES", Blk.Layer)
        ' The xdata ties the block to its alignment: the application name, followed by the
        ' alignment's handle.
        Assert.Equal({"DSCS_ALIBLKPLC", Ali}, CivXdata(Blk, "DSCS_ALIBLKPLC"))
    End Sub

    <Fact>
    Public Sub AliBlkPlcPlacesTheRowsThatHaveAStationAndOffset()
        EastLineWithTree()
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New AliBlkPlace),
                   Sub(f)
                       ' This row has no offset and the next one has one, and only the second is
                       ' placed, at station 1100, offset 3, which is 100,-3.
                       Find(Of DataGridView)(f, "WrkGrd").Rows.Add("TREE", 1050.0, "", "1.0", "0.0", "TREES", "")
                       Find(Of DataGridView)(f, "WrkGrd").Rows.Add("TREE", 1100.0, 3.0, "1.0", "0.0", "TREES", "")
                       Find(Of Button)(f, "Accept").PerformClick()
                   End Sub)
        Dim Blk As BlockReference = CivEntities().OfType(Of BlockReference)().Single()
        CivNear(100, Blk.Position.X) : CivNear(-3, Blk.Position.Y)
    End Sub

    <Fact>
    Public Sub AliBlkPlcInsertBlockNameAfterLoadingAFileAddsARowToPlace()
        EastLineWithTree()
        Dim Fil As String = Path.Combine(CivFolder(), "trees.cbp")
        ' The file holds a signature line, a line with 1, a header of columns separated by ¦, and
        ' one TREE row at station 1050, offset 5.
        File.WriteAllText(Fil, "AlreMex CBP 1.0" & vbCrLf & "1" & vbCrLf & "Block¦Station¦Offset¦Scale¦Rotation¦Layer¦Attributes" & vbCrLf & "TREE¦1050¦5¦1.0¦0.0¦TREES¦" & vbCrLf, System.Text.Encoding.Default)
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New AliBlkPlace),
                   Sub(f)
                       ' Drive is called for every dialog: when DatLod has opened the file dialog,
                       ' that dialog is answered here and the callback ends, and for the
                       ' AliBlkPlace form CivAnswerFile gives False.
                       If CivAnswerFile(f, Fil) Then Return
                       CivItem(f, "DatLod").PerformClick()
                       CivItem(f, "SelBlk").PerformClick()
                       Dim Grd As DataGridView = Find(Of DataGridView)(f, "WrkGrd")
                       ' After SelBlk the grid holds the loaded row at index 0 and a new row at
                       ' index 1, which is given station 1100 in column 1 and offset 3 in column
                       ' 2.
                       Grd(1, 1).Value = "1100" : Grd(2, 1).Value = "3"
                       Find(Of Button)(f, "Accept").PerformClick()
                   End Sub)
        ' The loaded row lands at 50,-5 and the added row at 100,-3, both with scale 1, in the
        ' order they were placed.
        Assert.Equal({"(50,-5,0) 1", "(100,-3,0) 1"}, CivEntities().OfType(Of BlockReference)().Select(Function(b) b.Position.ToString() & " " & b.ScaleFactors.X))
    End Sub

    <Fact>
    Public Sub AliPntAddPlacesPointsAtStationsAlongAnOffset()
        PointDrawing.NewWithPoints()
        CivAlign("CL", 1000, 0, 0, 200, 0)
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New AliPntAdd),
                    Sub(f)
                        ' An increment of 100 from 1000 to 1200 gives stations 1000, 1100 and
                        ' 1200.
                        Find(Of NumericUpDown)(f, "StaInc").Value = 100
                        Find(Of ComboBox)(f, "PntElv").Text = "12"
                        Find(Of TextBox)(f, "PntDes").Text = "S:<StaVal> O:<OfsVal>"
                        ' The grid row is an offset of -5, on the left, so the points fall at y =
                        ' 5, and the description template fills in each point's station and
                        ' offset.
                        Find(Of DataGridView)(f, "WrkGrd").Rows.Add(-5.0)
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
        Assert.Equal({"0,5,12 S:1000 O:-5", "100,5,12 S:1100 O:-5", "200,5,12 S:1200 O:-5"},
                     PointDrawing.PtAll().Select(Function(p) p.Substring(p.IndexOf(" "c) + 1)))
    End Sub

End Class

''' <summary>The section jobs (Sec*): sample lines along an alignment, and cross sections.</summary>
Public Class SectionJobsTests

    ' An alignment due east from 0,0 to 200,0 (stations 1000 to 1200) with sample lines every
    ' 100, 20 left and 30 right, made by the SecSmpLin dialog.
    Private Sub Samples()
        NewDrawing()
        CivAlign("CL", 1000, 0, 0, 200, 0)
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New SecSampleLines),
                    Sub(f)
                        ' Sample lines every 100 stations reach 20 to the left, which is north,
                        ' and 30 to the right, which is south, of the alignment.
                        Find(Of TextBox)(f, "StaInt").Text = "100"
                        Find(Of TextBox)(f, "MaxLft").Text = "20"
                        Find(Of TextBox)(f, "MaxRgt").Text = "30"
                        ' SmpAdd makes the samples before Accept is pressed.
                        CivPress(f, "SecTbr", "SmpAdd")
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
    End Sub

    Private Function SampleLines() As List(Of String)
        ' Only polylines with DSMW_SECSMP xdata are sample lines, and each is given as its
        ' vertices in the 0.## format, so 20.0 is written as 20 and -30.0 as -30.
        Return CivEntities().OfType(Of Polyline)().Where(Function(p) p.GetXDataForApplication("DSMW_SECSMP") IsNot Nothing).
            Select(Function(p) String.Join(" ", Enumerable.Range(0, p.NumberOfVertices).Select(Function(i) p.GetPoint2dAt(i).X.ToString("0.##") & "," & p.GetPoint2dAt(i).Y.ToString("0.##")))).ToList()
    End Function

    ' Two cross sections of stream CREEK in HEC-RAS spatial data.
    Private Function Sdf() As String
        Dim Fil As String = Path.Combine(CivFolder(), "creek.sdf")
        ' The section at station 1050 crosses x 50 from y 20 to y -30 with elevations 101.5, 98
        ' and 102; the one at 1150 has two points.
        File.WriteAllLines(Fil, {"BEGIN CROSS-SECTIONS:",
            "  CROSS-SECTION:", "    STREAM ID: CREEK", "    STATION: 1050", "    SURFACE LINE:",
            "      50, 20, 101.5", "      50, 0, 98", "      50, -30, 102", "  END:",
            "  CROSS-SECTION:", "    STREAM ID: CREEK", "    STATION: 1150", "    SURFACE LINE:",
            "      150, 20, 100", "      150, -30, 99", "  END:", "END CROSS-SECTIONS:"})
        Return Fil
    End Function

    ' The cross sections read by SecHecImp into a new drawing; what it printed.
    Private Function HecImport() As String
        NewDrawing()
        Dim Fil As String = Sdf()
        Dim Out As String = ""
        ' The import's file dialog is answered with the SDF file, and the text the import printed
        ' is captured into Out.
        CivDialogs(Sub() Out = Capture(Sub() SecCmdUtils.HecRasImport()), Sub(f) CivAnswerFile(f, Fil))
        Return Out
    End Function

    <Fact>
    Public Sub SecSmpLinDrawsSampleLinesAcrossTheAlignment()
        Samples()
        ' Each sample line runs from the left end through the centre to the right end, at stations
        ' 1000, 1100 and 1200, which are x 0, 100 and 200.
        Assert.Equal({"0,20 0,0 0,-30", "100,20 100,0 100,-30", "200,20 200,0 200,-30"}, SampleLines())
    End Sub

    <Fact>
    Public Sub SecSmpExtSetsTheSampleWidths()
        Samples()
        ' All samples are selected, then the left width 10 and the right width 15 are given.
        Behind(Sub() SecCmdUtils.SampleExtend(), "all", "10", "15")
        Assert.Equal({"0,10 0,0 0,-15", "100,10 100,0 100,-15", "200,10 200,0 200,-15"}, SampleLines())
    End Sub

    <Fact>
    Public Sub SecSmpExpWritesTheSamplesToCsv()
        Samples()
        Dim Fil As String = Path.Combine(CivFolder(), "samples.csv")
        ' File.Delete does nothing when the file is missing; deleting it here keeps an earlier
        ' run's file from passing the checks.
        File.Delete(Fil)
        CivDialogs(Sub() SecCmdUtils.SampleExport(), Sub(f) CivAnswerFile(f, Fil), "all")
        Dim Lines As String() = File.ReadAllLines(Fil)
        Assert.Equal(4, Lines.Length)
        ' The line for station 1100 gives its left, centre and right points as x, y, z triples,
        ' all at elevation 0.
        Assert.Contains("CL-Samples,1100.000,100.0000,20.0000,0.0000,100.0000,0.0000,0.0000,100.0000,-30.0000,0.0000", Lines)
    End Sub

    <Fact>
    Public Sub SecHecImpDrawsTheCrossSections()
        Assert.Contains("Cross Sections Read: 2", HecImport())
        Dim Secs As List(Of Polyline3d) = CivEntities().OfType(Of Polyline3d)().ToList()
        Assert.Equal(2, Secs.Count)
        ' The xdata holds the application name, then 2.0, an empty value, the stream id and the
        ' station read from the SDF.
        Assert.Equal({"DSMW_SECSRC", "2.0", "", "CREEK", "1050"}, CivXdata(Secs(0), "DSMW_SECSRC"))
    End Sub

    <Fact>
    Public Sub SecPlnPrpReportsSeriesStationAndElevations()
        HecImport()
        Dim Out As String = Behind(Sub() SecCmdUtils.PolyProperties(), "all")
        ' Station 1050 is formatted as 10+50.00, and the elevations span the first section's
        ' lowest value, 98, to its highest, 102.
        Assert.Contains("Series: CREEK  Station: 10+50.00", Out)
        Assert.Contains("Elevations: 98.00 to 102.00", Out)
    End Sub

    <Fact>
    Public Sub SecHecExpWritesTheCrossSectionsBack()
        HecImport()
        Dim Fil As String = Path.Combine(CivFolder(), "back.sdf")
        File.Delete(Fil)
        CivDialogs(Sub() SecCmdUtils.HecRasExport(), Sub(f) CivAnswerFile(f, Fil), "all")
        Dim Txt As String = File.ReadAllText(Fil)
        Assert.Contains("NUMBER OF CROSS-SECTIONS: 2", Txt)
        Assert.Contains("STATION: 1150.000", Txt)
        ' The centre point of the first section, 50,0 at 98, is written back with three decimals.
        Assert.Contains("      50.000, 0.000, 98.000", Txt)
    End Sub

End Class

''' <summary>The drawing-project jobs (Dwg*): LandXML out of a drawing and back into another.</summary>
Public Class DrawingProjectJobsTests

    ' A drawing with alignment CL (stations 1000 to 1200) and parcel LOT1 (100 x 60), written
    ' to LandXML by the DwgXmlExp dialog; the file.
    Private Function Export(Optional Des As String = "Corner lot") As String
        NewDrawing()
        CivAlign("CL", 1000, 0, 0, 200, 0)
        ' The closed outline is 100 wide and 60 high, from y 10 to y 70, so its area is 6000.
        Dim Outline As String = CivPline(True, 0, 10, 100, 10, 100, 70, 0, 70)
        ' The parcel is made from the polyline inside a transaction, with Des as its description.
        CivTrans(Function() Parcels.AddPolyline("LOT1", CivByHandle(Outline).ObjectId, Des))
        Dim Fil As String = Path.Combine(CivFolder(), "site.xml")
        File.Delete(Fil)
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New AppXmlExport),
                    Sub(f)
                        Find(Of TextBox)(f, "FilNam").Text = Fil
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
        Return Fil
    End Function

    <Fact>
    Public Sub DwgXmlExpWritesAlignmentsAndParcels()
        Dim Xml As New System.Xml.XmlDocument()
        Xml.Load(Export())
        Dim Ali As System.Xml.XmlElement = Xml.GetElementsByTagName("Alignment")(0)
        Assert.Equal("CL", Ali.GetAttribute("name"))
        Assert.Equal("1000", Ali.GetAttribute("staStart"))
        ' LandXML gives a coordinate as northing then easting, so the end at x 200, y 0 reads 0
        ' then 200.
        Assert.Equal("0.00000000 200.00000000", Ali.GetElementsByTagName("End")(0).InnerText)
        Dim Par As System.Xml.XmlElement = Xml.GetElementsByTagName("Parcel")(0)
        Assert.Equal("LOT1", Par.GetAttribute("name"))
        Assert.Equal("6000", Par.GetAttribute("area"))
    End Sub

    <Fact>
    Public Sub DwgXmlExpKeepsAnAmpersandInADescription()
        Dim Xml As New System.Xml.XmlDocument()
        Xml.Load(Export("Smith & Sons"))
        ' XmlDocument.Load would fail on a bare ampersand, and GetAttribute gives the unescaped
        ' text, so the check passes only if the file wrote the ampersand as an entity.
        Assert.Equal("Smith & Sons", CType(Xml.GetElementsByTagName("Parcel")(0), System.Xml.XmlElement).GetAttribute("desc"))
    End Sub

    <Fact>
    Public Sub DwgXmlImpReadsTheExportIntoAnotherDrawing()
        Dim Fil As String = Export()
        ' A new drawing is started after the export, so the alignment and parcel found later can
        ' only come from the file.
        NewDrawing()
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New AppXmlImport),
                    Sub(f)
                        Find(Of TextBox)(f, "FilNam").Text = Fil
                        For Each Tog As String In {"AliTog", "ParTog"}
                            Find(Of CheckBox)(f, Tog).Checked = True
                        Next
                        ' Only alignments and parcels are imported; the other kinds are switched
                        ' off.
                        For Each Tog As String In {"PntTog", "SurTog", "PipTog", "FeaTog"}
                            Find(Of CheckBox)(f, Tog).Checked = False
                        Next
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
        Dim Info As Object = CivAliInfo("CL")
        CivNear(1000, Info.BegSta)
        CivNear(1200, Info.EndSta)
        Dim Par As Parcels.ParcelInfo = CivTrans(Function() Parcels.GetData("LOT1"))
        CivNear(6000, Par.AreVal)
        Assert.Equal("Corner lot", Par.DesVal)
    End Sub

End Class

''' <summary>The placement jobs (Plc*): contour polylines given elevations, layers and groups.</summary>
Public Class PlacementJobsTests

    ' Five level polylines across x 0 to 100 at y 10 to 50, at elevations 96 to 104; handles.
    Private Function Contours() As List(Of String)
        NewDrawing()
        Dim Hnd As New List(Of String)
        For I As Integer = 0 To 4
            Dim Pl As New Polyline()
            Pl.AddVertexAt(0, New Point2d(0, 10 + I * 10), 0, 0, 0)
            Pl.AddVertexAt(1, New Point2d(100, 10 + I * 10), 0, 0, 0)
            ' The lines lie at y 10 to 50, with elevations 96, 98, 100, 102 and 104.
            Pl.Elevation = 96 + I * 2
            Hnd.Add(CivAdd(Pl))
        Next
        Return Hnd
    End Function

    Private Function Levels() As List(Of String)
        ' A polyline that has not been moved to another layer shows layer 0.
        Return CivEntities().OfType(Of Polyline)().Select(Function(p) p.Elevation & " " & p.Layer).ToList()
    End Function

    ' PlcDelInt on every contour, with the major interval given.
    Private Sub DelIntermediates(majInt As String)
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New PlcIntermediate),
                    Sub(f)
                        ' SelPol takes the answer all as its selection; the major interval is set
                        ' afterwards.
                        Find(Of Button)(f, "SelPol").PerformClick()
                        Find(Of TextBox)(f, "MajInt").Text = majInt
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub, "all")
    End Sub

    <Fact>
    Public Sub PlcSetElvNumbersContoursAlongAFence()
        NewDrawing()
        For I As Integer = 1 To 3
            CivPline(False, 0, I * 10, 100, I * 10)
        Next
        ' The registry settings make the numbering go up in steps of 2.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PlcSetElv", "PrcDir", "Up")
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PlcSetElv", "PrcInt", 2.0)
        ' The answers pick the layer option with MAJ and MIN, draw a fence from 50,0 to 50,40 that
        ' crosses the lines at y 10, 20 and 30 in that order, and start at 98, giving 98, 100 and
        ' 102.
        Behind(Sub() PlcCmdUtils.SetElevations(), "Layers", "MAJ", "MIN", "50,0", "50,40", "98")
        Assert.Equal({"98 MIN", "100 MAJ", "102 MIN"}, Levels())
    End Sub

    <Fact>
    Public Sub PlcGrpCmdGroupsContoursUnderAName()
        Dim Hnd As List(Of String) = Contours()
        ' Two handles separated by a space are given as the selection answer, and the group name
        ' HILLS is stored with the DSCG_ prefix.
        Behind(Sub() PlcCmdUtils.ContourGroup(), "Add", "HILLS", Hnd(1) & " " & Hnd(3))
        Dim Members As List(Of String) = CivTrans(Function() SupExtGroup.GroupByName("DSCG_HILLS").GetAllEntityIds().Select(Function(i) i.Handle.ToString()).ToList())
        Assert.Equal({Hnd(1), Hnd(3)}, Members)
    End Sub

    <Fact>
    Public Sub PlcDelIntErasesTheIntermediateContours()
        Contours()
        ' With an interval of 10, only 100 of the elevations 96 to 104 is a multiple of 10, so it
        ' alone is kept.
        DelIntermediates("10")
        Assert.Equal({"100 0"}, Levels())
    End Sub

    <Fact>
    Public Sub PlcDelIntKeepsEveryContourWhenTheIntervalIsZero()
        Contours()
        ' An interval of 0 erases none of the contours.
        DelIntermediates("0")
        Assert.Equal({"96 0", "98 0", "100 0", "102 0", "104 0"}, Levels())
    End Sub

    <Fact>
    Public Sub PlcLayIndPutsIndexContoursOnTheMajorLayer()
        Contours()
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New PlcIndexLayer),
                    Sub(f)
                        Find(Of Button)(f, "SelPol").PerformClick()
                        ' With an index interval of 10, 100 goes to IDX and the other four go to
                        ' INT.
                        Find(Of TextBox)(f, "MajInt").Text = "10"
                        Find(Of ComboBox)(f, "MajLay").Text = "IDX"
                        Find(Of ComboBox)(f, "MinLay").Text = "INT"
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub, "all")
        Assert.Equal({"96 INT", "98 INT", "100 IDX", "102 INT", "104 INT"}, Levels())
    End Sub

End Class

''' <summary>The rules the alignment and section jobs rest on: station and offset, and sampling.</summary>
Public Class AlignmentRulesTests

    ' Stations 1000 to 1100 due east, then a left-turning half circle of radius 50 round 100,50.
    Private Function Hook() As ObjectId
        NewDrawing()
        ' The bulge of 1 on the second vertex makes a counterclockwise half circle from 100,0 to
        ' 100,100 about 100,50, with radius 50, through 150,50 and 157.08 long.
        Dim Vtx As New List(Of Vertex3d) From {New Vertex3d(New Point3d(0, 0, 0)), New Vertex3d(New Point3d(100, 0, 0), 1), New Vertex3d(New Point3d(100, 100, 0))}
        Return CType(CivJob("Alignments", "CreateFromPoly", Vtx, "HOOK", 1000.0, Nothing).HorOid, ObjectId)
    End Function

    Private Function StaOfs(ali As ObjectId, x As Double, y As Double) As Double()
        ' The job takes the northing before the easting and writes the station and offset back
        ' into slots 3 and 4 through its ByRef parameters.
        Dim Args As Object() = {ali, y, x, 0.0, 0.0}
        Dim Found As Boolean = CivTrans(Function() CivJob("Alignments", "StationOffset", Args))
        ' A point the alignment does not reach gives Nothing in place of the pair.
        Return If(Found, New Double() {Args(3), Args(4)}, Nothing)
    End Function

    Private Function Locate(ali As ObjectId, sta As Double, ofs As Double) As Point2d
        Dim Args As Object() = {ali, sta, ofs, 0.0, 0.0}
        CivTrans(Function() CivJob("Alignments", "PointLocation", Args))
        ' The job writes back the northing in slot 3 and the easting in slot 4, so they are
        ' swapped to build x, y.
        Return New Point2d(Args(4), Args(3))
    End Function

    <Fact>
    Public Sub StationsRunFromTheBeginStationAndOffsetsArePositiveOnTheRight()
        Dim Ali As ObjectId = Hook()
        ' Point 40,-3 lies 40 along and 3 south, on the right: station 1040, offset 3.
        Dim OnLine As Double() = StaOfs(Ali, 40, -3)
        CivNear(1040, OnLine(0)) : CivNear(3, OnLine(1))
        ' On the arc a quarter of the way round (at 150,50) the outside is on the right.
        Dim Outside As Double() = StaOfs(Ali, 155, 50)
        CivNear(1100 + Math.PI * 25, Outside(0)) : CivNear(5, Outside(1))
        CivNear(-5, StaOfs(Ali, 145, 50)(1))
    End Sub

    <Fact>
    Public Sub PointLocationIsTheInverseOfStationOffset()
        Dim Ali As ObjectId = Hook()
        ' On the arc the direction comes from a short chord, close to the tangent.
        Dim Pnt As Point2d = Locate(Ali, 1100 + Math.PI * 25, 5)
        CivNear(155, Pnt.X, 0.01) : CivNear(50, Pnt.Y, 0.01)
        ' Offset -2 at the start lies 2 to the left, which is north, at 0,2.
        Pnt = Locate(Ali, 1000, -2)
        CivNear(0, Pnt.X) : CivNear(2, Pnt.Y)
    End Sub

    <Fact>
    Public Sub APointBeforeTheStartHasNoStation()
        ' The point -10,5 lies before station 1000, so StationOffset reports no station.
        Assert.Null(StaOfs(Hook(), -10, 5))
    End Sub

    <Fact>
    Public Sub SampleLinesFallOnTheIntervalTheEndsAndTheCurvePoints()
        NewDrawing()
        ' From 1003: east 100, a half circle (BC 1103, EC 1260.08), then west 100 to 1360.08.
        Dim Vtx As New List(Of Vertex3d) From {New Vertex3d(New Point3d(0, 0, 0)), New Vertex3d(New Point3d(100, 0, 0), 1), New Vertex3d(New Point3d(100, 100, 0)), New Vertex3d(New Point3d(0, 100, 0))}
        ' The alignment starts at 1003, so the first round multiples of 50 are 1050 and 1100, at x
        ' 47 and x 97.
        CivJob("Alignments", "CreateFromPoly", Vtx, "CL", 1003.0, Nothing)
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New SecSampleLines),
                    Sub(f)
                        Find(Of TextBox)(f, "StaInt").Text = "50"
                        CivPress(f, "SecTbr", "SmpAdd")
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
        Dim Centres As List(Of String) = CivEntities().OfType(Of Polyline)().Where(Function(p) p.GetXDataForApplication("DSMW_SECSMP") IsNot Nothing).
            Select(Function(p) p.GetPoint2dAt(1).X.ToString("0.##") & "," & p.GetPoint2dAt(1).Y.ToString("0.##")).ToList()
        ' 1003, 1050, 1100, BC, 1150, 1200, 1250, EC, 1300, 1350 and the end.
        Assert.Equal(11, Centres.Count)
        ' The fourth centre is the BC at 100,0, station 1103, which comes after 1100 and before
        ' 1150.
        Assert.Equal({"0,0", "47,0", "97,0", "100,0"}, Centres.Take(4))
        ' The eighth centre is the EC at 100,100, and the last one is the end of the west leg at
        ' 0,100.
        Assert.Equal("100,100", Centres(7))
        Assert.Equal("0,100", Centres(10))
    End Sub

End Class

''' <summary>The contour volume job (PlcVolCal): volumes read from the dialog's table.</summary>
Public Class PlacementVolumeTests

    <Fact>
    Public Sub PlcVolCalTabulatesVolumesBetweenContours()
        NewDrawing()
        Dim Hnd As New List(Of String)
        ' Each pair is an elevation and a half width, giving squares 100, 60 and 20 across, with
        ' areas 10000, 3600 and 400 at elevations 100, 102 and 104.
        For Each Lvl As Double() In {New Double() {100, 50}, New Double() {102, 30}, New Double() {104, 10}}
            Dim Pl As New Polyline()
            Dim H As Double = Lvl(1)
            Pl.AddVertexAt(0, New Point2d(-H, -H), 0, 0, 0) : Pl.AddVertexAt(1, New Point2d(H, -H), 0, 0, 0)
            Pl.AddVertexAt(2, New Point2d(H, H), 0, 0, 0) : Pl.AddVertexAt(3, New Point2d(-H, H), 0, 0, 0)
            Pl.Closed = True : Pl.Elevation = Lvl(0)
            Hnd.Add(CivAdd(Pl))
        Next
        Dim Rows As New List(Of String)
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New PlcVolumes),
                   Sub(f)
                       ' The method is set before SelPol, whose selection answer is the three
                       ' handles separated by spaces.
                       CivItem(f, "TbrMth").Text = "ContourArea"
                       CivItem(f, "SelPol").PerformClick()
                       ' The rows are read while the dialog is up; with no Accept pressed,
                       ' CivDialogs closes it on a later tick.
                       For Each Row As DataGridViewRow In Find(Of DataGridView)(f, "WrkGrd").Rows
                           Rows.Add(String.Join(" ", Row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.FormattedValue))))
                       Next
                   End Sub, String.Join(" ", Hnd))
        ' Average end areas: (10000 + 3600) / 2 x 2 and (3600 + 400) / 2 x 2.
        Assert.Equal({"100.00 10000.00     ", "102.00 3600.00 6800.00 2.00 2.00 13600.00 13600.00", "104.00 400.00 2000.00 2.00 4.00 4000.00 17600.00"}, Rows)
    End Sub

End Class
