Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace DotNetSupp

    ''' <summary>Colour helpers for web and KML output.</summary>
    Public Module GenColor

        ''' <summary>Two colours held together (e.g. a line and a fill colour).</summary>
        Public Structure ColorPair
            Public Item1 As Color
            Public Item2 As Color
            Public Sub New(ByVal Item1 As Color, ByVal Item2 As Color)
                Me.Item1 = Item1 : Me.Item2 = Item2
            End Sub
        End Structure

        ''' <summary>The colour with its red, green and blue multiplied by Factor (below 1 darker, above 1 lighter;
        ''' clamped to 0..255), alpha kept.</summary>
        Public Function Adjust(ByVal Col As Color, ByVal Factor As Double) As Color
            Dim Chn As Func(Of Integer, Integer) = Function(V) CInt(Math.Max(0, Math.Min(255, Math.Round(V * Factor))))
            Return Color.FromArgb(Col.A, Chn(Col.R), Chn(Col.G), Chn(Col.B))
        End Function

        ''' <summary>The colour as KML writes it: aabbggrr in hex.</summary>
        Public Function ToEarthABGR(ByVal Col As Color) As String
            Return (Col.A.ToString("x2") & Col.B.ToString("x2") & Col.G.ToString("x2") & Col.R.ToString("x2"))
        End Function

        ''' <summary>The colour as HTML writes it: #RRGGBB.</summary>
        Public Function ToHtmlRGB(ByVal Col As Color) As String
            Return "#" & Col.R.ToString("X2") & Col.G.ToString("X2") & Col.B.ToString("X2")
        End Function

        ''' <summary>The colour as a script's rgb(r,g,b).</summary>
        Public Function ToJavaRGB(ByVal Col As Color) As String
            Return "rgb(" & Col.R.ToString & "," & Col.G.ToString & "," & Col.B.ToString & ")"
        End Function

        ''' <summary>True when red, green and blue each differ by no more than the tolerance.</summary>
        Public Function IsSimilar(ByVal Col1 As Color, ByVal Col2 As Color, ByVal Tolerance As Double) As Boolean
            Return Math.Abs(CInt(Col1.R) - CInt(Col2.R)) <= Tolerance AndAlso
                   Math.Abs(CInt(Col1.G) - CInt(Col2.G)) <= Tolerance AndAlso
                   Math.Abs(CInt(Col1.B) - CInt(Col2.B)) <= Tolerance
        End Function

    End Module

    ''' <summary>Image helpers (GenImage.ToDouble shares its name with GenStrings.ToDouble, so these are shared members).</summary>
    Public NotInheritable Class GenImage

        Private Sub New()
        End Sub

        ''' <summary>Where a photo was taken and where it looked, from its GPS tags.</summary>
        Public Structure ImageInfo
            Public LatVal As Double
            Public LngVal As Double
            Public AltVal As Double
            ''' <summary>Direction of view, degrees from north.</summary>
            Public VueDir As Double
            ''' <summary>Distance to the subject (GPS destination distance).</summary>
            Public VueDis As Double
            ''' <summary>The camera orientation tag (1 upright, 3 upside down, 6 and 8 turned).</summary>
            Public CamOri As Integer
        End Structure

        ''' <summary>The file-dialog filter of the image files the program writes and reads.</summary>
        Public Shared ReadOnly Property ImageFilters As String
            Get
                Return "PNG Image (*.png)|*.png|JPEG Image (*.jpg)|*.jpg;*.jpeg|Bitmap Image (*.bmp)|*.bmp|TIFF Image (*.tif)|*.tif;*.tiff|GIF Image (*.gif)|*.gif"
            End Get
        End Property

        ''' <summary>The image format for a file name or extension ("x.jpg", ".jpg", "jpg"); PNG when unknown.</summary>
        Public Shared Function FormatByExt(ByVal FilNam As String) As ImageFormat
            Dim Ext As String = If(FilNam, "").Trim.ToLowerInvariant
            If Ext.Contains(".") Then Ext = Ext.Substring(Ext.LastIndexOf("."c) + 1)
            Select Case Ext
                Case "jpg", "jpeg", "jpe" : Return ImageFormat.Jpeg
                Case "bmp" : Return ImageFormat.Bmp
                Case "gif" : Return ImageFormat.Gif
                Case "tif", "tiff" : Return ImageFormat.Tiff
                Case "emf" : Return ImageFormat.Emf
                Case "wmf" : Return ImageFormat.Wmf
                Case "ico" : Return ImageFormat.Icon
                Case Else : Return ImageFormat.Png
            End Select
        End Function

        ''' <summary>The image read into memory, so the file is not kept open (it may be moved or deleted).</summary>
        Public Shared Function LoadByStream(ByVal FilNam As String) As Bitmap
            Using Ms As New MemoryStream(File.ReadAllBytes(FilNam))
                Using Img As Image = Image.FromStream(Ms)
                    Return New Bitmap(Img)
                End Using
            End Using
        End Function

        ''' <summary>The image as base64 PNG (for a data: URL).</summary>
        Public Shared Function ToBase64(ByVal Img As Image) As String
            If Img Is Nothing Then Return ""
            Using Ms As New MemoryStream
                Img.Save(Ms, ImageFormat.Png)
                Return Convert.ToBase64String(Ms.ToArray)
            End Using
        End Function

        ''' <summary>The double at the byte offset of a TIFF property holding doubles (e.g. ModelPixelScale).</summary>
        Public Shared Function ToDouble(ByVal Prp As PropertyItem, ByVal Offset As Integer) As Double
            If Prp Is Nothing OrElse Prp.Value Is Nothing OrElse Offset + 8 > Prp.Value.Length Then Return 0
            Return BitConverter.ToDouble(Prp.Value, Offset)
        End Function

        ''' <summary>All the doubles a TIFF property holds (e.g. ModelTiepoint).</summary>
        Public Shared Function ToDoubleList(ByVal Prp As PropertyItem) As List(Of Double)
            Dim Res As New List(Of Double)
            If Prp Is Nothing OrElse Prp.Value Is Nothing Then Return Res
            For Off As Integer = 0 To Prp.Value.Length - 8 Step 8
                Res.Add(BitConverter.ToDouble(Prp.Value, Off))
            Next
            Return Res
        End Function

        ' A rational (two unsigned 32-bit numbers) of an EXIF property.
        Private Shared Function Rational(ByVal Prp As PropertyItem, ByVal Index As Integer) As Double
            Dim Off As Integer = Index * 8
            If Prp.Value Is Nothing OrElse Off + 8 > Prp.Value.Length Then Return 0
            Dim Num As UInteger = BitConverter.ToUInt32(Prp.Value, Off), Den As UInteger = BitConverter.ToUInt32(Prp.Value, Off + 4)
            If Den = 0 Then Return 0
            Return Num / CDbl(Den)
        End Function

        ''' <summary>The GPS position, altitude, view direction and distance, and the orientation of a photo
        ''' (zeros for what it does not hold; south and west negative, below sea level negative).</summary>
        Public Shared Function GetGeoInfo(ByVal FilNam As String) As ImageInfo
            Dim Res As New ImageInfo
            If String.IsNullOrEmpty(FilNam) OrElse Not File.Exists(FilNam) Then Return Res
            Try
                ' Read from the file itself: Mono's image loader takes EXIF tags only from a file, not a stream.
                Using Img As Image = Image.FromFile(FilNam)
                    Dim Prps As New Dictionary(Of Integer, PropertyItem)
                    For Each Prp As PropertyItem In Img.PropertyItems
                        Prps(Prp.Id) = Prp
                    Next
                    Dim Dms = Function(Id As Integer) As Double
                                  If Not Prps.ContainsKey(Id) Then Return 0
                                  Return Rational(Prps(Id), 0) + Rational(Prps(Id), 1) / 60.0 + Rational(Prps(Id), 2) / 3600.0
                              End Function
                    Dim Ref = Function(Id As Integer) As String
                                  If Not Prps.ContainsKey(Id) OrElse Prps(Id).Value Is Nothing Then Return ""
                                  Return Encoding.ASCII.GetString(Prps(Id).Value).Trim(ChrW(0), " "c).ToUpperInvariant
                              End Function
                    Res.LatVal = Dms(&H2) * If(Ref(&H1) = "S", -1, 1)
                    Res.LngVal = Dms(&H4) * If(Ref(&H3) = "W", -1, 1)
                    If Prps.ContainsKey(&H6) Then
                        Res.AltVal = Rational(Prps(&H6), 0)
                        If Prps.ContainsKey(&H5) AndAlso Prps(&H5).Value IsNot Nothing AndAlso Prps(&H5).Value.Length > 0 AndAlso Prps(&H5).Value(0) = 1 Then Res.AltVal = -Res.AltVal
                    End If
                    If Prps.ContainsKey(&H11) Then Res.VueDir = Rational(Prps(&H11), 0)
                    If Prps.ContainsKey(&H1A) Then Res.VueDis = Rational(Prps(&H1A), 0)
                    If Prps.ContainsKey(&H112) AndAlso Prps(&H112).Value IsNot Nothing AndAlso Prps(&H112).Value.Length >= 2 Then
                        Res.CamOri = BitConverter.ToUInt16(Prps(&H112).Value, 0)
                    End If
                End Using
            Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is OutOfMemoryException
                ' Not an image: no position.
            End Try
            Return Res
        End Function

    End Class

    ''' <summary>Rich text box helpers.</summary>
    Public Module GenRichTextBox

        ''' <summary>Asks for a text and selects its next occurrence after the caret (wrapping to the start).</summary>
        Public Sub FindDialog(ByVal Rtb As RichTextBox)
            If Rtb Is Nothing Then Exit Sub
            Dim Fnd As String = Microsoft.VisualBasic.Interaction.InputBox("Find what:", "Find", Rtb.SelectedText)
            If String.IsNullOrEmpty(Fnd) Then Exit Sub
            Dim Pos As Integer = Rtb.Find(Fnd, Math.Min(Rtb.TextLength, Rtb.SelectionStart + Rtb.SelectionLength), RichTextBoxFinds.None)
            If Pos < 0 Then Pos = Rtb.Find(Fnd, 0, RichTextBoxFinds.None)
            If Pos < 0 Then
                MessageBox.Show("""" & Fnd & """ was not found.", "Find", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Rtb.Focus()
            End If
        End Sub

        ''' <summary>The box's text as HTML: bold, italic and underline kept as b, i and u, line breaks as br.</summary>
        Public Function GetHtml(ByVal Rtb As RichTextBox) As String
            If Rtb Is Nothing Then Return ""
            Dim Sb As New StringBuilder
            Dim SelBeg As Integer = Rtb.SelectionStart, SelLen As Integer = Rtb.SelectionLength
            Dim CurSty As FontStyle = FontStyle.Regular
            Dim Txt As String = Rtb.Text
            For I As Integer = 0 To Txt.Length - 1
                Rtb.Select(I, 1)
                Dim Sty As FontStyle = If(Rtb.SelectionFont Is Nothing, FontStyle.Regular, Rtb.SelectionFont.Style)
                If Sty <> CurSty Then
                    Sb.Append(CloseTags(CurSty)).Append(OpenTags(Sty))
                    CurSty = Sty
                End If
                Select Case Txt(I)
                    Case ControlChars.Lf : Sb.Append("<br>" & vbCrLf)
                    Case ControlChars.Cr
                    Case Else : Sb.Append(WebUtility.HtmlEncode(Txt(I).ToString))
                End Select
            Next
            Sb.Append(CloseTags(CurSty))
            Rtb.Select(SelBeg, SelLen)
            Return Sb.ToString
        End Function

        Private Function OpenTags(ByVal Sty As FontStyle) As String
            Return If(Sty.HasFlag(FontStyle.Bold), "<b>", "") & If(Sty.HasFlag(FontStyle.Italic), "<i>", "") & If(Sty.HasFlag(FontStyle.Underline), "<u>", "")
        End Function

        Private Function CloseTags(ByVal Sty As FontStyle) As String
            Return If(Sty.HasFlag(FontStyle.Underline), "</u>", "") & If(Sty.HasFlag(FontStyle.Italic), "</i>", "") & If(Sty.HasFlag(FontStyle.Bold), "</b>", "")
        End Function

        ''' <summary>Fills the box from HTML: b/strong, i/em and u set the style, br and the end of p or div
        ''' break the line, other tags are dropped and entities decoded.</summary>
        Public Sub SetHtml(ByVal Rtb As RichTextBox, ByVal Html As String)
            If Rtb Is Nothing Then Exit Sub
            Rtb.Clear()
            If String.IsNullOrEmpty(Html) Then Exit Sub
            Dim Src As String = Html.Replace(vbCr, "").Replace(vbLf, "")
            ' The text of a page's head (its title), styles and scripts is not shown.
            Dim Bold As Integer = 0, Ital As Integer = 0, Undr As Integer = 0, Hide As Integer = 0
            Dim BasFnt As Font = Rtb.Font
            For Each M As Match In Regex.Matches(Src, "<(/?)([a-zA-Z0-9]+)[^>]*>|[^<]+")
                If M.Value.StartsWith("<") Then
                    Dim Cls As Boolean = M.Groups(1).Value = "/"
                    Dim Inc As Integer = If(Cls, -1, 1)
                    Select Case M.Groups(2).Value.ToLowerInvariant
                        Case "b", "strong" : Bold = Math.Max(0, Bold + Inc)
                        Case "i", "em" : Ital = Math.Max(0, Ital + Inc)
                        Case "u" : Undr = Math.Max(0, Undr + Inc)
                        Case "br" : Rtb.AppendText(vbLf)
                        Case "p", "div" : If Cls Then Rtb.AppendText(vbLf)
                        Case "head", "title", "style", "script" : Hide = Math.Max(0, Hide + Inc)
                    End Select
                ElseIf Hide = 0 Then
                    Dim Txt As String = WebUtility.HtmlDecode(M.Value)
                    Dim Sty As FontStyle = FontStyle.Regular
                    If Bold > 0 Then Sty = Sty Or FontStyle.Bold
                    If Ital > 0 Then Sty = Sty Or FontStyle.Italic
                    If Undr > 0 Then Sty = Sty Or FontStyle.Underline
                    Dim Beg As Integer = Rtb.TextLength
                    Rtb.AppendText(Txt)
                    Rtb.Select(Beg, Rtb.TextLength - Beg)
                    Rtb.SelectionFont = New Font(BasFnt, Sty)
                End If
            Next
            Rtb.Select(0, 0)
        End Sub

        ''' <summary>Shows the box's text in the web browser (as an HTML page in the temporary folder).</summary>
        Public Sub SendToBrowser(ByVal Rtb As RichTextBox)
            If Rtb Is Nothing Then Exit Sub
            Dim Html As String = "<html><body style=""font-family:'" & Rtb.Font.Name & "'; font-size:" &
                Rtb.Font.SizeInPoints.ToString(CultureInfo.InvariantCulture) & "pt"">" & vbCrLf & GetHtml(Rtb) & vbCrLf & "</body></html>"
            GenDataGrid.ShowHtml(Html)
        End Sub

        ''' <summary>Colours the text from character BegPos up to EndPos (exclusive); the selection is kept.</summary>
        Public Sub SetForeColor(ByVal Rtb As RichTextBox, ByVal BegPos As Integer, ByVal EndPos As Integer, ByVal Col As Color)
            If Rtb Is Nothing Then Exit Sub
            Dim SelBeg As Integer = Rtb.SelectionStart, SelLen As Integer = Rtb.SelectionLength
            Dim Beg As Integer = Math.Max(0, Math.Min(BegPos, Rtb.TextLength))
            Rtb.Select(Beg, Math.Max(0, Math.Min(EndPos, Rtb.TextLength) - Beg))
            Rtb.SelectionColor = Col
            Rtb.Select(SelBeg, SelLen)
        End Sub

        ''' <summary>Highlights the text from character BegPos up to EndPos (exclusive); the selection is kept.</summary>
        Public Sub SetBackColor(ByVal Rtb As RichTextBox, ByVal BegPos As Integer, ByVal EndPos As Integer, ByVal Col As Color)
            If Rtb Is Nothing Then Exit Sub
            Dim SelBeg As Integer = Rtb.SelectionStart, SelLen As Integer = Rtb.SelectionLength
            Dim Beg As Integer = Math.Max(0, Math.Min(BegPos, Rtb.TextLength))
            Rtb.Select(Beg, Math.Max(0, Math.Min(EndPos, Rtb.TextLength) - Beg))
            Rtb.SelectionBackColor = Col
            Rtb.Select(SelBeg, SelLen)
        End Sub

        ''' <summary>The page a web browser shows, as rich text (its text with the line breaks of its paragraphs).</summary>
        Public Function RichText(ByVal Brw As WebBrowser) As String
            Dim Html As String = ""
            If Brw IsNot Nothing Then
                Try
                    Html = Brw.DocumentText
                Catch ex As Exception When TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is NotSupportedException
                    Html = ""
                End Try
                If String.IsNullOrEmpty(Html) AndAlso Brw.Url IsNot Nothing AndAlso Brw.Url.IsFile AndAlso File.Exists(Brw.Url.LocalPath) Then
                    Html = File.ReadAllText(Brw.Url.LocalPath)
                End If
            End If
            Using Rtb As New RichTextBox
                Dim Bdy As Match = Regex.Match(Html, "<body[^>]*>(.*)</body>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                SetHtml(Rtb, If(Bdy.Success, Bdy.Groups(1).Value, Regex.Replace(Html, "<head.*?</head>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)))
                Return Rtb.Rtf
            End Using
        End Function

    End Module

    ''' <summary>Reads text aloud, or into a wave file, with the speech engine the machine has (espeak-ng or espeak).</summary>
    Public Module GenSpeech

        ''' <summary>Speaks the text; when Output is a file name the speech is written there as a wave file instead.</summary>
        Public Sub Speak(ByVal Text As String, Optional ByVal Output As Object = Nothing)
            If String.IsNullOrEmpty(Text) Then Exit Sub
            Dim Args As String = ""
            If TypeOf Output Is String AndAlso CStr(Output).Length > 0 Then Args = "-w """ & CStr(Output) & """ "
            For Each Eng As String In New String() {"espeak-ng", "espeak"}
                Try
                    Dim Psi As New ProcessStartInfo(Eng, Args & """" & Text.Replace("""", "'") & """") With {.UseShellExecute = False, .CreateNoWindow = True}
                    Using Prc As Process = Process.Start(Psi)
                        Prc.WaitForExit()
                    End Using
                    Exit Sub
                Catch ex As System.ComponentModel.Win32Exception
                    ' This engine is not installed: try the next one.
                End Try
            Next
        End Sub

    End Module

    ''' <summary>Zip archive helpers.</summary>
    Public Module GenCompression

        ''' <summary>Packs the folder's files into the zip file (replaced when it exists), with names relative to the folder.</summary>
        Public Sub CompressZip(ByVal SrcFol As String, ByVal ZipFil As String)
            If File.Exists(ZipFil) Then File.Delete(ZipFil)
            ZipFile.CreateFromDirectory(SrcFol, ZipFil, CompressionLevel.Optimal, False)
        End Sub

        ''' <summary>Unpacks every file of the zip into the folder (existing files are replaced).</summary>
        Public Sub DecompressZip(ByVal ZipFil As String, ByVal DstFol As String)
            Directory.CreateDirectory(DstFol)
            Using Arc As ZipArchive = ZipFile.OpenRead(ZipFil)
                For Each Ent As ZipArchiveEntry In Arc.Entries
                    Dim DstPth As String = Path.GetFullPath(Path.Combine(DstFol, Ent.FullName.Replace("\"c, "/"c).Replace("/"c, Path.DirectorySeparatorChar)))
                    If Not DstPth.StartsWith(Path.GetFullPath(DstFol), StringComparison.OrdinalIgnoreCase) Then Continue For
                    If Ent.Name.Length = 0 Then
                        Directory.CreateDirectory(DstPth)
                    Else
                        Directory.CreateDirectory(Path.GetDirectoryName(DstPth))
                        Ent.ExtractToFile(DstPth, True)
                    End If
                Next
            End Using
        End Sub

        ''' <summary>Unpacks the one named file of the zip into the folder (replacing it); returns its path, or "" when the zip lacks it.</summary>
        Public Function DecompressFile(ByVal ZipFil As String, ByVal EntNam As String, ByVal DstFol As String) As String
            Using Arc As ZipArchive = ZipFile.OpenRead(ZipFil)
                For Each Ent As ZipArchiveEntry In Arc.Entries
                    If String.Equals(Ent.Name, EntNam, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(Ent.FullName, EntNam, StringComparison.OrdinalIgnoreCase) Then
                        Directory.CreateDirectory(DstFol)
                        Dim DstPth As String = Path.Combine(DstFol, Ent.Name)
                        Ent.ExtractToFile(DstPth, True)
                        Return DstPth
                    End If
                Next
            End Using
            Return ""
        End Function

    End Module

End Namespace
