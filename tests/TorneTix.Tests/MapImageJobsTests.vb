Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The map-image jobs: tile images (ImgTmsTil) and web map images (ImgWmsGet) fetched from the
''' map-image stand-in server, and the slippy tile outlines (PrjSlpTil). PrjOsmVue and PrjGooMap
''' only open a browser on a web address: they talk to no server and are not run here.
''' </summary>
Public Class MapImageJobsTests
    Implements IDisposable

    Private Srv As Process
    Private Port As Integer

    Public Sub Dispose() Implements IDisposable.Dispose
        If Srv IsNot Nothing Then Srv.Kill() : Srv.WaitForExit()
        Application.SetSystemVariable("CGEOCS", "")
    End Sub

    ''' <summary>Starts the stand-in server on a free loopback port and waits until it listens.</summary>
    Private Sub StartServer()
        Srv = PluginHost.StartServer("MapImages.exe", Port)
    End Sub

    ''' <summary>The raster image the job inserted, its picture and the corners it spans in the drawing.</summary>
    Private Shared Function Inserted(ByRef pic As Bitmap) As Extents3d
        Dim Img As RasterImage = PrjKit.Entities().OfType(Of RasterImage)().Single()
        Dim Fil As String
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Fil = CType(Trn.GetObject(Img.ImageDefId, OpenMode.ForRead), RasterImageDef).SourceFileName
        End Using
        pic = New Bitmap(New MemoryStream(File.ReadAllBytes(Fil)))
        File.Delete(Fil)
        Dim Ori As CoordinateSystem3d = Img.Orientation
        Dim Ext As New Extents3d(Ori.Origin, Ori.Origin)
        For Each Pnt As Point3d In {Ori.Origin + Ori.Xaxis, Ori.Origin + Ori.Yaxis, Ori.Origin + Ori.Xaxis + Ori.Yaxis}
            Ext.AddPoint(Pnt)
        Next
        Return Ext
    End Function

    ''' <summary>The zoom 15 slippy tile (column, row) that holds the drawing point.</summary>
    Private Shared Function Tile(x As Double, y As Double) As Point
        Dim Geo As Point3d = Project.ToLatLon(New Point3d(x, y, 0))
        Dim Rad As Double = Geo.Y * Math.PI / 180.0
        Return New Point(CInt(Math.Floor((Geo.X + 180.0) / 360.0 * 32768)),
                         CInt(Math.Floor((1.0 - Math.Log(Math.Tan(Rad) + 1.0 / Math.Cos(Rad)) / Math.PI) / 2.0 * 32768)))
    End Function

    <Fact>
    Public Sub ImgTmsTilJoinsTheServedTilesIntoAnImageOverThePickedWindow()
        PrjKit.Drawing("UTM84-15N")
        SupExtDatabase.ActDbs.SaveAs(PrjKit.TempPath("tms.dwg"), DwgVersion.Current)
        StartServer()
        Dim OldFol As String = MapDefault.GenWebFol
        MapDefault.GenWebFol = Path.Combine(PrjKit.Folder, "tms" & Port)
        Directory.CreateDirectory(MapDefault.GenWebFol)
        Try
            CivDialogs(Sub() Application.ShowModalDialog(New ImgTmsTiles),
                Sub(f)
                    Find(Of TextBox)(f, "SrvCod").Text = "STB"
                    Find(Of TextBox)(f, "SrvUrl").Text = "http://127.0.0.1:" & Port & "/tile/[z]/[y]/[x].png"
                    Find(Of ComboBox)(f, "FilExt").Text = "PNG"
                    PrjKit.Tool(Of ToolStripComboBox)(f, "ZomLev").SelectedItem = 15
                    PrjKit.ClickTool(f, "WinPik")
                    PrjKit.ClickTool(f, "GenImg")
                    PrjKit.ClickTool(f, "ImgIns")
                End Sub, "500000,4983000", "501000,4983800")
        Finally
            Directory.Delete(MapDefault.GenWebFol, True)
            MapDefault.GenWebFol = OldFol
        End Try
        Dim Pic As Bitmap = Nothing
        Dim Ext As Extents3d = Inserted(Pic)
        ' Zoom 15 tiles are some 865 m wide here: the 1000 x 800 m window spans 2 or 3 of them each way.
        Dim Crn As Point() = {Tile(500000, 4983000), Tile(501000, 4983800), Tile(500000, 4983800), Tile(501000, 4983000)}
        Dim Win As New RowColWind With {.ColMin = Crn.Min(Function(c) c.X), .RowMin = Crn.Min(Function(c) c.Y)}
        Win.ColCnt = Crn.Max(Function(c) c.X) - Win.ColMin + 1 : Win.RowCnt = Crn.Max(Function(c) c.Y) - Win.RowMin + 1
        Assert.Equal(New Size(Win.ColCnt * 256, Win.RowCnt * 256), Pic.Size)
        Assert.InRange(Win.ColCnt * Win.RowCnt, 4, 9)
        For Row As Integer = 0 To Win.RowCnt - 1
            For Col As Integer = 0 To Win.ColCnt - 1
                Dim X As Integer = Win.ColMin + Col, Y As Integer = Win.RowMin + Row
                Assert.Equal(Color.FromArgb(255, (X * 37) Mod 256, (Y * 59) Mod 256, 150), Pic.GetPixel(Col * 256 + 128, Row * 256 + 128))
            Next
        Next
        ' The image covers the window, by no more than a tile (~865 m) beyond it on each side.
        Assert.InRange(Ext.MinPoint.X, 500000 - 900, 500000)
        Assert.InRange(Ext.MinPoint.Y, 4983000 - 900, 4983000)
        Assert.InRange(Ext.MaxPoint.X, 501000, 501000 + 900)
        Assert.InRange(Ext.MaxPoint.Y, 4983800, 4983800 + 900)
    End Sub

    <Fact>
    Public Sub ImgWmsGetInsertsTheMapOfTheCheckedLayersOverThePickedWindow()
        PrjKit.Drawing("UTM84-15N")
        StartServer()
        ' The server row a user adds to the shipped list, WebImgDat.xml in the data folder (see README).
        Dim XmlFil As String = MapDefault.GenDatFol & "\WebImgDat.xml"
        Dim Shipped As String = File.ReadAllText(XmlFil)
        Dim Dat As New DataSet()
        Dat.ReadXmlSchema(MapDefault.GenDatFol & "\WebImgDat.xsd") : Dat.ReadXml(XmlFil)
        Dim Url As String = "http://127.0.0.1:" & Port & "/wms?SERVICE=WMS&VERSION=1.3.0&REQUEST="
        Dat.Tables("WmsServers").Rows.Add("Stand-in", "Map images", Url & "GetCapabilities",
                     Url & "GetMap&LAYERS=[LayStr]&CRS=CRS:84&BBOX=[x1],[y1],[x2],[y2]&WIDTH=[ImgWid]&HEIGHT=[ImgHgt]&FORMAT=image/png", True, False)
        Dat.WriteXml(XmlFil)
        Dim Layers As New List(Of String)
        Try
            CivDialogs(Sub() Application.ShowModalDialog(New ImgWmsBuild),
                Sub(f)
                    PrjKit.Tool(Of ToolStripComboBox)(f, "WmsSrv").SelectedItem = "Stand-in"
                    PrjKit.ClickTool(f, "WinPik")
                    PrjKit.ClickTool(f, "WmsCap")
                    For Each Row As DataGridViewRow In Find(Of DataGridView)(f, "WmsGrd").Rows
                        Layers.Add(CStr(Row.Tag))
                        Row.Cells("LayTog").Value = CStr(Row.Tag) <> "parcels"
                    Next
                    PrjKit.Tool(Of ToolStripTextBox)(f, "WmsMax").Text = "400"
                    PrjKit.ClickTool(f, "WmsImg")
                    PrjKit.ClickTool(f, "ImgIns")
                End Sub, "500000,4983000", "500400,4983300")
        Finally
            File.WriteAllText(XmlFil, Shipped)
        End Try
        ' The capabilities' layers listed by title; the map paints the checked ones left to right in that order.
        Assert.Equal({"parcels", "roads", "water"}, Layers)
        Dim Pic As Bitmap = Nothing
        Dim Ext As Extents3d = Inserted(Pic)
        ' 400 pixels across the wider side, in degrees: 300 m of latitude to 400 m of longitude at 45 degrees north.
        Assert.Equal(400, Pic.Width)
        Assert.InRange(Pic.Height, 205, 220)
        Assert.Equal(Color.FromArgb(255, 60, 160, 60), Pic.GetPixel(100, Pic.Height \ 2))
        Assert.Equal(Color.FromArgb(255, 30, 90, 220), Pic.GetPixel(300, Pic.Height \ 2))
        Assert.Equal(500000, Ext.MinPoint.X, 2)
        Assert.Equal(4983000, Ext.MinPoint.Y, 2)
        Assert.Equal(500400, Ext.MaxPoint.X, 2)
        Assert.Equal(4983300, Ext.MaxPoint.Y, 2)
    End Sub

    <Fact>
    Public Sub PrjSlpTilOutlinesAndLabelsEachTileOfTheWindow()
        PrjKit.Drawing("UTM84-15N")
        PrjKit.KeepSettings("PrjSlpTil", {"ZomLvl"}, {"15"},
            Sub() Behind(AddressOf PrjCmdUtils.SlippyTiles, "500000,4983000", "501000,4983800", "15"))
        Dim Ply As List(Of Polyline) = PrjKit.Entities().OfType(Of Polyline)().ToList()
        Dim Txt As List(Of MText) = PrjKit.Entities().OfType(Of MText)().ToList()
        Assert.InRange(Ply.Count, 4, 9)
        Assert.Equal(Ply.Count, Txt.Count)
        Dim Cover As New Extents3d(Ply(0).GeometricExtents.MinPoint, Ply(0).GeometricExtents.MaxPoint)
        For I As Integer = 0 To Ply.Count - 1
            Assert.True(Ply(I).Closed)
            Assert.Equal(4, Ply(I).NumberOfVertices)
            Cover.AddExtents(Ply(I).GeometricExtents)
            ' Each label names the tile (slippy numbering) whose outline holds it.
            Dim Num As Point = Tile(Txt(I).Location.X, Txt(I).Location.Y)
            Assert.StartsWith("ROW: " & Num.Y & "\PCOL: " & Num.X & "\PLEV: 15\PTOP: ", Txt(I).Contents)
        Next
        Assert.True(Cover.MinPoint.X < 500000 AndAlso Cover.MinPoint.Y < 4983000 AndAlso Cover.MaxPoint.X > 501000 AndAlso Cover.MaxPoint.Y > 4983800)
    End Sub

End Class
