' Stand-in for the geocoding, place-name (GNIS), map-data (OSM) and point-elevation (Bing, Google, USGS) web services: answers computed from each request.
Imports System.Globalization
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

''' <summary>
''' Answers GET requests on 127.0.0.1 and the port given on the command line. The service is picked by
''' the last part of the path, whatever comes before it: search and reverse (geocoding), map (OSM map
''' data for a bbox), x (GNIS place list), List (Bing), xml (Google) and pqs.php (USGS) elevations.
''' All answers lie in one made-up town, Gridtown: house N on Mth Street stands at longitude
''' -93 + N/100000 and latitude 45 + M/1000; the ground is a plane in longitude and latitude.
''' </summary>
Public Module GeoServer

    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>The ground the services report: a plane in lon/lat (degrees), in metres.</summary>
    Public Function Elevation(lon As Double, lat As Double) As Double
        Return 1000.0 + 100.0 * lon + 150.0 * lat
    End Function

    Private Function F(val As Double) As String
        Return val.ToString("0.#########", Inv)
    End Function

    Private Function D(txt As String) As Double
        Return Double.Parse(txt, NumberStyles.Float, Inv)
    End Function

    ''' <summary>A query argument, unescaped ("+" is a space), or "" when it is missing.</summary>
    Private Function Arg(query As String, name As String) As String
        For Each Prt As String In query.TrimStart("?"c).Split("&"c)
            Dim Eqs As Integer = Prt.IndexOf("="c)
            If Eqs > 0 AndAlso Prt.Substring(0, Eqs) = name Then Return Uri.UnescapeDataString(Prt.Substring(Eqs + 1).Replace("+", " "))
        Next
        Return ""
    End Function

    ''' <summary>Forward geocoding: the first number of the query is the house, the second the street.</summary>
    Private Function Search(qry As String) As XElement
        Dim Num As MatchCollection = Regex.Matches(qry, "\d+")
        If Num.Count = 0 Then Return <searchresults querystring=<%= qry %>/>
        Dim Lon As Double = -93.0 + CInt(Num(0).Value) / 100000.0
        Dim Lat As Double = 45.0 + If(Num.Count > 1, CInt(Num(1).Value), 0) / 1000.0
        Return <searchresults querystring=<%= qry %>>
                   <place place_id="1" lat=<%= F(Lat) %> lon=<%= F(Lon) %> display_name=<%= qry & ", Gridtown" %>/>
               </searchresults>
    End Function

    ''' <summary>Reverse geocoding: the nearest street and the house number at the longitude.</summary>
    Private Function Reverse(lat As Double, lon As Double) As XElement
        Dim Hse As Integer = CInt(Math.Round((lon + 93.0) * 100000.0))
        Dim Stt As Integer = CInt(Math.Round((lat - 45.0) * 1000.0))
        Dim Rod As String = Stt & "th Street"
        Return <reversegeocode>
                   <result lat=<%= F(45.0 + Stt / 1000.0) %> lon=<%= F(lon) %>><%= Hse & " " & Rod & ", Gridtown" %></result>
                   <addressparts><house_number><%= Hse %></house_number><road><%= Rod %></road><city>Gridtown</city>
                       <state>Minnesota</state><postcode><%= 55000 + Stt %></postcode></addressparts>
               </reversegeocode>
    End Function

    ''' <summary>OSM map data for the bbox: a square building in its middle half and a road across it.</summary>
    Private Function Map(bbox As String) As XElement
        Dim Box As Double() = bbox.Split(","c).Select(AddressOf D).ToArray()
        Dim Dx As Double = (Box(2) - Box(0)) / 4.0, Dy As Double = (Box(3) - Box(1)) / 4.0
        Dim MidLat As Double = (Box(1) + Box(3)) / 2.0
        Dim Pts As Double(,) = {{Box(0) + Dx, Box(1) + Dy}, {Box(2) - Dx, Box(1) + Dy}, {Box(2) - Dx, Box(3) - Dy}, {Box(0) + Dx, Box(3) - Dy}, {Box(0), MidLat}, {Box(2), MidLat}}
        Dim Osm As XElement = <osm version="0.6" generator="GeoServices">
                                  <bounds minlon=<%= F(Box(0)) %> minlat=<%= F(Box(1)) %> maxlon=<%= F(Box(2)) %> maxlat=<%= F(Box(3)) %>/>
                              </osm>
        For Idx As Integer = 0 To 5
            Osm.Add(<node id=<%= Idx + 1 %> lon=<%= F(Pts(Idx, 0)) %> lat=<%= F(Pts(Idx, 1)) %>/>)
        Next
        Osm.Add(<way id="1"><nd ref="1"/><nd ref="2"/><nd ref="3"/><nd ref="4"/><nd ref="1"/><tag k="building" v="yes"/></way>,
                <way id="2"><nd ref="5"/><nd ref="6"/><tag k="highway" v="residential"/><tag k="name" v="Middle Street"/></way>)
        Return Osm
    End Function

    ''' <summary>GNIS places: one feature per class asked for (Summit and Lake when none), named after the query (a value quoted, with a quote inside doubled).</summary>
    Private Function Places(query As String) As XElement
        Dim Val As Func(Of String, String) = Function(k) Arg(query, k).Trim("'"c).Replace("''", "'")
        Dim Cls As String() = If(Val("ftype") = "", "Summit,Lake", Val("ftype")).Split(","c)
        Dim Res As XElement = <USGS></USGS>
        For Idx As Integer = 0 To Cls.Length - 1
            Dim Lat As Double = 45.0 + 0.01 * (Idx + 1), Lon As Double = -93.0 + 0.01 * (Idx + 1)
            Res.Add(<FEATURE>
                        <FEATURE_ID_NMBR><%= 1000 + Idx %></FEATURE_ID_NMBR>
                        <FEATURE_NAME><%= (Val("fname") & " " & Cls(Idx)).Trim() %></FEATURE_NAME>
                        <FEATURE_TYPE><%= Cls(Idx).ToLowerInvariant() %></FEATURE_TYPE>
                        <STATE_EQUIVALENT_NAME><%= Val("state") %></STATE_EQUIVALENT_NAME>
                        <CNTY_NAME><%= Val("cnty") %></CNTY_NAME>
                        <CELL_NAME><%= Val("cell") %></CELL_NAME>
                        <FEAT_LATITUDE_NMBR><%= F(Lat) %></FEAT_LATITUDE_NMBR>
                        <FEAT_LONGITUDE_NMBR><%= F(Lon) %></FEAT_LONGITUDE_NMBR>
                        <ELEVATION><%= F(Math.Round(Elevation(Lon, Lat), 1)) %></ELEVATION>
                    </FEATURE>)
        Next
        Return Res
    End Function

    ''' <summary>The points of a "lat,lon,lat,lon" (Bing) or "lat,lon|lat,lon" (Google) list as (lat, lon).</summary>
    Private Function LatLons(list As String) As List(Of Double())
        Dim Num As Double() = list.Split(","c, "|"c).Select(AddressOf D).ToArray()
        Return Enumerable.Range(0, Num.Length \ 2).Select(Function(i) New Double() {Num(2 * i), Num(2 * i + 1)}).ToList()
    End Function

    ''' <summary>The answer to a request, Nothing for an unknown one.</summary>
    Public Function Answer(service As String, query As String) As XElement
        Select Case service
            Case "search" : Return Search(Arg(query, "q"))
            Case "reverse" : Return Reverse(D(Arg(query, "lat")), D(Arg(query, "lon")))
            Case "map" : Return Map(Arg(query, "bbox"))
            Case "x" : Return Places(query)
            Case "List"
                Dim Elv As New XElement("Elevations", LatLons(Arg(query, "points")).Select(Function(p) New XElement("int", CInt(Math.Round(Elevation(p(1), p(0)))))))
                Return <Response><StatusCode>200</StatusCode><ResourceSets><ResourceSet><Resources><ElevationData><%= Elv %></ElevationData></Resources></ResourceSet></ResourceSets></Response>
            Case "xml"
                Dim Res As XElement = <ElevationResponse><status>OK</status></ElevationResponse>
                For Each Pnt As Double() In LatLons(Arg(query, "locations"))
                    Res.Add(<result><location><lat><%= F(Pnt(0)) %></lat><lng><%= F(Pnt(1)) %></lng></location><elevation><%= F(Elevation(Pnt(1), Pnt(0))) %></elevation></result>)
                Next
                Return Res
            Case "pqs.php"
                Dim Lon As Double = D(Arg(query, "x")), Lat As Double = D(Arg(query, "y"))
                Return <USGS_Elevation_Point_Query_Service><Elevation_Query x=<%= F(Lon) %> y=<%= F(Lat) %>>
                           <Data_Source>GeoServices plane</Data_Source><Elevation><%= F(Elevation(Lon, Lat)) %></Elevation><Units>Meters</Units>
                       </Elevation_Query></USGS_Elevation_Point_Query_Service>
        End Select
        Return Nothing
    End Function

    Public Function Main(args As String()) As Integer
        Return Serve("GeoServices", args, AddressOf Respond)
    End Function

    ''' <summary>Writes the XML answer of the request, 404 when no service fits, 400 when the request is bad.</summary>
    Private Sub Respond(ctx As HttpListenerContext)
        Dim Res As HttpListenerResponse = ctx.Response
        Try
            Dim Xml As XElement = Answer(ctx.Request.Url.AbsolutePath.Split("/"c).Last(), ctx.Request.Url.Query)
            If Xml Is Nothing Then
                Res.StatusCode = 404
            Else
                Dim Buf As Byte() = Encoding.UTF8.GetBytes(Xml.ToString(SaveOptions.DisableFormatting))
                Res.ContentType = "text/xml; charset=utf-8"
                Res.ContentLength64 = Buf.Length
                Res.OutputStream.Write(Buf, 0, Buf.Length)
            End If
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Res.StatusCode = 400
        End Try
        Res.Close()
    End Sub

End Module
