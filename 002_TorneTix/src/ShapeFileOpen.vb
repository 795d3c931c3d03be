Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Text
Imports DotNetSupp.GenDataTable

Partial Public Class ShapeFile

    ''' <summary>
    ''' The constructor only creates the empty lists; Open fills the field, position and
    ''' content-length lists but never touches the error or measure lists.
    ''' </summary>
    Public Sub New()
        _FldLst = New List(Of DataField)
        _PosLst = New List(Of Integer)
        _ConLst = New List(Of Integer)
        _ErrLst = New List(Of String)
        _MeaLst = New List(Of List(Of Double))
    End Sub

    ''' <summary>
    ''' Opens an existing shape file for reading: the main header (type and extents), the record
    ''' positions (just past each record's shape type, as ReadPoint and ReadPoints expect) and,
    ''' when the .dbf beside it exists, its field list for ReadData.
    ''' </summary>
    Public Sub Open(ByVal ShpFil As String)
        _ShpStr = New FileStream(ShpFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        _ShpRed = New BinaryReader(_ShpStr)
        ' Offset 24 holds the file length in 16-bit words, big-endian, so it is swapped and
        ' doubled, e.g. 50 words gives 100 bytes.
        _ShpStr.Seek(24, SeekOrigin.Begin)
        _FilLen = BigEndian(_ShpRed.ReadInt32()) * 2
        _ShpRed.ReadInt32()                                  ' version
        _ShpTyp = _ShpRed.ReadInt32()
        Dim MinX As Double = _ShpRed.ReadDouble(), MinY As Double = _ShpRed.ReadDouble()
        Dim MaxX As Double = _ShpRed.ReadDouble(), MaxY As Double = _ShpRed.ReadDouble()
        Dim MinZ As Double = _ShpRed.ReadDouble(), MaxZ As Double = _ShpRed.ReadDouble()
        _ExtBox = New Extents3d(New Point3d(MinX, MinY, Math.Min(MinZ, MaxZ)), New Point3d(MaxX, MaxY, Math.Max(MinZ, MaxZ)))

        _PosLst.Clear() : _ConLst.Clear()
        Dim RecPos As Long = 100
        ' Stopping at the shorter of the stated and actual lengths means a zero or oversized
        ' header length still reads only bytes that exist.
        Dim EndPos As Long = Math.Min(_ShpStr.Length, If(_FilLen > 0, CLng(_FilLen), _ShpStr.Length))
        ' Each record has an 8-byte header and a 4-byte shape type. The next record starts 8 plus
        ' twice the content length later, e.g. content 10 words at 100 gives the next record at
        ' 128.
        While RecPos + 12 <= EndPos
            _ShpStr.Seek(RecPos + 4, SeekOrigin.Begin)
            Dim ConLen As Integer = BigEndian(_ShpRed.ReadInt32())
            _PosLst.Add(CInt(RecPos + 12))
            _ConLst.Add(ConLen)
            RecPos += 8 + CLng(ConLen) * 2
        End While
        _CurInd = CUInt(_PosLst.Count)

        Dim DbfFil As String = Path.ChangeExtension(ShpFil, ".dbf")
        _FldLst.Clear()
        If File.Exists(DbfFil) Then
            _DbfStr = New FileStream(DbfFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            _DbfRed = New BinaryReader(_DbfStr)
            ' The record length is a 16-bit little-endian value at offset 10. The 32-byte field
            ' descriptors start at 32 and end at a 0x0D byte or a short read.
            _DbfStr.Seek(10, SeekOrigin.Begin)
            _RecLen = _DbfRed.ReadInt16()
            _DbfStr.Seek(32, SeekOrigin.Begin)
            Do
                Dim FldHed As Byte() = _DbfRed.ReadBytes(32)
                If FldHed.Length < 32 OrElse FldHed(0) = &HD Then Exit Do
                Dim NewFld As New DataField
                ' The name is 11 zero-padded bytes. The type is byte 11, the length byte 16 and
                ' the decimal count byte 17.
                NewFld.FldNam = Encoding.ASCII.GetString(FldHed, 0, 11).Split(Chr(0))(0).Trim
                NewFld.FldTyp = Chr(FldHed(11))
                NewFld.FldLen = FldHed(16)
                NewFld.FldDec = FldHed(17)
                _FldLst.Add(NewFld)
            Loop
            _DbfHed = True
        End If
    End Sub

    ' Shape files keep their lengths and record numbers big-endian.
    Private Shared Function BigEndian(ByVal IntVal As Integer) As Integer
        ' On a little-endian machine, reversing the bytes turns the stored big-endian value into
        ' the native one.
        Dim IntByt As Byte() = BitConverter.GetBytes(IntVal)
        Array.Reverse(IntByt)
        Return BitConverter.ToInt32(IntByt, 0)
    End Function

End Class
