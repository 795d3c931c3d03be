' Stand-in for the terrain-tile web service: serves Terrarium PNG elevation tiles computed from each pixel's position.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net

''' <summary>
''' Answers GET /terrarium/{z}/{x}/{y}.png on 127.0.0.1 and the port given on the command line
''' with a 256x256 tile whose pixels encode elevation as R*256 + G + B/256 - 32768 metres.
''' </summary>
Public Module TileServer

    Public Const TileSize As Integer = 256

    ''' <summary>The ground the service reports: a plane in lon/lat (degrees), in metres.</summary>
    Public Function Elevation(lon As Double, lat As Double) As Double
        Return 1000.0 + 100.0 * lon + 150.0 * lat
    End Function

    ''' <summary>The tile's pixels, row 0 at its north edge, each at its north-west corner (Web Mercator tile math).</summary>
    Public Function Tile(z As Integer, x As Integer, y As Integer) As Bitmap
        Dim Bmp As New Bitmap(TileSize, TileSize, PixelFormat.Format32bppArgb)
        Dim Scl As Double = Math.Pow(2, z) * TileSize
        For Py As Integer = 0 To TileSize - 1
            Dim Lat As Double = Math.Atan(Math.Sinh(Math.PI * (1.0 - 2.0 * (y * TileSize + Py) / Scl))) * 180.0 / Math.PI
            For Px As Integer = 0 To TileSize - 1
                Dim Lon As Double = (x * TileSize + Px) / Scl * 360.0 - 180.0
                ' Elevation in 1/256 metre steps above -32768, split over the three colour bytes.
                Dim Stp As Long = CLng(Math.Round((Elevation(Lon, Lat) + 32768.0) * 256.0))
                Stp = Math.Max(0L, Math.Min(&HFFFFFFL, Stp))
                Bmp.SetPixel(Px, Py, Color.FromArgb(255, CInt(Stp >> 16), CInt((Stp >> 8) And 255), CInt(Stp And 255)))
            Next
        Next
        Return Bmp
    End Function

    Public Function Main(args As String()) As Integer
        Return Serve("TerrainTiles", args, AddressOf Answer)
    End Function

    Private Sub Answer(ctx As HttpListenerContext)
        Dim Res As HttpListenerResponse = ctx.Response
        Dim Prt As String() = ctx.Request.Url.AbsolutePath.Trim("/"c).Split("/"c)
        Dim Z, X, Y As Integer
        If ctx.Request.HttpMethod = "GET" AndAlso Prt.Length = 4 AndAlso Prt(0) = "terrarium" AndAlso Prt(3).EndsWith(".png") AndAlso
           Integer.TryParse(Prt(1), Z) AndAlso Integer.TryParse(Prt(2), X) AndAlso Integer.TryParse(Prt(3).Substring(0, Prt(3).Length - 4), Y) AndAlso
           Z >= 0 AndAlso Z <= 24 AndAlso X >= 0 AndAlso Y >= 0 AndAlso X < (1 << Z) AndAlso Y < (1 << Z) Then
            Dim Buf As Byte()
            Using Bmp As Bitmap = Tile(Z, X, Y), Mem As New MemoryStream()
                Bmp.Save(Mem, ImageFormat.Png)
                Buf = Mem.ToArray()
            End Using
            Res.ContentType = "image/png"
            Res.ContentLength64 = Buf.Length
            Res.OutputStream.Write(Buf, 0, Buf.Length)
        Else
            Res.StatusCode = 404
        End If
        Res.Close()
    End Sub

End Module
