Imports System.Windows.Forms
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>
''' The jobs that are not behind the licence check, typed at the host's command line as a user
''' would, each on input made here.
''' </summary>
Public Class OpenJobsTests

    ' Adds the entities to model space of the current drawing; their handles, in order.
    Private Shared Function AddToModel(ParamArray ents As Entity()) As String()
        ' The entities go into the active document's database, the same one the typed commands
        ' later act on.
        Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim HndLst As New List(Of String)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite), BlockTableRecord)
            For Each Ent As Entity In ents
                Ms.AppendEntity(Ent)
                Tr.AddNewlyCreatedDBObject(Ent, True)
                ' Each handle is taken after AppendEntity has given the entity one in the
                ' database, and the tests pass these strings to commands as prompt answers.
                HndLst.Add(Ent.Handle.ToString())
            Next
            Tr.Commit()
        End Using
        Return HndLst.ToArray()
    End Function

    Private Shared Function TempFile(name As String, text As String) As String
        ' The fixed prefix and name mean a rerun overwrites the earlier file, so each run starts
        ' from the text given here.
        Dim FilNam As String = Path.Combine(Path.GetTempPath(), "ttx_open_" & name)
        File.WriteAllText(FilNam, text)
        Return FilNam
    End Function

    <Fact>
    Public Sub AppSetDiaOpensSettingsAndAcceptStoresThem()
        ' The current setting is read first so the dialog can flip it and the Finally block can
        ' put it back.
        Dim Before As Boolean = CBool(DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppPntSet", "DesReg", False))
        Dim Title As String = "", PntFol As String = ""
        Dim Output As String = ""
        Dim Shown As Type = ShownDialog(Sub() Output = Run("AppSetDia"),
                                        Sub(f)
                                            Title = f.Text
                                            PntFol = CType(Find(Of PropertyGrid)(f, "PrpGrd").SelectedObject, MapSetClass).GenPntFolValue
                                            ' Ticking the opposite of the stored value makes the
                                            ' check below prove that Accept wrote the box's state
                                            ' to the registry.
                                            Find(Of CheckBox)(f, "DesReg").Checked = Not Before
                                            Find(Of Button)(f, "Accept").PerformClick()
                                        End Sub)
        Try
            Assert.Equal(GetType(MapSetForm), Shown)
            ' The host echoes a failure as "; error" in the command output, so its absence shows
            ' the command ran through.
            Assert.DoesNotContain("; error", Output)
            Assert.StartsWith("MapWorks ", Title)
            Assert.Contains("(Units: ", Title)
            ' The point folder is the one the build ships beside TorneTix.dll.
            Assert.Equal(Path.GetDirectoryName(GetType(AppStartup).Assembly.Location) & "\Data\Points", PntFol)
            Assert.Equal(Not Before, CBool(DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppPntSet", "DesReg", Before)))
        Finally
            ' This restores the original value even when an assertion above throws, so other tests
            ' see the registry as it was.
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppPntSet", "DesReg", Before)
        End Try
    End Sub

    <Fact>
    Public Sub AppSetDiaShowsThePointSwitchesAndANewSessionLoadsTheTablesItWrote()
        For Each Key As String In {"DesReg", "PntFmt"}
            ' Both keys are set True before the dialog opens, and the dialog is expected to show
            ' the DesReg and AutTog boxes ticked from them.
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppPntSet", Key, True)
        Next
        Dim DatFol As String = MapDefault.GenDatFol
        Dim Ticked As Boolean() = Nothing
        ShownDialog(Sub() Run("AppSetDia"),
                    Sub(f)
                        Ticked = {Find(Of CheckBox)(f, "DesReg").Checked, Find(Of CheckBox)(f, "AutTog").Checked}
                        ' The data folder is pointed at a temporary directory, so the tables
                        ' written on Accept land there and not in the data folder beside the
                        ' build.
                        CType(Find(Of PropertyGrid)(f, "PrpGrd").SelectedObject, MapSetClass).GenDatFolValue = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ttx_open_data")).FullName
                        Find(Of DataGridView)(f, "DrtGrd").Rows.Add("TC", "TOP CURB")
                        ' This adds a point format for code CP whose layer is CONTROL, while the
                        ' row above adds a description that turns TC into TOP CURB.
                        Find(Of DataGridView)(f, "AutGrd").Rows.Add("CP", "", "CONTROL", "", "", "", "", "1", "0")
                        Find(Of Button)(f, "Accept").PerformClick()
                    End Sub)
        ' A new session: the plug-in loaded afresh, as the runner loads it, in a domain of its own.
        Dim Session As AppDomain = AppDomain.CreateDomain("Session", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            ' The callback runs inside the new domain, where the points and their lookup tables
            ' start empty and can only come from the files Accept wrote; the result comes back as
            ' one string through SetData.
            Session.DoCallBack(Sub()
                                   NewWithPoints("1,0,0,0,CP")
                                   AppDomain.CurrentDomain.SetData("Loaded", PtAt("1") & " / " & Points.FullDescParse("tc 5"))
                               End Sub)
            Assert.Equal({True, True}, Ticked)
            ' The CP point takes its format's layer; regular expressions ignore case, so "tc" is replaced too.
            Assert.Equal("0,0,0 CP CONTROL / TOP CURB 5", Session.GetData("Loaded"))
            Assert.Equal("Font Size", System.ComponentModel.TypeDescriptor.GetProperties(GetType(MapSetClass))("HtmFntSizValue").DisplayName)
        Finally
            ' Unloading the domain first drops its copy of the plug-in, and the rest resets this
            ' domain's data folder and tables and leaves both registry keys False.
            AppDomain.Unload(Session)
            MapDefault.GenDatFol = DatFol
            Points.DesDic.Clear() : Points.AutDic.Clear()
            For Each Key As String In {"DesReg", "PntFmt"}
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppPntSet", Key, False)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub AboutTorneTixShowsMachineKeyAndNoLicensedModule()
        Dim Mac As String = "", Modules As Integer = -1, Checked As Integer = -1
        Dim Shown As Type = ShownDialog(Sub() Run("AboutTorneTix"),
                                        Sub(f)
                                            Mac = Find(Of Label)(f, "PriMac").Text
                                            Dim ModLst As CheckedListBox = Find(Of CheckedListBox)(f, "ModLst")
                                            Modules = ModLst.Items.Count
                                            Checked = ModLst.CheckedItems.Count
                                            ' Closing the form ends the modal dialog so the
                                            ' command, and ShownDialog, can return.
                                            f.Close()
                                        End Sub)
        Assert.Equal(GetType(AppAbout), Shown)
        Assert.Equal(GetMacAddress(), Mac)
        Assert.Equal(7, Modules)
        ' Seven modules are listed and none is ticked, because no licence is present in the test
        ' run.
        Assert.Equal(0, Checked)
    End Sub

    <Fact>
    Public Sub AppShoHlpSaysTheHelpIsNotThere()
        ' Messages from the jobs carry the "DS> " prefix that the assertions match on.
        Assert.Contains("DS> Help [support] not available", Run("AppShoHlp"))
    End Sub

    <Fact>
    Public Sub GmClearClearsTheMarkersAndLeavesTheDrawing()
        Dim Edt As Autodesk.AutoCAD.EditorInput.Editor = NewDrawing().Editor
        Dim Hnd As String() = AddToModel(New Line(New Point3d(0, 0, 0), New Point3d(5, 5, 0)))
        ' A marker drawn as the jobs draw theirs.
        Behind(Sub() SupExtEditor.DrawLine(Edt, New Point3d(0, 5, 0), New Point3d(5, 0, 0), 1))
        Assert.NotEmpty(Edt.DrawnVectors)
        Dim Output As String = Run("GMCLEAR")
        Assert.DoesNotContain("; error", Output)
        Assert.Empty(Edt.DrawnVectors)
        ' LIST on the line's handle, with an empty answer to end selection, still finds the LINE,
        ' so the clear removed only the drawn vectors.
        Assert.Contains(Hnd(0) & " LINE", Run("LIST", Hnd(0), ""))
    End Sub

    <Fact>
    Public Sub GmCuiReloadsTheMenuGroupOnce()
        Start()
        ' Menu groups are matched on an upper-cased name, so a group loaded under any casing
        ' counts.
        Dim Loaded As Func(Of List(Of Object)) = Function() Application.MenuGroups.Cast(Of Object)().Where(Function(g) CStr(g.Name).ToUpper() = "MAPWORKS").ToList()
        Dim Before As Object = Loaded().Single()
        Dim Output As String = Run("GMCUI")
        Assert.DoesNotContain("; error", Output)
        Dim After As List(Of Object) = Loaded()
        Assert.Single(After)
        ' Exactly one group remains, but it is a different object from before, so the command
        ' unloaded the group and loaded it again rather than adding a second copy.
        Assert.NotSame(Before, After(0))
        Assert.EndsWith("MapWorks.cuix", CStr(After(0).MenuFileName))
    End Sub

    <Fact>
    Public Sub GmGetKeyShowsTheMachineAddress()
        Dim Caption As String = Nothing
        ShownDialog(Sub() Run("GMGETKEY"), Sub(f)
                                               Caption = f.Text
                                               f.Close()
                                           End Sub)
        ' The non-empty check keeps the equality below from passing on two empty strings.
        Assert.False(String.IsNullOrEmpty(GetMacAddress()))
        Assert.Equal(GetMacAddress(), Caption)
    End Sub

    <Fact>
    Public Sub TrmFxlCmdImportsLayersAndSymbolsOfTheFile()
        NewDrawing()
        Dim FxlFil As String = TempFile("defs.fxl",
            "<?xml version=""1.0""?><FeatureDefinition><LayerDefinitions>" &
            "<LayerDefinition><Name>TTX_FXL</Name><Color>FF0000</Color><LineStyleName>Solid</LineStyleName></LayerDefinition>" &
            "</LayerDefinitions><SymbolDefinitions><SymbolDefinition Name=""TTX_SYM""><Component>" &
            "<Line><Start X=""-1"" Y=""0""/><End X=""1"" Y=""0""/></Line>" &
            "<Arc><Location X=""0"" Y=""0""/><Radius>1</Radius><StartAngle>0</StartAngle><DeltaAngle>360</DeltaAngle></Arc>" &
            "</Component></SymbolDefinition></SymbolDefinitions></FeatureDefinition>")
        Dim Output As String = ""
        ShownDialog(Sub() Output = Run("TrmFxlCmd"), Sub(f) PickFile(f, FxlFil))
        ' The file defines one layer, one symbol and no keys, and the output counts each.
        Assert.Contains("DS> Imported 1 Layers, 1 Blocks, 0 Keys", Output)
        Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Lay As LayerTableRecord = CType(Tr.GetObject(CType(Tr.GetObject(Db.LayerTableId, OpenMode.ForRead), LayerTable)("TTX_FXL"), OpenMode.ForRead), LayerTableRecord)
            ' The layer colour FF0000 is read as red 255 and green 0.
            Assert.Equal(255, CInt(Lay.Color.Red))
            Assert.Equal(0, CInt(Lay.Color.Green))
            Dim Blk As BlockTableRecord = CType(Tr.GetObject(CType(Tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)("TTX_SYM"), OpenMode.ForRead), BlockTableRecord)
            Dim Kinds As List(Of String) = Blk.Cast(Of ObjectId)().Select(Function(i) Tr.GetObject(i, OpenMode.ForRead).GetType().Name).OrderBy(Function(n) n).ToList()
            ' The symbol's line stays a Line and its 360-degree arc becomes a Circle, so the
            ' sorted type names are Circle then Line.
            Assert.Equal({"Circle", "Line"}, Kinds)
            Tr.Commit()
        End Using
    End Sub

    ' Answers the file dialog as a user would: the file's path typed as its name, then Open.
    Private Shared Sub PickFile(dialog As Form, filNam As String)
        ' Only the dialog's combo boxes are searched; the one whose text holds no "*." pattern is
        ' the file-name box and not the filter box.
        Dim Boxes As List(Of Control) = dialog.Controls.Cast(Of Control)().Where(Function(c) c.GetType() Is GetType(ComboBox)).ToList()
        Boxes.First(Function(c) Not c.Text.Contains("*.")).Text = filNam
        CType(dialog.Controls.Cast(Of Control)().First(Function(c) TypeOf c Is Button AndAlso c.Text = "Open"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub PickTestNamesThePickedEntitysClass()
        NewDrawing()
        Dim Hnd As String() = AddToModel(New Circle(New Point3d(1, 1, 0), Vector3d.ZAxis, 2))
        Assert.Contains("""AcDbCircle"",""CIRCLE""", Run("PickTest", Hnd(0)))
    End Sub

    <Fact>
    Public Sub TestGmTakesTheVertexEditAndStopsAtZero()
        NewDrawing()
        Dim Pts As New Point3dCollection({New Point3d(0, 0, 1), New Point3d(10, 0, 2), New Point3d(20, 0, 3)})
        Dim Hnd As String() = AddToModel(New Polyline3d(Poly3dType.SimplePoly, Pts, False))
        ' The answers pick the polyline, its end vertices at z 1 and z 3, the Vertical option and
        ' a value of 0, which the job reports as nothing to do.
        Dim Output As String = Run("TestGM", Hnd(0), "0,0,1", "20,0,3", "Vertical", "0")
        Assert.Contains("DS> Value Zero, Nothing to Do !!!", Output)
        Assert.DoesNotContain("; error", Output)
    End Sub

    <Fact>
    Public Sub UpdSelLnkRewritesACoordinateLabel()
        PrjKit.Drawing("UTM84-15N")
        Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim Label As BlockReference = Nothing
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Apps As RegAppTable = CType(Tr.GetObject(Db.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            ' The application name must be registered in the RegApp table before XData that names
            ' it can be stored.
            If Not Apps.Has("DSMW_UPDATE") Then
                Dim App As New RegAppTableRecord With {.Name = "DSMW_UPDATE"}
                Apps.Add(App)
                Tr.AddNewlyCreatedDBObject(App, True)
            End If
            Dim Blocks As BlockTable = CType(Tr.GetObject(Db.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim Def As New BlockTableRecord With {.Name = "TTX_LABEL"}
            Dim DefId As ObjectId = Blocks.Add(Def)
            Tr.AddNewlyCreatedDBObject(Def, True)
            Dim Ms As BlockTableRecord = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite), BlockTableRecord)
            ' A label at easting 500000 on zone 15's central meridian (93 W), northing of 45 N.
            Label = New BlockReference(New Point3d(500000, 4982950.4, 0), DefId)
            Ms.AppendEntity(Label)
            Tr.AddNewlyCreatedDBObject(Label, True)
            Dim Att As New AttributeReference(Label.Position, "old", "TEXT", Db.Textstyle)
            Label.AttributeCollection.AppendAttribute(Att)
            Tr.AddNewlyCreatedDBObject(Att, True)
            ' Code 1001 names the application and the 1000 strings follow it; the last is the
            ' label template, and the check below expects its two tokens to become longitude and
            ' latitude to two decimals.
            Label.XData = New ResultBuffer(New TypedValue(1001, "DSMW_UPDATE"), New TypedValue(1000, "AC1"),
                                           New TypedValue(1000, "LL84"), New TypedValue(1000, "<XD> <YD>"))
            Tr.Commit()
        End Using
        Dim Output As String = Run("UpdSelLnk")
        Assert.Contains("DS> Updating (1) Objects ... Done.", Output)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Att As AttributeReference = CType(Tr.GetObject(CType(Tr.GetObject(Label.ObjectId, OpenMode.ForRead), BlockReference).AttributeCollection(0), OpenMode.ForRead), AttributeReference)
            ' The label's position in zone 15N converts to -93.00 45.00, which replaces the
            ' attribute's old text.
            Assert.Equal("-93.00 45.00", Att.TextString)
            Tr.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub DsFigSrfGradeSetsElevationsAlongTheFigure()
        NewDrawing()
        Dim Pts As New Point3dCollection({New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(40, 0, 0)})
        Dim Fig As New Polyline3d(Poly3dType.SimplePoly, Pts, False)
        Dim Hnd As String() = AddToModel(Fig)
        ' Whole figure (Enter, Enter), from 10 at the start to 14 at the end.
        Dim Output As String = Run("DS_FIGSRFGRADE", Hnd(0), "Elevations", "", "", "10", "14")
        Assert.DoesNotContain("; error", Output)
        Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Pl As Polyline3d = CType(Tr.GetObject(Fig.ObjectId, OpenMode.ForRead), Polyline3d)
            Dim Elevs As List(Of Double) = Pl.Cast(Of ObjectId)().Select(Function(i) CType(Tr.GetObject(i, OpenMode.ForRead), PolylineVertex3d).Position.Z).ToList()
            ' Rounding to six places absorbs floating error in the interpolated middle value.
            Assert.Equal({10.0, 11.0, 14.0}, Elevs.Select(Function(z) Math.Round(z, 6)))
            Tr.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub DsmwMakeTinBuildsASurfaceFromAPointFile()
        NewDrawing()
        ' A 3 by 3 grid on the plane z = 100 + 0.1 x + 0.2 y.
        Dim Lines As New List(Of String)
        For X As Integer = 0 To 20 Step 10
            For Y As Integer = 0 To 20 Step 10
                Lines.Add(String.Format("{0},{1},{2}", X, Y, 100 + 0.1 * X + 0.2 * Y))
            Next
        Next
        Dim PntFil As String = TempFile("grid.xyz", String.Join(vbLf, Lines) & vbLf)
        ' The Lisp call takes a list of point files, the surface name and the lower-left and
        ' upper-right corners of the area to keep; output ending in T is Lisp true.
        Dim Output As String = Run("(dsmw_maketin '(""" & PntFil & """) ""TTXSURF"" '(-5 -5) '(25 25))")
        Assert.EndsWith("T", Output.Trim())
        Assert.Equal("TIN", Surfaces.GetNameDict()("TTXSURF"))
        Assert.True(Surfaces.Activate("TTXSURF"))
        ' Nine grid points form four cells of two triangles each, which makes 8.
        Assert.Equal(8, Surfaces.GetTriangles("TTXSURF").Count)
        ' The points lie on one plane, so linear interpolation at (7,13) gives exactly 100 + 0.7 +
        ' 2.6 = 103.3.
        Assert.Equal(100 + 0.1 * 7 + 0.2 * 13, Surfaces.ElevAtPoint(New Point3d(7, 13, 0), "TTXSURF"), 6)
    End Sub

    <Fact>
    Public Sub DsmwMakeTinAnswersNilWithoutPoints()
        NewDrawing()
        Dim PntFil As String = TempFile("few.xyz", "0,0,1" & vbLf & "10,0,2" & vbLf & "0,10,3" & vbLf)
        Dim Missing As String = Path.Combine(Path.GetTempPath(), "ttx_open_missing.xyz")
        ' The file is deleted first so that the path really names no file.
        File.Delete(Missing)
        ' A file that is not there is dropped; corners that hold none of the points clip them all.
        Assert.EndsWith("nil", Run("(dsmw_maketin '(""" & Missing & """) ""TTXNONE"" '(-5 -5) '(25 25))").Trim())
        Assert.EndsWith("nil", Run("(dsmw_maketin '(""" & PntFil & """) ""TTXNONE"" '(100 100) '(200 200))").Trim())
        ' Neither failed call leaves a TTXNONE surface behind.
        Assert.False(Surfaces.GetNameDict().ContainsKey("TTXNONE"))
    End Sub

    <Fact>
    Public Sub UpdSelLnkWithNothingTaggedSaysSo()
        NewDrawing()
        AddToModel(New Line(New Point3d(0, 0, 0), New Point3d(1, 1, 0)))
        ' The line carries no DSMW_UPDATE XData, so the command finds nothing to update.
        Assert.Contains("DS> No Updateable Objects Found !!!", Run("UpdSelLnk"))
    End Sub


    <Fact>
    Public Sub DsmwMakeTinBuildsASurfaceFromALasFileOfEveryClass()
        NewDrawing()
        Dim LasFil As String = Path.Combine(Path.GetTempPath(), "ttx_open_grid.las")
        Behind(Sub()
                   Using Wrt As New LidarWriter With {.CommandEcho = False}
                       For X As Integer = 0 To 20 Step 10
                           For Y As Integer = 0 To 20 Step 10
                               Wrt.SetPoint(X, Y, 100 + 0.1 * X + 0.2 * Y)
                               ' The column at x = 10 is class 6 and the rest are class 2; if
                               ' either class were dropped, fewer points and fewer than 8
                               ' triangles would remain.
                               Wrt.SetClass(If(X = 10, 6, 2))
                               Wrt.AddPoint()
                           Next
                       Next
                       Assert.True(Wrt.SaveAs(LasFil))
                   End Using
               End Sub)
        Assert.EndsWith("T", Run("(dsmw_maketin '(""" & LasFil & """) ""TTXLAS"" '(-5 -5) '(25 25))").Trim())
        Assert.True(Surfaces.Activate("TTXLAS"))
        Assert.Equal(8, Surfaces.GetTriangles("TTXLAS").Count)
    End Sub
End Class
