Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>
''' Set-up shared by the projection and map job tests: a drawing with a coordinate system, entities
''' added to it, temp files, and the dialogs' hidden parts (tool strip buttons, Mono's file dialog).
''' </summary>
Friend NotInheritable Class PrjKit

    ''' <summary>
    ''' The process id in the folder name keeps parallel test processes from sharing temp files.
    ''' </summary>
    Public Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "prjjobs_" & Process.GetCurrentProcess().Id)

    ''' <summary>
    ''' A new drawing in the coordinate system given ("" for none), assigned as a user assigns it
    ''' with PrjDwgSys: the name typed, the box left, OK pressed.
    ''' </summary>
    Public Shared Function Drawing(system As String) As Document
        Dim Doc As Document = NewDrawing()
        If system <> "" Then Assign(system)
        Return Doc
    End Function

    ''' <summary>Assigns the system to the current drawing through PrjDwgSys.</summary>
    Public Shared Sub Assign(system As String)
        ShownDialog(Sub() Application.ShowModalDialog(New PrjDwgSysSet),
            Sub(f)
                ' Typed rather than set directly so that the box's Validated handler runs before
                ' OK.
                TypeIn(f, "SysNam", system)
                Find(Of CheckBox)(f, "DrwExt").Checked = False
                Find(Of CheckBox)(f, "ZomExt").Checked = False
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
    End Sub

    ''' <summary>Types the text into the dialog's box and leaves the box as Tab leaves it, so its Validated handler runs.</summary>
    Public Shared Sub TypeIn(f As Form, box As String, text As String)
        Dim Ctl As TextBox = Find(Of TextBox)(f, box)
        ' Focus first, so that moving focus away with SelectNextControl raises the box's
        ' validation events. Setting Text alone does not.
        Ctl.Focus()
        Ctl.Text = text
        ' Arguments: forward, tab stops only, nested controls, wrap around.
        f.SelectNextControl(Ctl, True, True, True, True)
    End Sub

    ''' <summary>Adds the entity to model space and gives its handle (as the prompts take it).</summary>
    Public Shared Function Add(ent As Entity) As String
        Dim Dbs As Database = SupExtDatabase.ActDbs
        Using Trn As Transaction = Dbs.TransactionManager.StartTransaction()
            ' AddNewlyCreatedDBObject hands the new entity to the transaction so that Commit keeps
            ' it in the database.
            Dim Mdl As BlockTableRecord = CType(Trn.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Dbs), OpenMode.ForWrite), BlockTableRecord)
            Mdl.AppendEntity(ent) : Trn.AddNewlyCreatedDBObject(ent, True)
            Trn.Commit()
        End Using
        Return ent.Handle.ToString()
    End Function

    ''' <summary>
    ''' xy is a flat list x1,y1,x2,y2,…, with vertex I\2 taking the pair at I. Bulge and widths are
    ''' zero, so every segment is straight.
    ''' </summary>
    Public Shared Function Pline(closed As Boolean, ParamArray xy As Double()) As Polyline
        Dim Pln As New Polyline()
        For I As Integer = 0 To xy.Length - 1 Step 2
            Pln.AddVertexAt(I \ 2, New Point2d(xy(I), xy(I + 1)), 0, 0, 0)
        Next
        Pln.Closed = closed
        Return Pln
    End Function

    ''' <summary>The entities of model space, read in a transaction.</summary>
    Public Shared Function Entities() As List(Of Entity)
        Dim Res As New List(Of Entity)
        Dim Dbs As Database = SupExtDatabase.ActDbs
        Using Trn As Transaction = Dbs.TransactionManager.StartTransaction()
            Dim Mdl As BlockTableRecord = CType(Trn.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Dbs), OpenMode.ForRead), BlockTableRecord)
            For Each Id As ObjectId In Mdl
                ' Each entity is opened ForRead. Callers then read properties such as vertices
                ' from the returned objects.
                Res.Add(CType(Trn.GetObject(Id, OpenMode.ForRead), Entity))
            Next
            Trn.Commit()
        End Using
        Return Res
    End Function

    ''' <summary>A path in the tests' temp folder (the file itself removed).</summary>
    Public Shared Function TempPath(name As String) As String
        ' CreateDirectory does nothing when the folder exists. Deleting the file means an
        ' assertion can only see output written by this run.
        Directory.CreateDirectory(Folder)
        Dim Fil As String = Path.Combine(Folder, name)
        If File.Exists(Fil) Then File.Delete(Fil)
        Return Fil
    End Function

    ''' <summary>Clicks a tool strip button of a dialog by its designer name.</summary>
    Public Shared Sub ClickTool(form As Form, name As String)
        ' Tool strip items are not in the form's Controls collection, so they are fetched through
        ' the form's property of that name, public or not.
        Dim Prop As PropertyInfo = form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        CType(Prop.GetValue(form, Nothing), ToolStripItem).PerformClick()
    End Sub

    ''' <summary>A tool strip item of a dialog by its designer name.</summary>
    Public Shared Function Tool(Of T As ToolStripItem)(form As Form, name As String) As T
        ' Same lookup as ClickTool. CType throws if the item is no T.
        Dim Prop As PropertyInfo = form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Return CType(Prop.GetValue(form, Nothing), T)
    End Function

    ''' <summary>A dialog driver that answers Mono's folder dialog with the folder given.</summary>
    Public Shared Function AnswerFolder(f As Form, folder As String) As Boolean
        ' Mono's dialogs are forms whose private "owner" field holds the FolderBrowserDialog. Any
        ' other form gets False.
        Dim OwnFld As FieldInfo = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
        If OwnFld Is Nothing OrElse Not TypeOf OwnFld.GetValue(f) Is FolderBrowserDialog Then Return False
        CType(OwnFld.GetValue(f), FolderBrowserDialog).SelectedPath = folder
        ' Setting DialogResult closes the modal form with OK.
        f.DialogResult = DialogResult.OK
        Return True
    End Function

    ''' <summary>
    ''' Runs the job and puts the settings (MapWorks registry values) named back as they were, or
    ''' at the program's defaults when they were not set.
    ''' </summary>
    Public Shared Sub KeepSettings(section As String, keys As String(), defaults As String(), job As Action)
        Dim Old As String() = keys.Select(Function(k, i) CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", section, k, defaults(i)))).ToArray()
        Try
            job()
        Finally
            For I As Integer = 0 To keys.Length - 1
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", section, keys(I), Old(I))
            Next
        End Try
    End Sub

    ''' <summary>Runs a sub of one of the plug-in's modules by name (some are Friend).</summary>
    Public Shared Function Job(moduleMethod As String, ParamArray args As Object()) As Action
        Dim Parts As String() = moduleMethod.Split("."c)
        ' The type is looked up in the plug-in's own assembly. The True argument makes a wrong
        ' module name throw at once.
        Dim Typ As Type = GetType(TorneTix.Project).Assembly.GetType("TorneTix." & Parts(0), True)
        ' Takes the first static method with that name and parameter count. Overloads that differ
        ' only in parameter types are not told apart, and First throws when none match.
        Dim Mth As MethodInfo = Typ.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).First(Function(m) m.Name = Parts(1) AndAlso m.GetParameters().Length = args.Length)
        ' Nothing runs until the action is invoked. Exceptions from the sub arrive wrapped in a
        ' TargetInvocationException.
        Return Sub() Mth.Invoke(Nothing, args)
    End Function

    ''' <summary>
    ''' A dialog driver that answers Mono's file dialog with the file name given and hands any other
    ''' dialog to drive.
    ''' </summary>
    Public Shared Function AnswerFile(f As Form, fileName As String) As Boolean
        Dim Flg As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim OwnFld As FieldInfo = f.GetType().GetField("owner", Flg)
        If OwnFld Is Nothing OrElse Not TypeOf OwnFld.GetValue(f) Is FileDialog Then Return False
        Dim Dlg As Object = OwnFld.GetValue(f)
        ' Fills the file name box of Mono's FileDialog, as if typed.
        CType(GetType(FileDialog).GetField("fileNameComboBox", Flg).GetValue(Dlg), ComboBox).Text = fileName
        ' Mono's dialog draws image thumbnails on a thread that holds a lock while it waits for this
        ' thread, and closing takes that lock: the thread is stopped, and this thread pumps its
        ' messages until it holds the lock itself (closing takes it again) so that closing can't
        ' deadlock.
        Dim View As Object = GetType(FileDialog).GetField("mwfFileView", Flg).GetValue(Dlg)
        Dim Thumbs As Object = View.GetType().GetField("thumbCreator", Flg).GetValue(View)
        ' With no thumbnail creator, a new unshared object is used, so the loop below enters it at
        ' once.
        Dim Lock As Object = If(Thumbs Is Nothing, New Object, Thumbs.GetType().GetField("lockobject", Flg).GetValue(Thumbs))
        If Thumbs IsNot Nothing Then Thumbs.GetType().GetField("stopped", Flg).SetValue(Thumbs, True)
        ' Retries every 10 ms, pumping messages between tries so that the thumbnail thread can
        ' finish what it waits for and release the lock.
        While Not Threading.Monitor.TryEnter(Lock, 10)
            System.Windows.Forms.Application.DoEvents()
        End While
        Try
            ' Clicking the open/save button accepts the name. Finally releases the lock even if
            ' the click throws.
            CType(GetType(FileDialog).GetField("openSaveButton", Flg).GetValue(Dlg), Button).PerformClick()
        Finally
            Threading.Monitor.Exit(Lock)
        End Try
        Return True
    End Function

End Class

''' <summary>The projection jobs (Prj*), each run as its command runs it behind the licence check.</summary>
Public Class ProjectionJobsTests

    ''' <summary>
    ''' Absolute tolerance. The failure message carries both values.
    ''' </summary>
    Private Shared Sub Near(expected As Double, actual As Double, tol As Double)
        Assert.True(Math.Abs(expected - actual) <= tol, "expected " & expected & " got " & actual)
    End Sub

    ' ---- rules: conversions through the plug-in's Project code ----

    <Fact>
    Public Sub DrawingSystemConvertsLatLonBothWaysAndNoneLeavesPointsAlone()
        PrjKit.Drawing("UTM84-15N")
        ' Point3d X is longitude and Y is latitude. UTM zone 15's central meridian is 93° W and
        ' its false easting is 500000, so -93,45 lands on easting 500000.
        Dim Utm As Point3d = Project.FromLatLon(New Point3d(-93.0, 45.0, 0))
        Near(500000.0, Utm.X, 0.01)
        Near(4982950.4, Utm.Y, 0.5)
        Dim Geo As Point3d = Project.ToLatLon(New Point3d(510000.0, 4990000.0, 0))
        Near(-92.873, Geo.X, 0.001)
        Near(45.063, Geo.Y, 0.001)
        Assert.True(Project.SystemAssigned())
        PrjKit.Drawing("")
        Assert.False(Project.SystemAssigned())
        ' With no drawing system, FromLatLon returns the point unchanged.
        Assert.Equal(New Point3d(-93.0, 45.0, 0), Project.FromLatLon(New Point3d(-93.0, 45.0, 0)))
    End Sub

    <Fact>
    Public Sub TransformToFootSystemGivesFeetAndScalesElevations()
        PrjKit.Drawing("")
        Dim Ftp As Point3d = Project.TransformPoint("LL84", "TX83-CF", New Point3d(-97.74, 30.27, 100.0))
        Assert.InRange(Ftp.X, 3000000.0, 3300000.0)
        Assert.InRange(Ftp.Y, 9900000.0, 10200000.0)
        ' 100 m of elevation becomes 100 × 3937/1200 = 328.0833 US survey feet, so Z is scaled
        ' with the system's unit.
        Near(328.0833, Ftp.Z, 0.001)
        ' Converting back to LL84 must recover the input within a millionth of a degree.
        Dim Back As List(Of Point3d) = Project.TransformPoints("TX83-CF", "LL84", New List(Of Point3d) From {Ftp})
        Near(-97.74, Back(0).X, 0.000001)
        Near(30.27, Back(0).Y, 0.000001)
    End Sub

    <Fact>
    Public Sub SystemsAreFoundByNameAndEpsgNumber()
        PrjKit.Drawing("")
        Assert.Equal("UTM84-15N", Project.FindAliasFromEpsg(32615))
        Assert.Equal(2277, Project.FindEpsgFromAlias("TX83-CF"))
        ' An unknown EPSG number gives an empty name rather than an exception.
        Assert.Equal("", Project.FindAliasFromEpsg(99999))
        Dim Det As Project.PrjDatRec = Project.SystemDetails("TX83-CF")
        Assert.True(Det.ValRes)
        Assert.True(Project.IsProjected("TX83-CF"))
        Assert.False(Project.IsProjected("LL84"))
        ' An unknown name gives a record with ValRes False rather than an exception.
        Assert.False(Project.SystemDetails("NOPE").ValRes)
    End Sub

    <Fact>
    Public Sub TileNumbersAndTileCornersAreInverse()
        Dim Til As Project.RowColItem = Project.TileNumbers(New Point3d(-93.0, 45.0, 0), 10)
        Dim Cnr As Point3d = Project.TileCoordinates(Til.ColVal, Til.RowVal, 10)
        Dim Nxt As Point3d = Project.TileCoordinates(Til.ColVal + 1, Til.RowVal + 1, 10)
        ' The first tile corner and the one after (column+1, row+1) bracket the point. X grows
        ' with the column while Y falls with the row, so rows count downward.
        Assert.InRange(-93.0, Cnr.X, Nxt.X)
        Assert.InRange(45.0, Nxt.Y, Cnr.Y)
    End Sub

    ' ---- jobs ----

    <Fact>
    Public Sub PrjGeoInvReportsSphericalAndPlanarDistances()
        PrjKit.Drawing("UTM84-15N")
        ' The two points are 1000 m apart in easting. The pattern 99\d\.\d accepts a spherical
        ' distance from 990.0 to 999.9, just under the planar one.
        Dim Out As String = Behind(AddressOf PrjCmdUtils.GeoInverse, "500000,4982950", "501000,4982950")
        Assert.Contains("Planar Coordinate Data:", Out)
        Assert.Contains("distance of 1000.000", Out)
        Assert.Matches("Spherical Approximation: .* distance of 99\d\.\d", Out)
    End Sub

    <Fact>
    Public Sub AcTurnsALatLonIntoTheSystemThatPrjDwgSysSet()
        PrjKit.Drawing("UTM84-15N")
        PrjKit.KeepSettings("PrjAltCrd", {"AltSys"}, {"LL84"},
            Sub()
                ' Sets the value the job reads. KeepSettings puts the earlier value back
                ' afterwards.
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjAltCrd", "AltSys", "LL84")
                Behind(AddressOf PrjCmdUtils.AltCrdEntry, "45", "-93")
            End Sub)
        ' What AC sends answers the next prompt: here it arrives at the command line.
        Dim Sent As String() = Run("").Split(ChrW(10)).First(Function(l) l.StartsWith("Command: ") AndAlso l.Contains(",")).Substring(9).Split(","c)
        Near(500000.0, CDbl(Sent(0)), 0.005)
        Near(4982950.4, CDbl(Sent(1)), 0.005)
    End Sub

    ''' <summary>PrjCnvLlc: the lat/lon lines typed, converted from LL84 to UTM84-15N into the point file; the dialog shown.</summary>
    Private Shared Function CnvLatLon(outFil As String, rawTxt As String) As Type
        Return ShownDialog(Sub() Application.ShowModalDialog(New PrjCnvLatLon),
            Sub(f)
                Find(Of TextBox)(f, "SrcTxt").Text = "LL84"
                Find(Of TextBox)(f, "TarTxt").Text = "UTM84-15N"
                Find(Of RadioButton)(f, "UseDPD").Checked = True
                Find(Of RadioButton)(f, "OutFil").Checked = True
                Find(Of TextBox)(f, "PntFil").Text = outFil
                Find(Of TextBox)(f, "RawTxt").Text = rawTxt
                PrjKit.ClickTool(f, "PrcDat")
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
    End Function

    <Fact>
    Public Sub PrjCnvLlcConvertsTypedLatLonsIntoAPointFile()
        PrjKit.Drawing("UTM84-15N")
        Dim OutFil As String = PrjKit.TempPath("cnvllc.csv")
        ' Each typed line is number, latitude, longitude, elevation, description.
        Dim Shown As Type = CnvLatLon(OutFil, "1,45.0,-93.0,250.0,Corner" & vbCrLf & "2,45.1,-93.0,251.0,Pin")
        Assert.Equal(GetType(PrjCnvLatLon), Shown)
        Dim Lines As String() = File.ReadAllLines(OutFil)
        ' 0.1° of latitude is about 11 km, so point 2 lands near 4982950 + 11000, a northing
        ' starting 4994.
        Assert.Contains(Lines, Function(l) l.StartsWith("1,") AndAlso l.Contains("4982950.") AndAlso l.Contains("500000") AndAlso l.Contains("Corner"))
        Assert.Contains(Lines, Function(l) l.StartsWith("2,") AndAlso l.Contains("4994"))
    End Sub

    <Fact>
    Public Sub PrjCnvLlcSkipsABlankLineAmongTheTypedLatLons()
        PrjKit.Drawing("UTM84-15N")
        Dim OutFil As String = PrjKit.TempPath("cnvllc_gap.csv")
        CnvLatLon(OutFil, "1,45.0,-93.0,250.0,Corner" & vbCrLf & vbCrLf & "2,45.1,-93.0,251.0,Pin")
        Dim Lines As String() = File.ReadAllLines(OutFil)
        ' Exactly two lines, so the blank line produced no row.
        Assert.Equal(2, Lines.Length)
        Assert.StartsWith("1,", Lines(0))
        Assert.True(Lines(1).StartsWith("2,") AndAlso Lines(1).Contains("4994"), Lines(1))
    End Sub

    <Fact>
    Public Sub PrjDwgSysStoresTheChosenSystemInTheDrawing()
        PrjKit.Drawing("")
        ShownDialog(Sub() Application.ShowModalDialog(New PrjDwgSysSet),
            Sub(f)
                ' Set directly, unlike Assign's TypeIn.
                Find(Of TextBox)(f, "SysNam").Text = "TX83-CF"
                Find(Of CheckBox)(f, "DrwExt").Checked = True
                Find(Of CheckBox)(f, "ZomExt").Checked = False
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
        ' With DrwExt checked, one closed four-vertex polyline is added.
        Dim Ext As Polyline = PrjKit.Entities().OfType(Of Polyline)().Single()
        Assert.Equal(4, Ext.NumberOfVertices)
        Assert.True(Ext.Closed)
        ' The system name is the second value of the ProjCode record, and DwgCodeGet reads the
        ' same name back.
        Using Buf As ResultBuffer = SupExtDatabase.XRecordGet(SupExtDatabase.ActDbs, "MapWorks", "ProjCode")
            Assert.NotNull(Buf)
            Assert.Equal("TX83-CF", CStr(Buf.AsArray()(1).Value))
        End Using
        Assert.Equal("TX83-CF", Project.DwgCodeGet())
    End Sub

    <Fact>
    Public Sub PrjObjTrnMovesModelSpaceObjectsIntoTheTargetSystem()
        PrjKit.Drawing("")
        ' Vertices are given in degrees as longitude, latitude. The drawing itself has no system.
        PrjKit.Add(PrjKit.Pline(False, -93.0, 45.0, -92.873, 45.063))
        ShownDialog(Sub() Application.ShowModalDialog(New PrjObjectTran),
            Sub(f)
                Find(Of TextBox)(f, "SrcTxt").Text = "LL84"
                Find(Of TextBox)(f, "TarTxt").Text = "UTM84-15N"
                Find(Of RadioButton)(f, "EndNon").Checked = True
                Find(Of Button)(f, "MdlSel").PerformClick()
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
        Dim Pln As Polyline = PrjKit.Entities().OfType(Of Polyline)().Single()
        Near(500000.0, Pln.GetPoint3dAt(0).X, 0.5)
        Near(4982950.4, Pln.GetPoint3dAt(0).Y, 0.5)
        ' The second vertex is about 10 km east, hence the loose 100 m tolerance.
        Near(510000.0, Pln.GetPoint3dAt(1).X, 100.0)
    End Sub

    <Fact>
    Public Sub PrjCrdEntConvertsATypedLatLonIntoTheTargetSystem()
        PrjKit.Drawing("")
        Dim Grd As DataGridView = Nothing
        ShownDialog(Sub() Application.ShowModalDialog(New PrjCoordEntry),
            Sub(f)
                Find(Of TextBox)(f, "SrcTxt").Text = "LL84"
                Find(Of TextBox)(f, "TarTxt").Text = "UTM84-15N"
                ' PerformClick on a radio button checks it and raises its events, as a user's
                ' click would.
                Find(Of RadioButton)(f, "Entry3").PerformClick()
                Find(Of TextBox)(f, "EntOne").Text = "45"
                Find(Of TextBox)(f, "EntTwo").Text = "-93"
                Find(Of Button)(f, "PrcEnt").PerformClick()
                Grd = Find(Of DataGridView)(f, "ResGrd")
            End Sub)
        ' The last row that is not the grid's new-row placeholder. Cells 3, 4 and 5 hold the
        ' target system, northing and easting.
        Dim Row As DataGridViewRow = Grd.Rows.Cast(Of DataGridViewRow)().Last(Function(r) Not r.IsNewRow)
        Assert.Equal("UTM84-15N", CStr(Row.Cells(3).Value))
        Near(4982950.4, CDbl(Row.Cells(4).Value), 0.5)
        Near(500000.0, CDbl(Row.Cells(5).Value), 0.01)
    End Sub

    <Fact>
    Public Sub PrjCrdEntReportsATypedLatitudeThatIsNoNumberAndAddsNoRow()
        PrjKit.Drawing("")
        Dim Rows As Integer = -1
        ShownDialog(Sub() Application.ShowModalDialog(New PrjCoordEntry),
            Sub(f)
                Find(Of TextBox)(f, "SrcTxt").Text = "LL84"
                Find(Of TextBox)(f, "TarTxt").Text = "UTM84-15N"
                Find(Of RadioButton)(f, "Entry3").PerformClick()
                ' "45 north" is no number, so no row may appear.
                Find(Of TextBox)(f, "EntOne").Text = "45 north"
                Find(Of TextBox)(f, "EntTwo").Text = "-93"
                Find(Of Button)(f, "PrcEnt").PerformClick()
                Rows = Find(Of DataGridView)(f, "ResGrd").Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow)
            End Sub)
        Assert.Equal(0, Rows)
    End Sub

    <Fact>
    Public Sub PrjExlPrcConvertsTheRowsOfTheRunningSpreadsheet()
        PrjKit.Drawing("")
        ' Late-bound automation of the running spreadsheet. Column A holds latitude and column B
        ' longitude in row 2.
        Dim Xls As Object = CreateObject("Excel.Application")
        Xls.Cells(2, 1).Value = 45.0 : Xls.Cells(2, 2).Value = -93.0
        ShownDialog(Sub() Application.ShowModalDialog(New PrjExcelParse),
            Sub(f)
                Find(Of TextBox)(f, "SrcTxt").Text = "LL84"
                Find(Of TextBox)(f, "TarTxt").Text = "UTM84-15N"
                ' Source columns A and B are read, and results go to C (northing) and D (easting),
                ' only for row 2 as RowBeg/RowEnd set.
                Find(Of ComboBox)(f, "SrcNor").Text = "A" : Find(Of ComboBox)(f, "SrcEas").Text = "B"
                Find(Of ComboBox)(f, "TarNor").Text = "C" : Find(Of ComboBox)(f, "TarEas").Text = "D"
                Find(Of TextBox)(f, "RowBeg").Text = "2" : Find(Of TextBox)(f, "RowEnd").Text = "2"
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
        Near(4982950.4, CDbl(Xls.Cells(2, 3).Value), 0.5)
        Near(500000.0, CDbl(Xls.Cells(2, 4).Value), 0.01)
    End Sub

    <Fact>
    Public Sub PrjFndSysListsTheSystemsHoldingAPointAndAssignsTheChosenOne()
        PrjKit.Drawing("")
        ' 6 is meters among AutoCAD's INSUNITS codes.
        Application.SetSystemVariable("INSUNITS", 6)
        Dim Found As New List(Of String)
        ShownDialog(Sub() Application.ShowModalDialog(New PrjFindSystem),
            Sub(f)
                PrjKit.Tool(Of ToolStripTextBox)(f, "HorTxt").Text = "500000"
                PrjKit.Tool(Of ToolStripTextBox)(f, "VerTxt").Text = "4982950"
                PrjKit.ClickTool(f, "PrcDat")
                Dim Grd As DataGridView = Find(Of DataGridView)(f, "ResGrd")
                For Each Row As DataGridViewRow In Grd.Rows
                    If Not Row.IsNewRow Then Found.Add(CStr(Row.Cells(0).Value))
                Next
                ' Selects the first listed system, UTM83-14, before Accept assigns it. The form is
                ' then closed explicitly.
                Grd.CurrentCell = Grd(0, 0)
                Grd.Rows(0).Selected = True
                PrjKit.ClickTool(f, "Accept")
                f.Close()
            End Sub)
        Assert.Equal({"UTM83-14", "UTM83-15", "UTM84-15N"}, Found.ToArray())
        Using Buf As ResultBuffer = SupExtDatabase.XRecordGet(SupExtDatabase.ActDbs, "MapWorks", "ProjCode")
            Assert.Equal("UTM83-14", CStr(Buf.AsArray()(1).Value))
        End Using
        Assert.Equal("UTM83-14", Project.DwgCodeGet())
    End Sub

    <Fact>
    Public Sub PrjGtfImpDrawsStopsAndShapesInTheDrawingSystem()
        PrjKit.Drawing("UTM84-15N")
        ' TempPath is called only for its folder, and it removes a stale stops.txt.
        Dim Dir As String = Path.GetDirectoryName(PrjKit.TempPath("stops.txt"))
        ' stop_name is quoted, so the reader must handle quoted fields.
        File.WriteAllLines(Path.Combine(Dir, "stops.txt"), {"stop_id,stop_code,stop_name,stop_lat,stop_lon", "S1,101,""Main St"",45.0,-93.0"})
        File.WriteAllLines(Path.Combine(Dir, "shapes.txt"), {"shape_id,shape_pt_lat,shape_pt_lon,shape_pt_sequence", "R1,45.0,-93.0,1", "R1,45.063,-92.873,2"})
        ShownDialog(AddressOf PrjCmdUtils.GtfsImport, Sub(f) PrjKit.AnswerFolder(f, Dir))
        Dim Route As Polyline = PrjKit.Entities().OfType(Of Polyline)().Single()
        Near(500000.0, Route.GetPoint3dAt(0).X, 0.5)
        Near(4982950.4, Route.GetPoint3dAt(0).Y, 0.5)
        ' The stop is the only entity that is no polyline. Its DSMW_XDATA keeps the stop_id as
        ' STOP_ID.
        Dim Stop1 As Entity = PrjKit.Entities().Single(Function(e) Not TypeOf e Is Polyline)
        Assert.Equal("S1", SupExtEntity.GetExtended(Stop1, "DSMW_XDATA")("STOP_ID"))
    End Sub

    <Fact>
    Public Sub PrjGtfExpWritesShapesInLatLon()
        PrjKit.Drawing("UTM84-15N")
        Dim Hnd As String = PrjKit.Add(PrjKit.Pline(False, 500000, 4982950.4, 510000, 4990000))
        Dim Shp As String = PrjKit.TempPath("shapes.txt")
        ShownDialog(AddressOf PrjCmdUtils.GtfsExport, Sub(f) PrjKit.AnswerFolder(f, Path.GetDirectoryName(Shp)), {"all"})
        Dim Lines As String() = File.ReadAllLines(Shp)
        Assert.Equal("shape_id,shape_pt_lon,shape_pt_lat,shape_pt_sequence", Lines(0))
        Dim Fld As String() = Lines(2).Split(","c)
        Assert.Equal(Hnd.ToUpper(), Fld(0))
        Near(-92.873, CDbl(Fld(1)), 0.001)
        Near(45.063, CDbl(Fld(2)), 0.001)
        Assert.Equal("2", Fld(3))
    End Sub

    <Fact>
    Public Sub PrjAltLstCopiesTheVerticesInBothSystems()
        PrjKit.Drawing("UTM84-15N")
        ' A closed triangle with 100 m legs east and then north.
        Dim Par As String = PrjKit.Add(PrjKit.Pline(True, 500000, 4982950, 500100, 4982950, 500100, 4983050))
        Dim Rep As String = ""
        ' Nested, so both settings sections are restored whatever happens inside.
        PrjKit.KeepSettings("PrjAltCrd", {"AltSys"}, {"LL84"},
            Sub() PrjKit.KeepSettings("PrjAltLst", {"ElvTog", "DegDms"}, {"False", "False"},
                Sub()
                    DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjAltCrd", "AltSys", "LL84")
                    DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjAltLst", "ElvTog", False)
                    DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjAltLst", "DegDms", False)
                    PtDialog(New PrjAltList,
                             Sub(f)
                                 ' SelObj takes the polyline handed to the dialog, and TbrCpy puts
                                 ' the report on the clipboard.
                                 PrjKit.ClickTool(f, "SelObj")
                                 PrjKit.ClickTool(f, "TbrCpy")
                                 Rep = Clipboard.GetText()
                             End Sub, {Par})
                End Sub))
        ' 500000,4982950 is 44°59'59.987" N 93° W; 100 m east there is 0.00126879° of longitude.
        Dim Lin As String() = Rep.Split({vbCrLf}, StringSplitOptions.None)
        ' SkipWhile drops anything ahead of the header. Degrees carry eight decimals and metres
        ' two.
        Assert.Equal({"Vertex" & vbTab & "Northing" & vbTab & "Easting" & vbTab & "Latitude" & vbTab & "Longitude",
                      "1" & vbTab & "4982950.00" & vbTab & "500000.00" & vbTab & "44.99999640" & vbTab & "-93.00000000",
                      "2" & vbTab & "4982950.00" & vbTab & "500100.00" & vbTab & "44.99999639" & vbTab & "-92.99873121",
                      "3" & vbTab & "4983050.00" & vbTab & "500100.00" & vbTab & "45.00089658" & vbTab & "-92.99873119"}, Lin.SkipWhile(Function(l) Not l.StartsWith("Vertex")))
    End Sub

    <Fact>
    Public Sub PrjAltSysRemembersTheAlternateSystemAndTemplates()
        PrjKit.Drawing("")
        ' \P is MText's paragraph break, so the default template puts N and E on separate lines.
        PrjKit.KeepSettings("PrjAltCrd", {"AltSys", "PlnTpl"}, {"LL84", "N:<Y>\PE:<X>"},
            Sub()
                ShownDialog(Sub() Application.ShowModalDialog(New PrjAltSysSet),
                    Sub(f)
                        Find(Of TextBox)(f, "SysNam").Text = "UTM83-15"
                        Find(Of TextBox)(f, "PlnTpl").Text = "N:<Y>" & vbCrLf & "E:<X>"
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
                Assert.Equal("UTM83-15", CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "AltSys", "")))
                Assert.Equal("N:<Y>\PE:<X>", CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "PlnTpl", "")))
            End Sub)
    End Sub

    <Fact>
    Public Sub PrjAltLblLabelsAPickedPointInTheAlternateSystem()
        PrjKit.Drawing("UTM84-15N")
        PrjKit.KeepSettings("PrjAltCrd", {"AltSys", "PlnTpl"}, {"LL84", "N:<Y>\PE:<X>"},
            Sub()
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjAltCrd", "AltSys", "TX83-CF")
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjAltCrd", "PlnTpl", "N:<Y>\PE:<X>")
                Behind(AddressOf PrjCmdUtils.AltLabels, "500000,4982950", "")
            End Sub)
        Dim Mrk As BlockReference = PrjKit.Entities().OfType(Of BlockReference)().Single()
        Dim Lbl As String = Nothing
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Lbl = SupExtBlockRef.GetAttributes(Mrk)("TEXT")
            Trn.Commit()
        End Using
        ' The expected values come from the same TransformPoint, so the test checks the template:
        ' northing after "N:", easting after "E:", joined by a literal \P.
        Dim Tx As Point3d = Project.TransformPoint("UTM84-15N", "TX83-CF", New Point3d(500000, 4982950, 0))
        Dim Got As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(Lbl, "^N:([\d.]+)\\PE:([\d.]+)$")
        Assert.True(Got.Success, Lbl)
        Near(Tx.Y, CDbl(Got.Groups(1).Value), 0.01)
        Near(Tx.X, CDbl(Got.Groups(2).Value), 0.01)
    End Sub

    ''' <summary>Writes a LandXML 1.2 file in meters holding the elements given.</summary>
    Private Shared Sub LandXml(fil As String, body As String)
        ' Declares metric meters, so coordinates are read without unit conversion.
        File.WriteAllText(fil, "<?xml version=""1.0""?>" & vbLf &
            "<LandXML xmlns=""http://www.landxml.org/schema/LandXML-1.2"" version=""1.2"">" &
            "<Units><Metric linearUnit=""meter"" areaUnit=""squareMeter"" volumeUnit=""cubicMeter""/></Units>" &
            "<Application name="""" desc="""" version="""" manufacturer="""" manufacturerURL="""" timeStamp=""""/>" &
            body & "</LandXML>")
    End Sub

    ''' <summary>PrjXmlFil: the LandXML file reprojected from LL84 to UTM84-15N into the target file.</summary>
    Private Shared Sub XmlFile(srcFil As String, tarFil As String)
        ShownDialog(Sub() Application.ShowModalDialog(New PrjLandXmlFile),
            Sub(f)
                Find(Of TextBox)(f, "SrcFil").Text = srcFil
                Find(Of TextBox)(f, "TarFil").Text = tarFil
                Find(Of TextBox)(f, "SrcCod").Text = "LL84"
                Find(Of TextBox)(f, "TarCod").Text = "UTM84-15N"
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub PrjXmlFilReprojectsTheCogoPointsOfALandXmlFile()
        PrjKit.Drawing("")
        Dim SrcFil As String = PrjKit.TempPath("site.xml")
        Dim TarFil As String = PrjKit.TempPath("site_utm.xml")
        ' CgPoint text is northing-first, here latitude, longitude, elevation. The output keeps
        ' that order, with elevation "250" written without ".0".
        LandXml(SrcFil, "<CgPoints><CgPoint name=""1"">45.0 -93.0 250.0</CgPoint></CgPoints>")
        XmlFile(SrcFil, TarFil)
        Dim Doc As New System.Xml.XmlDocument()
        Doc.Load(TarFil)
        Dim Nez As String() = Doc.GetElementsByTagName("CgPoint")(0).InnerText.Split(" "c)
        Near(4982950.4, CDbl(Nez(0)), 0.5)
        Near(500000.0, CDbl(Nez(1)), 0.01)
        Assert.Equal("250", Nez(2))
    End Sub

    <Fact>
    Public Sub PrjXmlFilKeepsDotDecimalsUnderACommaCulture()
        PrjKit.Drawing("")
        Dim SrcFil As String = PrjKit.TempPath("road.xml")
        Dim TarFil As String = PrjKit.TempPath("road_utm.xml")
        LandXml(SrcFil, "<CgPoints><CgPoint name=""1"">45.0 -93.0 250.5</CgPoint></CgPoints>" &
            "<Alignments><Alignment name=""A"" length=""100.5"" staStart=""0.0""><CoordGeom>" &
            "<Curve radius=""50.25""><Start>45.0 -93.0</Start><Center>45.0 -92.999</Center><End>45.001 -92.999</End></Curve>" &
            "</CoordGeom></Alignment></Alignments>")
        Dim Cul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE uses a comma as its decimal separator. The output must still use dots, and Finally
        ' restores the thread's culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            XmlFile(SrcFil, TarFil)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Cul
        End Try
        Dim Doc As New System.Xml.XmlDocument()
        Doc.Load(TarFil)
        ' Length and radius come out with dots and with their values unchanged.
        Assert.Equal("100.5", Doc.GetElementsByTagName("Alignment")(0).Attributes("length").Value)
        Assert.Equal("50.25", Doc.GetElementsByTagName("Curve")(0).Attributes("radius").Value)
        Dim Nez As String() = Doc.GetElementsByTagName("CgPoint")(0).InnerText.Split(" "c)
        Near(4982950.4, CDbl(Nez(0)), 0.5)
        Assert.Equal("250.5", Nez(2))
    End Sub

    ''' <summary>Defines the block TREE holding the entities given.</summary>
    Private Shared Sub TreeBlock(ParamArray ents As Entity())
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dim Tbl As BlockTable = CType(Trn.GetObject(SupExtDatabase.ActDbs.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim Def As New BlockTableRecord With {.Name = "TREE"}
            ' The new record is added to the block table and to the transaction before entities
            ' are appended to it.
            Tbl.Add(Def) : Trn.AddNewlyCreatedDBObject(Def, True)
            For Each Ent As Entity In ents
                Def.AppendEntity(Ent) : Trn.AddNewlyCreatedDBObject(Ent, True)
            Next
            Trn.Commit()
        End Using
    End Sub

    ''' <summary>PrjBlkPlc on the CSV file given, at scale 1 and rotation 0.</summary>
    Private Shared Sub PlaceBlocks(csvFil As String)
        ' The dialog's file picker is a dialog of its own, so the form is shown modeless here and
        ' only the picker is driven.
        Using Frm As New PrjBlkPlace
            ' Shown modeless, so the test can reach its controls after the picker closes. Using
            ' disposes the form at the end.
            Frm.Show()
            ' The file button opens the picker, and AnswerFile fills in and accepts the CSV path.
            ShownDialog(Sub() Find(Of Button)(Frm, "FilSel").PerformClick(), Sub(f) PrjKit.AnswerFile(f, csvFil))
            Find(Of ComboBox)(Frm, "BlkScl").Text = "1"
            Find(Of ComboBox)(Frm, "BlkRot").Text = "0"
            Find(Of Button)(Frm, "Accept").PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub PrjBlkPlcInsertsBlocksAtTheLatLonsOfACsvFile()
        PrjKit.Drawing("UTM84-15N")
        ' The attribute tag NAME matches the file's Name column, which supplies "Oak".
        TreeBlock(New Circle(Point3d.Origin, Vector3d.ZAxis, 1.0), New AttributeDefinition(Point3d.Origin, "", "NAME", "Name", ObjectId.Null))
        Dim CsvFil As String = PrjKit.TempPath("trees.csv")
        File.WriteAllLines(CsvFil, {"BlockName,Name,Lat,Long,Elev", "TREE,Oak,45.0,-93.0,250"})
        PlaceBlocks(CsvFil)
        Dim Ins As BlockReference = PrjKit.Entities().OfType(Of BlockReference)().Single()
        Assert.Equal("TREE", Ins.Name)
        Near(500000.0, Ins.Position.X, 0.01)
        Near(4982950.4, Ins.Position.Y, 0.5)
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Assert.Equal("Oak", SupExtBlockRef.GetAttributes(Ins)("NAME"))
            Trn.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub PrjBlkPlcKeepsTheBlockAndLayerColumnsItFoundInTheFile()
        PrjKit.Drawing("UTM84-15N")
        ' With no entities TREE is still defined, so the insert can find it.
        TreeBlock()
        ' The Area column sorts ahead of BlockName and Layer in the lists.
        Dim CsvFil As String = PrjKit.TempPath("trees_area.csv")
        File.WriteAllLines(CsvFil, {"Area,BlockName,Layer,Lat,Long,Elev", "7,TREE,TREES,45.0,-93.0,250"})
        PlaceBlocks(CsvFil)
        Dim Ins As BlockReference = PrjKit.Entities().OfType(Of BlockReference)().Single()
        ' Both the block and the layer come from their own columns, though Area comes first.
        Assert.Equal({"TREE", "TREES"}, {Ins.Name, Ins.Layer})
    End Sub

    <Fact>
    Public Sub PrjAltGrdDrawsTheAlternateSystemsGridAsABlock()
        PrjKit.Drawing("UTM84-15N")
        ShownDialog(Sub() Application.ShowModalDialog(New PrjAltGrid),
            Sub(f)
                ' Typed so that the box's Validated handler runs.
                PrjKit.TypeIn(f, "SysNam", "UTM83-15")
                Find(Of ComboBox)(f, "IntVal").SelectedItem = "100.0"
                Find(Of Button)(f, "CrdPik").PerformClick()
                PrjKit.ClickTool(f, "TbrSav")
                f.Close()
            End Sub, {"500010,4982910", "500290,4983190"})
        Dim Grd As BlockReference = PrjKit.Entities().OfType(Of BlockReference)().Single()
        Assert.Equal("ALTPROJGRIDS", Grd.Layer)
        Dim Lns As New List(Of Line)
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            For Each Id As ObjectId In CType(Trn.GetObject(Grd.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim Ln As Line = TryCast(Trn.GetObject(Id, OpenMode.ForRead), Line)
                If Ln IsNot Nothing Then Lns.Add(Ln)
            Next
            Trn.Commit()
        End Using
        ' The window snaps outward to the 100 m interval (500000-500300, 4982900-4983200) and each
        ' grid value gets a tick at both edges; the alternate system's northings lie within a few
        ' metres of the drawing's.
        Assert.Equal(16, Lns.Count)
        ' The 3 m tolerance allows for the alternate system's small offset from the drawing's
        ' coordinates.
        Assert.Contains(Lns, Function(l) Math.Abs(l.StartPoint.X - 500000.0) < 3.0 AndAlso Math.Abs(l.StartPoint.Y - 4983000.0) < 3.0)
        Assert.Contains(Lns, Function(l) Math.Abs(l.StartPoint.X - 500300.0) < 3.0 AndAlso Math.Abs(l.StartPoint.Y - 4983200.0) < 3.0)
    End Sub

End Class
