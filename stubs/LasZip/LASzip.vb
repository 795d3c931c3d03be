' Stand-in for the outside library laszip.net (LASzip): reads and writes LAS 1.0-1.4 point records; LAZ compression is not done.
Imports System.IO
Imports System.Text

Namespace laszip.net

  ''' <summary>One variable length record of the header.</summary>
  Public Class laszip_vlr
    Friend reserved As UShort
    Friend user_id As Byte() = New Byte(15) {}
    Public record_id As UShort
    Friend record_length_after_header As UShort
    Friend description As Byte() = New Byte(31) {}
    Public data As Byte()
  End Class

  ''' <summary>The public header block of a LAS file.</summary>
  Public Class laszip_header
    Friend file_source_ID As UShort
    Friend global_encoding As UShort
    Friend project_ID_GUID As Byte() = New Byte(15) {}
    Public version_major As Byte = 1
    Public version_minor As Byte = 2
    Friend system_identifier As Byte() = New Byte(31) {}
    Friend generating_software As Byte() = New Byte(31) {}
    Public file_creation_day As UShort
    Public file_creation_year As UShort
    Friend header_size As UShort = 227
    Friend offset_to_point_data As UInteger = 227
    Friend number_of_variable_length_records As UInteger
    Friend point_data_format As Byte
    Friend point_data_record_length As UShort = 20
    Public number_of_point_records As UInteger
    Friend number_of_points_by_return As UInteger() = New UInteger(4) {}
    Friend x_scale_factor As Double = 0.01
    Friend y_scale_factor As Double = 0.01
    Friend z_scale_factor As Double = 0.01
    Public x_offset As Double
    Public y_offset As Double
    Public z_offset As Double
    Public max_x As Double
    Public min_x As Double
    Public max_y As Double
    Public min_y As Double
    Public max_z As Double
    Public min_z As Double
    Friend start_of_waveform_data_packet_record As ULong
    Friend start_of_first_extended_variable_length_record As ULong
    Friend number_of_extended_variable_length_records As UInteger
    Public extended_number_of_point_records As ULong
    Friend extended_number_of_points_by_return As ULong() = New ULong(14) {}
    Public vlrs As New List(Of laszip_vlr)
  End Class

  ''' <summary>One point record; rgb holds red, green, blue and near infrared.</summary>
  Public Class laszip_point
    ''' <summary>
    ''' X, Y, Z and the flag and return fields are Friend here, so code outside this assembly cannot
    ''' read or set them; in laszip.net every field of laszip_point is public.
    ''' </summary>
    Friend X As Integer
    Friend Y As Integer
    Friend Z As Integer
    Public intensity As UShort
    Friend return_number As Byte
    Friend number_of_returns As Byte
    Friend scan_direction_flag As Byte
    Friend edge_of_flight_line As Byte
    Public classification As Byte
    Friend synthetic_flag As Byte
    Friend keypoint_flag As Byte
    Friend withheld_flag As Byte
    Friend scan_angle_rank As SByte
    Friend user_data As Byte
    Friend point_source_ID As UShort
    Friend extended_scan_angle As Short
    Friend extended_point_type As Byte
    Friend extended_scanner_channel As Byte
    Friend extended_classification_flags As Byte
    Friend gps_time As Double
    Public rgb As UShort() = New UShort(3) {}
  End Class

  ''' <summary>
  ''' Reader and writer of LAS files, with the calls of the LASzip DLL: each returns 0 when it
  ''' succeeds and 1 when it fails (get_error tells why).
  ''' </summary>
  Public Class LASzip

    Public header As New laszip_header
    Public point As New laszip_point

    Private _Error As String = ""
    Private _Reader As BinaryReader
    Private _Writer As BinaryWriter
    Private _Count As ULong            ' points read or written so far
    Private _Total As ULong            ' points in the file being read

    Public Sub New()
      clean()
    End Sub

    Friend Function get_error() As String
      Return _Error
    End Function

    ''' <summary>Sets the header and point to those of a new empty LAS 1.2 file of format 0.</summary>
    Public Function clean() As Integer
      If _Reader IsNot Nothing OrElse _Writer IsNot Nothing Then Return Fail("cannot clean while a file is open")
      header = New laszip_header
      Dim Sof As Byte() = Encoding.ASCII.GetBytes("LASzip stand-in")
      Array.Copy(Sof, header.generating_software, Sof.Length)
      header.file_creation_day = CUShort(Date.Today.DayOfYear)
      header.file_creation_year = CUShort(Date.Today.Year)
      point = New laszip_point
      _Error = "" : _Count = 0 : _Total = 0
      Return 0
    End Function

    Private Function Fail(ByVal Msg As String) As Integer
      _Error = Msg
      Return 1
    End Function

