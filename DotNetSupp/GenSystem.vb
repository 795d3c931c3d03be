Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Microsoft.Win32

Namespace DotNetSupp

    ''' <summary>Binary file helpers: little-endian values written Count times, strings as single bytes,
    ''' and reads that swap the byte order of big-endian files.</summary>
    Public Module GenBinary

        Private ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

        ''' <summary>Writes the byte Count times (e.g. WriteByte(Wrt, 0, 100) reserves 100 zero bytes).</summary>
        Public Sub WriteByte(ByVal Wrt As BinaryWriter, ByVal Value As Byte, Optional ByVal Count As Integer = 1)
            For I As Integer = 1 To Count : Wrt.Write(Value) : Next
        End Sub

        Public Sub WriteShort(ByVal Wrt As BinaryWriter, ByVal Value As Short, Optional ByVal Count As Integer = 1)
            For I As Integer = 1 To Count : Wrt.Write(Value) : Next
        End Sub

        Public Sub WriteInt16(ByVal Wrt As BinaryWriter, ByVal Value As Short, Optional ByVal Count As Integer = 1)
            WriteShort(Wrt, Value, Count)
        End Sub

        Public Sub WriteUShort(ByVal Wrt As BinaryWriter, ByVal Value As UShort, Optional ByVal Count As Integer = 1)
            For I As Integer = 1 To Count : Wrt.Write(Value) : Next
        End Sub

        Public Sub WriteUInt16(ByVal Wrt As BinaryWriter, ByVal Value As UShort, Optional ByVal Count As Integer = 1)
            WriteUShort(Wrt, Value, Count)
        End Sub

        ''' <summary>Writes the value Count times; a Count of -1 writes it once big-endian (shapefile headers).</summary>
        Public Sub WriteInt32(ByVal Wrt As BinaryWriter, ByVal Value As Integer, Optional ByVal Count As Integer = 1)
            If Count < 0 Then Wrt.Write(GenConvert.EndianInteger(Value)) : Return
            For I As Integer = 1 To Count : Wrt.Write(Value) : Next
        End Sub

        Public Sub WriteUInt32(ByVal Wrt As BinaryWriter, ByVal Value As UInteger, Optional ByVal Count As Integer = 1)
            For I As Integer = 1 To Count : Wrt.Write(Value) : Next
        End Sub

        Public Sub WriteUInt64(ByVal Wrt As BinaryWriter, ByVal Value As ULong, Optional ByVal Count As Integer = 1)
            For I As Integer = 1 To Count : Wrt.Write(Value) : Next
        End Sub

        Public Sub WriteSingle(ByVal Wrt As BinaryWriter, ByVal Value As Single, Optional ByVal Count As Integer = 1)
            For I As Integer = 1 To Count : Wrt.Write(Value) : Next
        End Sub

        Public Sub WriteDouble(ByVal Wrt As BinaryWriter, ByVal Value As Double, Optional ByVal Count As Integer = 1)
            For I As Integer = 1 To Count : Wrt.Write(Value) : Next
        End Sub

        ''' <summary>Writes the characters as single bytes, without a length prefix. With Length &gt; 0 the text
        ''' is cut or padded with zero bytes to that many bytes; with NulTerm a zero byte follows.</summary>
        Public Sub WriteString(ByVal Wrt As BinaryWriter, ByVal Value As String, Optional ByVal Length As Integer = 0, Optional ByVal NulTerm As Boolean = False)
            Dim Byt() As Byte = Latin1.GetBytes(If(Value, ""))
            If Length > 0 AndAlso Byt.Length <> Length Then Array.Resize(Byt, Length)
            Wrt.Write(Byt)
            If NulTerm Then Wrt.Write(CByte(0))
        End Sub

        ''' <summary>Reads a double; BigEndian reverses the byte order.</summary>
        Public Function ReadDouble(ByVal Rdr As BinaryReader, Optional ByVal BigEndian As Boolean = False) As Double
            If Not BigEndian Then Return Rdr.ReadDouble
            Dim Byt() As Byte = Rdr.ReadBytes(8)
            Array.Reverse(Byt)
            Return BitConverter.ToDouble(Byt, 0)
        End Function

        ''' <summary>Reads a 32-bit integer; BigEndian reverses the byte order.</summary>
        Public Function ReadInt32(ByVal Rdr As BinaryReader, Optional ByVal BigEndian As Boolean = False) As Integer
            If Not BigEndian Then Return Rdr.ReadInt32
            Dim Byt() As Byte = Rdr.ReadBytes(4)
            Array.Reverse(Byt)
            Return BitConverter.ToInt32(Byt, 0)
        End Function

    End Module

    ''' <summary>Byte array helpers.</summary>
    Public Module GenByteArray

        ''' <summary>The bytes read as unsigned 16-bit little-endian values (a TIFF SHORT array).</summary>
        Public Function ToIntList(ByVal Bytes() As Byte) As List(Of Integer)
            Dim Res As New List(Of Integer)
            If Bytes Is Nothing Then Return Res
            For I As Integer = 0 To Bytes.Length - 2 Step 2
                Res.Add(CInt(BitConverter.ToUInt16(Bytes, I)))
            Next
            Return Res
        End Function

    End Module

    ''' <summary>Settings kept in the current user's registry under Software\AppName\Section.</summary>
    Public Module GenRegistry

        Private Function KeyPath(ByVal AppName As String, ByVal Section As String) As String
            Return "Software\" & AppName & If(String.IsNullOrEmpty(Section), "", "\" & Section)
        End Function

        ''' <summary>The stored value, converted to the default's type; the default when nothing is stored
        ''' or the stored text does not convert.</summary>
        Public Function RegGetValue(ByVal AppName As String, ByVal Section As String, ByVal Key As String, Optional ByVal DefVal As Object = "") As Object
            Try
                Using RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyPath(AppName, Section), False)
                    If RegKey Is Nothing Then Return DefVal
                    Dim Val As Object = RegKey.GetValue(Key, Nothing)
                    If Val Is Nothing Then Return DefVal
                    If DefVal Is Nothing OrElse TypeOf DefVal Is String Then Return Val.ToString
                    If TypeOf DefVal Is Boolean Then
                        Dim Bln As Boolean
                        If Boolean.TryParse(Val.ToString, Bln) Then Return Bln
                        Return GenStrings.ToBoolean(Val.ToString)
                    End If
                    If TypeOf DefVal Is Double OrElse TypeOf DefVal Is Single OrElse TypeOf DefVal Is Decimal OrElse
                       TypeOf DefVal Is Integer OrElse TypeOf DefVal Is Short OrElse TypeOf DefVal Is Long OrElse TypeOf DefVal Is Byte Then
                        Dim Dbl As Double
                        If Not Double.TryParse(Val.ToString, NumberStyles.Float, CultureInfo.InvariantCulture, Dbl) Then Return DefVal
                        Return Convert.ChangeType(Dbl, DefVal.GetType, CultureInfo.InvariantCulture)
                    End If
                    Return Val
                End Using
            Catch ex As Exception
                Return DefVal
            End Try
        End Function

        ''' <summary>Stores the value as text (numbers in the invariant culture).</summary>
        Public Sub RegPutValue(ByVal AppName As String, ByVal Section As String, ByVal Key As String, ByVal Value As Object)
            Dim Txt As String
            If Value Is Nothing OrElse TypeOf Value Is DBNull Then
                Txt = ""
            ElseIf TypeOf Value Is IFormattable Then
                Txt = DirectCast(Value, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            Else
                Txt = Value.ToString
            End If
            Using RegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(KeyPath(AppName, Section))
                RegKey.SetValue(Key, Txt, RegistryValueKind.String)
            End Using
        End Sub

    End Module

    ''' <summary>Date and time helpers.</summary>
    Public Module GenDateTime

        Private LastKey As Date = Date.MinValue
        Private ReadOnly KeyLock As New Object

        ''' <summary>A key made of the date and time to the millisecond (yyyyMMddHHmmssfff), unique within the
        ''' session: a key asked for in the same millisecond as the last one moves on by a millisecond.
        ''' With a date given, that date's key.</summary>
        Public Function DateTimeKey(Optional ByVal KeyDate As Object = Nothing) As String
            If KeyDate IsNot Nothing AndAlso TypeOf KeyDate Is Date Then
                Return CDate(KeyDate).ToString("yyyyMMddHHmmssfff", CultureInfo.InvariantCulture)
            End If
            SyncLock KeyLock
                Dim Tim As Date = Date.Now
                If Tim <= LastKey Then Tim = LastKey.AddMilliseconds(1)
                ' Keep only whole milliseconds so the key and LastKey agree.
                Tim = New Date(Tim.Ticks - Tim.Ticks Mod TimeSpan.TicksPerMillisecond)
                If Tim <= LastKey Then Tim = LastKey.AddMilliseconds(1)
                LastKey = Tim
                Return Tim.ToString("yyyyMMddHHmmssfff", CultureInfo.InvariantCulture)
            End SyncLock
        End Function

        ''' <summary>The date a text holds (dBase yyyyMMdd, or any form the culture reads), or DBNull when none.</summary>
        Public Function DateFromString(ByVal Value As String) As Object
            If Value Is Nothing Then Return DBNull.Value
            Dim Txt As String = Value.Trim
            Dim Res As Date
            If Txt.Length = 8 AndAlso Date.TryParseExact(Txt, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, Res) Then Return Res
            If Date.TryParse(Txt, CultureInfo.CurrentCulture, DateTimeStyles.None, Res) Then Return Res
            If Date.TryParse(Txt, CultureInfo.InvariantCulture, DateTimeStyles.None, Res) Then Return Res
            Return DBNull.Value
        End Function

    End Module

    ''' <summary>Stream helpers.</summary>
    Public Module GenStream

        ''' <summary>How far the reader has read into its file, 0 to 100 (100 for an empty or unseekable stream).</summary>
        Public Function Percentage(ByVal Rdr As StreamReader) As Integer
            If Rdr Is Nothing OrElse Not Rdr.BaseStream.CanSeek OrElse Rdr.BaseStream.Length = 0 Then Return 100
            Return CInt(Math.Min(100, Math.Floor(Rdr.BaseStream.Position * 100.0 / Rdr.BaseStream.Length)))
        End Function

    End Module

    ''' <summary>System helpers: message pumping, swapping, file-dialog filters, files and relative paths.</summary>
    Public Module GenSystem

        ''' <summary>Lets the window messages waiting be handled (keeps forms painted during long work).</summary>
        Public Sub DoEvents()
            System.Windows.Forms.Application.DoEvents()
        End Sub

        Public Sub SwapWith(Of T)(ByRef Item1 As T, ByRef Item2 As T)
            Dim Tmp As T = Item1
            Item1 = Item2
            Item2 = Tmp
        End Sub

        ' The patterns in a filter name such as "LandXML File (*.xml)" or "Text (*.txt;*.csv)".
        Private Function FilterPatterns(ByVal Filter As String) As String
            If Filter Is Nothing Then Return "*.*"
            Dim Beg As Integer = Filter.LastIndexOf("("c), Fin As Integer = Filter.LastIndexOf(")"c)
            If Beg >= 0 AndAlso Fin > Beg Then Return Filter.Substring(Beg + 1, Fin - Beg - 1).Replace(",", ";").Replace(" ", "")
            If Filter.Contains("*") Then Return Filter.Trim
            Return "*.*"
        End Function

        ''' <summary>The file-dialog filter for the filter names: "Name (*.ext)|*.ext|..." in list order.</summary>
        <Extension()>
        Public Function ExtFilters(ByVal Filters As IEnumerable(Of String)) As String
            If Filters Is Nothing Then Return "All Files (*.*)|*.*"
            Return String.Join("|", Filters.Select(Function(F) F & "|" & FilterPatterns(F)))
        End Function

        ''' <summary>All the patterns of the filter names, joined with ";" ("*.tin;*.grd").</summary>
        <Extension()>
        Public Function ExtString(ByVal Filters As IEnumerable(Of String)) As String
            If Filters Is Nothing Then Return ""
            Return String.Join(";", Filters.Select(Function(F) FilterPatterns(F)))
        End Function

        ''' <summary>True when one of the filter names holds the extension (".tin" or "tin", case ignored).</summary>
        Public Function ExtContains(ByVal Filters As IEnumerable(Of String), ByVal Extension As String) As Boolean
            If Filters Is Nothing OrElse String.IsNullOrEmpty(Extension) Then Return False
            Dim Ext As String = "*." & Extension.TrimStart("."c).ToLowerInvariant
            For Each F As String In Filters
                For Each Pat As String In FilterPatterns(F).ToLowerInvariant.Split(";"c)
                    If Pat = Ext Then Return True
                Next
            Next
            Return False
        End Function

        ''' <summary>Reads the key=value lines of one [Section] of an ini file into the dictionary (later keys replace earlier ones).</summary>
        Public Sub ReadIniFile(ByVal Dic As IDictionary(Of String, String), ByVal FilNam As String, ByVal Section As String)
            Dim InSec As Boolean = String.IsNullOrEmpty(Section)
            For Each Raw As String In File.ReadAllLines(FilNam)
                Dim Lin As String = Raw.Trim
                If Lin.Length = 0 OrElse Lin.StartsWith(";") Then Continue For
                If Lin.StartsWith("[") AndAlso Lin.EndsWith("]") Then
                    InSec = String.Equals(Lin.Substring(1, Lin.Length - 2).Trim, Section, StringComparison.OrdinalIgnoreCase)
                    Continue For
                End If
                If Not InSec Then Continue For
                Dim Pos As Integer = Lin.IndexOf("="c)
                If Pos <= 0 Then Continue For
                Dic(Lin.Substring(0, Pos).Trim) = Lin.Substring(Pos + 1).Trim
            Next
        End Sub

        ''' <summary>Writes the dictionary as one [Section] of key=value lines (the file is replaced).</summary>
        Public Sub WriteIniFile(ByVal Dic As IDictionary(Of String, String), ByVal FilNam As String, ByVal Section As String)
            Dim Sb As New StringBuilder
            If Not String.IsNullOrEmpty(Section) Then Sb.AppendLine("[" & Section & "]")
            For Each Kvp As KeyValuePair(Of String, String) In Dic
                Sb.AppendLine(Kvp.Key & "=" & Kvp.Value)
            Next
            File.WriteAllText(FilNam, Sb.ToString)
        End Sub

        ''' <summary>Reads "key,value" lines into the dictionary (the value is the rest of the line; a repeated key
        ''' keeps its first value; lines without a comma are skipped); UpperCase reads both in upper case.</summary>
        Public Sub ReadCsvFile(ByVal Dic As IDictionary(Of String, String), ByVal FilNam As String, Optional ByVal UpperCase As Boolean = False)
            If Not File.Exists(FilNam) Then Exit Sub
            For Each Raw As String In File.ReadAllLines(FilNam, Encoding.Default)
                Dim Lin As String = If(UpperCase, Raw.Trim.ToUpperInvariant, Raw.Trim)
                Dim Pos As Integer = Lin.IndexOf(","c)
                If Pos <= 0 Then Continue For
                Dim Key As String = Lin.Substring(0, Pos).Trim.Trim(""""c)
                If Not Dic.ContainsKey(Key) Then Dic.Add(Key, Lin.Substring(Pos + 1).Trim.Trim(""""c))
            Next
        End Sub

        ''' <summary>True when the file exists and cannot be opened for exclusive use (another program holds it).</summary>
        Public Function FileInUse(ByVal FilNam As String) As Boolean
            If Not File.Exists(FilNam) Then Return False
            Try
                Using Fs As New FileStream(FilNam, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using
                Return False
            Catch ex As IOException
                Return True
            Catch ex As UnauthorizedAccessException
                Return True
            End Try
        End Function

        ''' <summary>The path with Suffix added to the file name and the extension changed to NewExt
        ''' (the old one kept when NewExt is empty): "C:\a\b.las", " (Scaled)", ".laz" gives "C:\a\b (Scaled).laz".</summary>
        Public Function FileNameAppended(ByVal FilNam As String, ByVal Suffix As String, Optional ByVal NewExt As String = "") As String
            Dim Ext As String = If(String.IsNullOrEmpty(NewExt), Path.GetExtension(FilNam), If(NewExt.StartsWith("."), NewExt, "." & NewExt))
            Dim Dir As String = Path.GetDirectoryName(FilNam)
            Dim Nam As String = Path.GetFileNameWithoutExtension(FilNam) & Suffix & Ext
            Return If(String.IsNullOrEmpty(Dir), Nam, Path.Combine(Dir, Nam))
        End Function

        ''' <summary>Copies the file to FilNam.bak (overwriting an old backup when Overwrite) before it is rewritten.</summary>
        Public Function BackupFile(ByVal FilNam As String, Optional ByVal Overwrite As Boolean = True) As Boolean
            Try
                If Not File.Exists(FilNam) Then Return False
                Dim BakNam As String = FilNam & ".bak"
                If File.Exists(BakNam) AndAlso Not Overwrite Then Return False
                File.Copy(FilNam, BakNam, True)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>True when the path is relative (not rooted, and not a UNC or drive path).</summary>
        Public Function IsRelativeName(ByVal FilNam As String) As Boolean
            If String.IsNullOrEmpty(FilNam) Then Return False
            If FilNam.StartsWith("\\") OrElse FilNam.StartsWith("/") OrElse FilNam.StartsWith("\") Then Return False
            If FilNam.Length >= 2 AndAlso FilNam(1) = ":"c Then Return False
            If FilNam.Contains("://") Then Return False
            Return True
        End Function

        ' The folder a base path names: a folder as it is, a file's folder otherwise.
        Private Function BaseFolder(ByVal BasPth As String) As String
            If String.IsNullOrEmpty(BasPth) Then Return ""
            If Directory.Exists(BasPth) OrElse BasPth.EndsWith("\") OrElse BasPth.EndsWith("/") Then Return BasPth.TrimEnd("\"c, "/"c)
            Return Path.GetDirectoryName(BasPth)
        End Function

        Private Function SplitPath(ByVal Pth As String) As String()
            Return Pth.Split(New Char() {"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
        End Function

        ''' <summary>The target written relative to the base (a folder, or a file whose folder is used),
        ''' e.g. base C:\Job\Plan.dwg and C:\Job\Img\a.jpg give .\Img\a.jpg; the target as it is on another drive.</summary>
        Public Function GetRelativePath(ByVal BasPth As String, ByVal FilNam As String) As String
            If String.IsNullOrEmpty(FilNam) OrElse IsRelativeName(FilNam) Then Return FilNam
            Dim Bas() As String = SplitPath(BaseFolder(BasPth))
            Dim Tar() As String = SplitPath(FilNam)
            Dim Cmn As Integer = 0
            While Cmn < Bas.Length AndAlso Cmn < Tar.Length AndAlso String.Equals(Bas(Cmn), Tar(Cmn), StringComparison.OrdinalIgnoreCase)
                Cmn += 1
            End While
            If Cmn = 0 Then Return FilNam
            Dim Sep As String = If(FilNam.Contains("\"), "\", "/")
            Dim Sb As New StringBuilder
            If Cmn = Bas.Length Then
                Sb.Append("." & Sep)
            Else
                For I As Integer = Cmn To Bas.Length - 1 : Sb.Append(".." & Sep) : Next
            End If
            Sb.Append(String.Join(Sep, Tar, Cmn, Tar.Length - Cmn))
            Return Sb.ToString
        End Function

        ''' <summary>A relative path made absolute against the base (a folder, or a file whose folder is used).</summary>
        Public Function GetRelativeRev(ByVal BasPth As String, ByVal FilNam As String) As String
            If String.IsNullOrEmpty(FilNam) OrElse Not IsRelativeName(FilNam) Then Return FilNam
            Dim Bas As String = BaseFolder(BasPth)
            Dim Sep As String = If(Bas.Contains("\") AndAlso Not Bas.Contains("/"), "\", "/")
            Dim Parts As New List(Of String)(SplitPath(Bas))
            For Each Prt As String In SplitPath(FilNam)
                If Prt = "." Then Continue For
                If Prt = ".." Then
                    If Parts.Count > 0 Then Parts.RemoveAt(Parts.Count - 1)
                Else
                    Parts.Add(Prt)
                End If
            Next
            Dim Lead As String = If(Bas.StartsWith("\\"), "\\", If(Bas.StartsWith("/") OrElse Bas.StartsWith("\"), Sep, ""))
            Return Lead & String.Join(Sep, Parts)
        End Function

    End Module

End Namespace
