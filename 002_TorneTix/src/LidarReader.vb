' Reads LAS/LAZ point records through a laszip.net LASzip object, either one at a time or all at
' once. Open must be called first: it may convert the input to a temp copy, then loads the header
' extents, version, creation date and point count, and sets the 1-based cursor _PntInd. GetPoint
' fills the current-point fields behind Easting, Northing, Elevation, Classification, Intensity
' and Color. GetRecord returns the same values in a CloudPoint. Both advance the shared cursor,
' while AllPointClass and AllPointCoords seek back to the first point and read every record in a
' single pass.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class LidarReader : Implements IDisposable

    Public Function AllPointClass() As List(Of Integer)
        Dim IntArr As New List(Of Integer)
        ' This seeks to the first point but leaves _PntInd untouched, so call Rewind before going
        ' back to GetPoint or GetRecord.
        _LazObj.seek_point(0)
        For I As UInteger = 0 To _PntCnt - 1
            _LazObj.read_point() : IntArr.Add(_LazObj.point.classification)
        Next
        Return IntArr
    End Function

    Public Function AllPointCoords() As List(Of Point3D)
        Dim Pt3D As Point3D

        Dim CrdArr As New List(Of Point3D)
        _LazObj.seek_point(0)
        For I As UInteger = 0 To _PntCnt - 1
            _LazObj.read_point() : _LazObj.get_coordinates(_CrdArr)
            ' Besides building the list, this overwrites the current-point fields, so afterwards
            ' Easting, Northing and Elevation report the last point.
            _PntEas = _CrdArr(0) : _PntNor = _CrdArr(1) : _PntElv = _CrdArr(2)
            Pt3D = New Point3D(_PntEas, _PntNor, _PntElv)
            CrdArr.Add(Pt3D)
        Next
        Return CrdArr
    End Function

    Public ReadOnly Property Classification As Integer
        Get
            Classification = _PntCla
        End Get
    End Property

    Public Sub Close()
        _LazObj.close_reader() : _LazObj = Nothing
    End Sub

    Public ReadOnly Property Color As System.Drawing.Color
        Get
            Color = _PntCol
        End Get
    End Property

    Public ReadOnly Property Easting As Double
        Get
            Easting = _PntEas
        End Get
    End Property

    Public ReadOnly Property Elevation As Double
        Get
            Elevation = _PntElv
        End Get
    End Property

    Public ReadOnly Property Extents As Extents3d
        Get
            Extents = _FilExt
        End Get
    End Property

    Public ReadOnly Property Flight As Date
        Get
            Flight = _FltDat
        End Get
    End Property

    Public ReadOnly Property Intensity As Int16
        Get
            Intensity = _PntInt
        End Get
    End Property

    Public Sub GetPoint()
        Dim RGB() As UInt16
        ' _PntInd starts at 1 and is checked before reading, so with 3 points reads happen at
        ' indexes 1, 2 and 3, and a fourth call returns with the previous values left in place.
        If _PntInd > _PntCnt Then Exit Sub
        _LazObj.read_point() : _LazObj.get_coordinates(_CrdArr)
        _PntEas = _CrdArr(0) : _PntNor = _CrdArr(1) : _PntElv = _CrdArr(2)
        _PntCla = _LazObj.point.classification
        ' Large 16-bit intensities are divided by 1024 and rounded, so 65535 becomes 64, while
        ' values up to 1024 are kept as they are.
        If _LazObj.point.intensity > 1024 Then
            _PntInt = CShort(_LazObj.point.intensity / 1024)
        Else
            _PntInt = CShort(_LazObj.point.intensity)
        End If
        RGB = _LazObj.point.rgb
        ' If any channel exceeds 256, all three are treated as 16-bit and divided by 256. The
        ' clamp below catches rounding: 65535 gives 255.996, which rounds to 256 and is cut to
        ' 255.
        If RGB(0) > 256 OrElse RGB(1) > 256 OrElse RGB(2) > 256 Then
            RGB(0) /= 256 : RGB(1) /= 256 : RGB(2) /= 256
        End If
        RGB(0) = Math.Min(CInt(RGB(0)), 255)
        RGB(1) = Math.Min(CInt(RGB(1)), 255)
        RGB(2) = Math.Min(CInt(RGB(2)), 255)
        _PntCol = System.Drawing.Color.FromArgb(CInt(RGB(0)), CInt(RGB(1)), CInt(RGB(2)))
        _PntInd += 1
    End Sub

    Public Function GetRecord() As CloudPoint
        Dim RGB() As UInt16
        ' This uses the same end check and scaling as GetPoint, but the values go only into the
        ' returned record and the current-point fields are not changed.
        If _PntInd > _PntCnt Then Exit Function
        _LazObj.read_point() : _LazObj.get_coordinates(_CrdArr)
        GetRecord.X = _CrdArr(0) : GetRecord.Y = _CrdArr(1) : GetRecord.Z = _CrdArr(2)
        GetRecord.C = _LazObj.point.classification
        ' Intensity is scaled as in GetPoint, so 16-bit values fit Int16.
        If _LazObj.point.intensity > 1024 Then
            GetRecord.I = CShort(_LazObj.point.intensity / 1024)
        Else
            GetRecord.I = CShort(_LazObj.point.intensity)
        End If
        RGB = _LazObj.point.rgb
        If RGB(0) > 256 OrElse RGB(1) > 256 OrElse RGB(2) > 256 Then
            RGB(0) /= 256 : RGB(1) /= 256 : RGB(2) /= 256
        End If
        RGB(0) = Math.Min(CInt(RGB(0)), 255)
        RGB(1) = Math.Min(CInt(RGB(1)), 255)
        RGB(2) = Math.Min(CInt(RGB(2)), 255)
        GetRecord.R = CByte(RGB(0))
        GetRecord.G = CByte(RGB(1))
        GetRecord.B = CByte(RGB(2))
        _PntInd += 1
    End Function

    Public Sub LoadAll()
    End Sub

    Public ReadOnly Property Northing As Double
        Get
            Northing = _PntNor
        End Get
    End Property

    Public Function Open(ByVal LazFil As String) As Boolean
        Dim MinPt As Point3D, MaxPt As Point3D, TmpFil As String
        ' Outside the debugger, ProcessFile first rewrites the input into the temp folder under
        ' the same file name and that copy is opened. Under the debugger, the original file is
        ' read directly.
        If Not Debugger.IsAttached Then
            TmpFil = System.IO.Path.GetTempPath() & System.IO.Path.GetFileName(LazFil)
            ProcessFile(LazFil, TmpFil) : LazFil = TmpFil
        End If
        _LazObj = New laszip.net.LASzip : _LazObj.open_reader(LazFil, True)
        MinPt = New Point3d(_LazObj.header.min_x, _LazObj.header.min_y, _LazObj.header.min_z)
        MaxPt = New Point3d(_LazObj.header.max_x, _LazObj.header.max_y, _LazObj.header.max_z)
        _FilExt = New Extents3d(MinPt, MaxPt)
        _FilVer = New Version(CInt(_LazObj.header.version_major), CInt(_LazObj.header.version_minor))
        ' The header stores a year and a day of the year, and the day is added to 1 January, so
        ' day 45 lands on the 46th day. A zero year leaves the date at its default.
        If _LazObj.header.file_creation_year > 0 Then
            _FltDat = (New Date(_LazObj.header.file_creation_year, 1, 1)).AddDays(_LazObj.header.file_creation_day)
        End If
        _PntCnt = _LazObj.header.number_of_point_records
        ' A zero legacy count falls back to the extended count, and Open returns False when both
        ' are zero.
        If _PntCnt = 0 Then _PntCnt = _LazObj.header.extended_number_of_point_records
        _PntInd = 1 : Return _PntCnt > 0
    End Function

    Public ReadOnly Property PointCount As UInteger
        Get
            PointCount = _PntCnt
        End Get
    End Property

    Public Sub Rewind()
        ' Resets both the cursor and the reader position, so GetPoint starts again at the first
        ' record.
        _PntInd = 1 : _LazObj.seek_point(0)
    End Sub

    Public ReadOnly Property Version As Version
        Get
            Version = _FilVer
        End Get
    End Property

#Region " IDisposable Support "
    ' Private Credentials
    Private Disposed As Boolean = False
    Private _LazObj As laszip.net.LASzip
    Private _PntCnt As UInteger
    Private _PntInd As UInteger
    ''' <summary>
    ''' Three-element buffer that get_coordinates reuses for X, Y and Z.
    ''' </summary>
    Private _CrdArr(2) As Double
    Private _FilExt As Extents3d
    Private _FilVer As Version
    Private _FltDat As DateTime
    Private _PntNor As Double
    Private _PntEas As Double
    Private _PntElv As Double
    Private _PntCla As Integer
    Private _PntInt As Int16
    Private _PntCol As System.Drawing.Color

    Protected Overridable Overloads Sub Dispose(ByVal Disposing As Boolean)
        If Disposed Then Exit Sub
        ' IDisposable - Nothing To Do - Just Mark All Disposed -  Garbage Collection Will Do The Rest
        ' Some Objects May Require Disposal Instead Of Setting To Nothing - Depends On The Implementation
        Disposed = True
    End Sub

    ' This Code Added By Visual Basic To Correctly Implement The Disposable Pattern
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        'Prevent Finalize Or Destructor From Being Called - The Class Should Be Well Behaved
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