#Region " Reading "

    Public Function open_reader(ByVal file_name As String, ByRef is_compressed As Boolean) As Integer
      If _Reader IsNot Nothing OrElse _Writer IsNot Nothing Then Return Fail("a file is already open")
      Dim Str As FileStream
      Try
        Str = New FileStream(file_name, FileMode.Open, FileAccess.Read, FileShare.Read)
      Catch ex As Exception
        Return Fail("cannot open '" & file_name & "': " & ex.Message)
      End Try
      Dim Rdr As New BinaryReader(Str)
      Try
        Dim Hdr As New laszip_header
        If Encoding.ASCII.GetString(Rdr.ReadBytes(4)) <> "LASF" Then Rdr.Close() : Return Fail("not a LAS file")
        Hdr.file_source_ID = Rdr.ReadUInt16 : Hdr.global_encoding = Rdr.ReadUInt16
        Hdr.project_ID_GUID = Rdr.ReadBytes(16)
        Hdr.version_major = Rdr.ReadByte : Hdr.version_minor = Rdr.ReadByte
        Hdr.system_identifier = Rdr.ReadBytes(32) : Hdr.generating_software = Rdr.ReadBytes(32)
        Hdr.file_creation_day = Rdr.ReadUInt16 : Hdr.file_creation_year = Rdr.ReadUInt16
        Hdr.header_size = Rdr.ReadUInt16 : Hdr.offset_to_point_data = Rdr.ReadUInt32
        Hdr.number_of_variable_length_records = Rdr.ReadUInt32
        Hdr.point_data_format = Rdr.ReadByte : Hdr.point_data_record_length = Rdr.ReadUInt16
        Hdr.number_of_point_records = Rdr.ReadUInt32
        For I As Integer = 0 To 4 : Hdr.number_of_points_by_return(I) = Rdr.ReadUInt32 : Next
        Hdr.x_scale_factor = Rdr.ReadDouble : Hdr.y_scale_factor = Rdr.ReadDouble : Hdr.z_scale_factor = Rdr.ReadDouble
        Hdr.x_offset = Rdr.ReadDouble : Hdr.y_offset = Rdr.ReadDouble : Hdr.z_offset = Rdr.ReadDouble
        Hdr.max_x = Rdr.ReadDouble : Hdr.min_x = Rdr.ReadDouble
        Hdr.max_y = Rdr.ReadDouble : Hdr.min_y = Rdr.ReadDouble
        Hdr.max_z = Rdr.ReadDouble : Hdr.min_z = Rdr.ReadDouble
        If Hdr.header_size >= 235 Then Hdr.start_of_waveform_data_packet_record = Rdr.ReadUInt64
        If Hdr.header_size >= 375 Then
          Hdr.start_of_first_extended_variable_length_record = Rdr.ReadUInt64
          Hdr.number_of_extended_variable_length_records = Rdr.ReadUInt32
          Hdr.extended_number_of_point_records = Rdr.ReadUInt64
          For I As Integer = 0 To 14 : Hdr.extended_number_of_points_by_return(I) = Rdr.ReadUInt64 : Next
        End If
        Str.Position = Hdr.header_size
        For I As UInteger = 1 To Hdr.number_of_variable_length_records
          Dim Vlr As New laszip_vlr
          Vlr.reserved = Rdr.ReadUInt16 : Vlr.user_id = Rdr.ReadBytes(16)
          Vlr.record_id = Rdr.ReadUInt16 : Vlr.record_length_after_header = Rdr.ReadUInt16
          Vlr.description = Rdr.ReadBytes(32)
          Vlr.data = Rdr.ReadBytes(Vlr.record_length_after_header)
          Hdr.vlrs.Add(Vlr)
        Next
        ' LASzip marks a compressed file by setting bit 7 of the point format.
        is_compressed = (Hdr.point_data_format And &H80) <> 0
        If is_compressed Then Rdr.Close() : Return Fail("LAZ compressed points are not read by this stand-in")
        If Hdr.point_data_format > 10 Then Rdr.Close() : Return Fail("unknown point data format " & Hdr.point_data_format)
        header = Hdr
        point = New laszip_point
        _Total = If(Hdr.number_of_point_records > 0, Hdr.number_of_point_records, Hdr.extended_number_of_point_records)
        _Reader = Rdr : _Count = 0
        Str.Position = Hdr.offset_to_point_data
        Return 0
      Catch ex As Exception
        Rdr.Close()
        Return Fail("cannot read the header of '" & file_name & "': " & ex.Message)
      End Try
    End Function

    Public Function seek_point(ByVal index As Long) As Integer
      If _Reader Is Nothing Then Return Fail("no reader is open")
      If index < 0 OrElse CULng(index) > _Total Then Return Fail("point index " & index & " out of range")
      _Reader.BaseStream.Position = header.offset_to_point_data + index * CLng(header.point_data_record_length)
      _Count = CULng(index)
      Return 0
    End Function

    Public Function read_point() As Integer
      If _Reader Is Nothing Then Return Fail("no reader is open")
      If _Count >= _Total Then Return Fail("no more points")
      ' Only the standard fields are decoded from this record: any wave packet bytes (formats 4,
      ' 5, 9, 10) and extra bytes past them are dropped, whereas laszip.net keeps them in the
      ' point's wave_packet and extra_bytes.
      Dim Rec As Byte() = _Reader.ReadBytes(header.point_data_record_length)
      If Rec.Length < header.point_data_record_length Then Return Fail("end of file in point " & _Count)
      Dim Fmt As Integer = header.point_data_format
      With point
        .X = BitConverter.ToInt32(Rec, 0) : .Y = BitConverter.ToInt32(Rec, 4) : .Z = BitConverter.ToInt32(Rec, 8)
        .intensity = BitConverter.ToUInt16(Rec, 12)
        If Fmt < 6 Then
          .return_number = CByte(Rec(14) And 7) : .number_of_returns = CByte((Rec(14) >> 3) And 7)
          .scan_direction_flag = CByte((Rec(14) >> 6) And 1) : .edge_of_flight_line = CByte((Rec(14) >> 7) And 1)
          .classification = CByte(Rec(15) And 31)
          .synthetic_flag = CByte((Rec(15) >> 5) And 1) : .keypoint_flag = CByte((Rec(15) >> 6) And 1)
          .withheld_flag = CByte((Rec(15) >> 7) And 1)
          .scan_angle_rank = CSByte(If(Rec(16) > 127, CInt(Rec(16)) - 256, CInt(Rec(16))))
          .user_data = Rec(17) : .point_source_ID = BitConverter.ToUInt16(Rec, 18)
          If Fmt = 1 OrElse Fmt >= 3 Then .gps_time = BitConverter.ToDouble(Rec, 20)
          If Fmt = 2 Then ReadRgb(Rec, 20, False)
          If Fmt = 3 OrElse Fmt = 5 Then ReadRgb(Rec, 28, False)
        Else
          .return_number = CByte(Rec(14) And 15) : .number_of_returns = CByte(Rec(14) >> 4)
          .extended_classification_flags = CByte(Rec(15) And 15)
          .synthetic_flag = CByte(Rec(15) And 1) : .keypoint_flag = CByte((Rec(15) >> 1) And 1)
          .withheld_flag = CByte((Rec(15) >> 2) And 1)
          .extended_scanner_channel = CByte((Rec(15) >> 4) And 3)
          .scan_direction_flag = CByte((Rec(15) >> 6) And 1) : .edge_of_flight_line = CByte((Rec(15) >> 7) And 1)
          .classification = Rec(16) : .user_data = Rec(17)
          .extended_scan_angle = BitConverter.ToInt16(Rec, 18)
          .point_source_ID = BitConverter.ToUInt16(Rec, 20) : .gps_time = BitConverter.ToDouble(Rec, 22)
          If Fmt = 7 OrElse Fmt = 8 OrElse Fmt = 10 Then ReadRgb(Rec, 30, Fmt <> 7)
        End If
      End With
      _Count += 1UL
      Return 0
    End Function

    Private Sub ReadRgb(ByVal Rec As Byte(), ByVal Pos As Integer, ByVal Nir As Boolean)
      point.rgb(0) = BitConverter.ToUInt16(Rec, Pos)
      point.rgb(1) = BitConverter.ToUInt16(Rec, Pos + 2)
      point.rgb(2) = BitConverter.ToUInt16(Rec, Pos + 4)
      If Nir Then point.rgb(3) = BitConverter.ToUInt16(Rec, Pos + 6)
    End Sub

    ''' <summary>Gives the point's scaled and offset coordinates in Coordinates(0 to 2).</summary>
    Public Function get_coordinates(ByVal coordinates As Double()) As Integer
      coordinates(0) = header.x_scale_factor * point.X + header.x_offset
      coordinates(1) = header.y_scale_factor * point.Y + header.y_offset
      coordinates(2) = header.z_scale_factor * point.Z + header.z_offset
      Return 0
    End Function

    Public Function close_reader() As Integer
      If _Reader Is Nothing Then Return Fail("no reader is open")
      _Reader.Close() : _Reader = Nothing
      Return 0
    End Function

#End Region

#Region " Writing "

    ''' <summary>
    ''' Writes the header and its VLRs. Compress asks for LAZ, which this stand-in does not do:
    ''' the points are written as plain LAS records.
    ''' </summary>
    Public Function open_writer(ByVal file_name As String, ByVal compress As Boolean) As Integer
      If _Reader IsNot Nothing OrElse _Writer IsNot Nothing Then Return Fail("a file is already open")
      Dim Fmt As Integer = header.point_data_format And &H7F
      If Fmt > 10 Then Return Fail("unknown point data format " & Fmt)
      header.point_data_format = CByte(Fmt)
      header.point_data_record_length = Math.Max(header.point_data_record_length, MinRecordLength(Fmt))
      header.header_size = CUShort(If(header.version_minor >= 4, 375, If(header.version_minor = 3, 235, 227)))
      header.number_of_variable_length_records = CUInt(header.vlrs.Count)
      header.offset_to_point_data = header.header_size
      For Each Vlr As laszip_vlr In header.vlrs
        Vlr.record_length_after_header = CUShort(If(Vlr.data Is Nothing, 0, Vlr.data.Length))
        header.offset_to_point_data += 54UI + Vlr.record_length_after_header
      Next
      Try
        _Writer = New BinaryWriter(New FileStream(file_name, FileMode.Create, FileAccess.Write))
      Catch ex As Exception
        Return Fail("cannot create '" & file_name & "': " & ex.Message)
      End Try
      WriteHeader()
      For Each Vlr As laszip_vlr In header.vlrs
        With _Writer
          .Write(Vlr.reserved) : .Write(Fixed(Vlr.user_id, 16)) : .Write(Vlr.record_id)
          .Write(Vlr.record_length_after_header) : .Write(Fixed(Vlr.description, 32))
          If Vlr.data IsNot Nothing Then .Write(Vlr.data)
        End With
      Next
      _Count = 0
      Return 0
    End Function

    Private Shared Function MinRecordLength(ByVal Fmt As Integer) As UShort
      Return CUShort({20, 28, 26, 34, 57, 63, 30, 36, 38, 59, 67}(Fmt))
    End Function

    Private Shared Function Fixed(ByVal Val As Byte(), ByVal Len As Integer) As Byte()
      Dim Res As Byte() = New Byte(Len - 1) {}
      If Val IsNot Nothing Then Array.Copy(Val, Res, Math.Min(Len, Val.Length))
      Return Res
    End Function

    Private Sub WriteHeader()
      With _Writer
        .Seek(0, SeekOrigin.Begin)
        .Write(Encoding.ASCII.GetBytes("LASF"))
        .Write(header.file_source_ID) : .Write(header.global_encoding)
        .Write(Fixed(header.project_ID_GUID, 16))
        .Write(header.version_major) : .Write(header.version_minor)
        .Write(Fixed(header.system_identifier, 32)) : .Write(Fixed(header.generating_software, 32))
        .Write(header.file_creation_day) : .Write(header.file_creation_year)
        .Write(header.header_size) : .Write(header.offset_to_point_data)
        .Write(header.number_of_variable_length_records)
        .Write(header.point_data_format) : .Write(header.point_data_record_length)
        .Write(header.number_of_point_records)
        For I As Integer = 0 To 4 : .Write(header.number_of_points_by_return(I)) : Next
        .Write(header.x_scale_factor) : .Write(header.y_scale_factor) : .Write(header.z_scale_factor)
        .Write(header.x_offset) : .Write(header.y_offset) : .Write(header.z_offset)
        .Write(header.max_x) : .Write(header.min_x)
        .Write(header.max_y) : .Write(header.min_y)
        .Write(header.max_z) : .Write(header.min_z)
        If header.header_size >= 235 Then .Write(header.start_of_waveform_data_packet_record)
        If header.header_size >= 375 Then
          .Write(header.start_of_first_extended_variable_length_record)
          .Write(header.number_of_extended_variable_length_records)
          .Write(header.extended_number_of_point_records)
          For I As Integer = 0 To 14 : .Write(header.extended_number_of_points_by_return(I)) : Next
        End If
      End With
    End Sub

    ''' <summary>Sets the point's integer coordinates from Coordinates(0 to 2) by the header's scale and offset.</summary>
    Public Function set_coordinates(ByVal coordinates As Double()) As Integer
      point.X = CInt(Math.Round((coordinates(0) - header.x_offset) / header.x_scale_factor))
      point.Y = CInt(Math.Round((coordinates(1) - header.y_offset) / header.y_scale_factor))
      point.Z = CInt(Math.Round((coordinates(2) - header.z_offset) / header.z_scale_factor))
      Return 0
    End Function

    Public Function write_point() As Integer
      If _Writer Is Nothing Then Return Fail("no writer is open")
      Dim Fmt As Integer = header.point_data_format
      ' The record starts zero-filled, and this stub has no wave packet or extra bytes to put in
      ' it, so those bytes are written as zeros; laszip.net writes them from the point's
      ' wave_packet and extra_bytes.
      Dim Rec As Byte() = New Byte(header.point_data_record_length - 1) {}
      Dim Put = Sub(Pos As Integer, Val As Byte()) Array.Copy(Val, 0, Rec, Pos, Val.Length)
      With point
        Put(0, BitConverter.GetBytes(.X)) : Put(4, BitConverter.GetBytes(.Y)) : Put(8, BitConverter.GetBytes(.Z))
        Put(12, BitConverter.GetBytes(.intensity))
        If Fmt < 6 Then
          Rec(14) = CByte((.return_number And 7) Or ((.number_of_returns And 7) << 3) Or ((.scan_direction_flag And 1) << 6) Or ((.edge_of_flight_line And 1) << 7))
          Rec(15) = CByte((.classification And 31) Or ((.synthetic_flag And 1) << 5) Or ((.keypoint_flag And 1) << 6) Or ((.withheld_flag And 1) << 7))
          Rec(16) = CByte(CInt(.scan_angle_rank) And 255) : Rec(17) = .user_data
          Put(18, BitConverter.GetBytes(.point_source_ID))
          If Fmt = 1 OrElse Fmt >= 3 Then Put(20, BitConverter.GetBytes(.gps_time))
          If Fmt = 2 Then PutRgb(Rec, 20, False)
          If Fmt = 3 OrElse Fmt = 5 Then PutRgb(Rec, 28, False)
        Else
          Rec(14) = CByte((.return_number And 15) Or ((.number_of_returns And 15) << 4))
          Rec(15) = CByte((.extended_classification_flags And 15) Or ((.extended_scanner_channel And 3) << 4) Or ((.scan_direction_flag And 1) << 6) Or ((.edge_of_flight_line And 1) << 7))
          Rec(16) = .classification : Rec(17) = .user_data
          Put(18, BitConverter.GetBytes(.extended_scan_angle))
          Put(20, BitConverter.GetBytes(.point_source_ID)) : Put(22, BitConverter.GetBytes(.gps_time))
          If Fmt = 7 OrElse Fmt = 8 OrElse Fmt = 10 Then PutRgb(Rec, 30, Fmt <> 7)
        End If
      End With
      _Writer.Write(Rec)
      _Count += 1UL
      Return 0
    End Function

    Private Sub PutRgb(ByVal Rec As Byte(), ByVal Pos As Integer, ByVal Nir As Boolean)
      For I As Integer = 0 To If(Nir, 3, 2)
        Array.Copy(BitConverter.GetBytes(point.rgb(I)), 0, Rec, Pos + 2 * I, 2)
      Next
    End Sub

    ''' <summary>Closes the file; the point counts of the header are set to the points written.</summary>
    Public Function close_writer() As Integer
      If _Writer Is Nothing Then Return Fail("no writer is open")
      If header.number_of_point_records <> _Count OrElse header.extended_number_of_point_records <> _Count Then
        header.number_of_point_records = If(_Count <= UInteger.MaxValue AndAlso header.point_data_format < 6, CUInt(_Count), 0UI)
        header.extended_number_of_point_records = _Count
        WriteHeader()
      End If
      _Writer.Close() : _Writer = Nothing
      Return 0
    End Function

#End Region

  End Class

End Namespace
