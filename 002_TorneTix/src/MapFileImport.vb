Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Public Class MapFile

    ''' <summary>
    ''' Reads the map file FilNam into Entities (not yet in the drawing; the caller adds them) on
    ''' LayerId, in the file's own coordinates, and widens Extents. The text formats are read as
    ''' Export writes them (.bln, .flt, .lf/.ung, .pln, .txt); also GPS exchange (.gpx, in
    ''' longitude/latitude), Keyhole markup (.kml placemarks), OpenStreetMap (.osm ways and nodes)
    ''' and shape files (.shp). Other formats are reported and read nothing. IsValid tells whether
    ''' the file was read.
    ''' </summary>
    Public Sub Import(ByVal FilNam As String)
        ' Start time for the elapsed seconds reported when reading finishes.
        Dim StrTim As Date = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Map File ... ", False)
        ' Lets the command line show the message before a long read begins.
        GenSystem.DoEvents()
        ' Entities from an earlier Import on this object are dropped. The extents are not reset
        ' here, so they keep widening across calls.
        _EntLst.Clear()
        Try
            ' The extension picks the reader regardless of case, so "map.Shp" goes to the .SHP
            ' branch.
            Select Case Path.GetExtension(FilNam).ToUpper
                Case ".BLN"
                    ' Blocks headed "count,flag", then "x,y" lines.
                    Dim LinLst As String() = File.ReadAllLines(FilNam)
                    Dim LinIdx As Integer = 0
                    While LinIdx < LinLst.Length
                        Dim HdrVal As String() = LinLst(LinIdx).Split(","c)
                        ' The header's first field is the point count. For example, "3,0" reads
                        ' the next three lines as one shape, and LinIdx then moves on by 4 to the
                        ' next header.
                        Dim PntNum As Integer = CInt(ToNum(HdrVal(0)))
                        Dim PntLst As New List(Of Point3d)
                        For PntIdx As Integer = 1 To PntNum
                            ' When the count is larger than the lines left, reading stops at the
                            ' end of the file instead of indexing past it.
                            If LinIdx + PntIdx >= LinLst.Length Then Exit For
                            PntLst.Add(ParsePoint(LinLst(LinIdx + PntIdx), New Char() {","c}, False))
                        Next
                        ' UseZed is False here, so any third value is dropped and shapes are flat.
                        ' A count of 0 adds nothing and advances one line.
                        AddShape(PntLst)
                        LinIdx += PntNum + 1
                    End While
                Case ".FLT"
                    ' "S" starts each breakline; other lines continue it.
                    Dim PntLst As New List(Of Point3d)
                    For Each CurLin As String In File.ReadAllLines(FilNam)
                        If CurLin.StartsWith("#") OrElse CurLin.Trim = "" Then Continue For
                        ' An "S" line first adds the previous breakline, then starts a new one
                        ' with the point written after the S. The first call sees an empty list
                        ' and does nothing.
                        If CurLin.StartsWith("S") Then
                            AddShape(PntLst) : PntLst = New List(Of Point3d)
                            PntLst.Add(ParsePoint(CurLin.Substring(1), New Char() {" "c}, True))
                        Else
                            PntLst.Add(ParsePoint(CurLin, New Char() {" "c}, True))
                        End If
                    Next
                    ' The last breakline has no following "S", so it is added after the loop.
                    AddShape(PntLst)
                Case ".LF", ".UNG"
                    ' An id line, coordinate lines, then END.
                    Dim PntLst As New List(Of Point3d)
                    ' InShp is False between shapes. The first non-empty line at the start of the
                    ' file or after END is therefore the id and is skipped, and only the lines
                    ' after it are coordinates.
                    Dim InShp As Boolean = False
                    For Each CurLin As String In File.ReadAllLines(FilNam)
                        Dim TrmLin As String = CurLin.Trim
                        If TrmLin = "" Then Continue For
                        If TrmLin.ToUpper = "END" Then
                            ' Only END adds a shape, and an END that arrives outside a shape is
                            ' ignored.
                            If InShp Then AddShape(PntLst) : PntLst = New List(Of Point3d) : InShp = False
                        ElseIf Not InShp Then
                            InShp = True
                        Else
                            ' Coordinates may be separated by spaces, commas or tabs, in any mix.
                            PntLst.Add(ParsePoint(TrmLin, New Char() {" "c, ","c, ControlChars.Tab}, True))
                        End If
                    Next
                Case ".PLN"
                    ' "POLYLINE,color" heads each polyline of "x,y,z" lines.
                    Dim PntLst As New List(Of Point3d)
                    For Each CurLin As String In File.ReadAllLines(FilNam)
                        If CurLin.Trim = "" Then Continue For
                        ' The header test ignores case, and the color after the comma is not used.
                        If CurLin.ToUpper.StartsWith("POLYLINE") Then
                            AddShape(PntLst) : PntLst = New List(Of Point3d)
                        Else
                            PntLst.Add(ParsePoint(CurLin, New Char() {","c}, True))
                        End If
                    Next
                    AddShape(PntLst)
                Case ".TXT"
                    ' POINT (x y z) and LINESTRING (x y z,x y z,...) lines.
                    For Each CurLin As String In File.ReadAllLines(FilNam)
                        ' The text between the first "(" and the last ")" is read, so the keyword
                        ' before it is never checked. For example, "LINESTRING (0 0 1,5 0 2)"
                        ' gives two points with different elevations, and so a 3d polyline.
                        Dim OpnIdx As Integer = CurLin.IndexOf("("c), ClsIdx As Integer = CurLin.LastIndexOf(")"c)
                        ' Lines without a bracket pair, such as blank or header lines, are
                        ' skipped.
                        If OpnIdx < 0 OrElse ClsIdx <= OpnIdx Then Continue For
                        Dim PntLst As New List(Of Point3d)
                        For Each CrdStr As String In CurLin.Substring(OpnIdx + 1, ClsIdx - OpnIdx - 1).Split(","c)
                            PntLst.Add(ParsePoint(CrdStr, New Char() {" "c}, True))
                        Next
                        AddShape(PntLst)
                    Next
                Case ".GPX"
                    Dim XmlDoc As New XmlDocument : XmlDoc.Load(FilNam)
                    ' Each waypoint becomes a single point object.
                    For Each WptNod As XmlNode In XmlDoc.GetElementsByTagName("wpt")
                        AddShape(New List(Of Point3d) From {GpxPoint(WptNod)})
                    Next
                    ' Each track segment, not each track, becomes its own line, so a track split
                    ' into segments gives separate polylines.
                    For Each SegNod As XmlNode In XmlDoc.GetElementsByTagName("trkseg")
                        Dim PntLst As New List(Of Point3d)
                        For Each TrkNod As XmlNode In SegNod.ChildNodes
                            ' Only trkpt children count, and any other child elements are ignored.
                            If TrkNod.LocalName = "trkpt" Then PntLst.Add(GpxPoint(TrkNod))
                        Next
                        AddShape(PntLst)
                    Next
                    For Each RteNod As XmlNode In XmlDoc.GetElementsByTagName("rte")
                        Dim PntLst As New List(Of Point3d)
                        For Each RtpNod As XmlNode In RteNod.ChildNodes
                            If RtpNod.LocalName = "rtept" Then PntLst.Add(GpxPoint(RtpNod))
                        Next
                        AddShape(PntLst)
                    Next
                Case ".KML"
                    Dim XmlDoc As New XmlDocument : XmlDoc.Load(FilNam)
                    ' "*" visits every element in document order. Geometry is chosen by local
                    ' name, so namespace prefixes do not matter.
                    For Each GeoNod As XmlNode In XmlDoc.GetElementsByTagName("*")
                        Select Case GeoNod.LocalName
                            Case "LineString", "LinearRing"
                                ' Rings under a polygon's boundary elements are skipped here
                                ' because the Polygon case below reads them.
                                If GeoNod.ParentNode IsNot Nothing AndAlso GeoNod.ParentNode.LocalName.EndsWith("BoundaryIs") Then Continue For
                                Dim PlnObj As Polyline = KmlPolyline(GeoNod, _CurLay, Double.MinValue)
                                If PlnObj IsNot Nothing Then AddEntity(PlnObj)
                            Case "Polygon"
                                Dim PlnObj As Polyline = KmlPolyline(GeoNod, _CurLay, Double.MinValue)
                                ' Polygons are closed. KML geometry goes straight to AddEntity and
                                ' bypasses AddShape.
                                If PlnObj IsNot Nothing Then PlnObj.Closed = True : AddEntity(PlnObj)
                            Case "Point"
                                ' A Point without a coordinates child is skipped.
                                If GeoNod.Item("coordinates") IsNot Nothing Then AddEntity(KmlPoint(GeoNod, _CurLay))
                        End Select
                    Next
                Case ".OSM"
                    Dim XmlDoc As New XmlDocument : XmlDoc.Load(FilNam)
                    ' All nodes are indexed first so that a way can resolve every reference,
                    ' wherever the node appears in the file. Longitude is X, latitude is Y, and
                    ' elevation is 0.
                    Dim NodDic As New Dictionary(Of String, Point3d)
                    Dim UsdNod As New HashSet(Of String)
                    For Each NodNod As XmlNode In XmlDoc.GetElementsByTagName("node")
                        NodDic(NodNod.Attributes("id").Value) = New Point3d(ToNum(NodNod.Attributes("lon").Value), ToNum(NodNod.Attributes("lat").Value), 0)
                    Next
                    For Each WayNod As XmlNode In XmlDoc.GetElementsByTagName("way")
                        Dim PntLst As New List(Of Point3d)
                        For Each RefNod As XmlNode In WayNod.ChildNodes
                            If RefNod.LocalName <> "nd" Then Continue For
                            Dim RefId As String = RefNod.Attributes("ref").Value
                            ' References to nodes absent from the file are skipped, so the way
                            ' keeps the nodes it has. UsdNod records every node that some way
                            ' used.
                            If NodDic.ContainsKey(RefId) Then PntLst.Add(NodDic(RefId)) : UsdNod.Add(RefId)
                        Next
                        AddShape(PntLst)
                    Next
                    ' Nodes carrying tags of their own are points of interest.
                    For Each NodNod As XmlNode In XmlDoc.GetElementsByTagName("node")
                        ' A node becomes a point only if no way used it and it has child nodes,
                        ' which hold its tags.
                        If Not UsdNod.Contains(NodNod.Attributes("id").Value) AndAlso NodNod.HasChildNodes Then
                            AddShape(New List(Of Point3d) From {NodDic(NodNod.Attributes("id").Value)})
                        End If
                    Next
                Case ".SHP"
                    Using ShpFil As New ShapeFile
                        ShpFil.Open(FilNam)
                        ' Point, PointZ and PointM records each give one point. Every other type
                        ' is read as a list of parts.
                        Dim PntTyp As Boolean = ShpFil.FileType = ShapeSupport.ShapeType.Point OrElse
                                                ShpFil.FileType = ShapeSupport.ShapeType.PointZ OrElse ShpFil.FileType = ShapeSupport.ShapeType.PointM
                        ' Only polygon types are closed, and other part-based types stay open.
                        Dim ClsTyp As Boolean = ShpFil.FileType = ShapeSupport.ShapeType.Polygon OrElse
                                                ShpFil.FileType = ShapeSupport.ShapeType.PolygonZ OrElse ShpFil.FileType = ShapeSupport.ShapeType.PolygonM
                        For RecIdx As Integer = 0 To CInt(ShpFil.Count) - 1
                            If PntTyp Then
                                AddShape(New List(Of Point3d) From {ShpFil.ReadPoint(RecIdx)})
                            Else
                                ' Each part of a record becomes its own shape. For example, a
                                ' polygon with a hole gives two closed polylines.
                                For Each PrtPts As List(Of Point3d) In ShpFil.ReadPoints(RecIdx)
                                    AddShape(PrtPts, ClsTyp)
                                Next
                            End If
                        Next
                    End Using
                Case Else
                    ' Returns before _ValMap is set, so IsValid is not set to True for an unknown
                    ' extension.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Map File ... " & Path.GetExtension(FilNam) & " files are not read here.", True)
                    Exit Sub
            End Select
            ' Reached only when the chosen reader finished without an exception.
            _ValMap = True
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Map File ... " & _EntLst.Count & " Objects, " &
                                    Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"), True)
        Catch ex As System.Exception
            ' Errors from any reader, such as a missing file, bad XML or a missing attribute, are
            ' reported instead of thrown. Entities read before the error stay in the list.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Map File ... Error: " & ex.Message, True)
        End Try
        GenSystem.DoEvents()
    End Sub

    ' One point becomes a point object, more a polyline (3d when the elevations differ).
    Private Sub AddShape(ByVal PntLst As List(Of Point3d), Optional ByVal IsCls As Boolean = False)
        ' An empty list is ignored, which lets the readers flush a list that was never started.
        If PntLst Is Nothing OrElse PntLst.Count = 0 Then Exit Sub
        If PntLst.Count = 1 Then
            Dim PntObj As New DBPoint(PntLst(0))
            PntObj.SetDatabaseDefaults()
            PntObj.LayerId = _CurLay
            AddEntity(PntObj)
            Exit Sub
        End If
        ' If every Z equals the first, the result is a 2d Polyline at that elevation; otherwise it
        ' is a Polyline3d. For example, (0,0,5),(10,0,5) gives a Polyline with Elevation 5, while
        ' (0,0,5),(10,0,6) gives a Polyline3d.
        Dim FlatZ As Boolean = PntLst.TrueForAll(Function(CurPnt) CurPnt.Z = PntLst(0).Z)
        If FlatZ Then
            Dim PlnObj As New Polyline(PntLst.Count)
            PlnObj.SetDatabaseDefaults()
            For PntIdx As Integer = 0 To PntLst.Count - 1
                ' A bulge of 0 and widths of 0 make straight, thin segments.
                PlnObj.AddVertexAt(PntIdx, New Point2d(PntLst(PntIdx).X, PntLst(PntIdx).Y), 0, 0, 0)
            Next
            PlnObj.Elevation = PntLst(0).Z
            PlnObj.Closed = IsCls
            PlnObj.LayerId = _CurLay
            AddEntity(PlnObj)
        Else
            ' SimplePoly draws straight segments through the given vertices, closed when IsCls is
            ' set.
            Dim PlyObj As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(PntLst.ToArray), IsCls)
            PlyObj.SetDatabaseDefaults()
            PlyObj.LayerId = _CurLay
            AddEntity(PlyObj)
        End If
    End Sub

    Private Sub AddEntity(ByVal NewEnt As Entity)
        _EntLst.Add(NewEnt)
        ' The extents are only widened, never narrowed, by each point that SupExtEntity.Points
        ' returns for the entity.
        For Each EntPnt As Point3d In SupExtEntity.Points(NewEnt, 0)
            _MinEas = Math.Min(_MinEas, EntPnt.X) : _MaxEas = Math.Max(_MaxEas, EntPnt.X)
            _MinNor = Math.Min(_MinNor, EntPnt.Y) : _MaxNor = Math.Max(_MaxNor, EntPnt.Y)
            _MinElv = Math.Min(_MinElv, EntPnt.Z) : _MaxElv = Math.Max(_MaxElv, EntPnt.Z)
        Next
    End Sub

    Private Shared Function GpxPoint(ByVal PntNod As XmlNode) As Point3d
        Dim EleNod As XmlNode = PntNod.Item("ele")
        ' lon becomes X and lat becomes Y. Elevation comes from the ele child, or 0 when there is
        ' none.
        Return New Point3d(ToNum(PntNod.Attributes("lon").Value), ToNum(PntNod.Attributes("lat").Value), If(EleNod Is Nothing, 0.0, ToNum(EleNod.InnerText)))
    End Function

    ' "x,y[,z]" (or space separated) text; Z is 0 when missing or not wanted.
    Private Shared Function ParsePoint(ByVal CrdStr As String, ByVal SepChr As Char(), ByVal UseZed As Boolean) As Point3d
        ' RemoveEmptyEntries means repeated separators, as in "1  2", create no empty fields. A
        ' missing X or Y becomes 0.
        Dim CrdVal As String() = CrdStr.Trim.Split(SepChr, StringSplitOptions.RemoveEmptyEntries)
        Dim ValX As Double = If(CrdVal.Length > 0, ToNum(CrdVal(0)), 0.0)
        Dim ValY As Double = If(CrdVal.Length > 1, ToNum(CrdVal(1)), 0.0)
        ' For example, "10 20 5" gives (10,20,5) when UseZed is True and (10,20,0) when it is
        ' False.
        Dim ValZ As Double = If(UseZed AndAlso CrdVal.Length > 2, ToNum(CrdVal(2)), 0.0)
        Return New Point3d(ValX, ValY, ValZ)
    End Function

    Private Shared Function ToNum(ByVal NumStr As String) As Double
        Dim NumVal As Double
        ' Invariant culture is tried first, so "1.5" reads as one and a half in any locale.
        ' Otherwise the current culture is tried, so "1,5" also parses on a comma locale. If both
        ' attempts fail, the result is 0.
        If Double.TryParse(NumStr.Trim, NumberStyles.Float, CultureInfo.InvariantCulture, NumVal) Then Return NumVal
        Double.TryParse(NumStr.Trim, NumVal)
        Return NumVal
    End Function

End Class
