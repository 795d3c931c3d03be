Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports TorneTix
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The web data jobs (geocoding, GNIS places, OSM import, grid web elevations), their services
''' answered by the GeoServices stand-in, started for each test on a free loopback port.
''' </summary>
Public Class GeoServiceJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own instance, since xUnit makes one per test. Each therefore starts its
    ''' own GeoServices process, and Dispose ends it.
    ''' </summary>
    Private ReadOnly Srv As Process
    Private ReadOnly Url As String

    Public Sub New()
        Dim Port As Integer
        ' Port, which is read after this call, is the loopback port the server listens on, and the
        ' service URL is built from it.
        Srv = StartServer("GeoServices.exe", Port)
        Url = "http://127.0.0.1:" & Port & "/"
        PrjKit.Drawing("UTM84-15N")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is killed and waited for, so its port and process are gone before the next
        ' test starts another. CGEOCS is then cleared so the next test's drawing starts without
        ' the coordinate system.
        Srv.Kill() : Srv.WaitForExit()
        Application.SetSystemVariable("CGEOCS", "")
    End Sub

    ''' <summary>The ground the stand-in reports (its GeoServer.Elevation).</summary>
    Private Shared Function Ground(geo As Point3d) As Double
        ' The elevation is a plane in longitude and latitude. For example, (-92.99, 45.01) gives
        ' 1000 − 9299 + 6751.5 = −1547.5.
        Return 1000.0 + 100.0 * geo.X + 150.0 * geo.Y
    End Function

    ''' <summary>Runs the job with the service setting of the section pointed at the stand-in.</summary>
    Private Sub Served(section As String, key As String, oldUrl As String, job As Action)
        ' The service URL is written inside the action given to KeepSettings, together with the
        ' key's usual value, so the job runs only while the key points at the local server.
        PrjKit.KeepSettings(section, {key}, {oldUrl},
            Sub()
                GenRegistry.RegPutValue("MapWorks", section, key, Url)
                job()
            End Sub)
    End Sub

    <Fact>
    Public Sub PrjGeoCodMarksTheFoundAddressAndTheAddressOfAPickedPoint()
        ' DrwPnt is set outside Served, so the geocoding job draws a marker for each address it
        ' finds.
        GenRegistry.RegPutValue("MapWorks", "PrjGeoCod", "DrwPnt", "Yes")
        Served("PrjGeoCod", "SrvUrl", "https://nominatim.openstreetmap.org/",
               Sub() Behind(AddressOf PrjCmdUtils.GeoCoding, "Forward", "1200 5th Street", "Reverse", "500950,4983500", "eXit"))
        Dim Mrk As New List(Of GeoMarker.MarkerData)
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Mrk = PrjKit.Entities().OfType(Of BlockReference)().Select(Function(b) GeoMarker.GetData(b.ObjectId)).ToList()
            Trn.Commit()
        End Using
        Assert.Equal(2, Mrk.Count)
        ' Gridtown: house N on Mth Street stands at longitude -93 + N/100000, latitude 45 + M/1000.
        Assert.Equal("1200 5th Street", Mrk(0).TxtStr)
        ' House 1200 on 5th Street gives longitude −93 + 1200/100000 = −92.988 and latitude 45 +
        ' 5/1000 = 45.005.
        Assert.True(Mrk(0).InsPnt.DistanceTo(Project.FromLatLon(New Point3d(-92.988, 45.005, 0), -1)) < 0.01)
        Dim Geo As Point3d = Project.ToLatLon(New Point3d(500950, 4983500, 0), False)
        ' The picked point's longitude gives the house number: the offset from −93 times 100000,
        ' rounded.
        Dim Hse As Integer = CInt(Math.Round((Geo.X + 93.0) * 100000.0))
        Assert.Equal(Hse & " 5th Street\PGridtown, Minnesota 55005", Mrk(1).TxtStr)
        ' The marker stands at the found address on 5th Street, latitude 45.005, not at the picked
        ' point itself.
        Assert.True(Mrk(1).InsPnt.DistanceTo(Project.FromLatLon(New Point3d(Geo.X, 45.005, 0), -1)) < 0.01)
    End Sub

    <Fact>
    Public Sub PrjGnsQueListsThePlacesFoundAndPlotsThemInTheDrawingSystem()
        Dim Rows As New List(Of Object())
        Served("PrjGnsQue", "SrvUrl", "http://geonames.usgs.gov/pls/gnis/",
            Sub()
                Using Frm As New PrjGnisQuery
                    Frm.Show()
                    Find(Of TextBox)(Frm, "FeaNam").Text = "Bear"
                    Find(Of ComboBox)(Frm, "StaNam").Text = "Utah"
                    Find(Of Button)(Frm, "Process").PerformClick()
                    For Each Row As DataGridViewRow In Find(Of DataGridView)(Frm, "ResGrd").Rows
                        Rows.Add(Row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value).ToArray())
                    Next
                    ' Plotting asks for a scale in a dialog, and its accept button is pressed.
                    ShownDialog(Sub() PrjKit.ClickTool(Frm, "TbrPlt"), Sub(f) f.AcceptButton.PerformClick()) '< the scale asked for
                End Using
            End Sub)
        ' The stand-in gives a Summit and a Lake at 0.01 and 0.02 degrees north-east of (-93, 45).
        Assert.Equal({"Bear Summit", "Bear Lake"}, Rows.Select(Function(r) CStr(r(5))).ToArray())
        Dim Pts As List(Of DBPoint) = PrjKit.Entities().OfType(Of DBPoint)().ToList()
        Assert.Equal(2, Pts.Count)
        For Idx As Integer = 0 To 1
            ' Place Idx lies 0.01·(Idx+1) degrees north and east of (−93, 45), so Bear Summit is
            ' at (−92.99, 45.01) and Bear Lake at (−92.98, 45.02).
            Dim Geo As New Point3d(-93.0 + 0.01 * (Idx + 1), 45.0 + 0.01 * (Idx + 1), 0)
            ' The expected Z is the served ground rounded to one decimal, as the grid gives it.
            Dim Exp As Point3d = Project.FromLatLon(New Point3d(Geo.X, Geo.Y, Math.Round(Ground(Geo), 1)), -1)
            Assert.Equal("Utah", Rows(Idx)(6))
            ' Columns 2 and 3 hold northing and easting, so they are compared with Y and X in that
            ' order.
            Assert.True(Math.Abs(CDbl(Rows(Idx)(2)) - Exp.Y) + Math.Abs(CDbl(Rows(Idx)(3)) - Exp.X) < 0.01, "Northing, Easting")
            Assert.True(Pts(Idx).Position.DistanceTo(Exp) < 0.01, Pts(Idx).Position.ToString() & " " & Exp.ToString())
        Next
    End Sub

    <Fact>
    Public Sub PrjGnsQueSendsANameWithAnAmpersandWhole()
        Dim Nam As String = ""
        Served("PrjGnsQue", "SrvUrl", "http://geonames.usgs.gov/pls/gnis/",
            Sub()
                Using Frm As New PrjGnisQuery
                    Frm.Show()
                    ' If the ampersand were taken as a query separator, the name would be cut at
                    ' "Lewis ". The full result name shows the text reached the server whole.
                    Find(Of TextBox)(Frm, "FeaNam").Text = "Lewis & Clark"
                    Find(Of ComboBox)(Frm, "StaNam").Text = "Utah"
                    Find(Of Button)(Frm, "Process").PerformClick()
                    Nam = CStr(Find(Of DataGridView)(Frm, "ResGrd").Rows(0).Cells(5).Value)
                End Using
            End Sub)
        Assert.Equal("Lewis & Clark Summit", Nam)
    End Sub

    ''' <summary>Queries "Bear" places from a loopback server that answers the body given, and checks the form before it closes.</summary>
    Private Sub GnisAnswering(body As String, check As Action(Of PrjGnisQuery))
        ' Port 0 lets the system pick a free loopback port, which is read back from LocalEndpoint
        ' below.
        Dim Lsn As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Lsn.Start()
        ' Only one connection is accepted. The request is read once, up to 8 KB, and answered as
        ' HTTP/1.0 with no length, so closing the stream marks the end of the body.
        Lsn.BeginAcceptTcpClient(Sub(ar)
                                     Using Cli As Net.Sockets.TcpClient = Lsn.EndAcceptTcpClient(ar), Str As IO.Stream = Cli.GetStream()
                                         Str.Read(New Byte(8191) {}, 0, 8192)
                                         Dim Buf As Byte() = System.Text.Encoding.UTF8.GetBytes("HTTP/1.0 200 OK" & vbCrLf & vbCrLf & body)
                                         Str.Write(Buf, 0, Buf.Length)
                                     End Using
                                 End Sub, Nothing)
        Try
            PrjKit.KeepSettings("PrjGnsQue", {"SrvUrl"}, {"http://geonames.usgs.gov/pls/gnis/"},
                Sub()
                    GenRegistry.RegPutValue("MapWorks", "PrjGnsQue", "SrvUrl", "http://127.0.0.1:" & CType(Lsn.LocalEndpoint, Net.IPEndPoint).Port & "/")
                    Using Frm As New PrjGnisQuery
                        Frm.Show()
                        Find(Of TextBox)(Frm, "FeaNam").Text = "Bear"
                        Find(Of Button)(Frm, "Process").PerformClick()
                        check(Frm)
                    End Using
                End Sub)
        Finally
            ' Stop frees the port even when the form or the check throws.
            Lsn.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub PrjGnsQueGivesTheFormBackWhenTheServiceAnswersAnErrorPage()
        GnisAnswering("<html><body>Service unavailable<br></body></html>",
            Sub(f)
                ' After an error page, the wait cursor must be gone and no rows added.
                Assert.Same(Cursors.Default, f.Cursor)
                Assert.Equal(0, Find(Of DataGridView)(f, "ResGrd").Rows.Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub PrjGnsQueReadsTheServedCoordinatesInAnyNumberFormatAndLeavesAPlaceWithoutThem()
        Dim Cul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim Rows As New List(Of Object())
        ' German formatting uses a comma as the decimal separator. The served "45.01" is read
        ' right only if the job does not parse it with the thread's culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            GnisAnswering("<USGS><FEATURE><FEATURE_NAME>Bear Summit</FEATURE_NAME><FEAT_LATITUDE_NMBR>45.01</FEAT_LATITUDE_NMBR><FEAT_LONGITUDE_NMBR>-92.99</FEAT_LONGITUDE_NMBR><ELEVATION>307.5</ELEVATION></FEATURE>" &
                          "<FEATURE><FEATURE_NAME>Bear Lake</FEATURE_NAME><FEAT_LATITUDE_NMBR></FEAT_LATITUDE_NMBR><FEAT_LONGITUDE_NMBR></FEAT_LONGITUDE_NMBR></FEATURE></USGS>",
                Sub(f)
                    For Each Row As DataGridViewRow In Find(Of DataGridView)(f, "ResGrd").Rows
                        Rows.Add(Row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value).ToArray())
                    Next
                End Sub)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Cul
        End Try
        Dim Exp As Point3d = Project.FromLatLon(New Point3d(-92.99, 45.01, 307.5), -1)
        Assert.Equal(2, Rows.Count)
        Assert.True(New Point3d(CDbl(Rows(0)(3)), CDbl(Rows(0)(2)), CDbl(Rows(0)(4))).DistanceTo(Exp) < 0.01, Exp.ToString())
        ' The place with empty coordinates gets a row, but its first cell is not True.
        Assert.NotEqual(True, Rows(1)(0))
    End Sub

    <Fact>
    Public Sub PrjGnsQueGivesAPlaceWithoutElevationNotThatOfThePlaceBefore()
        Dim Elv As New List(Of Object)
        GnisAnswering("<USGS><FEATURE><FEAT_LATITUDE_NMBR>45.01</FEAT_LATITUDE_NMBR><FEAT_LONGITUDE_NMBR>-92.99</FEAT_LONGITUDE_NMBR><ELEVATION>307.5</ELEVATION></FEATURE>" &
                      "<FEATURE><FEAT_LATITUDE_NMBR>45.02</FEAT_LATITUDE_NMBR><FEAT_LONGITUDE_NMBR>-92.98</FEAT_LONGITUDE_NMBR><ELEVATION></ELEVATION></FEATURE></USGS>",
            Sub(f) Elv.AddRange(Find(Of DataGridView)(f, "ResGrd").Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(4).Value)))
        ' The second place's elevation must be what a zero elevation gives at its position, not
        ' the 307.5 of the place before it.
        Assert.Equal(Project.FromLatLon(New Point3d(-92.98, 45.02, 0), -1).Z, CDbl(Elv(1)), 3)
    End Sub

    <Fact>
    Public Sub PrjOsmImpDrawsTheWaysOfThePickedWindow()
        PrjKit.KeepSettings("PrjOsmImp", {"LicAcc"}, {"False"},
            Sub()
                ' The user accepted the map data's terms of use on an earlier run.
                GenRegistry.RegPutValue("MapWorks", "PrjOsmImp", "LicAcc", True)
                ' The window is 400 by 300 drawing units, from (500000, 4983000) to (500400,
                ' 4983300).
                Served("PrjOsmImp", "SrvUrl", "http://api.openstreetmap.org/api/0.6/",
                       Sub() Behind(AddressOf PrjCmdUtils.OsmGetData, "500000,4983000", "500400,4983300"))
            End Sub)
        Dim Ways As List(Of Polyline) = PrjKit.Entities().OfType(Of Polyline)().ToList()
        Assert.Equal(2, Ways.Count)
        ' The stand-in's building fills the middle half of the window; its road crosses it halfway up.
        Dim Bld As Polyline = Ways(0), Rod As Polyline = Ways(1)
        Assert.True(Bld.Closed)
        Assert.Equal(4, Bld.NumberOfVertices)
        ' The middle half of each side gives a quarter of the window's 120000 area, 30000, checked
        ' within 24% to 26%.
        Assert.InRange(Bld.Area, 0.24 * 400 * 300, 0.26 * 400 * 300)
        Assert.False(Rod.Closed)
        Assert.InRange(Rod.Length, 395.0, 405.0)
        ' The road runs across the window halfway up: 4983000 + 150 = 4983150.
        Assert.InRange(Rod.GetPoint2dAt(0).Y, 4983140.0, 4983160.0)
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Assert.Equal("yes", SupExtEntity.GetExtended(Bld)("building"))
            Assert.Equal("Middle Street", SupExtEntity.GetExtended(Rod)("name"))
            Trn.Commit()
        End Using
    End Sub

    <Theory>
    <InlineData(1, "BngUrl", "http://dev.virtualearth.net/REST/v1/Elevation/", 0.5)>
    <InlineData(2, "GooUrl", "https://maps.googleapis.com/maps/api/elevation/", 0.01)>
    <InlineData(3, "UsgUrl", "http://nationalmap.gov/epqs/", 0.01)>
    Public Sub SurWebElvGridMakesPointsAtTheServedElevations(server As Integer, key As String, oldUrl As String, tol As Double)
        ' Each case selects a service by its combo index, writes that service's URL key, and
        ' allows a tolerance fitted to that service (0.5 for the first, 0.01 for the others).
        Served("SurWebElv", key, oldUrl,
            Sub() ShownDialog(Sub() Application.ShowModalDialog(New SurWebElev),
                Sub(f)
                    Find(Of RadioButton)(f, "GrdMth").Checked = True
                    Find(Of ComboBox)(f, "GrdSrv").SelectedIndex = server
                    Find(Of TextBox)(f, "GrdApi").Text = "TESTKEY"
                    Find(Of NumericUpDown)(f, "GrdInt").Value = 30
                    Find(Of RadioButton)(f, "OutPts").Checked = True
                    Find(Of Button)(f, "GrdPik").PerformClick()
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"500000,4983000", "500090,4983060"}))
        Dim Pts As List(Of DBPoint) = PrjKit.Entities().OfType(Of DBPoint)().ToList()
        ' X at 0, 30, 60, 90 and Y at 0, 30, 60 from the first corner: 12 grid points.
        Assert.Equal(12, Pts.Count)
        For Each Pnt As DBPoint In Pts
            ' Every X must fall on a 30-unit step from the first corner; IEEERemainder gives 0
            ' there.
            Assert.Equal(0.0, Math.IEEERemainder(Pnt.Position.X - 500000, 30), 3)
            Dim Geo As Point3d = Project.ToLatLon(New Point3d(Pnt.Position.X, Pnt.Position.Y, 0))
            ' Each point's Z must match the served plane at the point's own latitude and
            ' longitude.
            Assert.InRange(Pnt.Position.Z, Ground(Geo) - tol, Ground(Geo) + tol)
        Next
    End Sub

End Class
