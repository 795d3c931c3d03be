' Fetches ground elevations for AutoCAD points from one web elevation service chosen at
' construction, or derives them from cached map tiles whose pixel colours encode height.
' ElevAtPoint and ElevAtPoints build a provider-specific query URL from each point's X and Y, send
' it through WebProcess, and read numbers out of the XML reply. A failed request yields
' Double.MinValue or an empty list rather than an exception. TilePoints downloads and caches
' tiles, turns each pixel inside the requested extents into a 3D point, and also fills MeshData
' from those points when Index was set to True before the call.
Imports System.Net
Imports System.IO
Imports System.Xml
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Drawing
Imports System.Drawing.Imaging
Imports DotNetSupp

Public Class ComWebElev
#Region "Interface Declarations"
    ''' <summary>
    ''' None matches no Select Case branch, so ElevAtPoint returns Double.MinValue and ElevAtPoints
    ''' returns an empty list whenever the input has any points.
    ''' </summary>
    Public Enum WebProvider
        None = 0
        Bing = 1
        Google = 2
        USGS = 3
    End Enum
    ''' <summary>
    ''' Set only by the constructors; it picks the branch in both elevation methods.
    ''' </summary>
    Private _ProIdv As Int32
    ''' <summary>
    ''' Bing calls return nothing without a key. Google adds the key only when one is set. USGS
    ''' never sends it.
    ''' </summary>
    Private _ApiKey As String = ""
    Public Property ApiKey() As String
        Get
            Return _ApiKey
        End Get
        Set(ByVal value As String)
            _ApiKey = value
        End Set
    End Property
    ''' <summary>
    ''' When True, TilePoints also builds the mesh index into _BldLst after collecting points.
    ''' </summary>
    Private _BldInd As Boolean = False
    Private _BldLst As New List(Of Int32)
    ''' <summary>
    ''' Base URLs are read from the registry once per instance, falling back to the built-in
    ''' defaults. Query paths such as "List?points=" are appended directly, so a stored value must
    ''' end with a slash.
    ''' </summary>
    Private _BngUrl As String = CStr(GenRegistry.RegGetValue("MapWorks", "SurWebElv", "BngUrl", "http://dev.virtualearth.net/REST/v1/Elevation/"))
    Private _GooUrl As String = CStr(GenRegistry.RegGetValue("MapWorks", "SurWebElv", "GooUrl", "https://maps.googleapis.com/maps/api/elevation/"))
    Private _UsgUrl As String = CStr(GenRegistry.RegGetValue("MapWorks", "SurWebElv", "UsgUrl", "http://nationalmap.gov/epqs/"))
#End Region
#Region "Class Procedures"
    Public Function ElevAtPoint(ByVal GeoPnt As Point3d) As Double
        ' Sentinel result, kept when the provider is None, the Bing key is missing, the request
        ' fails or the reply is empty.
        Dim DblVal As Double = Double.MinValue
        Select Case _ProIdv
            Case WebProvider.Bing '< MSDN Bing Reference
                '---see more at: http://msdn.microsoft.com/en-us/library/ff701713.aspx
                If GenStrings.IsValid(_ApiKey) Then
                    Dim UrlExp As String = _BngUrl & "List?points=[y],[x]&output=xml&key=" & _ApiKey
                    ' Y fills the first slot and X the second. Invariant culture keeps a period as
                    ' the decimal separator in any locale, so X=-105.2, Y=40.1 gives
                    ' "points=40.1,-105.2".
                    Dim UrlStr As String = UrlExp.Replace("[x]", GeoPnt.X.ToString(System.Globalization.CultureInfo.InvariantCulture)).Replace("[y]", GeoPnt.Y.ToString(System.Globalization.CultureInfo.InvariantCulture))
                    Dim StrVal As String = WebProcess(UrlStr)
                    If GenStrings.IsValid(StrVal) Then
                        ' Only the text between the first matching open and close tags is parsed,
                        ' which fits the single point sent.
                        DblVal = GenStrings.ToDouble(GenStrings.Extract(StrVal, "<Elevations><int>", "</int></Elevations>"))
                    End If
                End If
            Case WebProvider.Google '< MSDN Google Reference
                '---see more at: https://developers.google.com/maps/documentation/elevation/start
                Dim UrlExp As String = _GooUrl & "xml?locations=[y],[x]"
                If GenStrings.IsValid(_ApiKey) Then UrlExp &= "&key=" & _ApiKey
                Dim UrlStr As String = UrlExp.Replace("[x]", GeoPnt.X.ToString(System.Globalization.CultureInfo.InvariantCulture)).Replace("[y]", GeoPnt.Y.ToString(System.Globalization.CultureInfo.InvariantCulture))
                Dim StrVal As String = WebProcess(UrlStr)
                If GenStrings.IsValid(StrVal) Then
                    DblVal = GenStrings.ToDouble(GenStrings.Extract(StrVal, "<elevation>", "</elevation>"))
                End If
            Case WebProvider.USGS '< USGS Reference
                '---see more at: http://geonames.usgs.gov/webservices/webmap.html
                Dim UrlExp As String = _UsgUrl & "pqs.php?x=[x]&y=[y]&units=Meters&output=xml"
                Dim UrlStr As String = UrlExp.Replace("[x]", GeoPnt.X.ToString(System.Globalization.CultureInfo.InvariantCulture)).Replace("[y]", GeoPnt.Y.ToString(System.Globalization.CultureInfo.InvariantCulture))
                Dim StrVal As String = WebProcess(UrlStr)
                If GenStrings.IsValid(StrVal) Then
                    DblVal = GenStrings.ToDouble(GenStrings.Extract(StrVal, "<Elevation>", "</Elevation>"))
                End If
        End Select
        Return DblVal
    End Function
    Public Function ElevAtPoints(ByVal GeoPts As List(Of Point3d)) As List(Of Double)
        Dim DblLst As New List(Of Double)
        Select Case _ProIdv
            Case WebProvider.Bing '< MSDN Bing Reference
                '---see more at: http://msdn.microsoft.com/en-us/library/ff701713.aspx
                If GenStrings.IsValid(_ApiKey) Then
                    ' Points go out in batches of 50 per request. For 120 points the batches are
                    ' indexes 0-49, 50-99 and 100-119.
                    Dim CurBeg As Int32 = 0
                    Dim PnOffs As Int32 = 50
                    Dim CurEnd As Int32 = PnOffs - 1
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", CLng(GeoPts.Count / PnOffs))
                    Do Until CurBeg >= GeoPts.Count
                        ' Clamps the last batch so the inner loop never indexes past the list end.
                        If CurEnd > (GeoPts.Count - 1) Then CurEnd = GeoPts.Count - 1
                        Dim CrdStr As String = ""
                        For ForIdx As Int32 = CurBeg To CurEnd
                            ' Puts a comma before every pair except the first, giving
                            ' "y1,x1,y2,x2".
                            CrdStr &= IIf(CrdStr.Length <> 0, ",", "")
                            CrdStr &= GeoPts(ForIdx).Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & GeoPts(ForIdx).X.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        Next
                        Dim UrlStr As String = _BngUrl & "List?points=" & CrdStr & "&output=xml&key=" & _ApiKey
                        Dim StrVal As String = WebProcess(UrlStr)
                        If GenStrings.IsValid(StrVal) Then
                            Dim StrExt As String = GenStrings.Extract(StrVal, "<Elevations>", "</Elevations>")
                            ' Turns "<int>5</int><int>7</int>" into "5¦7". The remaining tags are
                            ' then stripped and the text is split on ¦, giving one value per point
                            ' in request order.
                            StrExt = StrExt.Replace("</int><int>", "¦")
                            StrExt = StrExt.Replace("<int>", "")
                            StrExt = StrExt.Replace("</int>", "")
                            Dim StrLst As New List(Of String)(StrExt.Split(CChar("¦")))
                            For Each Itm As String In StrLst
                                DblLst.Add(GenStrings.ToDouble(Itm))
                            Next
                        End If
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        CurBeg += PnOffs
                        CurEnd += PnOffs
                    Loop
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                End If
            Case WebProvider.Google '< MSDN Google Reference
                '---see more at: https://developers.google.com/maps/documentation/elevation/start
                Dim CurBeg As Int32 = 0
                Dim PnOffs As Int32 = 50
                Dim CurEnd As Int32 = PnOffs - 1
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", CLng(GeoPts.Count / PnOffs))
                Do Until CurBeg >= GeoPts.Count
                    If CurEnd > (GeoPts.Count - 1) Then CurEnd = GeoPts.Count - 1
                    Dim CrdStr As String = ""
                    For ForIdx As Int32 = CurBeg To CurEnd
                        ' Google separates coordinate pairs with "|" instead of a comma.
                        CrdStr &= IIf(CrdStr.Length <> 0, "|", "")
                        CrdStr &= GeoPts(ForIdx).Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & GeoPts(ForIdx).X.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    Next
                    Dim UrlStr As String = _GooUrl & "xml?locations=" & CrdStr & "&sensor=false"
                    If GenStrings.IsValid(_ApiKey) Then UrlStr &= "&key=" & _ApiKey
                    Dim StrVal As String = WebProcess(UrlStr)
                    If GenStrings.IsValid(StrVal) Then
                        Dim xmlDoc As New XmlDocument
                        ' Stops the parser from resolving external references in the reply.
                        xmlDoc.XmlResolver = Nothing
                        xmlDoc.LoadXml(StrVal)
                        Dim ChdNod As XmlNodeList = xmlDoc.DocumentElement.ChildNodes
                        For Each ChdItm As XmlNode In ChdNod
                            ' Only children named "result" (compared case-insensitively) are read,
                            ' so each one adds one elevation in reply order.
                            If ChdItm.Name.ToUpper = "RESULT" Then
                                DblLst.Add(GenStrings.ToDouble(ChdItm.Item("elevation").InnerText))
                            End If
                        Next
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    CurBeg += PnOffs
                    CurEnd += PnOffs
                Loop
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            Case WebProvider.USGS '< USGS Reference
                '---see more at: http://geonames.usgs.gov/webservices/webmap.html
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", GeoPts.Count)
                For Each EvlPnt As Point3d In GeoPts
                    ' Each point is its own request. A failed point adds Double.MinValue, so this
                    ' branch always yields one value per input point.
                    DblLst.Add(ElevAtPoint(EvlPnt))
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        End Select
        ' A short result list cannot be matched back to its points, so it is emptied. Callers get
        ' either a full list or nothing.
        If DblLst.Count < GeoPts.Count Then DblLst.Clear()
        Return DblLst
    End Function
    Public Property Index() As Boolean
        Get
            Return _BldInd
        End Get
        Set(ByVal value As Boolean)
            _BldInd = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live list from the last indexed TilePoints call. Each indexed call replaces the
    ''' instance, so references taken earlier keep the old index.
    ''' </summary>
    Public ReadOnly Property MeshData() As List(Of Integer)
        Get
            Return _BldLst
        End Get
    End Property
#End Region
#Region "Subclasses"
    Public Sub New(ByVal ProIdv As WebProvider)
        _ProIdv = ProIdv
    End Sub
    ''' <summary>
    ''' Use this overload for Bing, which returns nothing without a key.
    ''' </summary>
    Public Sub New(ByVal ProIdv As WebProvider, ByVal UseKey As String)
        _ProIdv = ProIdv
        _ApiKey = UseKey
    End Sub
    ''' <summary>
    ''' Cached tiles are reused by file name, so a tile is downloaded at most once per zoom, column
    ''' and row. Network or image errors while downloading are not caught here and reach the caller.
    ''' </summary>
    Public Function TilePoints(ByVal GeoExt As Extents3d, Optional ByVal ZomLev As Int32 = 14) As List(Of Point3d)
        Dim PntLst As New List(Of Point3d)
        Dim WebDat As String = MapDefault.GenWebFol
        ' Makes sure the cache folder exists before any tile is saved. This does nothing if the
        ' folder is already there.
        System.IO.Directory.CreateDirectory(WebDat)
        Dim RowCol As Project.RowColWind = Project.TileWindow(GeoExt, ZomLev)
        For RowIdx As Int32 = RowCol.RowMin To RowCol.RowMax
            For ColIdx As Int32 = RowCol.ColMin To RowCol.ColMax
                Dim WebZen As String = Path.Combine(WebDat, "ZEN-" & ZomLev & "-" & ColIdx & "-" & RowIdx & ".png")
                If Not File.Exists(WebZen) Then '< New Tile
                    Dim TilUrl As String = MapDefault.GenTilUrl & ZomLev & "/" & ColIdx & "/" & RowIdx & ".png"
                    Dim WebReq As HttpWebRequest = WebRequest.Create(TilUrl)
                    Using WebRes As HttpWebResponse = CType(WebReq.GetResponse(), HttpWebResponse)
                        Using WebBmp As Image = Bitmap.FromStream(WebRes.GetResponseStream())
                            WebBmp.Save(WebZen) : WebRes.Close() '< Save locally
                        End Using
                    End Using
                End If
                If File.Exists(WebZen) Then '< Existing Tile
                    ' FromFile keeps the file locked until Dispose, which runs after the pixel
                    ' scan.
                    Dim TilDat As Bitmap = Bitmap.FromFile(WebZen)
                    Dim SthWst As Point3d = Project.TileCoordinates(ColIdx + 0, RowIdx + 0, ZomLev)
                    Dim NorEst As Point3d = Project.TileCoordinates(ColIdx + 1, RowIdx + 1, ZomLev)
                    ' The tile's ground span is divided by its pixel size. For example, a span of
                    ' 256 units over 256 pixels gives cells one unit wide.
                    Dim CelWdt As Double = (NorEst.X - SthWst.X) / GenInteger.ToDouble(TilDat.Width)
                    Dim CelHgt As Double = (SthWst.Y - NorEst.Y) / GenInteger.ToDouble(TilDat.Height)
                    Dim TstPnt As Point3d = Nothing
                    Dim EvlElv As Double = 0.0
                    Dim PntCur As Double = 0.0
                    Dim SouCur As Double
                    Dim PixClr As Color
                    ' Rows walk from the first corner's Y downward by CelHgt, and columns walk
                    ' rightward from its X. Each pixel's top-left ground position becomes a point.
                    SouCur = SthWst.Y
                    For PixRow As Int32 = 0 To TilDat.Height - 1
                        PntCur = SthWst.X
                        For PixCol As Int32 = 0 To TilDat.Width - 1
                            PixClr = TilDat.GetPixel(PixCol, PixRow)
                            ' Height is R*256 + G + B/256 - 32768. For example, R=128, G=10, B=128
                            ' gives 32768+10+0.5-32768 = 10.5.
                            EvlElv = CDbl(PixClr.R * 256 + PixClr.G) + CDbl(PixClr.B / 256) - 32768
                            TstPnt = New Point3d(PntCur, SouCur, EvlElv)
                            ' Pixels outside GeoExt are dropped, because tiles overhang the
                            ' requested extents at their edges.
                            If SupExtExtents3d.Encloses(GeoExt, TstPnt, True) Then
                                PntLst.Add(New Point3d(PntCur, SouCur, EvlElv))
                            End If
                            PntCur += CelWdt
                        Next
                        SouCur -= CelHgt
                    Next
                    TilDat.Dispose()
                End If
            Next
        Next
        If _BldInd Then
            ' The index is built from a scaled copy. The returned points keep their original
            ' coordinates.
            Dim GrdPnt As New List(Of Point3d)(PntLst.ToArray)
            GrdPnt = SupExtPoint3d.Scaled(GrdPnt, 100000)
            _BldLst = SupExtMesh.MeshIndex(GrdPnt)
        End If
        Return PntLst
    End Function
    ''' <summary>
    ''' Any exception is swallowed and an empty string is returned. Callers detect failure with
    ''' GenStrings.IsValid.
    ''' </summary>
    Private Function WebProcess(ByVal QryStr As String) As String
        Dim StrVal As String = String.Empty
        Try
            Dim WebReq As HttpWebRequest = WebRequest.Create(QryStr)
            Using WebRes As WebResponse = WebReq.GetResponse()
                Using StrRea As New StreamReader(WebRes.GetResponseStream())
                    StrVal = StrRea.ReadToEnd() : StrRea.Close()
                End Using
            End Using
        Catch ex As Exception
        End Try
        Return StrVal
    End Function
#End Region
End Class
