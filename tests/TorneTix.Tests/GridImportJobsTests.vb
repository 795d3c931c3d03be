Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The jobs that hand a file on to GDAL: a grid format the plug-in does not read itself (through
''' the DemZip helper it unpacks from SupportExec.bin) and a file geodatabase (through ogr2ogr).
''' </summary>
Public Class GridImportJobsTests

    <Fact>
    Public Sub SurFilCvtConvertsABilGridToCsvThroughTheHelper()
        NewDrawing()
        ' An ESRI .bil of the test plane: 3 columns by 2 rows of 10-unit cells, lower-left corner
        ' at 100,200, rows from the top, no no-data value named.
        Dim Dir As String = SdScratch()
        Dim Src As String = Path.Combine(Dir, "plane.bil"), Tar As String = Path.Combine(Dir, "plane.csv")
        File.WriteAllLines(Path.ChangeExtension(Src, "hdr"), {"BYTEORDER I", "LAYOUT BIL", "NROWS 2", "NCOLS 3", "NBANDS 1", "NBITS 32",
                                                           "PIXELTYPE FLOAT", "ULXMAP 105", "ULYMAP 215", "XDIM 10", "YDIM 10"})
        Using Bw As New BinaryWriter(File.Create(Src))
            For Each Y As Integer In {215, 205}
                For Each X As Integer In {105, 115, 125}
                    Bw.Write(CSng(SdPlane(X, Y)))
                Next
            Next
        End Using
        SdShown(Sub() AcApp.ShowModalDialog(New SurConvert),
                Sub(f)
                    Dim Tab As TabControl = Find(Of TabControl)(f, "TabCon")
                    Tab.SelectedTab = Tab.TabPages("CnvSng")
                    Find(Of RadioButton)(f, "TarCsv").Checked = True
                    Find(Of TextBox)(f, "SrcFil").Text = Src
                    Find(Of TextBox)(f, "TarFil").Text = Tar
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub)
        Dim Pts As List(Of Double()) = File.ReadAllLines(Tar).Select(Function(l) l.Split(","c).Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()).ToList()
        Assert.Equal(6, Pts.Count)
        Assert.Equal({105.0, 205.0}, Pts(0).Take(2))
        Assert.Equal({125.0, 215.0}, Pts(5).Take(2))
        Assert.All(Pts, Sub(p) Assert.Equal(SdPlane(p(0), p(1)), p(2), 4))
    End Sub

    <Fact>
    Public Sub MapFilGdbDrawsTheFeatureClassesOnPrefixedLayers()
        NewDrawing()
        Dim Dir As String = SdScratch()
        Dim Json As String = Path.Combine(Dir, "roads.geojson"), Gdb As String = Path.Combine(Dir, "city.gdb")
        File.WriteAllText(Json, "{""type"":""FeatureCollection"",""features"":[{""type"":""Feature"",""properties"":{""NAME"":""Main""}," &
                                """geometry"":{""type"":""LineString"",""coordinates"":[[10,20],[30,40],[50,20]]}}]}")
        Using Ogr As Process = Process.Start(New ProcessStartInfo("ogr2ogr", "-f OpenFileGDB """ & Gdb & """ """ & Json & """ -nln Roads") With {.UseShellExecute = False})
            Ogr.WaitForExit()
        End Using
        SdShown(Sub() AcApp.ShowModalDialog(New MapFileGdb),
                Sub(f)
                    SdRow(Of TextBox)(f, "Geodatabase:").Text = Gdb
                    SdRow(Of TextBox)(f, "Layer Prefix:").Text = "GDB-"
                    SdButtonOf(f, "Accept").PerformClick()
                End Sub)
        Dim Pln As Polyline = SdOfType(Of Polyline)().Single()
        Assert.Equal("GDB-Roads", Pln.Layer)
        Assert.Equal(3, Pln.NumberOfVertices)
        Assert.Equal(New Point2d(30, 40), Pln.GetPoint2dAt(1))
    End Sub

End Class
