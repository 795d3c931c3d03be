Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' More projection, map, image, storm-water, bore and profile jobs, each run as its command runs
''' it behind the licence check.
''' </summary>
Public Class MapMoreJobsTests

    ''' <summary>
    ''' Passes when actual lies within tol of expected on either side, and the failure message shows
    ''' both values so a wrong coordinate can be read off directly.
    ''' </summary>
    Private Shared Sub Near(expected As Double, actual As Double, tol As Double)
        Assert.True(Math.Abs(expected - actual) <= tol, "expected " & expected & " got " & actual)
    End Sub

    <Fact>
    Public Sub PrjAltUdpStoresAPointsCoordinatesInTheAlternateSystem()
        ' Easting 500000 lies on zone 15N's central meridian of 93 W, and northing 4982950 lies
        ' near latitude 45 N, so the alternate geographic values should come out as 45 and -93.
        PointDrawing.NewWithPoints("1,500000,4982950,250,PIN")
        PrjKit.Assign("UTM84-15N")
        Dim Pnt As SurveyPoint = Nothing
        ' The answers name the alternate system and decline elevation, so the checks below find
        ' northing and easting keys prefixed with LL84 but no elevation key.
        PrjKit.KeepSettings("PrjAltUdp", {"AltSys", "IncElv"}, {"", "No"},
            Sub() Behind(AddressOf PrjCmdUtils.AltPointUdp, "ll84", "No", "All"))
        PointDrawing.PtTrans(Sub() Pnt = Points.GetAll().Single())
        Near(45.0, CDbl(Pnt.Extended("LL84_Northing")), 0.00001)
        Near(-93.0, CDbl(Pnt.Extended("LL84_Easting")), 0.00001)
        Assert.False(Pnt.Extended.ContainsKey("LL84_Elevation"))
    End Sub

    <Fact>
    Public Sub PrjExtOptSetsTheSystemOfADrawingFile()
        PrjKit.Drawing("")
        Dim DwgFil As String = PrjKit.TempPath("extern.dwg")
        ' A new empty drawing saved to disk gives the command an external file to stamp, and that
        ' file is never opened in the editor.
        Using Dbs As New Database(True, True)
            Dbs.SaveAs(DwgFil, DwgVersion.Current)
        End Using
        PrjKit.KeepSettings("PrjSetDwg", {"PriOpt"}, {"Set"},
            Sub() ShownDialog(AddressOf PrjCmdUtils.SetExternalDwgs, Sub(f) PrjKit.AnswerFile(f, DwgFil), {"Set", "TX83-CF"}))
        Using Dbs As New Database(False, True)
            Dbs.ReadDwgFile(DwgFil, FileOpenMode.OpenForReadAndAllShare, True, "")
            Using Trn As Transaction = Dbs.TransactionManager.StartTransaction()
                Using Buf As ResultBuffer = SupExtDatabase.XRecordGet(Dbs, "MapWorks", "ProjCode")
                    ' The second value of the record is the system code, the same layout the
                    ' harvest test writes by hand.
                    Assert.Equal("TX83-CF", CStr(Buf.AsArray()(1).Value))
                End Using
                Trn.Commit()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PrjMrkCmdAddsAGeoMarkerAtEachVertex()
        PrjKit.Drawing("UTM84-15N")
        PrjKit.Add(PrjKit.Pline(False, 500000, 4982950, 500100, 4983000))
        ' The polyline has two vertices, so exactly two markers are expected, one on each vertex
        ' at z 0.
        Behind(AddressOf PrjCmdUtils.GeoMrkCmds, "Add", "all")
        Dim Mrk As List(Of BlockReference) = PrjKit.Entities().OfType(Of BlockReference)().ToList()
        Assert.Equal({"POSITIONMARKER", "POSITIONMARKER"}, Mrk.Select(Function(b) b.Name).ToArray())
        Assert.Equal({New Point3d(500000, 4982950, 0), New Point3d(500100, 4983000, 0)}, Mrk.Select(Function(b) b.Position).ToArray())
    End Sub

    <Fact>
    Public Sub PrjDwgHarWritesTheSystemAndExtentsOfTheDrawingsInAFolder()
        PrjKit.Drawing("")
        Dim Dir As String = Path.Combine(PrjKit.Folder, "harvest")
        Directory.CreateDirectory(Dir)
        Dim DwgFil As String = Path.Combine(Dir, "site.dwg")
        Using Dbs As New Database(True, True)
            Using Trn As Transaction = Dbs.TransactionManager.StartTransaction()
                Dim Mdl As BlockTableRecord = CType(Trn.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Dbs), OpenMode.ForWrite), BlockTableRecord)
                Dim Ln As New Line(New Point3d(100, 200, 0), New Point3d(300, 250, 0))
                Mdl.AppendEntity(Ln) : Trn.AddNewlyCreatedDBObject(Ln, True)
                ' Group code 1000 holds strings, and the record goes under the same dictionary and
                ' key that the set-system test reads back.
                Using Buf As New ResultBuffer(New TypedValue(1000, "7.0"), New TypedValue(1000, "TX83-CF"))
                    SupExtDatabase.XRecordSet(Dbs, "MapWorks", "ProjCode", Buf)
                End Using
                Trn.Commit()
            End Using
            ' Recomputes the extents from the line before saving, so the file carries 100,200 to
            ' 300,250 as its limits.
            Dbs.UpdateExt(True)
            Dbs.SaveAs(DwgFil, DwgVersion.Current)
        End Using
        Dim CsvFil As String = PrjKit.TempPath("harvest.csv")
        ShownDialog(Sub() Application.ShowModalDialog(New PrjDwgHarvest),
            Sub(f)
                Find(Of RadioButton)(f, "OptFol").Checked = True
                Find(Of TextBox)(f, "FolNam").Text = Dir
                Find(Of RadioButton)(f, "TarCsv").Checked = True
                Find(Of CheckBox)(f, "TarRun").Checked = False
                Find(Of TextBox)(f, "TarFil").Text = CsvFil
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
        Dim Lines As String() = File.ReadAllLines(CsvFil)
        Assert.Equal("Name,CrdSys,MinNor,MinEas,MinElv,MaxNor,MaxEas,MaxElv,Properties", Lines(0))
        ' Northing is Y and easting is X, so the line from (100,200) to (300,250) gives MinNor
        ' 200, MinEas 100, MaxNor 250 and MaxEas 300 with zero elevations, after the quoted path
        ' and code.
        Assert.StartsWith("""" & DwgFil & """,""TX83-CF"",200,100,0,250,300,0,", Lines(1))
    End Sub

    <Fact>
    Public Sub ImgPltRasPlotsEachLayoutWithAWorldFile()
        PrjKit.Drawing("")
        ' The output folder, with a trailing separator, is the one TempPath uses, so Layout1.png
        ' and its Layout1.pgw land where the checks look.
        Dim Dir As String = Path.GetDirectoryName(PrjKit.TempPath("Layout1.png")) & Path.DirectorySeparatorChar
        Dim WldFil As String = PrjKit.TempPath("Layout1.pgw")
        Dim Res As Object = Nothing
        ShownDialog(Sub() Application.ShowModalDialog(New ImgPltRasters),
            Sub(f)
                Find(Of Label)(f, "OutFol").Text = Dir
                Find(Of CheckBox)(f, "OutRep").Checked = False
                Dim Grd As DataGridView = Find(Of DataGridView)(f, "PrcGrd")
                Find(Of Button)(f, "Accept").PerformClick()
                ' This is read after the click, once Accept has run the plot, from the result
                ' column of the first grid row.
                Res = Grd.Item("ResCol", 0).Value
            End Sub)
        Assert.Equal("Plot File Complete", Res)
        Dim Wld As String() = File.ReadAllLines(WldFil)
        ' A world file has six lines: the first is the pixel width in drawing units and the fourth
        ' is the pixel height, which is negative because image rows run downward.
        Assert.Equal(6, Wld.Length)
        Near(12.0 / 2400.0, CDbl(Wld(0)), 0.0000001)
        Near(-9.0 / 1800.0, CDbl(Wld(3)), 0.0000001)
    End Sub

End Class
