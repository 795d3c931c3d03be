' Collects points as comma-separated text lines in a temporary file, then packs them into a LAZ
' file with a bundled command-line tool. The constructor opens the temp stream. The Set methods
' fill the current-point fields and AddPoint writes one line from them, so each value persists
' until it is set again. HasIntensity and HasColor decide both the column layout of each line and
' the parse string that SaveAs passes to the tool, so they must be set before the first AddPoint
' and kept unchanged. SaveAs or Abort closes the stream and removes the temp file.
Imports System.IO
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenCompression
Imports DotNetSupp.GenStrings

Public Class LidarWriter : Implements IDisposable
    Public Sub Abort()
        ' Discards the collected points; no more points can be added afterwards because the stream
        ' is closed.
        _TarStr.Close() : _TarStr.Dispose() : File.Delete(_TmpFil)
    End Sub

    Public Sub New()
        ' Open Temporary Files
        _BegTim = Date.Now : _TmpFil = IO.Path.GetTempPath() & "tempfile.txt"
        ' The stream overwrites any earlier temp file at this path.
        _TarStr = New StreamWriter(_TmpFil, False, System.Text.Encoding.Default)
    End Sub

    Public Sub AddPoint()
        ' InvariantCulture keeps a dot as the decimal separator, so commas only split columns.
        ' Columns are easting, northing, elevation, then intensity if enabled, then class, then R,
        ' G, B if enabled; with intensity 7 and class 2 a line reads 10.5,20.25,3,7,2.
        If Not _HasInt AndAlso Not _HasCol Then
            _TarStr.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3}", _PntEas, _PntNor, _PntElv, _PntCla))
        ElseIf Not _HasInt AndAlso _HasCol Then
            _TarStr.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3},{4},{5},{6}", _PntEas, _PntNor, _PntElv, _PntCla, _PntCol.R, _PntCol.G, _PntCol.B))
        ElseIf _HasInt AndAlso Not _HasCol Then
            _TarStr.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3},{4}", _PntEas, _PntNor, _PntElv, _PntInt, _PntCla))
        ElseIf _HasInt AndAlso _HasCol Then
            _TarStr.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3},{4},{5},{6},{7}", _PntEas, _PntNor, _PntElv, _PntInt, _PntCla, _PntCol.R, _PntCol.G, _PntCol.B))
        End If
        _PntCnt += 1
    End Sub

    Public Property CommandEcho As Boolean
        Get
            CommandEcho = _CmdEch
        End Get
        Set(ByVal value As Boolean)
            _CmdEch = value
        End Set
    End Property

    Public Property HasColor As Boolean
        Get
            HasColor = _HasCol
        End Get
        Set(ByVal value As Boolean)
            _HasCol = value
        End Set
    End Property

    Public Property HasIntensity As Boolean
        Get
            HasIntensity = _HasInt
        End Get
        Set(ByVal value As Boolean)
            _HasInt = value
        End Set
    End Property

    Public ReadOnly Property PointCount As UInteger
        Get
            PointCount = _PntCnt
        End Get
    End Property

    Public Sub SetClass(ByVal PntCla As Integer)
        _PntCla = PntCla
    End Sub

    Public Sub SetColor(ByVal PntCol As System.Drawing.Color)
        _PntCol = PntCol
    End Sub

    Public Sub SetColor(ByVal R As Integer, ByVal G As Integer, ByVal B As Integer)
        ' Alpha is fixed at 255, and channels outside 0 to 255 make FromArgb throw.
        _PntCol = System.Drawing.Color.FromArgb(255, R, G, B)
    End Sub

    Public Sub SetElevation(ByVal SetElv As Double)
        _PntElv = SetElv
    End Sub

    Public Sub SetIntensity(ByVal PntInt As Int16)
        _PntInt = PntInt
    End Sub

    Public Sub SetPoint(ByVal PntEas As Double, ByVal PntNor As Double, ByVal PntElv As Double)
        _PntNor = PntNor : _PntEas = PntEas : _PntElv = PntElv
    End Sub

    Public Function SaveAs(ByVal LazFil As String) As Boolean
        Dim VisStr As String
        Dim BegTim As DateTime
        Dim ClnStr As String
        ' The temp stream must be closed so the buffered lines are on disk before the tool reads
        ' the file.
        _TarStr.Close() : _TarStr.Dispose()

        If _CmdEch Then
            ' Elapsed time here runs from construction, so it covers the collecting of points.
            EchoString(ActEdt, "DS> Storing Lidar Points ... " & Date.Now.Subtract(_BegTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()
        End If

        ' Deleting the target first makes the final File.Exists reflect only this run. The parse
        ' string mirrors AddPoint's columns: xyzc or xyzic, with RGB appended when colour is on.
        File.Delete(LazFil) : VisStr = CStr(IIf(_HasInt, "xyzic", "xyzc"))
        If _HasCol Then VisStr &= "RGB"
        BegTim = Date.Now
        If _CmdEch Then
            EchoString(ActEdt, "DS> Packing LAZ File ... ", False)
            DoEvents()
        End If
        ClnStr = IO.Path.GetTempPath() & "LasZipCli.exe"
        DecompressFile(My.Application.Info.DirectoryPath() & "\SupportExec.bin", IO.Path.GetFileName(ClnStr), IO.Path.GetTempPath())
        Using TmpPrc As New Process : With TmpPrc
                With .StartInfo
                    .UseShellExecute = False : .RedirectStandardOutput = True
                    .CreateNoWindow = True
                    ' -iparse tells the tool to read each text line as coordinates, intensity,
                    ' class and colour in that column order.
                    .Arguments = "-i " & InQuotes(_TmpFil, """") & " -o " & InQuotes(LazFil, """") & " -iparse " & VisStr
                    .FileName = ClnStr
                End With
                .Start() : .WaitForExit()
            End With
        End Using
        If _CmdEch Then
            EchoString(ActEdt, "DS> Packing LAZ File ... " & Date.Now.Subtract(BegTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()
        End If
        ' Returns True only if the tool produced the target file; the tool's exit code is not
        ' checked.
        File.Delete(_TmpFil) : File.Delete(ClnStr) : Return File.Exists(LazFil)
    End Function

#Region " IDisposable Support "
    ' Private Credentials
    Private Disposed As Boolean = False
    Private _TmpFil As String = ""
    Private _HasCol As Boolean = False
    Private _HasInt As Boolean = False
    Private _TarStr As StreamWriter = Nothing
    Private _PntCnt As UInteger = 0
    Private _PntNor As Double = 0.0
    Private _PntEas As Double = 0.0
    Private _PntElv As Double = 0.0
    Private _PntCla As Integer = 0
    Private _PntInt As Int16 = 0
    Private _PntCol As System.Drawing.Color
    Private _CmdEch As Boolean = True
    Private _BegTim As Date = Nothing

    ''' <summary>
    ''' The temp stream is closed here, but the points are only packed by SaveAs.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal Disposing As Boolean)
        If Disposed Then Exit Sub
        If Disposing AndAlso _TarStr IsNot Nothing Then _TarStr.Dispose()
        ' IDisposable - Close The Temp Stream - Then Mark All Disposed -  Garbage Collection Will Do The Rest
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
