' Stand-in for the LAS packer command line program: "-i text -o out -iparse columns" packs text lines of
' points, "-i file -compatible -o out" copies a LAS file; the points are written as plain LAS records.
Imports System.IO

Namespace SupportExec
    Module LasZipCli
        Function Run(ByVal ArgArr As String()) As Integer
            Dim InpFil As String = "", OutFil As String = "", ParStr As String = ""
            Try
                For I As Integer = 0 To ArgArr.Length - 1
                    Select Case ArgArr(I).ToLowerInvariant
                        Case "-i" : I += 1 : InpFil = ArgArr(I)
                        Case "-o" : I += 1 : OutFil = ArgArr(I)
                        Case "-iparse" : I += 1 : ParStr = ArgArr(I)
                        ' The -compatible switch is accepted and then ignored here, while in
                        ' LAStools it asks for LAS 1.4 points to be stored in the compatibility
                        ' mode of LAZ.
                        Case "-compatible"
                        Case Else : Throw New ArgumentException("unknown argument '" & ArgArr(I) & "'")
                    End Select
                Next
                If InpFil = "" OrElse OutFil = "" Then Throw New ArgumentException("usage: -i input -o output [-iparse xyzicRGB] [-compatible]")
                If String.Equals(Path.GetFullPath(InpFil), Path.GetFullPath(OutFil), StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("input and output are the same file")
                If ParStr <> "" Then PackText(InpFil, OutFil, ParStr) Else CopyLas(InpFil, OutFil)
                Return 0
            Catch Ex As IndexOutOfRangeException
                Console.Error.WriteLine("LasZipCli: an argument lacks its value")
            Catch Ex As Exception
                Console.Error.WriteLine("LasZipCli: " & Ex.Message)
            End Try
            Return 1
        End Function

        ''' <summary>Each line holds the columns of ParStr (x y z i c R G B) comma, space or tab separated.</summary>
        Private Sub PackText(ByVal InpFil As String, ByVal OutFil As String, ByVal ParStr As String)
            For Each Chr As Char In ParStr
                ' Only these eight column letters are accepted here, and any other letter is
                ' refused; the -iparse of LAStools knows more letters, such as s for a column to
                ' skip and t for GPS time.
                If "xyzicRGB".IndexOf(Chr) < 0 Then Throw New ArgumentException("unknown -iparse column '" & Chr & "'")
            Next
            If ParStr.IndexOf("x"c) < 0 OrElse ParStr.IndexOf("y"c) < 0 OrElse ParStr.IndexOf("z"c) < 0 Then Throw New ArgumentException("-iparse lacks x, y or z")
            Dim Rec As New List(Of Double())
            Dim LinNum As Integer = 0
            For Each Lin As String In File.ReadLines(InpFil)
                LinNum += 1
                Dim Fld As String() = Lin.Split({","c, " "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If Fld.Length = 0 Then Continue For
                If Fld.Length < ParStr.Length Then Throw New FormatException("line " & LinNum & " has " & Fld.Length & " of " & ParStr.Length & " columns")
                Dim Val(7) As Double
                For C As Integer = 0 To ParStr.Length - 1
                    If Not Double.TryParse(Fld(C), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Val("xyzicRGB".IndexOf(ParStr(C)))) Then
                        Throw New FormatException("line " & LinNum & ": '" & Fld(C) & "' is not a number")
                    End If
                Next
                Rec.Add(Val)
            Next
            Dim Laz As New laszip.net.LASzip
            With Laz.header
                .point_data_format = CByte(If(ParStr.Contains("R"), 2, 0))
                .point_data_record_length = CUShort(If(ParStr.Contains("R"), 26, 20))
                .x_scale_factor = 0.001 : .y_scale_factor = 0.001 : .z_scale_factor = 0.001
                If Rec.Count > 0 Then
                    .min_x = Rec.Min(Function(r) r(0)) : .max_x = Rec.Max(Function(r) r(0))
                    .min_y = Rec.Min(Function(r) r(1)) : .max_y = Rec.Max(Function(r) r(1))
                    .min_z = Rec.Min(Function(r) r(2)) : .max_z = Rec.Max(Function(r) r(2))
                End If
                ' Values that may be longitudes and latitudes get steps of 1e-7 degree, others of 0.001 unit.
                If .min_x >= -180 AndAlso .max_x <= 360 AndAlso .min_y >= -90 AndAlso .max_y <= 90 Then .x_scale_factor = 0.0000001 : .y_scale_factor = 0.0000001
                .x_offset = Math.Floor(.min_x) : .y_offset = Math.Floor(.min_y) : .z_offset = Math.Floor(.min_z)
                .number_of_point_records = CUInt(Rec.Count) : .extended_number_of_point_records = CULng(Rec.Count)
                .number_of_points_by_return(0) = CUInt(Rec.Count)
            End With
            If Laz.open_writer(OutFil, True) <> 0 Then Throw New IOException(Laz.get_error)
            For Each Val As Double() In Rec
                Laz.set_coordinates(Val)
                With Laz.point
                    .intensity = CUShort(Math.Max(0, Math.Min(65535, Val(3))))
                    .classification = CByte(Math.Max(0, Math.Min(31, Val(4))))
                    .return_number = 1 : .number_of_returns = 1
                    For C As Integer = 0 To 2 : .rgb(C) = CUShort(Math.Max(0, Math.Min(65535, Val(5 + C)))) : Next
                End With
                Laz.write_point()
            Next
            Laz.close_writer()
        End Sub

        ''' <summary>Copies the header, its records and every point of a LAS file.</summary>
        Private Sub CopyLas(ByVal InpFil As String, ByVal OutFil As String)
            Dim Rdr As New laszip.net.LASzip, Wrt As New laszip.net.LASzip
            If Rdr.open_reader(InpFil, False) <> 0 Then Throw New IOException(Rdr.get_error)
            Try
                Wrt.header = Rdr.header : Wrt.point = Rdr.point
                Dim Cnt As ULong = If(Rdr.header.number_of_point_records > 0, Rdr.header.number_of_point_records, Rdr.header.extended_number_of_point_records)
                If Wrt.open_writer(OutFil, True) <> 0 Then Throw New IOException(Wrt.get_error)
                For I As ULong = 1 To Cnt
                    If Rdr.read_point() <> 0 Then Throw New IOException(Rdr.get_error)
                    Wrt.write_point()
                Next
                Wrt.close_writer()
            Finally
                Rdr.close_reader()
            End Try
        End Sub
    End Module
End Namespace
