' Stand-in for the map-image web services (a tile map service and a web map service): tiles and maps drawn from each request.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Text

''' <summary>
''' Answers on 127.0.0.1 and the port given on the command line:
''' GET /tile/{z}/{y}/{x}.png|.jpg, a 256x256 tile filled with the colour of its zoom, column and row;
''' GET /wms?SERVICE=WMS&amp;REQUEST=GetCapabilities, a WMS 1.3.0 capabilities document listing the layers below;
''' GET /wms?SERVICE=WMS&amp;REQUEST=GetMap&amp;LAYERS=..&amp;BBOX=..&amp;WIDTH=..&amp;HEIGHT=..&amp;FORMAT=image/png|image/jpeg,
''' a WIDTH x HEIGHT map split into equal vertical bands, one per requested layer (left to right), in the layer's colour.
''' </summary>
Public Module MapServer

    Public Const TileSize As Integer = 256

    ''' <summary>The layers the web map service offers: name, title and the colour it paints.</summary>
    Public ReadOnly Layers As (Name As String, Title As String, Colour As Color)() = {
        ("parcels", "Parcels", Color.FromArgb(255, 200, 40, 40)),
        ("water", "Water Bodies", Color.FromArgb(255, 30, 90, 220)),
        ("roads", "Roads", Color.FromArgb(255, 60, 160, 60))}

    ''' <summary>The colour of tile (z, x, y): red from the column, green from the row, blue from the zoom.</summary>
    Public Function TileColour(z As Integer, x As Integer, y As Integer) As Color
        Return Color.FromArgb(255, (x * 37) Mod 256, (y * 59) Mod 256, (z * 10) Mod 256)
    End Function

    Public Function Main(args As String()) As Integer
        Return Serve("MapImages", args, AddressOf Answer)
    End Function

    Private Sub Answer(ctx As HttpListenerContext)
        Dim Res As HttpListenerResponse = ctx.Response
        Dim Prt As String() = ctx.Request.Url.AbsolutePath.Trim("/"c).Split("/"c)
        Dim Qry = ctx.Request.QueryString
        Dim Z, X, Y As Integer
        If Prt.Length = 4 AndAlso Prt(0) = "tile" AndAlso Integer.TryParse(Prt(1), Z) AndAlso Integer.TryParse(Prt(2), Y) AndAlso
           Integer.TryParse(Path.GetFileNameWithoutExtension(Prt(3)), X) AndAlso Z >= 0 AndAlso Z <= 24 AndAlso
           X >= 0 AndAlso Y >= 0 AndAlso X < (1 << Z) AndAlso Y < (1 << Z) Then
            Using Bmp As New Bitmap(TileSize, TileSize, PixelFormat.Format32bppArgb), Grp As Graphics = Graphics.FromImage(Bmp)
                Grp.Clear(TileColour(Z, X, Y))
                SendImage(Res, Bmp, Path.GetExtension(Prt(3)).ToLowerInvariant() <> ".png")
            End Using
        ElseIf Prt.Length = 1 AndAlso Prt(0) = "wms" AndAlso String.Equals(Qry("SERVICE"), "WMS", StringComparison.OrdinalIgnoreCase) Then
            Select Case If(Qry("REQUEST"), "").ToLowerInvariant()
                Case "getcapabilities"
                    SendText(Res, "text/xml", Capabilities())
                Case "getmap"
                    GetMap(Res, Qry("LAYERS"), Qry("BBOX"), Qry("WIDTH"), Qry("HEIGHT"), Qry("FORMAT"))
                Case Else
                    SendError(Res, "OperationNotSupported", "Unknown request")
            End Select
        Else
            Res.StatusCode = 404
        End If
        Res.Close()
    End Sub

    ''' <summary>The capabilities document: a root layer holding one named layer per entry of Layers, each covering the world.</summary>
    Private Function Capabilities() As String
        Dim Xml As New StringBuilder()
        Xml.Append("<?xml version=""1.0"" encoding=""UTF-8""?>")
        Xml.Append("<WMS_Capabilities version=""1.3.0"" xmlns=""http://www.opengis.net/wms"">")
        Xml.Append("<Service><Name>WMS</Name><Title>Map images stand-in</Title></Service>")
        Xml.Append("<Capability><Request><GetMap><Format>image/png</Format><Format>image/jpeg</Format></GetMap></Request>")
        Xml.Append("<Layer><Title>All layers</Title><CRS>CRS:84</CRS>")
        For Each Lay In Layers
            Xml.Append("<Layer queryable=""0""><Name>" & Lay.Name & "</Name><Title>" & Lay.Title & "</Title>")
            Xml.Append("<EX_GeographicBoundingBox><westBoundLongitude>-180</westBoundLongitude><eastBoundLongitude>180</eastBoundLongitude>")
            Xml.Append("<southBoundLatitude>-90</southBoundLatitude><northBoundLatitude>90</northBoundLatitude></EX_GeographicBoundingBox></Layer>")
        Next
        Xml.Append("</Layer></Capability></WMS_Capabilities>")
        Return Xml.ToString()
    End Function

    ''' <summary>The map of the layers asked for, or a service exception when a layer, the box or the size is wrong.</summary>
    Private Sub GetMap(res As HttpListenerResponse, lay As String, box As String, wid As String, hgt As String, fmt As String)
        Dim Names As String() = If(lay, "").Split(","c)
        Dim Cols As New List(Of Color)
        For Each Nam As String In Names
            Dim Idx As Integer = Array.FindIndex(Layers, Function(l) l.Name = Nam)
            If Idx < 0 Then SendError(res, "LayerNotDefined", "Unknown layer " & Nam) : Return
            Cols.Add(Layers(Idx).Colour)
        Next
        Dim W, H As Integer
        Dim Crn As String() = If(box, "").Split(","c)
        Dim Val As Double
        If Not Integer.TryParse(wid, W) OrElse Not Integer.TryParse(hgt, H) OrElse W < 1 OrElse H < 1 OrElse W > 8192 OrElse H > 8192 OrElse
           Crn.Length <> 4 OrElse Not Crn.All(Function(c) Double.TryParse(c, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Val)) Then
            SendError(res, "InvalidParameterValue", "Bad BBOX, WIDTH or HEIGHT")
            Return
        End If
        Using Bmp As New Bitmap(W, H, PixelFormat.Format32bppArgb), Grp As Graphics = Graphics.FromImage(Bmp)
            For I As Integer = 0 To Cols.Count - 1
                Dim X0 As Integer = W * I \ Cols.Count
                Using Brs As New SolidBrush(Cols(I))
                    Grp.FillRectangle(Brs, X0, 0, W * (I + 1) \ Cols.Count - X0, H)
                End Using
            Next
            SendImage(res, Bmp, If(fmt, "").ToLowerInvariant().Contains("jpeg"))
        End Using
    End Sub

    Private Sub SendImage(res As HttpListenerResponse, bmp As Bitmap, jpeg As Boolean)
        Using Mem As New MemoryStream()
            bmp.Save(Mem, If(jpeg, ImageFormat.Jpeg, ImageFormat.Png))
            Send(res, If(jpeg, "image/jpeg", "image/png"), Mem.ToArray())
        End Using
    End Sub

    Private Sub SendError(res As HttpListenerResponse, code As String, msg As String)
        res.StatusCode = 400
        SendText(res, "text/xml", "<?xml version=""1.0""?><ServiceExceptionReport version=""1.3.0""><ServiceException code=""" & code & """>" & msg & "</ServiceException></ServiceExceptionReport>")
    End Sub

    Private Sub SendText(res As HttpListenerResponse, type As String, txt As String)
        Send(res, type, Encoding.UTF8.GetBytes(txt))
    End Sub

    Private Sub Send(res As HttpListenerResponse, type As String, buf As Byte())
        res.ContentType = type
        res.ContentLength64 = buf.Length
        res.OutputStream.Write(buf, 0, buf.Length)
    End Sub

End Module
