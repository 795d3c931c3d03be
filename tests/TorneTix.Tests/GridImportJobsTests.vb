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
        Dim Pts As List(Of Double()) = ConvertToCsv(Src, Tar)
        Assert.Equal(6, Pts.Count)
        Assert.Equal({105.0, 205.0}, Pts(0).Take(2))
        Assert.Equal({125.0, 215.0}, Pts(5).Take(2))
        Assert.All(Pts, Sub(p) Assert.Equal(SdPlane(p(0), p(1)), p(2), 4))
    End Sub

    ' Converts Src to the CSV file Tar on SurConvert's single-file tab and reads its points back.
    Private Function ConvertToCsv(Src As String, Tar As String) As List(Of Double())
        SdShown(Sub() AcApp.ShowModalDialog(New SurConvert),
                Sub(f)
                    Dim Tab As TabControl = Find(Of TabControl)(f, "TabCon")
                    Tab.SelectedTab = Tab.TabPages("CnvSng")
                    Find(Of RadioButton)(f, "TarCsv").Checked = True
                    Find(Of TextBox)(f, "SrcFil").Text = Src
                    Find(Of TextBox)(f, "TarFil").Text = Tar
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub)
        Return File.ReadAllLines(Tar).Select(Function(l) l.Split(","c).Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()).ToList()
    End Function

    <Fact>
    Public Sub SurFilCvtReadsTheElevationsOfADtedFile()
        NewDrawing()
        ' A DTED level 0 cell of 3 longitude by 2 latitude lines every 30 seconds from 45N 93W,
        ' each column a data record of big-endian heights 100 + 10 * column + row.
        Dim Dir As String = SdScratch()
        Dim Src As String = Path.Combine(Dir, "cell.dt0"), Tar As String = Path.Combine(Dir, "cell.csv")
        Dim Dsi As Char() = ("DSI" & New String(" "c, 645)).ToCharArray()
        For Each Fld In {(186, "450000.0N"), (195, "0930000.0W"), (274, "0300"), (278, "0300"), (282, "0002"), (286, "0003")}
            Fld.Item2.CopyTo(0, Dsi, Fld.Item1 - 1, Fld.Item2.Length)
        Next
        Using Bw As New BinaryWriter(File.Create(Src))
            Bw.Write(System.Text.Encoding.ASCII.GetBytes("UHL1" & New String(" "c, 76) & New String(Dsi) & New String(" "c, 2700)))
            For Col As Integer = 0 To 2
                Bw.Write(New Byte() {&HAA, 0, 0, CByte(Col), 0, CByte(Col), 0, 0})
                For Row As Integer = 0 To 1
                    Bw.Write(New Byte() {0, CByte(100 + 10 * Col + Row)})
                Next
                Bw.Write(New Byte(3) {})
            Next
        End Using
        Dim Pts As List(Of Double()) = ConvertToCsv(Src, Tar)
        Assert.Equal({100.0, 101.0, 110.0, 111.0, 120.0, 121.0}, Pts.Select(Function(p) p(2)).OrderBy(Function(z) z))
        Assert.Equal(2 / 120.0, Pts.Max(Function(p) p(0)) - Pts.Min(Function(p) p(0)), 6)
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
