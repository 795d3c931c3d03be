' Fills the layer pickers, turns a tile-layer key into a Leaflet tileLayer snippet with its zoom
' limits, and narrows the form's allowed zoom range to what the base layer and every checked
' overlay all support. UpdateCheck calls GetTileLayer for the base key in LeaBak and for each
' checked overlay key in LeaOvl, and stores the intersected range in MinZom and MaxZom.
' UpdateRange then shows that range and uses it to cap the zoom boxes. LoadFile restores the
' KmlGrd rows from a text file whose first line must start with FilKey. MultiLines writes
' projected segments as KML, Leaflet or Google Maps JavaScript according to the checked output
' option, and MultiFaces writes projected faces as KML polygons.
Imports System.IO
Imports System.Text
Imports DotNetSupp

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The key strings added here are the only link to GetTileLayer. Each must match a Case label
    ''' there character for character, or the layer gets an empty URL and attribution and the
    ''' default 1–19 zoom range. "&lt;None&gt;" matches no case, so it gets that default range too.
    ''' </summary>
    Private Sub BuildAllLayers()

        'Builds an array of all possible map layers that can be used
        'as either base or overlay layers
        LeaBak.Items.Add("<None>")

        LeaBak.Items.Add("Esri.NatGeoWorldMap")
        LeaBak.Items.Add("Esri.WorldStreetMap")
        LeaBak.Items.Add("Esri.WorldTopoMap")
        LeaBak.Items.Add("Esri.WorldImagery")

        LeaBak.Items.Add("OpenStreetMap.Color")
        LeaBak.Items.Add("OpenStreetMap.Gray")
        LeaBak.Items.Add("OpenStreetMap.Topo")

        LeaBak.Items.Add("Stamen.Terrain")
        LeaBak.Items.Add("Stamen.Toner")
        LeaBak.Items.Add("Stamen.Watercolor")

        LeaBak.Items.Add("Thunderforest.Landscape")
        LeaBak.Items.Add("Thunderforest.Transport")

        ' Each overlay row is (check flag, key, description). UpdateCheck reads column 0 as the
        ' check state and column 1 as the key it passes to GetTileLayer, so the column order must
        ' stay as added here.
        LeaOvl.Rows.Add(False, "OpenMapSurfer.AdminBounds", "Municipal boundaries such as city limits, county lines, etc.")
        LeaOvl.Rows.Add(False, "Stamen.TonerHybrid", "Road in black with road (and city) names with white outline")
        LeaOvl.Rows.Add(False, "Stamen.TonerLabels", "Road (and city) names in black text with white outline")
        LeaOvl.Rows.Add(False, "Stamen.TonerLines", "Roads in black with white outline")

    End Sub

    ''' <summary>
    ''' Starts from an empty URL and attribution and a 1–19 zoom range, and overwrites them when the
    ''' key is recognised. It then formats one Leaflet call that creates the layer and adds it to
    ''' the JavaScript variable named map. The returned OverlayData also carries the min/max zoom,
    ''' so callers can combine ranges without parsing the text.
    ''' </summary>
    Private Function GetTileLayer(ByVal KeyNam As String) As OverlayData
        'Gets the layer definition string based on the key name
        Dim ReqUrl As String
        Dim ReqAtb As String
        Dim ReqMin As Integer
        Dim ReqMax As Integer
        Dim Layer As String
        Dim ReqDat As OverlayData

        ReqDat = New OverlayData
        ReqUrl = ""
        ReqAtb = ""
        ' These defaults hold for every case below that sets no zoom limits of its own, such as
        ' Esri.WorldImagery or Thunderforest.Transport, and for any unmatched key.
        ReqMin = 1
        ReqMax = 19

        Select Case KeyNam
            Case "Esri.NatGeoWorldMap"
                ReqUrl = "http://server.arcgisonline.com/ArcGIS/rest/services/NatGeo_World_Map/MapServer/tile/{z}/{y}/{x}"
                ' Attribution values carry their own single quotes because they are pasted
                ' unquoted into the JavaScript, right after "attribution: ".
                ReqAtb = "'Tiles &copy; Esri &mdash; National Geographic, Esri, DeLorme, NAVTEQ, UNEP-WCMC, USGS, NASA, ESA, METI, NRCAN, GEBCO, NOAA, iPC'"
                ReqMin = 1
                ReqMax = 16
            Case "Esri.WorldImagery"
                ReqUrl = "http://server.arcgisonline.com/ArcGIS/rest/services/World_Imagery/MapServer/tile/{z}/{y}/{x}"
                ReqAtb = "'Tiles &copy; Esri &mdash; Source: Esri, i-cubed, USDA, USGS, AEX, GeoEye, Getmapping, Aerogrid, IGN, IGP, UPR-EGP, and the GIS User Community'"
            Case "Esri.WorldStreetMap"
                ReqUrl = "http://server.arcgisonline.com/ArcGIS/rest/services/World_Street_Map/MapServer/tile/{z}/{y}/{x}"
                ReqAtb = "'Tiles &copy; Esri &mdash; Source: Esri, DeLorme, NAVTEQ, USGS, Intermap, iPC, NRCAN, Esri Japan, METI, Esri China (Hong Kong), Esri (Thailand), TomTom, 2012'"
            Case "Esri.WorldTopoMap"
                ReqUrl = "http://server.arcgisonline.com/ArcGIS/rest/services/World_Topo_Map/MapServer/tile/{z}/{y}/{x}"
                ReqAtb = "'Tiles &copy; Esri &mdash; Esri, DeLorme, NAVTEQ, TomTom, Intermap, iPC, USGS, FAO, NPS, NRCAN, GeoBase, Kadaster NL, Ordnance Survey, Esri Japan, METI, Esri China (Hong Kong), and the GIS User Community'"
            Case "OpenMapSurfer.AdminBounds"
                ReqUrl = "http://openmapsurfer.uni-hd.de/tiles/adminb/x={x}&y={y}&z={z}"
                ReqAtb = "'Imagery from <a href=""http://giscience.uni-hd.de/"">GIScience Research Group @ University of Heidelberg</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'"
                ReqMin = 0
                ReqMax = 19
            Case "OpenStreetMap.Color"
                ReqUrl = "http://{s}.tile.openstreetmap.org/{z}/{x}/{y}.png"
                ReqAtb = "'&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a> contributors'"
            Case "OpenStreetMap.Gray"
                ReqUrl = "http://{s}.tiles.wmflabs.org/bw-mapnik/{z}/{x}/{y}.png"
                ReqAtb = "'&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a> contributors'"
            Case "OpenStreetMap.Topo"
                ReqUrl = "http://{s}.tile.opentopomap.org/{z}/{x}/{y}.png"
                ReqAtb = "'&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a> contributors'"
                ReqMin = 4
                ReqMax = 17
            Case "Stamen.Terrain"
                ReqUrl = "http://{s}.tile.stamen.com/terrain/{z}/{x}/{y}.png"
                ' The Stamen attribution strings add a second option, subdomains, after the
                ' closing quote. When spliced after "attribution: ", they put a subdomains entry
                ' into the same options object, and Leaflet fills the URL's {s} placeholder from
                ' those subdomains.
                ReqAtb = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                ReqMin = 4
                ReqMax = 18
            Case "Stamen.Toner"
                ReqUrl = "http://{s}.tile.stamen.com/toner/{z}/{x}/{y}.png"
                ReqAtb = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                ReqMin = 0
                ReqMax = 20
            Case "Stamen.TonerHybrid"
                ReqUrl = "http://{s}.tile.stamen.com/toner-hybrid/{z}/{x}/{y}.png"
                ReqAtb = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                ReqMin = 0
                ReqMax = 20
            Case "Stamen.TonerLines"
                ReqUrl = "http://{s}.tile.stamen.com/toner-lines/{z}/{x}/{y}.png"
                ReqAtb = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                ReqMin = 0
                ReqMax = 20
            Case "Stamen.TonerLabels"
                ReqUrl = "http://{s}.tile.stamen.com/toner-labels/{z}/{x}/{y}.png"
                ReqAtb = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                ReqMin = 0
                ReqMax = 20
            Case "Stamen.Watercolor"
                ReqUrl = "http://{s}.tile.stamen.com/watercolor/{z}/{x}/{y}.png"
                ReqAtb = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                ReqMin = 1
                ReqMax = 16
            Case "Thunderforest.Landscape"
                ReqUrl = "http://{s}.tile.thunderforest.com/landscape/{z}/{x}/{y}.png"
                ReqAtb = "'&copy; <a href=""http://www.opencyclemap.org"">OpenCycleMap</a>, &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'"
            Case "Thunderforest.Transport"
                ReqUrl = "http://{s}.tile.thunderforest.com/transport/{z}/{x}/{y}.png"
                ReqAtb = "'&copy; <a href=""http://www.opencyclemap.org"">OpenCycleMap</a>, &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'"
        End Select

        'Build layer definition string
        Layer = ""
        ' For Esri.NatGeoWorldMap the result is three tab-indented lines. The first opens
        ' L.tileLayer with that URL, the second reads attribution: '...', minZoom: 1, maxZoom: 16,
        ' and the third closes with }).addTo(map);. Lines are joined by CRLF, with no break after
        ' the last one.
        Layer = Layer & StrDup(3, vbTab) & "L.tileLayer('" & ReqUrl & "', {" & vbCrLf
        Layer = Layer & StrDup(4, vbTab) & "attribution: " & ReqAtb & ", minZoom: " & ReqMin.ToString & ", maxZoom: " & ReqMax.ToString & vbCrLf
        Layer = Layer & StrDup(3, vbTab) & "}).addTo(map);"
        ReqDat.OvlStr = Layer

        'Save min/max zoom values
        ReqDat.MinZom = ReqMin
        ' The zoom limits stored here are the same values written into the layer string, so the
        ' range UpdateCheck computes matches the minZoom/maxZoom each emitted layer declares.
        ReqDat.MaxZom = ReqMax

        'Return layer values
        Return ReqDat

    End Function

    ''' <summary>
    ''' Computes the zoom range that every selected layer can show by intersecting their ranges: it
    ''' keeps the highest minimum and the lowest maximum. For example, base OpenStreetMap.Topo
    ''' (4–17) with the Stamen.TonerLines overlay (0–20) checked gives MinZom 4 and MaxZom 17. With
    ''' no overlay checked, the base range is used unchanged.
    ''' </summary>
    Private Sub UpdateCheck()
        Dim LeaDat As OverlayData
        Dim LeaCtr As Integer
        Dim OvlDat As OverlayData

        ' The base key is read from the combo box text, so a "<None>" selection starts the range
        ' at the default 1–19.
        LeaDat = GetTileLayer(LeaBak.Text)
        MinZom = LeaDat.MinZom
        MaxZom = LeaDat.MaxZom

        For LeaCtr = 0 To LeaOvl.RowCount - 1
            ' The cell Value is an Object compared to True, so only rows whose check cell holds
            ' True add to the range. Rows left False, as BuildAllLayers adds them, are skipped.
            If LeaOvl.Item(0, LeaCtr).Value = True Then
                OvlDat = GetTileLayer(LeaOvl.Item(1, LeaCtr).Value)
                MinZom = Math.Max(MinZom, OvlDat.MinZom)
                MaxZom = Math.Min(MaxZom, OvlDat.MaxZom)
            End If
        Next LeaCtr

    End Sub

    ''' <summary>
    ''' Shows the range held in MinZom and MaxZom, so it reflects the current layer selection only
    ''' after UpdateCheck has run. Only the upper bound is applied to the zoom boxes; a value below
    ''' MinZom is left as it is.
    ''' </summary>
    Private Sub UpdateRange()
        'Updates the label which indicates the valid zoom range 
        'and adjusts the initial zoom level based on what part
        'of the dialog is being displayed

        'Update range value
        RngLbl.Text = MinZom.ToString & "-" & MaxZom.ToString

        'If we are not inizializing the form, then adjust values
        'in ration to the min/max allowed zoom range
        If Not IsInit Then
            ' While IsInit is set, the boxes keep whatever values are being loaded. Afterwards,
            ' with MaxZom 16, a ZomIni of 18 becomes 16 while a value of 12 stays.
            If CInt(ZomIni.Text) > MaxZom Then ZomIni.Text = MaxZom.ToString
            If CInt(IndZom.Text) > MaxZom Then IndZom.Text = MaxZom.ToString
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the file exists, its first line starts with FilKey and all listed
    ''' rows have been read. A blank name, a missing file or a wrong header returns False and leaves
    ''' KmlGrd as it was. After the header line, the file holds a line with the row count, then one
    ''' line per row whose fields are separated by "¦" in the order BlkNam, ImgFil, ImgScl, ImgCol.
    ''' </summary>
    Private Function LoadFile(ByVal FilNam As String) As Boolean
        Dim TxtBuf As String

        Dim PubCnt As Integer
        Dim DatLst As List(Of String)
        Dim PubCur As String
        Dim PubCtr As Integer

        'Assume failure
        LoadFile = False

        'Check to see if file exists
        If FilNam.Length > 0 AndAlso File.Exists(FilNam) Then

            'Create new reader object
            Using RdrTxt As New StreamReader(FilNam, Encoding.Default)

                'Read first line and check header key
                TxtBuf = RdrTxt.ReadLine
                ' ReadLine gives Nothing on an empty file, which returns False. A first line
                ' without the key leaves the grid untouched and returns False.
                If TxtBuf IsNot Nothing AndAlso TxtBuf.StartsWith(FilKey) Then

                    'Get count of object
                    PubCnt = CInt(RdrTxt.ReadLine)

                    'Clear output list
                    KmlGrd.Rows.Clear()
                    ' Adds all PubCnt empty rows at once so the loop can fill cells by row index.
                    ' Because the grid was just cleared, these rows are numbered from 0.
                    KmlGrd.Rows.Add(PubCnt)

                    ' Each of the next PubCnt lines must exist and split into at least four
                    ' fields; any fields after the fourth are ignored. For example, the line
                    ' "A¦b.png¦1¦Red" sets BlkNam to A, ImgFil to b.png, ImgScl to 1 and ImgCol to
                    ' Red.
                    For PubCtr = 0 To PubCnt - 1

                        'Read next line
                        PubCur = RdrTxt.ReadLine

                        'Split data values at div point
                        DatLst = New List(Of String)(PubCur.Split({"¦"c}))

                        'Assign data to datagridrow
                        KmlGrd.Item("BlkNam", PubCtr).Value = DatLst(0)
                        KmlGrd.Item("ImgFil", PubCtr).Value = DatLst(1)
                        KmlGrd.Item("ImgScl", PubCtr).Value = DatLst(2)
                        KmlGrd.Item("ImgCol", PubCtr).Value = DatLst(3)

                    Next PubCtr

                    'Signal success
                    LoadFile = True

                End If

                'Close input file
                RdrTxt.Close()

            End Using

        End If

    End Function

    ''' <summary>
    ''' Builds one KML Placemark named EntNam whose MultiGeometry holds one Polygon per face in
    ''' FacLst. All the polygons share the single PolyStyle written at the end, so they take one
    ''' color and one outline setting.
    ''' </summary>
    Private Function MultiFaces(ByRef PrjObj As ProjectX, ByVal EntNam As String, ByVal UseCol As Color, ByVal FacLst As List(Of Autodesk.AutoCAD.DatabaseServices.Face)) As String
        Dim LatLst As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Dim PrvLst As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Dim FacCur As Autodesk.AutoCAD.DatabaseServices.Face
        Dim PntCtr As Integer

        Dim PthStr As StringBuilder

        'Create new output object
        PthStr = New StringBuilder

        'Process based on output format
        If OutKml.Checked Then
            'Start placemark
            PthStr.AppendLine(StrDup(3, vbTab) & "<Placemark>")
            PthStr.AppendLine(StrDup(4, vbTab) & "<name>" & EntNam & "</name>")
            PthStr.AppendLine(StrDup(4, vbTab) & "<MultiGeometry>")

            'Process face list
            For Each FacCur In FacLst

                'Get face projection
                PrvLst = SupExtFace.Points(FacCur)

                'Create latlon list
                LatLst = PrjObj.ToLatLon(PrvLst)

                'Write data points into the buffer
                PthStr.AppendLine(StrDup(5, vbTab) & "<Polygon>")
                ' With altitudeMode set to absolute, KML reads each third coordinate as a height
                ' above sea level instead of clamping the polygon to the ground.
                PthStr.AppendLine(StrDup(6, vbTab) & "<altitudeMode>absolute</altitudeMode>")
                PthStr.AppendLine(StrDup(6, vbTab) & "<outerBoundaryIs>")
                PthStr.AppendLine(StrDup(7, vbTab) & "<LinearRing>")
                PthStr.AppendLine(StrDup(8, vbTab) & "<coordinates>")
                For PntCtr = 0 To LatLst.Count - 1
                    ' KML expects longitude,latitude,altitude, so X is written before Y. Invariant
                    ' culture keeps the decimal point a period in every locale; a comma decimal
                    ' separator would be read as a separator between coordinates.
                    PthStr.AppendLine(StrDup(9, vbTab) & LatLst(PntCtr).X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," &
                                      LatLst(PntCtr).Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," &
                                      GenFormat.FormatSig(LatLst(PntCtr).Z, 16))
                Next PntCtr
                PthStr.AppendLine(StrDup(8, vbTab) & "</coordinates>")
                PthStr.AppendLine(StrDup(7, vbTab) & "</LinearRing>")
                PthStr.AppendLine(StrDup(6, vbTab) & "</outerBoundaryIs>")
                PthStr.AppendLine(StrDup(5, vbTab) & "</Polygon>")

            Next

            'Close placemark
            PthStr.AppendLine(StrDup(4, vbTab) & "</MultiGeometry>")
            PthStr.AppendLine(StrDup(4, vbTab) & "<Style>")
            PthStr.AppendLine(StrDup(5, vbTab) & "<PolyStyle>")
            ' KML colors are written in alpha, blue, green, red order, the order ToEarthABGR's
            ' name gives. This differs from the RGB strings MultiLines uses for Leaflet and Google
            ' Maps.
            PthStr.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(UseCol) & "</color>")
            ' KML's outline flag takes 0 or 1, so the GeoEdg check state is converted to a byte
            ' rather than written as True/False.
            PthStr.AppendLine(StrDup(6, vbTab) & "<outline>" & GenBoolean.ToByte(GeoEdg.Checked) & "</outline>")
            PthStr.AppendLine(StrDup(5, vbTab) & "</PolyStyle>")
            PthStr.AppendLine(StrDup(4, vbTab) & "</Style>")
            PthStr.AppendLine(StrDup(3, vbTab) & "</Placemark>")
        ElseIf OutLea.Checked Then
        ElseIf OutGmp.Checked Then
        End If

        Return PthStr.ToString

    End Function

    ''' <summary>
    ''' Turns each segment into its own two-point line projected to latitude/longitude, written in
    ''' the format of the checked output option with the given color and the LinWid width. KML
    ''' groups all the lines in one Placemark, while Leaflet and Google Maps get one map object per
    ''' segment.
    ''' </summary>
    Private Function MultiLines(ByRef PrjObj As ProjectX, ByVal EntNam As String, ByVal UseCol As Color, ByVal SegLst As List(Of Segment)) As String
        Dim LatLst As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Dim Segment As Segment
        Dim PrvLst As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Dim PrvVrt As Autodesk.AutoCAD.Geometry.Point3d()
        Dim PntCtr As Integer
        Dim ItmCtr As Integer

        Dim PthStr As StringBuilder

        'Create new output object
        PthStr = New StringBuilder

        'Process based on output format
        If OutKml.Checked Then
            'Start placemark
            PthStr.AppendLine(StrDup(3, vbTab) & "<Placemark>")
            PthStr.AppendLine(StrDup(4, vbTab) & "<name>" & EntNam & "</name>")
            PthStr.AppendLine(StrDup(4, vbTab) & "<MultiGeometry>")

            'Process face list
            For Each Segment In SegLst

                'Get segment points
                PrvVrt = New Autodesk.AutoCAD.Geometry.Point3d() {Segment.BegPnt, Segment.EndPnt}
                ' Each segment is projected on its own, so an endpoint shared by two adjacent
                ' segments is projected and written once for each of them.
                PrvLst = New List(Of Autodesk.AutoCAD.Geometry.Point3d)(PrvVrt)

                'Create latlon list
                LatLst = PrjObj.ToLatLon(PrvLst)

                'Write data points into the buffer
                PthStr.AppendLine(StrDup(5, vbTab) & "<LineString>")
                PthStr.AppendLine(StrDup(6, vbTab) & "<coordinates>")
                For PntCtr = 0 To LatLst.Count - 1
                    ' ToStringXY writes X first, which matches KML's longitude,latitude order as
                    ' used in MultiFaces.
                    PthStr.AppendLine(StrDup(7, vbTab) & SupExtPoint3d.ToStringXY(LatLst(PntCtr), ""))
                Next PntCtr
                PthStr.AppendLine(StrDup(6, vbTab) & "</coordinates>")
                PthStr.AppendLine(StrDup(5, vbTab) & "</LineString>")

            Next

            'Close placemark
            PthStr.AppendLine(StrDup(4, vbTab) & "</MultiGeometry>")
            PthStr.AppendLine(StrDup(4, vbTab) & "<Style>")
            PthStr.AppendLine(StrDup(5, vbTab) & "<LineStyle>")
            PthStr.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(UseCol) & "</color>")
            ' The same LinWid value supplies the KML width, the Leaflet weight and the Google Maps
            ' strokeWeight, so every format draws lines at the same width.
            PthStr.AppendLine(StrDup(6, vbTab) & "<width>" & LinWid.Value.ToString & "</width>")
            PthStr.AppendLine(StrDup(5, vbTab) & "</LineStyle>")
            PthStr.AppendLine(StrDup(4, vbTab) & "</Style>")
            PthStr.AppendLine(StrDup(3, vbTab) & "</Placemark>")
        ElseIf OutLea.Checked Then

            'Process face list
            For Each Segment In SegLst

                'Get segment points
                PrvVrt = New Autodesk.AutoCAD.Geometry.Point3d() {Segment.BegPnt, Segment.EndPnt}
                PrvLst = New List(Of Autodesk.AutoCAD.Geometry.Point3d)(PrvVrt)

                'Create latlon list
                LatLst = PrjObj.ToLatLon(PrvLst)

                'Write data points into the buffer
                PthStr.AppendLine(StrDup(3, vbTab) & "L.polyline([")
                For ItmCtr = 0 To LatLst.Count - 1
                    ' Leaflet takes [latitude, longitude] pairs, hence ToStringYX. A comma is
                    ' added after every point except the last, so a two-point segment gives a
                    ' first line ending in a comma and a second line without one.
                    PthStr.AppendLine(StrDup(4, vbTab) & "[" & SupExtPoint3d.ToStringYX(LatLst(ItmCtr)) & "]" & IIf(ItmCtr < LatLst.Count - 1, ",", ""))
                Next ItmCtr
                PthStr.AppendLine(StrDup(4, vbTab) & "],{")
                ' ToJavaRGB supplies Leaflet's color option, which is written inside single quotes
                ' as a string literal.
                PthStr.AppendLine(StrDup(5, vbTab) & "color: '" & GenColor.ToJavaRGB(UseCol) & "',")
                PthStr.AppendLine(StrDup(5, vbTab) & "weight: " & LinWid.Value.ToString & ",")
                PthStr.AppendLine(StrDup(5, vbTab) & "opacity: 1.0")
                PthStr.AppendLine(StrDup(3, vbTab) & "}).addTo(map);")
            Next

        ElseIf OutGmp.Checked Then
            ' Each segment declares var PthObj again, which JavaScript allows. setMap attaches
            ' each polyline to the map before the name is reused for the next segment.
            For Each Segment In SegLst

                'Get segment points
                PrvVrt = New Autodesk.AutoCAD.Geometry.Point3d() {Segment.BegPnt, Segment.EndPnt}
                PrvLst = New List(Of Autodesk.AutoCAD.Geometry.Point3d)(PrvVrt)

                'Create latlon list
                LatLst = PrjObj.ToLatLon(PrvLst)

                'Write data points into the buffer
                PthStr.AppendLine(StrDup(4, vbTab) & "var PthObj = new google.maps.Polyline({")
                PthStr.AppendLine(StrDup(5, vbTab) & "path: [")
                For ItmCtr = 0 To LatLst.Count - 1
                    ' google.maps.LatLng takes latitude then longitude, hence the Y-before-X
                    ' formatting. The same last-point comma rule as the Leaflet branch applies.
                    PthStr.AppendLine(StrDup(6, vbTab) & "new google.maps.LatLng(" & SupExtPoint3d.ToStringYX(LatLst(ItmCtr)) & ")" & IIf(ItmCtr < LatLst.Count - 1, ",", ""))
                Next
                PthStr.AppendLine(StrDup(5, vbTab) & "],")
                PthStr.AppendLine(StrDup(5, vbTab) & "strokeColor: '" & GenColor.ToHtmlRGB(UseCol) & "',")
                PthStr.AppendLine(StrDup(5, vbTab) & "strokeOpacity: 1.0,")
                PthStr.AppendLine(StrDup(5, vbTab) & "strokeWeight: " & LinWid.Value.ToString)
                PthStr.AppendLine(StrDup(4, vbTab) & "});")
                PthStr.AppendLine(StrDup(4, vbTab) & "PthObj.setMap(map);")

            Next
        End If

        Return PthStr.ToString

    End Function

End Class
