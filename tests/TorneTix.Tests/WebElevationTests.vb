Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The web elevation job (SurWebElv), its tiles fetched from the terrain-tile stand-in server.</summary>
Public Class WebElevationTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit disposes each test instance after its test, so the geographic coordinate system set by
    ''' PrjKit.Drawing does not carry over into later tests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Application.SetSystemVariable("CGEOCS", "")
    End Sub

    ''' <summary>The ground the stand-in server reports (its TileServer.Elevation).</summary>
    Friend Shared Function Ground(lon As Double, lat As Double) As Double
        ' The surface is linear in longitude and latitude, so it can be recomputed at any returned
        ' point.
        Return 1000.0 + 100.0 * lon + 150.0 * lat
    End Function

    <Fact>
    Public Sub SurWebElvTileWindowMakesPointsAtTheServedElevations()
        PrjKit.Drawing("UTM84-15N")
        Dim Port As Integer
        ' StartServer reports the port it listens on through Port, and the tile URL is then built
        ' from that port.
        Dim Srv As Process = StartServer("TerrainTiles.exe", Port)
        ' These settings are shared, so the Finally block puts them back and removes the temporary
        ' tile folder even if the dialog fails.
        Dim OldUrl As String = MapDefault.GenTilUrl, OldFol As String = MapDefault.GenWebFol
        Dim TilFol As String = Path.Combine(Path.GetTempPath(), "webelv_" & Guid.NewGuid().ToString("N"))
        Try
            MapDefault.GenTilUrl = "http://127.0.0.1:" & Port & "/terrarium/"
            MapDefault.GenWebFol = TilFol
            ShownDialog(Sub() Application.ShowModalDialog(New SurWebElev),
                Sub(f)
                    Find(Of RadioButton)(f, "TilMth").Checked = True
                    Find(Of ComboBox)(f, "TilZom").SelectedItem = "14"
                    Find(Of RadioButton)(f, "OutPts").Checked = True
                    Find(Of Button)(f, "TilPik").PerformClick()
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"500000,4983000", "500200,4983150"})
        Finally
            MapDefault.GenTilUrl = OldUrl
            MapDefault.GenWebFol = OldFol
            Srv.Kill() : Srv.WaitForExit()
            If Directory.Exists(TilFol) Then Directory.Delete(TilFol, True)
        End Try
        Dim Pts As List(Of DBPoint) = PrjKit.Entities().OfType(Of DBPoint)().ToList()
        ' Zoom 14 pixels are about 7 m apart here: the 200 x 150 m window holds some 600 of them.
        Assert.InRange(Pts.Count, 400, 900)
        For Each Pnt As DBPoint In Pts
            Assert.InRange(Pnt.Position.X, 499999.99, 500200.01)
            Assert.InRange(Pnt.Position.Y, 4982999.99, 4983150.01)
            ' Each point is converted back to longitude and latitude so its Z can be compared with
            ' Ground to within 0.01.
            Dim Geo As Point3d = Project.ToLatLon(New Point3d(Pnt.Position.X, Pnt.Position.Y, 0))
            Assert.InRange(Pnt.Position.Z, Ground(Geo.X, Geo.Y) - 0.01, Ground(Geo.X, Geo.Y) + 0.01)
        Next
    End Sub

End Class
