' Writes and reads a shapefile set: the geometry file, its .shx index and a dBASE .dbf attribute
' table beside it. Create opens both output files and reserves room for their headers. Each
' WritePoint or WritePoints call appends one shape record and adds its offset to _PosLst and its
' length to _ConLst, while WriteData appends the matching attribute row and writes the table
' header on its first call. Disposing writes the 100-byte main header with the accumulated
' extents, builds the index from the two lists and stores the record count in the .dbf. ReadPoint,
' ReadPoints and ReadData fetch records by index and report bad counts or part offsets through
' ErrorList.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Text
Imports System.Math
Imports DotNetSupp
Imports DotNetSupp.GenDataTable

Public Class ShapeFile
    Implements IDisposable

#Region " Class Member Declarations "
    ''' <summary>
    ''' _ShpTyp holds the raw shape type code, which is written to both file headers and to every
    ''' record and decides which layout the read and write methods use.
    ''' </summary>
    Private _ShpTyp, _FilLen As Integer
    ''' <summary>
    ''' Running extents of every written record: the first record sets them and later ones grow
    ''' them. Disposal writes them to the .shp and .shx headers.
    ''' </summary>
    Private _ExtBox As Extents3d
    ''' <summary>
    ''' Set once the table header and field descriptors are written, so WriteData emits them only on
    ''' its first call; fields added after that never reach the header.
    ''' </summary>
    Private _DbfHed As Boolean
    ''' <summary>
    ''' Passed to Closed with each part's points in ReadPoints.
    ''' </summary>
    Private _ErrDis As Double
    Private _ErrLst As List(Of String)
    Private _FldLst As List(Of DataField)
    ''' <summary>
    ''' Bytes per .dbf row: the sum of the field lengths plus one for the deletion flag. It is
    ''' computed on the first WriteData, and ReadData uses it to step between rows.
    ''' </summary>
    Private _RecLen As Integer
    ''' <summary>
    ''' _CurInd is the 1-based number of the last shape record written. Disposal also stores it as
    ''' the .dbf record count.
    ''' </summary>
    Private _CurInd, _SysCod As UInteger
    Private _ShpStr As FileStream
    Private _ShpRed As BinaryReader
    Private _ShpWrt As BinaryWriter
    ''' <summary>
    ''' Measure for a single point: WritePoint writes it and then resets it to 0, and ReadPoint sets
    ''' it for PointZ and PointM records.
    ''' </summary>
    Private _MeaVal As Double
    ''' <summary>
    ''' Per-part measures from the last ReadPoints call, one list for each part it returned and in
    ''' the same order.
    ''' </summary>
    Private _MeaLst As List(Of List(Of Double))
    Private _DbfStr As FileStream
    Private _DbfRed As BinaryReader
    Private _DbfWrt As BinaryWriter
    ''' <summary>
    ''' Byte offset of each record. Writing stores the offset of the record header. The reading
    ''' methods seek to it and expect to land just past the record's shape-type integer.
    ''' </summary>
    Private _PosLst As List(Of Integer)
    ''' <summary>
    ''' Content length of each record in 16-bit words, in the same order as _PosLst. The index
    ''' copies it, and ReadPoints uses it to find where a record ends.
    ''' </summary>
    Private _ConLst As List(Of Integer)
    Private _EchoCmds, _Disposed As Boolean
#End Region

#Region " Public Methods "

    Public Sub AddField(ByVal AddFld As DataField)
        _FldLst.Add(AddFld)
    End Sub

    ''' <summary>
    ''' WriteData compares the whole type string with "C", "F", "N" and "L", but the header stores
    ''' only its first character, so FldTyp should be a single letter.
    ''' </summary>
    Public Sub AddField(ByVal FldNam As String, ByVal FldTyp As String, ByVal FldLen As Integer, Optional ByVal FldDec As Integer = 0)
        Dim TmpFld As New DataField
        TmpFld.FldNam = FldNam

        TmpFld.FldTyp = FldTyp.Substring(0)
        TmpFld.FldLen = FldLen
        TmpFld.FldDec = FldDec

        _FldLst.Add(TmpFld)
    End Sub

    Public Sub AddFields(ByVal FldLst As List(Of DataField))
        For Each TmpFld As DataField In FldLst
            _FldLst.Add(TmpFld)
        Next
    End Sub

    ''' <summary>
    ''' Any existing file of either name is deleted first, because FileMode.CreateNew fails when the
    ''' file already exists.
    ''' </summary>
    Public Sub Create(ByVal ShpFil As String, ByVal ShpTyp As ShapeType)
        File.Delete(ShpFil)
        _ShpStr = New FileStream(ShpFil, FileMode.CreateNew, FileAccess.ReadWrite)
        _ShpWrt = New BinaryWriter(_ShpStr)
        ' Reserves the 100-byte main header, which disposal fills in once the extents and file
        ' length are known.
        WriteByte(_ShpWrt, 0, 100)

        _ShpTyp = ShpTyp

        ' The table takes the geometry file's name with a .dbf extension.
        Dim DbfFil As String = Path.ChangeExtension(_ShpStr.Name, ".dbf")
        File.Delete(DbfFil)
        _DbfStr = New FileStream(DbfFil, FileMode.CreateNew, FileAccess.ReadWrite)
        _DbfWrt = New BinaryWriter(_DbfStr)
        ' dBASE version byte 3, followed by three fixed header bytes.
        WriteByte(_DbfWrt, 3, 1)
        WriteString(_DbfWrt, Chr("&H75"))
        WriteString(_DbfWrt, Chr("&H08"))
        WriteString(_DbfWrt, Chr("&H1D"))
        ' Placeholder for the record count, which disposal rewrites at offset 4.
        WriteInt32(_DbfWrt, 0, 1)
    End Sub

#End Region

#Region " Public Properties "
    Public ReadOnly Property Count() As UInteger
        Get
            ' Counts known record offsets, so it grows with each shape written.
            Return CUInt(_PosLst.Count)
        End Get
    End Property

    Public Property EchoCmds() As Boolean
        Get
            Return _EchoCmds
        End Get

        Set(ByVal Value As Boolean)
            _EchoCmds = Value
        End Set
    End Property

    Public ReadOnly Property ErrorList() As List(Of String)
        Get
            Return _ErrLst
        End Get
    End Property

    Public Property Extents() As Extents3d
        Get
            Return _ExtBox
        End Get
        Set(ByVal Value As Extents3d)
            _ExtBox = Value
        End Set
    End Property

    Public ReadOnly Property FieldList() As List(Of DataField)
        Get
            Return _FldLst
        End Get
    End Property

    Public ReadOnly Property FileCode() As Integer
        Get
            Return _ShpTyp
        End Get
    End Property

    Public ReadOnly Property FileSize() As Integer
        Get
            Return _FilLen
        End Get
    End Property

    Public Property FileType() As ShapeType
        Get
            Return ShapeIntType(_ShpTyp)
        End Get

        Set(ByVal Value As ShapeType)
            _ShpTyp = Value
        End Set
    End Property

    Public Property Measure() As Double
        Get
            Return _MeaVal
        End Get
        Set(ByVal Value As Double)
            _MeaVal = Value
        End Set
    End Property

    Public Property Measures() As List(Of List(Of Double))
        Get
            Return _MeaLst
        End Get
        Set(ByVal Value As List(Of List(Of Double)))
            _MeaLst = Value
        End Set
    End Property
#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Finishing steps run in order: the .shp header goes in last because it needs the final length
    ''' and extents, and the index is built from _PosLst and _ConLst before they are cleared.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal Disposing As Boolean)
        If Not _Disposed Then
            If Disposing Then
                If Not _ShpRed Is Nothing Then
                    _ShpRed.Close()
                    _ShpRed = Nothing
                End If

                If Not _ShpWrt Is Nothing Then

                    Const IN_TAG As Integer = 9994
                    Const IN_VER As Integer = 1000
                    Const IN_FOL As Integer = 0

                    ' Main header layout: file code, five unused integers, file length, version,
                    ' shape type, the XY box, the Z range, then a measure range written as zeros.
                    _ShpStr.Seek(0, SeekOrigin.Begin)
                    WriteInt32(_ShpWrt, IN_TAG, -1)
                    WriteInt32(_ShpWrt, IN_FOL, 5)
                    ' The length counts 16-bit words. For example, a 100-byte header plus one
                    ' Point record (8-byte header and 20 bytes of content) gives 128 bytes, stored
                    ' as 64.
                    WriteInt32(_ShpWrt, _ShpStr.Length \ 2, -1)
                    WriteInt32(_ShpWrt, IN_VER, 1)
                    WriteInt32(_ShpWrt, _ShpTyp, 1)
                    WriteDouble(_ShpWrt, _ExtBox.MinPoint.X, 1)
                    WriteDouble(_ShpWrt, _ExtBox.MinPoint.Y, 1)
                    WriteDouble(_ShpWrt, _ExtBox.MaxPoint.X, 1)
                    WriteDouble(_ShpWrt, _ExtBox.MaxPoint.Y, 1)
                    WriteDouble(_ShpWrt, _ExtBox.MinPoint.Z, 1)
                    WriteDouble(_ShpWrt, _ExtBox.MaxPoint.Z, 1)
                    WriteDouble(_ShpWrt, 0, 1)
                    WriteDouble(_ShpWrt, 0, 1)
                    _ShpWrt.Close()
                    _ShpWrt = Nothing

                    ' Runs while _ShpStr is still set, because the index file name is taken from
                    ' it.
                    WriteIndex()
                End If

                _ShpStr.Close()
                _ShpStr = Nothing

                If Not _DbfRed Is Nothing Then
                    _DbfRed.Close()
                    _DbfRed = Nothing
                End If

                If Not _DbfWrt Is Nothing Then
                    ' Appends the 0x1A end-of-file marker, then goes back to store the record
                    ' count. The count is the number of shapes written, so each shape write should
                    ' be paired with one WriteData call.
                    WriteByte(_DbfWrt, 26, 1)
                    _DbfStr.Seek(4, SeekOrigin.Begin)
                    WriteInt32(_DbfWrt, _CurInd, 1)
                    _DbfWrt.Close()
                    _DbfWrt = Nothing
                End If
                If Not _DbfStr Is Nothing Then
                    _DbfStr.Close()
                    _DbfStr = Nothing
                End If

                _PosLst.Clear()
                _ConLst.Clear()
            End If
        End If

        _Disposed = True
    End Sub

    ''' <summary>
    ''' This method is private, so the finishing steps run only through IDisposable, for example
    ''' from a Using block. Without that, the headers and the index are never written.
    ''' </summary>
    Private Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " Public Methods "
    Private Function FlatTypes() As List(Of Integer)
        Dim IntTyp As New List(Of Integer)(New Integer() {1, 3, 5})
        Return IntTyp
    End Function

    Public Function ReadData(ByVal RecInd As Integer) As Dictionary(Of String, String)
        Dim DatVal As String
        Dim DatBuf() As Byte
        Dim DatOff As Integer
        Dim DatLoc As Long
        Dim DatRec As New Dictionary(Of String, String)

        If Not _DbfRed Is Nothing Then
            ' Skips the 32-byte table header, one 32-byte descriptor per field and the 0x0D
            ' terminator. For example, 2 fields with _RecLen 21 put row 3 at 32 + 64 + 63 + 1 =
            ' 160.
            DatLoc = 32 + _FldLst.Count * 32 + RecInd * _RecLen + 1
            _DbfStr.Seek(DatLoc, SeekOrigin.Begin)
            DatBuf = _DbfRed.ReadBytes(_RecLen)

            DatVal = ""

            ' Offset 0 of each row is the deletion flag, so field data starts at 1.
            DatOff = 1
            For Each TmpFld As DataField In _FldLst

                DatVal = Encoding.UTF8.GetString(DatBuf, DatOff, TmpFld.FldLen).Trim()
                ' Float values stored in exponent form are reformatted through a double.
                If "F" = TmpFld.FldTyp AndAlso DatVal.ToUpper.Contains("E+") Then
                    DatVal = DatVal.ToDouble.ToString()
                End If

                ' When field names repeat, only the first one's value is kept.
                If Not DatRec.ContainsKey(TmpFld.FldNam) Then
                    DatRec.Add(TmpFld.FldNam, DatVal)
                End If

                DatOff += TmpFld.FldLen
            Next
        End If

        Return DatRec
    End Function

    Public Function ReadPoint(ByVal PntInd As Integer) As Point3d
        Dim DatX, DatY, DatZ As Double
        Dim RetPnt As New Point3d()

        _MeaVal = 0

        ' For Point the record holds X and Y, PointZ adds Z and a measure, and PointM adds only a
        ' measure.
        _ShpRed.BaseStream.Seek(_PosLst(PntInd), SeekOrigin.Begin)

        If ShapeType.Point = _ShpTyp Then
            DatX = _ShpRed.ReadDouble
            DatY = _ShpRed.ReadDouble

            Return New Point3d(DatX, DatY, 0)

        ElseIf ShapeType.PointZ = _ShpTyp Then
            DatX = _ShpRed.ReadDouble
            DatY = _ShpRed.ReadDouble
            DatZ = _ShpRed.ReadDouble
            _MeaVal = _ShpRed.ReadDouble

            Return New Point3d(DatX, DatY, DatZ)
        ElseIf ShapeType.PointM = _ShpTyp Then
            DatX = _ShpRed.ReadDouble
            DatY = _ShpRed.ReadDouble
            _MeaVal = _ShpRed.ReadDouble

            Return New Point3d(DatX, DatY, 0)
        End If

        ' Any other type returns the default point at the origin.
        Return RetPnt
    End Function

    Public Function ReadPoints(ByVal RecInd As Integer) As List(Of List(Of Point3d))
        Dim DatX, DatY, DatZ As Double
        Dim PrtNum, PntNum As Integer

        _MeaVal = 0
        _MeaLst.Clear()

        Dim DatPrt As New List(Of List(Of Point3d))
        _ShpRed.BaseStream.Seek(_PosLst(RecInd), SeekOrigin.Begin)
        ' Skips the record's 32-byte XY box to reach the part and point counts.
        _ShpRed.BaseStream.Seek(32, SeekOrigin.Current)

        PrtNum = _ShpRed.ReadInt32()
        PntNum = _ShpRed.ReadInt32()

        ' A part count of 129 or more is rejected outright. A point count is rejected when it is
        ' negative or its XY pairs, at 16 bytes each, would run past the end of the stream.
        If Abs(PrtNum) < 129 AndAlso (PntNum < 0 OrElse CLng(PntNum) * 16 > _ShpRed.BaseStream.Length - _ShpRed.BaseStream.Position) Then
            _ErrLst.Add("Record: (" & RecInd & ") Number of Points (" & PntNum & ")")
        ElseIf Abs(PrtNum) < 129 Then
            Dim DatObs As New List(Of Integer)
            Dim DatMea As New List(Of Double)
            Dim DatXLst As New List(Of Double)
            Dim DatYLst As New List(Of Double)
            Dim DatZLst As New List(Of Double)

            For PrtIdx As Integer = 0 To PrtNum - 1
                DatObs.Add(_ShpRed.ReadInt32())
            Next

            ' Each part offset must lie between 0 and the point count, or the record yields no
            ' parts.
            If DatObs.Exists(Function(PrtOff As Integer) PrtOff < 0 OrElse PrtOff > PntNum) Then
                _ErrLst.Add("Record: (" & RecInd & ") Part Offsets out of range (" & PntNum & " Points)")
                Return DatPrt
            End If

            For PntIdx As Integer = 0 To PntNum - 1
                DatXLst.Add(_ShpRed.ReadDouble())
                DatYLst.Add(_ShpRed.ReadDouble())
            Next

            ' Z records carry a 16-byte Z range before the Z values. All other types, including
            ' the M types, get zero Z values and zero measures here.
            If _ShpTyp = ShapeType.PolylineZ Or _ShpTyp = ShapeType.PolygonZ Then
                _ShpRed.BaseStream.Seek(16, SeekOrigin.Current)

                For PntIdx As Integer = 0 To PntNum - 1
                    DatZLst.Add(_ShpRed.ReadDouble)
                Next

                ' The measure block is optional (PolygonZ is written without one): it is read only
                ' when the record's content length holds it.
                If _ShpRed.BaseStream.Position + 16 + PntNum * 8 <= _PosLst(RecInd) - 4 + _ConLst(RecInd) * 2 Then
                _ShpRed.BaseStream.Seek(16, SeekOrigin.Current)

                For PntIdx As Integer = 0 To PntNum - 1
                    DatMea.Add(_ShpRed.ReadDouble)
                Next
                Else
                    DatMea.AddValues(PntNum, 0)
                End If
            Else
                DatZLst.AddValues(PntNum, 0)
                DatMea.AddValues(PntNum, 0)
            End If

            ' A part's size is the next offset minus its own, and the last part runs to the point
            ' count. With 10 points and offsets {0,4}, the parts hold 4 and 6 points.
            For PrtIdx As Integer = 0 To PrtNum - 1
                Dim PntTot, PntOff As Integer
                Dim DatPnts As List(Of Point3d)

                PntOff = 0
                PntTot = DatObs.Item(PrtIdx)
                If PrtIdx < PrtNum - 1 Then
                    PntOff = DatObs.Item(PrtIdx + 1) - DatObs.Item(PrtIdx)
                Else
                    PntOff = PntNum - DatObs.Item(PrtIdx)
                End If

                ' Parts with fewer than two points are dropped, and no measure list is added for
                ' them, which keeps _MeaLst aligned with the returned parts.
                If PntOff > 1 Then
                    DatPnts = New List(Of Point3d)

                    For PntIdx As Integer = 0 To PntOff - 1
                        DatX = DatXLst(PntTot + PntIdx)
                        DatY = DatYLst(PntTot + PntIdx)
                        DatZ = DatZLst(PntTot + PntIdx)
                        DatPnts.Add(New Point3d(DatX, DatY, DatZ))
                    Next

                    If ShapeType.Polyline = _ShpTyp OrElse ShapeType.PolylineZ = _ShpTyp OrElse ShapeType.PolylineM = _ShpTyp Then
                        ' Polylines are passed to Closed with False and polygons with True,
                        ' together with _ErrDis.
                        DatPnts = DatPnts.Closed(False, _ErrDis)
                    ElseIf ShapeType.Polygon = _ShpTyp OrElse ShapeType.PolygonZ = _ShpTyp OrElse ShapeType.PolygonM = _ShpTyp Then
                        DatPnts = DatPnts.Closed(True, _ErrDis)
                    End If

                    ' Each part takes its own measures, kept in step with the closed points.
                    Dim PrtMea As List(Of Double) = DatMea.GetRange(PntTot, PntOff)
                    ' Keeps one measure per point after Closed: when the list grew, the first
                    ' measure is repeated once, and when it shrank, the extra measures are cut
                    ' from the end.
                    If PrtMea.Count < DatPnts.Count Then
                        PrtMea.Add(PrtMea.Item(0))
                    ElseIf PrtMea.Count > DatPnts.Count Then
                        PrtMea.RemoveRange(DatPnts.Count, PrtMea.Count - DatPnts.Count)
                    End If

                    _MeaLst.Add(PrtMea)
                    DatPrt.Add(DatPnts)
                End If
            Next
        Else
            ' A part count of 129 or more lands here.
            _ErrLst.Add("Record: (" & RecInd & ") Number of Parts (" & PrtNum & ")")
        End If

        Return DatPrt
    End Function

    Public Sub WriteData(ByVal DatDic As Dictionary(Of String, String))
        If _DbfHed = False Then

            ' Header length is 32 bytes plus 32 per field plus the 0x0D terminator, so 3 fields
            ' give 129.
            WriteInt16(_DbfWrt, _FldLst.Count * 32 + 33, 1)
            For Each TmpFld As DataField In _FldLst
                _RecLen += TmpFld.FldLen
            Next
            _RecLen += 1

            WriteInt16(_DbfWrt, _RecLen, 1)
            ' The 20 zero bytes complete the 32-byte table header.
            WriteByte(_DbfWrt, 0, 20)

            For Each TmpFld As DataField In _FldLst
                ' Each 32-byte descriptor holds the name padded with nulls to 11 bytes, the type
                ' letter, 4 zero bytes, the length, the decimal count and 14 zero bytes.
                WriteString(_DbfWrt, TmpFld.FldNam & StrDup(11 - TmpFld.FldNam.Length, System.Convert.ToChar(0)))
                WriteString(_DbfWrt, TmpFld.FldTyp.Substring(0, 1))
                WriteByte(_DbfWrt, 0, 4)
                WriteByte(_DbfWrt, TmpFld.FldLen, 1)
                WriteByte(_DbfWrt, TmpFld.FldDec, 1)
                WriteByte(_DbfWrt, 0, 14)
            Next

            WriteString(_DbfWrt, Chr("&H0D"))
            _DbfHed = True
        End If

        Dim DatRow As String = ""

        For Each TmpFld As DataField In _FldLst
            ' DatEnd marks where this field must end in the row, so a field without a value still
            ' takes its full width.
            Dim DatEnd As Integer = DatRow.Length + TmpFld.FldLen
            For Each TmpItm As KeyValuePair(Of String, String) In DatDic
                ' Keys match field names regardless of case, and the first match wins. A field
                ' with no matching key is left blank.
                If TmpItm.Key.ToUpper = TmpFld.FldNam.ToUpper Then
                    Dim DatVal As String = ""

                    Select Case TmpFld.FldTyp
                        Case "C"
                            DatVal = TmpItm.Value.Trim

                        Case "F", "N"
                            ' Numbers are written with FldDec decimals in the invariant culture.
                            ' With length 10 and 2 decimals, "3.14159" becomes "3.14", padded on
                            ' the left to "      3.14".
                            DatVal = TmpItm.Value.Trim.ToDouble.ToString("F" & TmpFld.FldDec, Globalization.CultureInfo.InvariantCulture)

                        Case "L"
                            DatVal = TmpItm.Value.ToString.Substring(0, 1)

                        Case Else
                            DatVal = TmpItm.Value.Trim
                    End Select

                    ' Values longer than the field are cut from the right. Character fields are
                    ' padded on the right and all other types on the left.
                    If DatVal.Length > TmpFld.FldLen Then
                        DatVal = DatVal.Substring(0, TmpFld.FldLen)
                    ElseIf DatVal.Length < TmpFld.FldLen Then
                        Dim DatPad As String = StrDup(TmpFld.FldLen - DatVal.Length, " "c)
                        DatVal = IIf("C" = TmpFld.FldTyp, DatVal & DatPad, DatPad & DatVal)
                    End If

                    DatRow &= DatVal
                    Exit For
                End If
            Next
            DatRow = DatRow.PadRight(DatEnd)
        Next

        ' A space in the deletion flag marks the row as live. The row text follows in the
        ' remaining _RecLen - 1 bytes.
        WriteString(_DbfWrt, " ")
        WriteString(_DbfWrt, DatRow, _RecLen - 1)
    End Sub

    Public Sub WriteIndex()
        Dim IdxFil As String

        ' The index takes the geometry file's name with a .shx extension.
        IdxFil = Path.ChangeExtension(_ShpStr.Name, ".shx")
        File.Delete(IdxFil)
        Dim IdxWrt As New BinaryWriter(File.Open(IdxFil, FileMode.Create))

        Const IN_TAG As Integer = 9994
        Const IN_VER As Integer = 1000
        Const IN_FOL As Integer = 0
        ' The index header has the same layout as the main header, and its file length is filled
        ' in at the end.
        WriteInt32(IdxWrt, IN_TAG, -1)

        For i As Integer = 1 To 5
            WriteInt32(IdxWrt, IN_FOL, 1)
        Next
        WriteInt32(IdxWrt, IN_FOL, 1)
        WriteInt32(IdxWrt, IN_VER, 1)
        WriteInt32(IdxWrt, _ShpTyp, 1)
        WriteDouble(IdxWrt, _ExtBox.MinPoint.X, 1)
        WriteDouble(IdxWrt, _ExtBox.MinPoint.Y, 1)
        WriteDouble(IdxWrt, _ExtBox.MaxPoint.X, 1)
        WriteDouble(IdxWrt, _ExtBox.MaxPoint.Y, 1)
        WriteDouble(IdxWrt, _ExtBox.MinPoint.Z, 1)
        WriteDouble(IdxWrt, _ExtBox.MaxPoint.Z, 1)
        WriteDouble(IdxWrt, 0, 1)
        WriteDouble(IdxWrt, 0, 1)

        ' Each 8-byte index entry holds the record's offset and its content length, both in 16-bit
        ' words.
        For ConInd As Integer = 0 To _ConLst.Count - 1
            WriteInt32(IdxWrt, _PosLst(ConInd) \ 2, -1)
            WriteInt32(IdxWrt, _ConLst(ConInd), -1)
        Next

        IdxWrt.BaseStream.Seek(24, SeekOrigin.Begin)
        ' Stores the index length in words at offset 24. With three records, 100 + 24 = 124 bytes
        ' are stored as 62.
        IdxWrt.Write(EndianInteger(IdxWrt.BaseStream.Length \ 2))
        IdxWrt.Close()
    End Sub

    Public Sub WritePoint(ByVal PntLoc As Point3d)
        _CurInd += 1
        ' The stored offset is that of the record header, which WriteIndex turns into words.
        _PosLst.Add(_ShpStr.Position)

        WriteInt32(_ShpWrt, _CurInd, -1)
        If _ShpTyp = ShapeType.Point Then
            ' Content lengths are in 16-bit words: Point is 10 (type 4 bytes + X and Y 16), PointZ
            ' is 18 (adding Z and a measure) and PointM is 14 (adding a measure).
            WriteInt32(_ShpWrt, 10, -1)
            WriteInt32(_ShpWrt, _ShpTyp, 1)
            WriteDouble(_ShpWrt, PntLoc.X, 1)
            WriteDouble(_ShpWrt, PntLoc.Y, 1)
            _ConLst.Add(10)
        ElseIf _ShpTyp = ShapeType.PointZ Then
            WriteInt32(_ShpWrt, 18, -1)
            WriteInt32(_ShpWrt, _ShpTyp, 1)
            WriteDouble(_ShpWrt, PntLoc.X, 1)
            WriteDouble(_ShpWrt, PntLoc.Y, 1)
            WriteDouble(_ShpWrt, PntLoc.Z, 1)
            WriteDouble(_ShpWrt, _MeaVal, 1)
            _ConLst.Add(18)
        ElseIf _ShpTyp = ShapeType.PointM Then
            WriteInt32(_ShpWrt, 14, -1)
            WriteInt32(_ShpWrt, _ShpTyp, 1)
            WriteDouble(_ShpWrt, PntLoc.X, 1)
            WriteDouble(_ShpWrt, PntLoc.Y, 1)
            WriteDouble(_ShpWrt, _MeaVal, 1)
            _ConLst.Add(14)
        End If
        ' The first record sets the file extents and later records grow them.
        If _CurInd = 1 Then _ExtBox = New Extents3d(PntLoc, PntLoc) Else _ExtBox.AddPoint(PntLoc)
        ' Resetting the measure makes it apply to this one point only.
        _MeaVal = 0
    End Sub

    Public Sub WritePoints(ByVal DatLst As List(Of List(Of Point3d)))
        Dim DatCur As Integer = 0
        Dim DatExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d()
        Dim DatObs As New List(Of Integer)
        Dim DatPnt As New List(Of Point3d)

        ' Flattens the parts into one point list. Each part's offset is the count of points before
        ' it, so parts of 3 and 5 points give offsets {0,3} and 8 points.
        For Each Prt As List(Of Point3d) In DatLst
            DatObs.Add(DatCur)

            For Each Pnt As Point3d In Prt
                ' The record box starts from the first point written in any part, so leading empty
                ' parts do not disturb it.
                If DatCur = 0 Then DatExt = New Extents3d(Pnt, Pnt) Else DatExt.AddPoint(Pnt)
                DatPnt.Add(Pnt)
                DatCur += 1
            Next
        Next

        _CurInd += 1
        _PosLst.Add(_ShpStr.Position)

        WriteInt32(_ShpWrt, _CurInd, -1)
        Dim DatCon As Integer = 0
        Select Case _ShpTyp
            Case ShapeType.Polyline
                ' The 44 bytes are the type, the 32-byte box and the two counts. Two parts with 8
                ' points give (44 + 8 + 128) / 2 = 90 words. Every sum is even, so the division is
                ' exact.
                DatCon = (44 + DatObs.Count * 4 + DatPnt.Count * 16) / 2
            Case ShapeType.PolylineZ
                DatCon = (44 + DatObs.Count * 4 + DatPnt.Count * 16 + 16 + DatPnt.Count * 8 + _
                    16 + DatPnt.Count * 8) / 2
            Case ShapeType.Polygon
                DatCon = (44 + DatObs.Count * 4 + DatPnt.Count * 16) / 2
            Case ShapeType.PolygonZ, ShapeType.PolylineM, ShapeType.PolygonM
                ' PolygonZ records carry only the Z range and Z values, with no measure block, and
                ' M records only the measure range and measures, matching what is written below.
                DatCon = (44 + DatObs.Count * 4 + DatPnt.Count * 16 + 16 + DatPnt.Count * 8) / 2
        End Select
        WriteInt32(_ShpWrt, DatCon, -1)

        WriteInt32(_ShpWrt, _ShpTyp, 1)
        WriteDouble(_ShpWrt, DatExt.MinPoint.X, 1)
        WriteDouble(_ShpWrt, DatExt.MinPoint.Y, 1)
        WriteDouble(_ShpWrt, DatExt.MaxPoint.X, 1)
        WriteDouble(_ShpWrt, DatExt.MaxPoint.Y, 1)
        WriteInt32(_ShpWrt, DatObs.Count, 1)
        WriteInt32(_ShpWrt, DatPnt.Count, 1)

        For Each TmpInt As Integer In DatObs
            WriteInt32(_ShpWrt, TmpInt, 1)
        Next

        For IntX As Integer = 0 To DatPnt.Count - 1
            ' BinaryWriter writes these doubles in little-endian order, as the record layout
            ' requires.
            _ShpWrt.Write(DatPnt(IntX).X)
            _ShpWrt.Write(DatPnt(IntX).Y)
        Next

        ' PolylineZ adds the Z range and Z values, followed by a measure range and measures that
        ' are all zero.
        If _ShpTyp = ShapeType.PolylineZ Then
            WriteDouble(_ShpWrt, DatExt.MinPoint.Z, 1)
            WriteDouble(_ShpWrt, DatExt.MaxPoint.Z, 1)
            For IntZ As Integer = 0 To DatPnt.Count - 1
                _ShpWrt.Write(DatPnt(IntZ).Z)
            Next

            WriteDouble(_ShpWrt, 0, 1)
            WriteDouble(_ShpWrt, 0, 1)
            For IntM As Integer = 0 To DatPnt.Count - 1
                _ShpWrt.Write(0.0)
            Next

        ElseIf _ShpTyp = ShapeType.PolygonZ Then
            WriteDouble(_ShpWrt, DatExt.MinPoint.Z, 1)
            WriteDouble(_ShpWrt, DatExt.MaxPoint.Z, 1)
            For IntZ As Integer = 0 To DatPnt.Count - 1
                _ShpWrt.Write(DatPnt(IntZ).Z)
            Next

        ElseIf _ShpTyp = ShapeType.PolylineM OrElse _ShpTyp = ShapeType.PolygonM Then
            ' As for PolylineZ, the measure range and every measure are written as zero.
            WriteDouble(_ShpWrt, 0, 1)
            WriteDouble(_ShpWrt, 0, 1)
            For IntM As Integer = 0 To DatPnt.Count - 1
                _ShpWrt.Write(0.0)
            Next

        End If
        ' Records the same word count written into the record header, for the index.
        _ConLst.Add(DatCon)
        ' The first record sets the file extents and later records grow them by the record's box.
        If _CurInd = 1 Then _ExtBox = DatExt Else _ExtBox.AddExtents(DatExt)
    End Sub

#End Region

End Class
