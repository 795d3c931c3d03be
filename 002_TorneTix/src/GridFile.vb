Imports BitMiracle.LibTiff.Classic
Imports DotNetSupp
Imports System.Globalization
Imports System.Threading
Imports System.Text
Imports TinSupport

''' <summary>
''' Loads gridded elevation rasters from many file formats into one in-memory lattice and turns that
''' lattice into points or a triangle mesh. Import picks a reader by file extension. Each reader
''' fills the header fields (counts, cell sizes, extents, null value, projection text) and, unless
''' only the header is wanted, the row-by-column elevation array; it then sets the validity flag,
''' and a shared tail fills in any missing elevation range. Points, WritePoints and GetLinkData walk
''' that array, place node (r, c) at easting MinEas + c*CellWidth and northing MinNor +
''' r*CellHeight, and skip null cells.
''' </summary>
Public Class GridFile
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _CreNam As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _DesStr As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _PrjCod As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _DatTim As Date
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _EchRes As Boolean
    ''' <summary>
    ''' Spacing between neighbouring nodes in easting; every reader in Import sets it, and the point
    ''' builders multiply it by the column index.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _CelWid As Double
    ''' <summary>
    ''' Spacing between neighbouring nodes in northing, multiplied by the row index wherever a
    ''' node's northing is computed.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _CelHgt As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _NumCol As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _NumRow As Integer
    ''' <summary>
    ''' Marker for empty cells. Points, WritePoints, GetLinkData and the elevation-range scan at the
    ''' end of Import skip any cell exactly equal to it. It starts at -32767, and several readers
    ''' overwrite it from the file or with their own constant.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _NulVal As Double
    ''' <summary>
    ''' Read from some formats and copied from the header structure; the point builders lay nodes on
    ''' an unrotated east/north lattice and never apply it.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _RotAng As Double
    ''' <summary>
    ''' Indexed (row, column) with RowCount by ColumnCount entries. The point builders put row r at
    ''' northing _MinNor + r*_CelHgt, so row 0 is the southern row and readers whose files list the
    ''' northern row first write it into the last row.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _ElvDat As Double(,)
    ''' <summary>
    ''' Set only by Import branches once a file has been parsed; Points and WritePoints return or
    ''' write nothing while it is False.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _ValSur As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _HorUni As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _VerUni As Integer
    ''' <summary>
    ''' The six bound fields start at Double.MaxValue for minima and Double.MinValue for maxima, so
    ''' Extents and the end of Import can tell an unset bound from a real one; after Import the
    ''' planar bounds hold the outer node centres rather than cell corners.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MinEas As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MinNor As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MinElv As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MaxEas As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MaxNor As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MaxElv As Double

    Public Property CellHeight As Double
        Get
            Return _CelHgt
        End Get
        Set(value As Double)
            _CelHgt = value
        End Set
    End Property
    Public Property CellWidth As Double
        Get
            Return _CelWid
        End Get
        Set(value As Double)
            _CelWid = value
        End Set
    End Property
    Public Property ColumnCount As Integer
        Get
            Return _NumCol
        End Get
        Set(value As Integer)
            _NumCol = value
        End Set
    End Property
    ''' <summary>
    ''' Filled from the file only by the header-structure and TIFF readers; other formats leave the
    ''' previous value.
    ''' </summary>
    Public Property Creator As String
        Get
            Return _CreNam
        End Get
        Set(value As String)
            _CreNam = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to the time the object was built; only the header-structure reader replaces it.
    ''' </summary>
    Public Property DateTime As Date
        Get
            Return _DatTim
        End Get
        Set(value As Date)
            _DatTim = value
        End Set
    End Property
    ''' <summary>
    ''' Set by the BT, E00, GXF, header-structure and TIFF readers, each with different content
    ''' (unit text, projection text, title or tag text).
    ''' </summary>
    Public Property Description As String
        Get
            Return _DesStr
        End Get
        Set(value As String)
            _DesStr = value
        End Set
    End Property
    Public Property EchoOutput As Boolean
        Get
            Return _EchRes
        End Get
        Set(value As Boolean)
            _EchRes = value
        End Set
    End Property
    ''' <summary>
    ''' Returns and accepts the array object itself, not a copy, so edits through either side change
    ''' this grid; a replacement must be RowCount by ColumnCount because every reader of the array
    ''' indexes it with those counts.
    ''' </summary>
    Public Property Elevations As Double(,)
        Get
            Return _ElvDat
        End Get
        Set(value As Double(,))
            _ElvDat = value
        End Set
    End Property
    Public Property ElevUnits As Integer
        Get
            Return _VerUni
        End Get
        Set(value As Integer)
            _VerUni = value
        End Set
    End Property
    ''' <summary>
    ''' Reports the planar and elevation bounds as one box; the elevation bounds play no part in
    ''' deciding whether the box is empty.
    ''' </summary>
    Public ReadOnly Property Extents As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Get
            Dim MinPnt As New Autodesk.AutoCAD.Geometry.Point3d(_MinEas, _MinNor, _MinElv)
            Dim MaxPnt As New Autodesk.AutoCAD.Geometry.Point3d(_MaxEas, _MaxNor, _MaxElv)

            ' All four planar bounds still at the constructor's sentinels means nothing was
            ' loaded, so an empty Extents3d is returned. Math.Abs lets one comparison serve both
            ' kinds, because Double.MinValue is the negative of Double.MaxValue.
            If Math.Abs(MinPnt.X).Equals(Double.MaxValue) Then
                If Math.Abs(MinPnt.Y).Equals(Double.MaxValue) Then
                    If Math.Abs(MaxPnt.X).Equals(Double.MaxValue) Then
                        If Math.Abs(MaxPnt.Y).Equals(Double.MaxValue) Then
                            Return New Autodesk.AutoCAD.DatabaseServices.Extents3d()
                        End If
                    End If
                End If
            End If
            Return New Autodesk.AutoCAD.DatabaseServices.Extents3d(MinPnt, MaxPnt)
        End Get
    End Property
    ''' <summary>
    ''' Appends the grid's non-null nodes to PntLst and a triangle mesh over them to TriLst, whose
    ''' Id1 to Id3 are positions in PntLst. Both lists must already exist; since indices come from
    ''' PntLst.Count, points already in the list are kept and the new indices follow them. The array
    ''' must be RowCount by ColumnCount.
    ''' </summary>
    Public Sub GetLinkData(ByRef PntLst As List(Of Autodesk.AutoCAD.Geometry.Point3d), ByRef TriLst As List(Of TinSupport.TinTriangle))
        ' PntInd records, for each cell, where its point landed in PntLst, or -1 for a null cell,
        ' so the second pass can build triangles by lookup instead of searching the list.
        Dim PntInd(_NumRow - 1, _NumCol - 1) As Integer, RowNum As Long, Yval As Double, ColInd As Long, Xval As Double
        For RowNum = 0 To _NumRow - 1
            Yval = _MinNor + (RowNum * _CelHgt)
            For ColInd = 0 To _NumCol - 1
                Xval = _MinEas + (ColInd * _CelWid)
                If _ElvDat(RowNum, ColInd) <> _NulVal Then
                    PntLst.Add(New Autodesk.AutoCAD.Geometry.Point3d(Xval, Yval, _ElvDat(RowNum, ColInd)))
                    PntInd(RowNum, ColInd) = PntLst.Count - 1
                Else
                    PntInd(RowNum, ColInd) = -1
                End If
            Next
        Next
        ' The progress meter is sized by the row count and bumped once per row of cells in the
        ' second pass.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Building Tin: ", _NumRow)
        Dim ColNum As UInteger, RowInd As UInteger, P0ex, P1ex, P2ex, P3ex As Boolean
        Dim Index0, Index1, Index2, Index3 As Integer
        Dim P0T0, P1T0, P0T1, P1T1 As Boolean, NewT0, NewT1, NewT2, NewT3 As TinTriangle
        For RowInd = 0 To _NumRow - 2
            For ColNum = 0 To _NumCol - 2
                ' Corners of the cell whose lowest node is (RowInd, ColNum): 0 at (r, c), 1 at
                ' (r+1, c), 2 at (r+1, c+1), 3 at (r, c+1). The loops stop one short of the last
                ' row and column because each cell needs its upper and right neighbours.
                Index0 = PntInd(RowInd + 0, ColNum + 0)
                Index1 = PntInd(RowInd + 1, ColNum + 0)
                Index2 = PntInd(RowInd + 1, ColNum + 1)
                Index3 = PntInd(RowInd + 0, ColNum + 1)

                P0ex = CBool(IIf(Index0 > -1, True, False))
                P1ex = CBool(IIf(Index1 > -1, True, False))
                P2ex = CBool(IIf(Index2 > -1, True, False))
                P3ex = CBool(IIf(Index3 > -1, True, False))

                P0T0 = False : P0T1 = False : P1T0 = False : P1T1 = False

                ' A full cell is split along the 0–2 diagonal into (0,1,2) and (0,2,3). Otherwise,
                ' when exactly three corners exist, only one of the four tests below holds and
                ' adds the triangle those three form; two or fewer corners add nothing. Example:
                ' corner 2 null leaves only P1T0 true, giving (0,1,3).
                If P0ex And P1ex And P2ex And P3ex Then
                    P0T0 = True : P0T1 = True
                Else
                    If P0ex And P1ex And P2ex Then P0T0 = True
                    If P0ex And P2ex And P3ex Then P0T1 = True
                    If P0ex And P1ex And P3ex Then P1T0 = True
                    If P1ex And P2ex And P3ex Then P1T1 = True
                End If
                If P0T0 Then NewT0 = New TinTriangle : NewT0.Id1 = Index0 : NewT0.Id2 = Index1 : NewT0.Id3 = Index2 : TriLst.Add(NewT0)
                If P0T1 Then NewT1 = New TinTriangle : NewT1.Id1 = Index0 : NewT1.Id2 = Index2 : NewT1.Id3 = Index3 : TriLst.Add(NewT1)
                If P1T0 Then NewT2 = New TinTriangle : NewT2.Id1 = Index0 : NewT2.Id2 = Index1 : NewT2.Id3 = Index3 : TriLst.Add(NewT2)
                If P1T1 Then NewT3 = New TinTriangle : NewT3.Id1 = Index1 : NewT3.Id2 = Index2 : NewT3.Id3 = Index3 : TriLst.Add(NewT3)
            Next
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
    End Sub
    Public ReadOnly Property IsValid As Boolean
        Get
            Return _ValSur
        End Get
    End Property
    ''' <summary>
    ''' Getting builds a new Point3d from the three minimum fields; setting overwrites all three,
    ''' including the elevation minimum that Extents and MinPoint report.
    ''' </summary>
    Public Property MinPoint As Autodesk.AutoCAD.Geometry.Point3d
        Get
            Return New Autodesk.AutoCAD.Geometry.Point3d(_MinEas, _MinNor, _MinElv)
        End Get
        Set(value As Autodesk.AutoCAD.Geometry.Point3d)
            _MinEas = value.X : _MinNor = value.Y : _MinElv = value.Z
        End Set
    End Property
    Public Property MaxPoint As Autodesk.AutoCAD.Geometry.Point3d
        Get
            Return New Autodesk.AutoCAD.Geometry.Point3d(_MaxEas, _MaxNor, _MaxElv)
        End Get
        Set(value As Autodesk.AutoCAD.Geometry.Point3d)
            _MaxEas = value.X : _MaxNor = value.Y : _MaxElv = value.Z
        End Set
    End Property
    ''' <summary>
    ''' Starts with an empty grid: zero counts and cell sizes, no array, null value -32767, not
    ''' valid, and bounds at opposite Double extremes so the sentinel checks in Extents and Import
    ''' and the Math.Min/Math.Max updates in UpdateExtents work from the first value.
    ''' </summary>
    Public Sub New()
        _CreNam = "" : _DesStr = "" : _PrjCod = "" : _DatTim = Now : _EchRes = True
        _CelWid = 0 : _CelHgt = 0 : _NumCol = 0 : _NumRow = 0 : _NulVal = -32767 : _RotAng = 0
        _ElvDat = Nothing : _ValSur = False : _HorUni = 0 : _VerUni = 0
        _MinEas = Double.MaxValue : _MinNor = Double.MaxValue : _MinElv = Double.MaxValue
        _MaxEas = Double.MinValue : _MaxNor = Double.MinValue : _MaxElv = Double.MinValue
    End Sub
    ''' <summary>
    ''' Changing it after an import does not rewrite cells that already hold the old null value;
    ''' those cells then count as data.
    ''' </summary>
    Public Property NullValue As Double
        Get
            Return _NulVal
        End Get
        Set(value As Double)
            _NulVal = value
        End Set
    End Property
    Public Property PlanUnits As Integer
        Get
            Return _HorUni
        End Get
        Set(value As Integer)
            _HorUni = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the non-null nodes whose easting and northing fall inside LimExt, with inclusive
    ''' bounds; the window's Z range is ignored. An invalid grid gives an empty list.
    ''' </summary>
    Public ReadOnly Property Points(LimExt As Autodesk.AutoCAD.DatabaseServices.Extents3d) As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Get
            If _ValSur Then
                Dim RowInd, ColInd As UInteger, Yval, Xval As Double, PntLst As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                For RowInd = 0 To _NumRow - 1
                    Yval = _MinNor + (RowInd * _CelHgt)
                    ' A whole row is skipped, without visiting its columns, when its northing lies
                    ' outside the window.
                    If Yval >= LimExt.MinPoint.Y And Yval <= LimExt.MaxPoint.Y Then
                        For ColInd = 0 To _NumCol - 1
                            Xval = _MinEas + (ColInd * _CelWid)
                            ' Within Window and Value Set
                            If (Xval >= LimExt.MinPoint.X And Xval <= LimExt.MaxPoint.X) AndAlso
                               _ElvDat(RowInd, ColInd) <> _NulVal Then
                                PntLst.Add(New Autodesk.AutoCAD.Geometry.Point3d(Xval, Yval, _ElvDat(RowInd, ColInd)))
                            End If
                        Next
                    End If
                Next
                Return PntLst
            Else
                Return New List(Of Autodesk.AutoCAD.Geometry.Point3d)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns every StpVal-th non-null node in both directions, starting from row 0 and column 0;
    ''' StpVal must be at least 1. Example: on a 5 by 5 grid with StpVal 2, rows and columns 0, 2
    ''' and 4 are visited, so at most 9 points come back. An invalid grid gives an empty list.
    ''' </summary>
    Public ReadOnly Property Points(Optional StpVal As Integer = 1) As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Get
            If _ValSur Then
                Dim RowInd, ColInd As UInteger, Yval, Xval As Double, PntLst As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                For RowInd = 0 To _NumRow - 1 Step StpVal
                    Yval = _MinNor + (RowInd * _CelHgt)
                    For ColInd = 0 To _NumCol - 1 Step StpVal
                        If _ElvDat(RowInd, ColInd) <> _NulVal Then
                            Xval = _MinEas + (ColInd * _CelWid)
                            PntLst.Add(New Autodesk.AutoCAD.Geometry.Point3d(Xval, Yval, _ElvDat(RowInd, ColInd)))
                        End If
                    Next
                Next
                Return PntLst
            Else
                Return New List(Of Autodesk.AutoCAD.Geometry.Point3d)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Set by the ADF, BT, E00, header-structure and TIFF readers from whatever projection data
    ''' each finds, often through the Project helper.
    ''' </summary>
    Public Property ProjectCode As String
        Get
            Return _PrjCod
        End Get
        Set(value As String)
            _PrjCod = value
        End Set
    End Property
    ''' <summary>
    ''' Discards the current array and allocates a new one from RowCount and ColumnCount, so those
    ''' must be set first. Every cell then holds SetVal; the ADF reader uses this to pre-fill cells
    ''' with the null value before tiles are read.
    ''' </summary>
    Public Sub ResetElevData(SetVal As Double)
        'Initialize Data
        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
        For RowInd As Integer = 0 To _NumRow - 1
            For ColInd As Integer = 0 To _NumCol - 1
                _ElvDat(RowInd, ColInd) = SetVal
            Next
        Next
    End Sub
    Public Property Rotation As Double
        Get
            Return _RotAng
        End Get
        Set(value As Double)
            _RotAng = value
        End Set
    End Property
    ''' <summary>
    ''' Setting it does not resize the array; call ResetElevData after changing either count so the
    ''' array matches again.
    ''' </summary>
    Public Property RowCount As Integer
        Get
            Return _NumRow
        End Get
        Set(value As Integer)
            _NumRow = value
        End Set
    End Property
    ''' <summary>
    ''' Sets only the elevation bounds; the planar bounds and the cell values are untouched.
    ''' </summary>
    Public Sub SetElevRange(MinElv As Double, MaxElv As Double)
        _MinElv = MinElv : _MaxElv = MaxElv
    End Sub
    ''' <summary>
    ''' Writes each non-null node as three doubles (X, Y, Z) through GenBinary.WriteDouble. Nodes go
    ''' out by row from row 0, left to right within a row, with no header or count. The file is
    ''' created or truncated; while the grid is invalid nothing is written and no file is created.
    ''' </summary>
    Public Sub WritePoints(FilNam As String)
        If _ValSur Then
            Using ExpFil As New IO.BinaryWriter(IO.File.Open(FilNam, IO.FileMode.Create))
                Dim Yval, Xval As Double
                For RowInd As UInteger = 0 To _NumRow - 1
                    Yval = _MinNor + (RowInd * _CelHgt)
                    For ColInd As UInteger = 0 To _NumCol - 1
                        If _ElvDat(RowInd, ColInd) <> _NulVal Then
                            Xval = _MinEas + (ColInd * _CelWid)
                            GenBinary.WriteDouble(ExpFil, Xval, 1)
                            GenBinary.WriteDouble(ExpFil, Yval, 1)
                            GenBinary.WriteDouble(ExpFil, _ElvDat(RowInd, ColInd), 1)
                        End If
                    Next
                Next
                ExpFil.Close()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Reads FilNam into this object, choosing the reader from the upper-cased extension. With
    ''' HdrOnl set, readers fill the header fields and extents but leave the array alone. Readers
    ''' report problems on the editor's echo line rather than throwing. Three of them (ADF, FLT,
    ''' SDAT) set IsValid only after the array is filled, so a header-only read of those formats
    ''' leaves it False. Fields a reader does not touch keep their earlier values.
    ''' </summary>
    Public Sub Import(FilNam As String, Optional HdrOnl As Boolean = False)

        ' The thread culture is switched to en-US for the whole import so implicit
        ' string-to-number conversions, such as _NumCol = BufArr(1), treat a dot as the decimal
        ' point whatever the user's regional settings; the saved culture is put back at the end of
        ' the method.
        Dim PrvCul As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

        Select Case IO.Path.GetExtension(FilNam).ToUpper
            ' A grid folder: the selected file holds the cell values, while sibling files with
            ' fixed names in the same folder give the boundary, header, tile index and elevation
            ' statistics.
            Case ".ADF"
                '*****************************************************************
                'http://www.gdal.org/ogr/drv_adrg.html
                'http://pubs.usgs.gov/of/2000/ofr00-496/
                '*****************************************************************
                Dim ErrMsg As String = "", BndFil As String, HdrFil As String, StpPth As String, TilFil As String, StaFil As String

                StpPth = IO.Path.GetDirectoryName(FilNam) & "\"

                BndFil = StpPth & "dblbnd.adf" ' Boundary File
                HdrFil = StpPth & "hdr.adf" ' Header File
                TilFil = StpPth & "w001001x.adf" ' Tile Index File
                StaFil = StpPth & "sta.adf" ' Statistics File (min/max)

                'Check for required files
                If Not IO.File.Exists(BndFil) Then ErrMsg = "Boundary File Not Found!"
                ' Each missing file overwrites ErrMsg, so when several are absent only the last
                ' one in this order is reported.
                If Not IO.File.Exists(HdrFil) Then ErrMsg = "Header Data File Not Found!"
                If Not IO.File.Exists(TilFil) Then ErrMsg = "Tile Index File Not Found!"
                If Not IO.File.Exists(StaFil) Then ErrMsg = "Statistics File Not Found!"

                If GenStrings.IsInvalid(ErrMsg) Then
                    Dim TypCod As Integer, CellTypCod As Integer, TileNumRow As Integer, TileNumCol As Integer, NumTile As Integer

                    _PrjCod = Project.FindProjection(FilNam)

                    'Read Header File
                    Using HdrFli As New IO.BinaryReader(IO.File.Open(HdrFil, IO.FileMode.Open, IO.FileAccess.Read))
                        Dim StrIde As String

                        ' Offsets follow from the reads and skips, assuming single-byte
                        ' characters: after the 8-character id and 8 skipped bytes, the cell type
                        ' sits at byte 16, the cell sizes at 256 and 264, the three tile counts at
                        ' 288, 292 and 296, and TypCod at 304. Below, NumTile is used as the
                        ' number of cells across one tile and TypCod as the number of rows in one
                        ' tile.
                        StrIde = New String(HdrFli.ReadChars(8)) ' Header Id String

                        HdrFli.BaseStream.Seek(8, IO.SeekOrigin.Current) ' Skip Bytes
                        CellTypCod = GenBinary.ReadInt32(HdrFli, True)
                        HdrFli.BaseStream.Seek(236, IO.SeekOrigin.Current) 'Skip Bytes
                        _CelWid = GenBinary.ReadDouble(HdrFli, True) : _CelHgt = GenBinary.ReadDouble(HdrFli, True)
                        HdrFli.BaseStream.Seek(16, IO.SeekOrigin.Current) ' Skip Bytes
                        TileNumCol = GenBinary.ReadInt32(HdrFli, True) : TileNumRow = GenBinary.ReadInt32(HdrFli, True) : NumTile = GenBinary.ReadInt32(HdrFli, True)
                        HdrFli.BaseStream.Seek(4, IO.SeekOrigin.Current) ' Skip Byte 
                        TypCod = GenBinary.ReadInt32(HdrFli, True)

                        HdrFli.Close()
                    End Using

                    'Boundary Data
                    Using BndFli As New IO.BinaryReader(IO.File.Open(BndFil, IO.FileMode.Open, IO.FileAccess.Read))
                        ' Four doubles in the order minimum easting, minimum northing, maximum
                        ' easting, maximum northing.
                        _MinEas = GenBinary.ReadDouble(BndFli, True) : _MinNor = GenBinary.ReadDouble(BndFli, True) : _MaxEas = GenBinary.ReadDouble(BndFli, True) : _MaxNor = GenBinary.ReadDouble(BndFli, True)
                        BndFli.Close()
                    End Using

                    ' The counts are derived from the bounds rather than read. CInt rounds to
                    ' nearest, so a 3000-wide span with 30-wide cells gives 100 columns even if
                    ' the division lands on 99.9999.
                    _NumCol = CInt((_MaxEas - _MinEas) / _CelWid) ' How to get here - There is no Record in Header Info 
                    _NumRow = CInt((_MaxNor - _MinNor) / _CelHgt) ' How to get here - There is no Record in Header Info 

                    'Elev Data
                    Using StaFli As New IO.BinaryReader(IO.File.Open(StaFil, IO.FileMode.Open, IO.FileAccess.Read))
                        ' The first two doubles become the elevation range, and once the tiles are
                        ' read any cell value outside that range is set to null.
                        _MinElv = GenBinary.ReadDouble(StaFli, True) : _MaxElv = GenBinary.ReadDouble(StaFli, True)
                        StaFli.Close()
                    End Using

                    'Adjust to Center Node
                    _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                    ' Shifting both ends by half a cell moves corner coordinates to cell centres,
                    ' where the point builders place nodes. Example: a corner easting of 1000 with
                    ' 30-wide cells gives a first node easting of 1015.
                    _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                    If Not HdrOnl Then
                        'Import data to Elevations
                        If CellTypCod = 2 Then
                            ' Only cell type code 2 is decoded, as 4-byte floats; any other code
                            ' is echoed as unsupported and leaves IsValid False. Pre-filling with
                            ' the null value keeps cells that no tile covers null.
                            ResetElevData(_NulVal)
                            Dim DatInd As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
                            Using DatFli As New IO.BinaryReader(IO.File.Open(TilFil, IO.FileMode.Open, IO.FileAccess.Read))
                                Dim StrIde As String, ColCod As Integer, RowCod As Integer, TilNumRow As Integer

                                StrIde = New String(DatFli.ReadChars(8)) ' Header Id String
                                DatFli.BaseStream.Seek(16, IO.SeekOrigin.Current) ' Skip Bytes
                                TilNumRow = GenBinary.ReadInt32(DatFli, True) ' Number of Tile Name Entries
                                DatFli.BaseStream.Seek(72, IO.SeekOrigin.Current) ' Skip Bytes

                                ' After the 100-byte header (8 + 16 + 4 + 72), each index entry is
                                ' two Int32 values. Both are doubled before storing, and the first
                                ' becomes a byte position in the data file. Entries whose second
                                ' value is zero or less are dropped, and Dictionary.Add throws if
                                ' two kept entries share a position.
                                While DatFli.BaseStream.Position < DatFli.BaseStream.Length
                                    ColCod = GenBinary.ReadInt32(DatFli, True)
                                    RowCod = GenBinary.ReadInt32(DatFli, True)

                                    If RowCod > 0 Then
                                        DatInd.Add(ColCod * 2, RowCod * 2)
                                    End If
                                End While
                                DatFli.Close()
                            End Using

                            ' StrLst keeps the tile positions in the dictionary's enumeration
                            ' order; tiles are consumed in that order, one per (tile row, tile
                            ' column) step below.
                            Dim StrLst As New List(Of Integer)
                            For Each DatVal As KeyValuePair(Of Integer, Integer) In DatInd
                                StrLst.Add(DatVal.Key)
                            Next

                            Using HgtFli As New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                                Dim ByLst() As Byte, ColCod As Integer, RowCod As Integer, DatNam As String, MtrCod As Integer
                                HgtFli.BaseStream.Seek(0, IO.SeekOrigin.Begin)
                                DatNam = New String(HgtFli.ReadChars(8)) ' Header Id String
                                HgtFli.BaseStream.Seek(16, IO.SeekOrigin.Current) ' Skip Bytes
                                MtrCod = GenBinary.ReadInt32(HgtFli, True)
                                HgtFli.BaseStream.Seek(72, IO.SeekOrigin.Current) 'Skip Bytes
                                ' ColNumMax is the number of tiles across the raster and RowNumMax
                                ' the number down. Example: 1000 columns with NumTile 256 gives
                                ' 1000 \ 256 + 1 = 4 tiles across, and 20 indexed tiles then give
                                ' 20 \ 4 = 5 tile rows.
                                Dim PstInd As Integer = 0, ColNumMax As Integer = IIf(_NumCol = NumTile, 1, (_NumCol \ NumTile) + 1)
                                Dim RowNumMax As Integer = DatInd.Count \ ColNumMax
                                Dim IntVal As Single = 0
                                SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Extracting: ", RowNumMax)
                                For RowTil = 0 To RowNumMax - 1
                                    RowCod = RowTil * TypCod
                                    For ColTil = 0 To ColNumMax - 1
                                        ColCod = ColTil * NumTile

                                        ' The +2 steps past two bytes at the start of each tile's
                                        ' record before the first value is read.
                                        HgtFli.BaseStream.Seek(StrLst(PstInd) + 2, IO.SeekOrigin.Begin)
                                        For IntTilRow = 0 To TypCod - 1
                                            Dim IntRowTotCod As Integer = RowCod + IntTilRow 'Row in Entire Raster
                                            ' Tile rows below the raster are not read; the next
                                            ' tile is reached by an absolute Seek, so the stream
                                            ' does not have to pass over them.
                                            If IntRowTotCod < _NumRow Then
                                                For IntTilCol = 0 To NumTile - 1
                                                    Dim IntColTotCod As Integer = ColCod + IntTilCol 'Col in Entire Raster

                                                    ' Each value is stored in the opposite byte order to
                                                    ' the one BitConverter expects here, so the four
                                                    ' bytes are reversed first. Values for columns past
                                                    ' the right edge are still read, which keeps the
                                                    ' stream in step, but are not stored.
                                                    ByLst = HgtFli.ReadBytes(4)
                                                    Array.Reverse(ByLst)
                                                    IntVal = BitConverter.ToSingle(ByLst, 0)

                                                    If IntColTotCod < _NumCol Then 'Values in Range
                                                        ' File rows run from the north, so raster row k goes
                                                        ' to array row NumRow - k - 1. Example: with 100
                                                        ' rows the first file row lands in row 99 and the
                                                        ' last in row 0.
                                                        _ElvDat(_NumRow - IntRowTotCod - 1, IntColTotCod) = IntVal
                                                    End If
                                                Next
                                            End If
                                        Next
                                        PstInd += 1
                                    Next
                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                                Next
                                SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

                                HgtFli.Close()
                            End Using

                            ' Any value outside the statistics file's range, including leftovers
                            ' from unread tile padding, is turned into the null value.
                            For RowInd As Integer = 0 To _NumRow - 1
                                For ColInd As Integer = 0 To _NumCol - 1
                                    Dim ElvVal As Double = _ElvDat(RowInd, ColInd)
                                    If ElvVal < _MinElv Then
                                        _ElvDat(RowInd, ColInd) = _NulVal
                                    ElseIf ElvVal > _MaxElv Then
                                        _ElvDat(RowInd, ColInd) = _NulVal
                                    End If
                                Next
                            Next
                            _ValSur = True
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Unsupported Integer File Format !!!", True)
                        End If
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Error: " & ErrMsg, True)

                End If
            ' The header is exactly six keyword/value lines in any order. Lines past the sixth are
            ' taken as data, so a file with a different header length shifts every row.
            Case ".ASC"
                'Arc Ascii Grid File Format
                Using ArcFil As New IO.StreamReader(FilNam)
                    Dim MemVal As String, BufLin As String, BufArr As List(Of String), HdrInd As Integer
                    Dim XcdStr As Double = Double.NaN, YcdStr As Double = Double.NaN

                    For HdrInd = 1 To 6
                        ' Replacing commas with dots lets files written with comma decimals parse
                        ' under the en-US culture set above.
                        BufLin = GenStrings.StripDouble(ArcFil.ReadLine.Trim) : BufLin = BufLin.Replace(",", ".") 'Regional Format Check
                        BufArr = New List(Of String)(BufLin.Split(" "))
                        MemVal = BufArr(0).ToLower
                        Select Case MemVal
                            Case "ncols" : _NumCol = GenStrings.ToInteger(BufArr(1)) ' next/current line is ncols
                            Case "nrows" : _NumRow = GenStrings.ToInteger(BufArr(1)) ' next/current line is nrows
                            Case "xllcenter" : XcdStr = GenStrings.ToDouble(BufArr(1)) ' next/current line is xll_center
                            Case "yllcenter" : YcdStr = GenStrings.ToDouble(BufArr(1)) ' next/current line is yll_center
                            Case "xllcorner" : _MinEas = GenStrings.ToDouble(BufArr(1)) ' next/current line is llx
                            Case "yllcorner" : _MinNor = GenStrings.ToDouble(BufArr(1)) ' next/current line is lly
                            Case "cellsize" : _CelWid = GenStrings.ToDouble(BufArr(1)) ' next/current line is cellsize
                                _CelHgt = GenStrings.ToDouble(BufArr(1)) ' next/current line is cellsize
                            Case "nodata_value" : _NulVal = GenStrings.ToDouble(BufArr(1)) ' next/current line is nodata
                        End Select
                    Next

                    ' Centre keys win only when both are present. The centre is first moved back
                    ' half a cell to a corner so that the shared half-cell shift below returns it
                    ' to the same centre; a single centre key without its pair is ignored.
                    If Not Double.IsNaN(XcdStr) And Not Double.IsNaN(YcdStr) Then
                        ' Corner is defined by Center, adjust to corner values
                        _MinEas = XcdStr - _CelWid / 2
                        _MinNor = YcdStr - _CelHgt / 2
                    End If

                    ' Here the maxima stop one cell short of the full width before the half-cell
                    ' shift. Example: xllcorner 1000, cellsize 10 and 5 columns give MaxEas 1040,
                    ' so nodes run from 1005 to 1045.
                    _MaxNor = _MinNor + (_CelHgt * (_NumRow - 1))
                    _MaxEas = _MinEas + (_CelWid * (_NumCol - 1))

                    'Adjust to Center Node
                    _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                    _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                    If Not HdrOnl Then
                        Dim RowNamStr As String = "", StrLst As New List(Of String)

                        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
                        ' Data lines start with the northern row, so rows fill from index NumRow -
                        ' 1 down to 0. Each line is split on single spaces after
                        ' GenStrings.StripDouble and must supply at least NumCol values.
                        For RowInd = _NumRow - 1 To 0 Step -1
                            RowNamStr = GenStrings.StripDouble(ArcFil.ReadLine.Trim) : RowNamStr = RowNamStr.Replace(",", ".") 'Regional Format Check
                            StrLst = New List(Of String)(RowNamStr.Split(" "))

                            For ColInd = 0 To _NumCol - 1
                                _ElvDat(RowInd, ColInd) = GenStrings.ToDouble(StrLst(ColInd))
                            Next
                        Next
                    End If
                    ArcFil.Close()
                    _ValSur = True
                End Using
            ' The file has a header read field by field and samples starting at byte 256. The
            ' three characters after the 7-character tag are a version number that gates the
            ' optional fields.
            Case ".BT"
                'VTP/Binary Terrain (.bt) Data Format
                'http://vtp.sourceforge.net/VTPP_1.5/program_guide/html/data_formats.html#xref_binterr
                'http://www.gdal.org/frmt_various.html#BT

                Using BinFil As New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                    Dim DtgVer As Single = 1, IdxCod As Integer = 0, PrjCod As Short
                    Dim DatTyp As Short, EleDat As Short, ColNum As UInteger, RowNum As UInteger
                    Dim ElvVal As Double, Header1 As String, Header2 As String, MapUni As Short, DatCod As Short

                    Header1 = New String(BinFil.ReadChars(7))
                    Header2 = New String(BinFil.ReadChars(3)) ' Version


                    If Header1 = "binterr" Then
                        _NumCol = BinFil.ReadInt32() ' # Columns
                        _NumRow = BinFil.ReadInt32() ' # Rows
                        EleDat = BinFil.ReadInt16() ' data size
                        DatTyp = BinFil.ReadInt16() ' floating point flag
                        DatCod = BinFil.ReadInt16() ' horizontal units
                        PrjCod = BinFil.ReadInt16() ' utm zone
                        MapUni = BinFil.ReadInt16() ' datum
                        _MinEas = BinFil.ReadDouble() ' West Extent
                        _MaxEas = BinFil.ReadDouble() ' East Extent
                        _MinNor = BinFil.ReadDouble() ' South Extent
                        _MaxNor = BinFil.ReadDouble() ' North Extent
                        _MinElv = Double.MaxValue ' min elevation
                        _MaxElv = Double.MinValue ' max elevation

                        ' Versions above 1.1 add an index flag, and versions above 1.2 add a
                        ' vertical scale factor that multiplies every sample; earlier versions
                        ' keep the factor at 1.
                        If GenStrings.ToSingle(Header2) > 1.1F Then IdxCod = BinFil.ReadInt16() ' index flag
                        If GenStrings.ToSingle(Header2) > 1.2F Then DtgVer = BinFil.ReadSingle()

                        ' In this format the extents are outer node positions, so spacing divides
                        ' by count minus one. Example: west 0, east 1000 and 11 columns give 100
                        ' per cell.
                        _CelWid = (_MaxEas - _MinEas) / (_NumCol - 1) : _CelHgt = (_MaxNor - _MinNor) / (_NumRow - 1)

                        'Adjust to Center Node
                        _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                        _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                        If Not HdrOnl Then
                            'Read Data
                            ElvVal = 0
                            BinFil.BaseStream.Seek(256, IO.SeekOrigin.Begin)

                            'Initialize Data
                            ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                            ' Samples are stored column by column, each column running from row 0
                            ' up. Only 4-byte floats with the float flag and 2-byte integers
                            ' without it are decoded; other combinations read nothing and store
                            ' the previous value. The elevation range is tracked as values arrive.
                            For ColNum = 0 To _NumCol - 1
                                For RowNum = 0 To _NumRow - 1
                                    If DatTyp = 1 And EleDat = 4 Then
                                        ElvVal = BinFil.ReadSingle() * DtgVer
                                    ElseIf DatTyp = 0 And EleDat = 2 Then
                                        ElvVal = BinFil.ReadInt16() * DtgVer
                                    End If

                                    _ElvDat(RowNum, ColNum) = ElvVal
                                    _MinElv = Math.Min(ElvVal, _MinElv)
                                    _MaxElv = Math.Max(ElvVal, _MaxElv)
                                Next
                            Next
                        End If

                        ' The null value is fixed at -32768 after reading, so Points and
                        ' WritePoints skip samples equal to it.
                        _NulVal = -32768
                        _PrjCod = IIf(MapUni > 100, MapUni.ToString, "")
                        ' Choose maps unit codes 0 to 3 to names; any other code yields Nothing,
                        ' and the description keeps only its prefix.
                        _DesStr = "Horz Units: " & Choose(DatCod + 1, "Degrees", "Meters", "International Feet", "US Survey Feet")
                        _ValSur = True
                    End If
                    BinFil.Close()
                End Using
            ' Records are read with the VB file functions on file number 1 in binary mode, and the
            ' Finally block closes that number whatever happens after FileOpen.
            Case ".DT0", ".DT1"
                'DTED (Digital Terrain Elevation Data) Format
                'Record 1 (User Header Label) 80 bytes
                'Record 2 (Data Set Identification) 648 bytes
                'Record 3 (Accuracy Description) 2700 bytes
                'Record 4 (Data Records) one per column
                Dim RecStr As String, LatStr As String, LonStr As String, SenStr As String, CntStr As String, ChkStr As String
                Dim LonCnt As Short, LatCnt As Short, ElvVal As Short

                FileOpen(1, FilNam, OpenMode.Binary)
                Try

                RecStr = InputString(1, 3)
                If RecStr = "UHL" Then
                    ' VB file positions start at 1, so this returns to the start and the
                    ' 80-character header label is read whole, including the tag just checked.
                    Seek(1, 1)
                    RecStr = InputString(1, 80) ' User Header Label
                    RecStr = InputString(1, 648) ' Data Set Identification
                    ' Mid offsets are 1-based positions inside the 648-character identification
                    ' record. Latitude holds two degree digits and longitude three, each followed
                    ' by minutes and seconds, and a trailing W makes the longitude negative.
                    LatStr = Mid(RecStr, 186, 9) ' Latitude of Origin
                    LonStr = Mid(RecStr, 195, 10) ' Longitude of Origin
                    _MinNor = GenConvert.Dms2DD(Mid(LatStr, 1, 2) & "°" & Mid(LatStr, 3, 2) & "'" & Mid(LatStr, 5, 2) & """")
                    _MinEas = GenConvert.Dms2DD(Mid(LonStr, 1, 3) & "°" & Mid(LonStr, 4, 2) & "'" & Mid(LonStr, 6, 2) & """")
                    If Right(UCase(LonStr), 1) = "W" Then _MinEas = 0 - _MinEas
                    _NumRow = Mid(RecStr, 282, 4) ' Number of Latitude Lines
                    _NumCol = Mid(RecStr, 286, 4) ' Number of Longitude Lines
                    ' Intervals are in tenths of an arc second, and dividing by 36000 gives
                    ' degrees. Example: 30 tenths is 3 seconds, or 30 / 36000 ≈ 0.000833 degrees.
                    _CelHgt = Val(Mid(RecStr, 274, 4)) / 36000 ' Latitude Interval (tenths of seconds)
                    _CelWid = Val(Mid(RecStr, 278, 4)) / 36000 ' Longitude Interval (tenths of seconds)
                    RecStr = InputString(1, 2700) ' Accuracy Description

                    Select Case IO.Path.GetExtension(FilNam).ToUpper
                        Case ".DT2" : _CelWid = 30 : _CelHgt = 30
                    End Select

                    _MaxEas = _MinEas + (_CelWid * (_NumCol - 1))
                    _MaxNor = _MinNor + (_CelHgt * (_NumRow - 1))

                    'Adjust to Center Node
                    _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                    _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                    If Not HdrOnl Then
                        'Initialize Data
                        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                        ' Each data record holds one longitude line: a marker byte that must be
                        ' 170 (reading stops at the first that is not), a 3-byte block count, two
                        ' Int16 counts, NumRow elevations and a 4-byte checksum. The k-th
                        ' elevation of a record goes to row k - 1, so row 0 sits at the origin
                        ' latitude.
                        For ColInd As Long = 0 To _NumCol - 1
                            SenStr = InputString(1, 1) ' Sentinel
                            If Asc(SenStr) <> 170 Then Exit For
                            CntStr = InputString(1, 3) ' Block Count
                            FileGet(1, LonCnt)
                            FileGet(1, LatCnt)
                            For RowInd As Long = 1 To _NumRow
                                FileGet(1, ElvVal)
                                ' FileGet reads the Int16 in machine order. The file holds network
                                ' (big-endian) order, and NetworkToHostOrder swaps it back.
                                ElvVal = System.Net.IPAddress.NetworkToHostOrder(ElvVal)
                                _ElvDat(RowInd - 1, ColInd) = ElvVal
                            Next
                            ChkStr = InputString(1, 4) ' Checksum
                        Next
                    End If
                End If

                Finally
                    FileClose(1)
                End Try
                _ValSur = True
            ' The first line must start with the export tag. The rest of the file is then scanned
            ' line by line for a GRD section and a PRJ section, in either order.
            Case ".E00"
                'Arc/Info Export Grid
                Using E00Fil As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    Dim FirLin As String, ExpStr As String, BufLin As String

                    FirLin = E00Fil.ReadLine
                    ExpStr = FirLin.Substring(0, 6)

                    If ExpStr = "EXP  0" Then
                        While E00Fil.Peek >= 0
                            BufLin = E00Fil.ReadLine
                            If BufLin.StartsWith("GRD") Then
                                Dim HdrLin As String, CelLin As String, OrgLin As String, MaxLin As String, DatTyp As Short

                                HdrLin = E00Fil.ReadLine
                                ' The GRD header uses fixed 0-based offsets: 1–10 column count,
                                ' 11–20 row count, 21 data type, the rest the null value. The next
                                ' two lines each hold two 21-character fields, first the cell
                                ' sizes, then the origin. The following line is read only to move
                                ' past it.
                                _NumCol = GenStrings.ToInteger(HdrLin.Substring(1, 10)) ' # Columns
                                _NumRow = GenStrings.ToInteger(HdrLin.Substring(11, 10)) ' # Rows
                                DatTyp = GenStrings.ToInteger(HdrLin.Substring(21, 1)) ' data type
                                _NulVal = GenStrings.ToDouble(HdrLin.Substring(22)) ' no-data value
                                CelLin = E00Fil.ReadLine
                                _CelWid = GenStrings.ToDouble(CelLin.Substring(1, 21))
                                _CelHgt = GenStrings.ToDouble(CelLin.Substring(22))
                                OrgLin = E00Fil.ReadLine
                                _MinEas = GenStrings.ToDouble(OrgLin.Substring(1, 21))
                                _MinNor = GenStrings.ToDouble(OrgLin.Substring(22))
                                MaxLin = E00Fil.ReadLine

                                _MaxEas = _MinEas + (_CelWid * (_NumCol - 1))
                                _MaxNor = _MinNor + (_CelHgt * (_NumRow - 1))

                                'Adjust to Center Node
                                _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                                _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                                If Not HdrOnl Then
                                    Dim DatEnd As Boolean, DatBld As StringBuilder, DatStr As String, DatLst As List(Of String), DatLin As String, PstInd As Integer

                                    'Initialize Data
                                    ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
                                    ' Every cell starts at the null value before the data text is
                                    ' parsed.
                                    For RowInd As Integer = 0 To _NumRow - 1
                                        For ColInd As Integer = 0 To _NumCol - 1
                                            _ElvDat(RowInd, ColInd) = _NulVal
                                        Next
                                    Next

                                    DatEnd = False
                                    DatBld = New StringBuilder(65535)
                                    ' All data lines up to the EOG marker are joined without a
                                    ' separator and split on single spaces. Values fill row 0
                                    ' first and each row left to right, so the data must supply
                                    ' RowCount times ColumnCount tokens.
                                    While E00Fil.Peek >= 0
                                        DatLin = E00Fil.ReadLine
                                        If DatLin.StartsWith("EOG") Then Exit While
                                        DatBld.Append(DatLin)
                                    End While
                                    DatStr = DatBld.ToString.Trim
                                    DatLst = New List(Of String)(DatStr.Split(" "))
                                    DatBld = Nothing
                                    DatStr = Nothing

                                    PstInd = 0
                                    For RowInd As Integer = 0 To _NumRow - 1
                                        For ColInd As Integer = 0 To _NumCol - 1
                                            _ElvDat(RowInd, ColInd) = GenStrings.ToDouble(DatLst(PstInd))
                                            PstInd += 1
                                        Next
                                    Next
                                End If
                            ElseIf BufLin.StartsWith("PRJ") Then
                                Dim PrjStr As String, PrjLin As String, PrjLst As List(Of String)

                                PrjStr = ""
                                ' Lines up to EOP are scanned and lines that are just ~ are
                                ' skipped. From each line that splits into exactly two tokens with
                                ' a second token lacking a dot, that second token is appended,
                                ' space-separated, to the text passed to
                                ' Project.EvaluatePrjString. The result also becomes the
                                ' description.
                                While E00Fil.Peek >= 0
                                    PrjLin = E00Fil.ReadLine
                                    If PrjLin.StartsWith("EOP") Then Exit While
                                    If Not PrjLin.Equals("~") Then
                                        PrjLin = GenStrings.StripDouble(PrjLin)
                                        PrjLst = New List(Of String)(PrjLin.Split(" "))
                                        If PrjLst.Count = 2 AndAlso Not PrjLst(1).Contains(".") Then
                                            PrjStr &= IIf(GenStrings.IsValid(PrjStr), " ", "")
                                            PrjStr &= PrjLst(1)
                                        End If
                                    End If
                                End While
                                _PrjCod = Project.EvaluatePrjString(PrjStr)
                                _DesStr = _PrjCod
                            End If
                        End While
                    End If
                    E00Fil.Close()
                End Using
                _ValSur = True
            ' Header values come from the companion .hdr file with the same base name, and the
            ' byte order defaults to LSBFIRST when the header does not name one.
            Case ".FLT"
                'ESRI Binary Float Grid with companion header file
                Dim HdrFil As String = IO.Path.ChangeExtension(FilNam, ".hdr")
                If IO.File.Exists(HdrFil) Then
                    Dim ByteOrd As String = "LSBFIRST", XcdStr As Double = Double.NaN, YcdStr As Double = Double.NaN

                    Using StrFil As New IO.StreamReader(HdrFil, System.Text.Encoding.Default)
                        While StrFil.Peek >= 0
                            Dim BufStr As String = GenStrings.StripDouble(StrFil.ReadLine)
                            Dim BufArr = New List(Of String)(BufStr.Split(" "))
                            Select Case BufArr(0).ToLower
                                ' Values are assigned straight from strings, relying on implicit
                                ' conversion under the en-US culture set at the top of Import.
                                Case "ncols" : _NumCol = BufArr(1) ' number of columns
                                Case "nrows" : _NumRow = BufArr(1) ' number of rows
                                Case "xllcenter" : XcdStr = BufArr(1) ' x of lower left cell center
                                Case "yllcenter" : YcdStr = BufArr(1) ' y of lower left cell center
                                Case "xllcorner" : _MinEas = BufArr(1) ' x of lower left corner
                                Case "yllcorner" : _MinNor = BufArr(1) ' y of lower left corner
                                Case "cellsize" : _CelWid = BufArr(1) : _CelHgt = BufArr(1) ' cell size
                                Case "nodata_value" : _NulVal = BufArr(1) ' no-data value
                                Case "byteorder" : ByteOrd = BufArr(1).ToUpper ' byte order
                            End Select
                        End While
                        StrFil.Close()
                    End Using

                    If Not Double.IsNaN(XcdStr) And Not Double.IsNaN(YcdStr) Then
                        ' Corner is defined by Center, adjust to corner values
                        _MinEas = XcdStr - _CelWid / 2
                        _MinNor = YcdStr - _CelHgt / 2
                    End If

                    _MaxEas = _MinEas + (_CelWid * (_NumCol - 1))
                    _MaxNor = _MinNor + (_CelHgt * (_NumRow - 1))

                    'Adjust to Center Node
                    _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                    _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                    If Not HdrOnl Then
                        Dim LsbFil As Boolean = IIf(ByteOrd = "LSBFIRST", True, False)
                        'Initialize Data
                        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
                        Dim ElvVal As Single

                        ' The first row read is stored at the highest index, which keeps row 0 as
                        ' the southern row.
                        Using DatFil As New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                            'Rows are stored from the north to the south
                            For RowInd As Long = _NumRow - 1 To 0 Step -1
                                For ColInd As Long = 0 To _NumCol - 1
                                    ElvVal = DatFil.ReadSingle

                                    ' Any byte order other than LSBFIRST has each Single swapped
                                    ' through GenConvert.EndianSingle.
                                    If Not LsbFil Then ElvVal = GenConvert.EndianSingle(ElvVal)

                                    If ElvVal = _NulVal Then
                                        _ElvDat(RowInd, ColInd) = _NulVal
                                    Else
                                        _ElvDat(RowInd, ColInd) = GenSingle.ToDouble(ElvVal)
                                    End If
                                Next
                            Next
                            DatFil.Close()
                        End Using
                        ' IsValid becomes True only once the data has been read, so a header-only
                        ' import of this format leaves it False.
                        _ValSur = True
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Companion Header File (*.HDR) Missing !!!", True)
                End If
            ' The first line chooses the variant: a line starting with DS selects by its first
            ' four characters upper-cased, and anything else is read as CSAG.
            Case ".GRD"
                'Verticalmapper
                'http://www.vertical-mapper.com/Texts/ASCII%20File%20Format.html#GridASCII
                FileOpen(1, FilNam, OpenMode.Input)
                Dim StrKey As String = LineInput(1).Trim : FileClose(1)

                Dim DsCod As String = IIf(Mid(StrKey, 1, 2) = "DS", UCase(Mid(StrKey, 1, 4)), "CSAG")
                Select Case DsCod
                    Case "DSAA"
                        'Use StreamReader class for lighter files
                        '-----------------------------------------------------------------------------
                        '2nd Column: Number of rows in grid.
                        '1st Column: Number of columns in grid.
                        FileOpen(1, FilNam, OpenMode.Input)

                        ' Every non-empty line is joined into one space-separated string. Token 0
                        ' is the tag, tokens 1 and 2 the column and row counts, tokens 3–8 the x,
                        ' y and z ranges, and the data follow from token 9.
                        Dim SpaStr As String = ""
                        While Not EOF(1)
                            StrKey = LineInput(1).Trim
                            If GenStrings.IsValid(StrKey) Then
                                StrKey = StrKey.Replace(ControlChars.Lf, " ") : StrKey = StrKey.Replace(ControlChars.Cr, " ")
                                StrKey = GenStrings.StripDouble(StrKey)
                                SpaStr = SpaStr & " " & StrKey
                            End If
                        End While

                        FileClose(1)

                        Dim StrLst() As String = SpaStr.Trim.Split(" ")

                        _MinEas = GenStrings.ToDouble(StrLst(3)) : _MinNor = GenStrings.ToDouble(StrLst(5))
                        _MaxEas = GenStrings.ToDouble(StrLst(4)) : _MaxNor = GenStrings.ToDouble(StrLst(6))
                        _MinElv = GenStrings.ToDouble(StrLst(7)) : _MaxElv = GenStrings.ToDouble(StrLst(8))
                        _NumRow = CLng(StrLst(2)) : _NumCol = CLng(StrLst(1))
                        'Compute Grid Values
                        _CelWid = (_MaxEas - _MinEas) / (_NumCol - 1) : _CelHgt = (_MaxNor - _MinNor) / (_NumRow - 1)
                        ' As with BT, the ranges name the outer nodes, so the spacing above is the
                        ' span over count minus one; this variant's null value is fixed at -32767.
                        _NulVal = -32767

                        'Adjust to Center Node
                        _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                        _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                        If Not HdrOnl Then
                            ' PstInd starts at 8 and is incremented before each read, so the first
                            ' value used is token 9; rows fill from row 0.
                            Dim PstInd As Long = 8
                            'Data Extraction
                            '---------------
                            'first line is a list of values defining the grid max and min values within each dimension
                            'these values are defined in the order (min_x, max_x, min_y, max_y, min_z, max_z)
                            'from there on each line represents an edge of the parameter grid in turn, where the
                            'columns within the data array represent a given x - and the rows a given y value - or easting
                            'and northings.
                            'data values counting from the minimum x/y value in the first row (i.e.
                            'bottom left) to the maximum x/y value in the last row (i.e. top right), with
                            'east to west/south to north – the same as in the golden software files format.
                            'Initialize Data
                            ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                            For RowInd As Long = 1 To _NumRow ' Use 1 based counting like ASC file
                                For ColInd As Long = 1 To _NumCol ' Use 1 based counting like ASC file
                                    PstInd += 1
                                    Dim ElvVal As Double = GenStrings.ToDouble(StrLst(PstInd))

                                    ' Values outside the header's z range are stored as the null
                                    ' value.
                                    If ElvVal < _MinElv Then
                                        _ElvDat(RowInd - 1, ColInd - 1) = _NulVal
                                    ElseIf ElvVal > _MaxElv Then
                                        _ElvDat(RowInd - 1, ColInd - 1) = _NulVal
                                    Else
                                        _ElvDat(RowInd - 1, ColInd - 1) = ElvVal
                                    End If
                                Next
                            Next
                        End If

                        _ValSur = True

                    ' Binary layout: a 4-character tag, Int16 column and row counts, six doubles
                    ' for the x, y and z ranges, then the Singles row by row from row 0. No null
                    ' value is read here, so out-of-range samples get whatever null value the
                    ' object already holds.
                    Case "DSBB"
                        Using GrdFil As New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                            Dim StrId As String

                            StrId = New String(GrdFil.ReadChars(4)) ' Header Id String

                            _NumCol = GrdFil.ReadInt16  ' # Columns
                            _NumRow = GrdFil.ReadInt16  ' # Rows
                            _MinEas = GrdFil.ReadDouble  ' SE Easting
                            _MaxEas = GrdFil.ReadDouble  ' NW Easting
                            _MinNor = GrdFil.ReadDouble  ' SE Northing
                            _MaxNor = GrdFil.ReadDouble  ' NW Northing
                            _MinElv = GrdFil.ReadDouble  ' min elevation
                            _MaxElv = GrdFil.ReadDouble ' max elevation

                            'Compute Grid Values
                            _CelWid = (_MaxEas - _MinEas) / (_NumCol - 1) : _CelHgt = (_MaxNor - _MinNor) / (_NumRow - 1)

                            'Adjust to Center Node
                            _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                            _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                            If Not HdrOnl Then
                                'Initialize Data
                                ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
                                Dim ElvVal As Single

                                For RowInd As UInteger = 0 To _NumRow - 1
                                    For ColInd As UInteger = 0 To _NumCol - 1
                                        ElvVal = GrdFil.ReadSingle

                                        If ElvVal < _MinElv Then
                                            _ElvDat(RowInd, ColInd) = _NulVal
                                        ElseIf ElvVal > _MaxElv Then
                                            _ElvDat(RowInd, ColInd) = _NulVal
                                        Else
                                            _ElvDat(RowInd, ColInd) = GenSingle.ToDouble(ElvVal)
                                        End If
                                    Next
                                Next
                            End If

                            GrdFil.Close()
                        End Using
                        _ValSur = True

                    ' The file is a run of sections, each starting with an Int32 key and an Int32
                    ' length, and keys are compared as hexadecimal text. Only the data and
                    ' end-section branches end the loop, and the header section must come before
                    ' the data section because the array is sized from it.
                    Case "DSRB"
                        Using DsrFil As New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                            Dim EndFil As Boolean = False

                            While EndFil = False
                                Dim KeyVal, DatLen As Integer, Buffer As Double

                                KeyVal = DsrFil.ReadInt32() ' Key Value
                                DatLen = DsrFil.ReadInt32() ' Record Length

                                Select Case Conversion.Hex(KeyVal)
                                    Case "42525344" 'BRSD
                                        Dim LayerId = DsrFil.ReadInt32()
                                    Case "44495247" 'DIRG
                                        _NumRow = DsrFil.ReadInt32() '1  
                                        _NumCol = DsrFil.ReadInt32() '2
                                        _MinEas = DsrFil.ReadDouble() '3 - XORG
                                        _MinNor = DsrFil.ReadDouble() '4 - YORG
                                        _CelWid = DsrFil.ReadDouble() '5
                                        _CelHgt = DsrFil.ReadDouble() '6
                                        _MinElv = DsrFil.ReadDouble() '- ZorgORG
                                        _MaxElv = DsrFil.ReadDouble() '- ZmaxORG
                                        _RotAng = DsrFil.ReadDouble() '7
                                        _NulVal = DsrFil.ReadDouble() '8 

                                        ' Here the origin is a cell corner and the maxima span the
                                        ' full row and column counts before the half-cell shift.
                                        _MaxNor = _MinNor + (_CelHgt * _NumRow)
                                        _MaxEas = _MinEas + (_CelWid * _NumCol)

                                        ' A positive null value in the file is replaced by -32767.
                                        If _NulVal > 0 Then _NulVal = -32767

                                        'Adjust to Center Node
                                        _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                                        _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                                    Case "41544144" 'DATA
                                        If Not HdrOnl Then
                                            'Initialize Data
                                            ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                                            For RowInd As Long = 0 To _NumRow - 1
                                                For ColInd As Long = 0 To _NumCol - 1
                                                    Buffer = DsrFil.ReadDouble()
                                                    If Buffer < _MinElv Then
                                                        _ElvDat(RowInd, ColInd) = _NulVal
                                                    ElseIf Buffer > _MaxElv Then
                                                        _ElvDat(RowInd, ColInd) = _NulVal
                                                    Else
                                                        _ElvDat(RowInd, ColInd) = Buffer
                                                    End If
                                                Next
                                            Next
                                            ' After the data section the loop stops at end of
                                            ' file. With HdrOnl it stops as soon as the data key
                                            ' is met, without reading values.
                                            If DsrFil.BaseStream.Position >= DsrFil.BaseStream.Length Then EndFil = True
                                        Else
                                            EndFil = True
                                        End If

                                    Case "49544C46" 'ITLF
                                        EndFil = True
                                End Select
                            End While

                            DsrFil.Close()
                        End Using
                        _ValSur = True
                    Case "CSAG"

                        ' One value per line: six header lines in the order the comments list,
                        ' then one elevation per line, with the letter N for no data.
                        Using GrdFil As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                            'First line you have  min Northing value.
                            'Second line you have min Easting value.
                            'Third line you have max Northing value.
                            'Fourth line you have max Easting value.
                            'Fifth line you have number of rows.
                            'Sixth line you have number of columns.

                            _MinNor = GenStrings.ToDouble(GrdFil.ReadLine) : _MinEas = GenStrings.ToDouble(GrdFil.ReadLine)
                            _MaxNor = GenStrings.ToDouble(GrdFil.ReadLine) : _MaxEas = GenStrings.ToDouble(GrdFil.ReadLine)
                            _NumRow = GenStrings.ToInteger(GrdFil.ReadLine) : _NumCol = GenStrings.ToInteger(GrdFil.ReadLine)

                            ' The header counts are cell intervals: spacing is the span divided by
                            ' the count, and each count is then raised by one to give node counts.
                            ' Example: northing 0 to 100 with 10 rows gives 10 per cell and 11
                            ' node rows.
                            _CelHgt = (_MaxNor - _MinNor) / GenInteger.ToDouble(_NumRow) : _CelWid = (_MaxEas - _MinEas) / GenInteger.ToDouble(_NumCol)

                            _NumRow += 1 : _NumCol += 1 : _NulVal = -32767

                            If Not HdrOnl Then
                                Dim BufStr As String = ""
                                'Initialize Data
                                ReDim _ElvDat(_NumRow, _NumCol)

                                ' Values fill row 0 first, each row left to right, one line per
                                ' value.
                                For RowInd As Integer = 0 To _NumRow - 1
                                    For ColInd As Integer = 0 To _NumCol - 1
                                        BufStr = GrdFil.ReadLine.Trim

                                        If BufStr = "N" Then
                                            _ElvDat(RowInd, ColInd) = _NulVal
                                        Else
                                            _ElvDat(RowInd, ColInd) = GenStrings.ToDouble(BufStr)
                                        End If

                                    Next
                                Next
                            End If

                            GrdFil.Close()
                        End Using
                        _ValSur = True
                End Select
            ' Each keyword's value is on the line after it, and Val parses numbers with a dot
            ' decimal whatever the culture. Keywords must appear before #GRID, since that branch
            ' uses the counts and spacings read so far.
            Case ".GXF"
                'Geosoft Exchange Format
                'The header information MUST start at line 1 of the file.
                'http://www.rockware.com/files/pdf/GxfSpecVersion3_0.pdf
                'http://www.qps.nl/display/ras/X,Y+and+XY,+gridded+data+formats#X,Y,andXY,griddedDataFormats-Geosoft(*.gxf)(*.grd)
                Using GxfFil As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    Dim BufLin As String
                    While GxfFil.Peek >= 0
                        BufLin = GxfFil.ReadLine.Trim
                        Select Case BufLin.ToUpper
                            Case "#DUMMY" : _NulVal = Val(GxfFil.ReadLine.Trim) ' next line is the dummy string
                            Case "#POINTS" : _NumCol = Val(GxfFil.ReadLine.Trim) ' next line is number of Points per line
                            Case "#PTSEPARATION" : _CelWid = Val(GxfFil.ReadLine.Trim) ' next/current line is x point separation
                            Case "#ROTATION" : _RotAng = Val(GxfFil.ReadLine.Trim) ' next line is the rotation
                            Case "#ROWS" : _NumRow = Val(GxfFil.ReadLine.Trim) ' next/current line is number of rows
                            Case "#RWSEPARATION" : _CelHgt = Val(GxfFil.ReadLine.Trim) ' next/current line is y point separation
                            Case "#TITLE" : _DesStr = GxfFil.ReadLine.Trim ' next line is the title
                            Case "#XORIGIN" : _MinEas = Val(GxfFil.ReadLine.Trim) ' next line is the x origin
                            Case "#YORIGIN" : _MinNor = Val(GxfFil.ReadLine.Trim) ' next line is the y origin
                            Case "#ZMINIMUM" : _MinElv = Val(GxfFil.ReadLine.Trim) ' next/current line is the minimum z value
                            Case "#ZMAXIMUM" : _MaxElv = Val(GxfFil.ReadLine.Trim) ' next/current line is the maximum z value
                            Case "#GRID"
                                ' Extents here span the full row and column counts from the origin
                                ' before the half-cell shift.
                                _MaxNor = _MinNor + (_CelHgt * _NumRow) : _MaxEas = _MinEas + (_CelWid * _NumCol)

                                'Adjust to Center Node
                                _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                                _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                                If Not HdrOnl Then
                                    Dim RowStr As String, RowSpl As List(Of String), ColInd As Integer = 0, RowInd As Integer = 0, Numero As Integer
                                    'Initialize Data
                                    ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
                                    ' Z values are free-format. Each line's values continue the
                                    ' current row, and a new row starts when the row reaches
                                    ' exactly ColumnCount values; rows fill from row 0.
                                    While GxfFil.Peek >= 0
                                        RowStr = GxfFil.ReadLine
                                        RowSpl = New List(Of String)(RowStr.Split(" "))
                                        For Numero = 0 To RowSpl.Count - 1
                                            _ElvDat(RowInd, ColInd + Numero) = Val(RowSpl(Numero)) ' the Z values are free-format.
                                        Next
                                        ColInd += RowSpl.Count
                                        If ColInd = _NumCol Then RowInd += 1 : ColInd = 0
                                    End While
                                End If
                        End Select
                    End While
                    GxfFil.Close()
                End Using
                _ValSur = True
            ' Files of 200 bytes or less are skipped and leave IsValid unchanged. The header
            ' structure is read with FileGet from the start of the file, and the elevation array
            ' follows it; the array is read only when the header's identification string matches.
            Case ".MSG" 'MapWorks Surface Grid
                If FileLen(FilNam) > 200 Then
                    Dim MsgNum As Integer = FreeFile(), MsgHdr As GridSupport.GridHeader
                    FileOpen(MsgNum, FilNam, OpenMode.Binary)
                    FileGet(MsgNum, MsgHdr)
                    _CelHgt = MsgHdr.CelHgt : _CelWid = MsgHdr.CelWid : _CreNam = MsgHdr.CreNam : _DatTim = MsgHdr.DatTim : _DesStr = MsgHdr.DesStr
                    _MaxEas = MsgHdr.EasMax : _MinEas = MsgHdr.EasMin : _MaxElv = MsgHdr.ElvMax : _MinElv = MsgHdr.ElvMin : _MaxNor = MsgHdr.NorMax : _MinNor = MsgHdr.NorMin
                    _NulVal = MsgHdr.NulVal : _NumCol = MsgHdr.NumCol : _NumRow = MsgHdr.NumRow : _PrjCod = MsgHdr.PrjCod : _RotAng = MsgHdr.Rotate
                    If Not HdrOnl AndAlso MsgHdr.HdrStr = "MapWorks Surface Grid" Then
                        ' ReDim comes first so FileGet knows the array's shape and fills RowCount
                        ' by ColumnCount values.
                        ReDim _ElvDat(_NumRow - 1, _NumCol - 1) : FileGet(MsgNum, _ElvDat)
                    End If
                    FileClose(MsgNum)
                    _ValSur = True
                End If
            ' Header lines come from the companion .sgrd file as key=value pairs. Tabs are removed
            ' and GenStrings.StripSpaces is applied before splitting on =.
            Case ".SDAT"
                '"http://www.saga-gis.org/wiki/index.php?title=Development/File_Formats"
                Dim HdrFil As String = IO.Path.ChangeExtension(FilNam, ".sgrd")
                If IO.File.Exists(HdrFil) Then
                    Dim EndVal As String = "FALSE"

                    Using StrFil As New IO.StreamReader(HdrFil, System.Text.Encoding.Default)
                        While StrFil.Peek >= 0
                            Dim BufStr As String = GenStrings.StripSpaces(StrFil.ReadLine).Replace(ControlChars.Tab, "")
                            Dim BufArr = New List(Of String)(BufStr.Split("="))
                            Select Case BufArr(0).ToUpper.Trim
                                Case "CELLCOUNT_X" : _NumCol = BufArr(1) ' number of columns
                                Case "CELLCOUNT_Y" : _NumRow = BufArr(1) ' number of rows
                                Case "POSITION_XMIN" : _MinEas = BufArr(1) ' western x-coordinate of the minimum data extension
                                Case "POSITION_YMIN" : _MinNor = BufArr(1) ' southern y-coordinate of the minimum data extension
                                Case "CELLSIZE" : _CelWid = BufArr(1) : _CelHgt = BufArr(1) ' cell size. Cell width = cell height 
                                Case "NODATA_VALUE" : _NulVal = BufArr(1) ' no-data value
                                Case "BYTEORDER_BIG" : EndVal = BufArr(1).ToUpper ' big (TRUE) or little (FALSE) endian byte order
                            End Select
                        End While
                        StrFil.Close()
                    End Using
                    _MaxEas = _MinEas + (_CelWid * (_NumCol - 1))
                    _MaxNor = _MinNor + (_CelHgt * (_NumRow - 1))

                    'Adjust to Center Node
                    _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor + (_CelHgt * 0.5)
                    _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas + (_CelWid * 0.5)

                    If Not HdrOnl Then
                        ' EndFil is True for little-endian files (BYTEORDER_BIG=FALSE), and any
                        ' other value swaps each Single. Rows fill from row 0 with no north/south
                        ' flip.
                        Dim EndFil As Boolean = IIf(EndVal = "FALSE", True, False)
                        'Initialize Data
                        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
                        Dim ElvVal As Single

                        Using DatFil As New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                            'The grid data are stored in a row major order, that is, each row of the grid
                            'is sequentially written or read from the file. The file size is the numer of grid
                            'cells times the number of raster bands, times the size of the data type. The cell
                            'values must be stored as little endian if "BYTEORDER_BIG=FALSE". On the other hand,
                            'big endian byte order is applied if "BYTEORDER_BIG=TRUE".
                            For RowInd As Long = 0 To _NumRow - 1
                                For ColInd As Long = 0 To _NumCol - 1
                                    ElvVal = DatFil.ReadSingle

                                    If Not EndFil Then ElvVal = GenConvert.EndianSingle(ElvVal)

                                    If ElvVal = _NulVal Then
                                        _ElvDat(RowInd, ColInd) = _NulVal
                                    Else
                                        _ElvDat(RowInd, ColInd) = GenSingle.ToDouble(ElvVal)
                                    End If
                                Next
                            Next
                            DatFil.Close()
                        End Using
                        _ValSur = True
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Companion Header File (*.SDAT) Missing !!!", True)
                End If

            ' The 16-bit value at byte offset 2, read in machine order, must pass
            ' GenInteger.Between with 42 and 43 before the file is opened with LibTiff; other
            ' files leave IsValid unchanged.
            Case ".TIF"
                Dim BytLst(4) As Byte, IntVal As Short

                Using TifFil As New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                    BytLst = TifFil.ReadBytes(4)
                    TifFil.Close()
                End Using

                IntVal = BitConverter.ToInt16(BytLst, 2)
                If GenInteger.Between(IntVal, 42, 43) Then
                    Using Tif As BitMiracle.LibTiff.Classic.Tiff = Tiff.Open(FilNam, "r")
                        Dim Values As FieldValue(), ScaVal As FieldValue(), TieVal As FieldValue()
                        Dim BytA() As Byte, BytB() As Byte, TieByt() As Byte, PrjStr As String
                        Dim CrnRow As Double, CrnEas As Double
                        Dim GeoLst As List(Of Short)

                        'Check for GeoTiff Ascii Parameters
                        Values = Tif.GetField(CType(34737, TiffTag))
                        ' Projection text comes from the GeoTIFF ASCII parameter tag when present.
                        ' Otherwise the key directory is read as a list of Int16 and probed at
                        ' fixed positions.
                        If Not Values Is Nothing Then
                            PrjStr = System.Text.Encoding.ASCII.GetString(Values(1).GetBytes)
                            _PrjCod = Project.EvaluatePrjString(PrjStr)
                        End If
                        'Check for GeoTiff Key Directory
                        If GenStrings.IsInvalid(_PrjCod) Then
                            Values = Tif.GetField(CType(34735, TiffTag))

                            If Not Values Is Nothing Then
                                BytB = Values(1).GetBytes()
                                GeoLst = New List(Of Short)
                                For PstInd As Integer = 0 To BytB.Length - 1 Step 2
                                    GeoLst.Add(BitConverter.ToInt16(BytB, PstInd))
                                Next

                                ' The first positive value found at the probed positions is taken
                                ' as an EPSG code; later checks run only while EpsCod is still 0.
                                Dim EpsCod As Integer = 0
                                '-----------------------------------------------------------------------------------
                                If EpsCod = 0 And GeoLst.Count >= 15 Then If GeoLst(15) > 0 Then EpsCod = GeoLst(15) ' Geotiff_Information
                                If EpsCod = 0 And GeoLst.Count >= 31 Then If GeoLst(31) > 0 Then EpsCod = GeoLst(31) ' ProjectedCSType 
                                If EpsCod = 0 And GeoLst.Count = 28 Then If GeoLst(27) > 0 Then EpsCod = GeoLst(27) ' ProjectionGeoKey
                                If EpsCod > 0 Then _PrjCod = Project.FindAliasFromEpsg(EpsCod)
                            End If
                        End If

                        Values = Tif.GetField(TiffTag.SOFTWARE)
                        If Not Values Is Nothing Then _CreNam = System.Text.Encoding.ASCII.GetString(Values(0).GetBytes)

                        Values = Tif.GetField(TiffTag.IMAGEDESCRIPTION) ' ImageDescription
                        If Not Values Is Nothing Then _DesStr = System.Text.Encoding.ASCII.GetString(Values(0).GetBytes)

                        '=================================================================================================================
                        'ModelPixelScale   This tag is a vector containing the model pixel scale in X, Y, and Z (ScaleX, ScaleY, ScaleZ). 
                        'ModelTiePoints    This tag is also a vector, and it contains a "raster-to-model tiepoint". Typically it has the format (I J K X Y Z), where (I,J,K) is 
                        '                  the point at location (X,Y,Z) in model space. In most cases, K=0 (the raster space is 2-dimensional). 
                        '                  X=Xmin and Y=Ymax, where Xmin is the "left side" of the raster image, and Ymax is the "top side" of the raster image.
                        'With this tiepoint, it is then possible to locate any pixel in (itself) into geographic (X,Y) coordinates, and vice-versa.
                        'If K=0 (2-D space) then to find the (X, Y) coordinates of a pixel P with raster space coordinates (I, J), apply :
                        'X = ScaleX * ( I - TiePointI ) + TiePointX
                        'and Y = ScaleY * ( J - TiePointJ ) + TiePointY
                        'To find the raster space coordinates from the model space coordinates, apply the reverse:
                        'I = ( X - TiePointX ) / ScaleX + TiePointI
                        'and J = ( Y - TiePointY ) / ScaleY + TiePointJ
                        '=================================================================================================================

                        'Set File Parameters
                        '--------------------------------------------------------------------------------------------
                        ScaVal = Tif.GetField(CType(33550, TiffTag)) ' ModelPixelScale
                        TieVal = Tif.GetField(CType(33922, TiffTag)) ' ModelTiePoints

                        ' Without a pixel-scale tag each cell is one unit, so coordinates stay in
                        ' raster space.
                        If Not ScaVal Is Nothing Then
                            BytA = ScaVal(1).GetBytes()
                            _CelWid = Math.Abs(BitConverter.ToDouble(BytA, 0))
                            _CelHgt = Math.Abs(BitConverter.ToDouble(BytA, 8) * -1)
                        Else
                            _CelWid = 1 : _CelHgt = 1 ' Raster space (one pixel)
                        End If

                        ' The tie point is stored as doubles I, J, K, X, Y, Z, so X sits at byte
                        ' 24 and Y at byte 32, naming the top-left corner. Without the tag both
                        ' locals keep their default of 0.
                        If Not TieVal Is Nothing Then
                            TieByt = TieVal(1).GetBytes()
                            CrnEas = BitConverter.ToDouble(TieByt, 24)
                            CrnRow = BitConverter.ToDouble(TieByt, 32)
                        End If

                        _NumCol = Tif.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
                        _NumRow = Tif.GetField(TiffTag.IMAGELENGTH)(0).ToInt

                        _MinEas = CrnEas
                        _MaxNor = CrnRow

                        ' From the top-left corner, the east maximum and north minimum are the far
                        ' edges, and both ends then move inward half a cell to node centres.
                        ' Example: tie 500000, 4000000, 10-wide cells, 100 columns by 50 rows give
                        ' easting nodes 500005 to 500995 and northing nodes 3999505 to 3999995.
                        _MaxEas = _MinEas + (_CelWid * _NumCol) : _MinNor = _MaxNor - (_CelHgt * _NumRow)

                        'Adjust to Center Node
                        _MinNor = _MinNor + (_CelHgt * 0.5) : _MaxNor = _MaxNor - (_CelHgt * 0.5)
                        _MinEas = _MinEas + (_CelWid * 0.5) : _MaxEas = _MaxEas - (_CelWid * 0.5)

                        If Not HdrOnl Then
                            ' In striped files the null value starts at -9999 and is lowered to
                            ' the smallest real sample found, so a file using -32767 for no data
                            ' ends with -32767 as its null. NaN samples are stored as NaN first
                            ' and replaced with that final value once every row is read.
                            _NulVal = -9999

                            'Initialize Data
                            ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                            If Not Tif.IsTiled Then
                                ' Each scanline is decoded as consecutive 4-byte floats in machine
                                ' order, one per column. Scanline 0 is the top row, so it goes to
                                ' array row NumRow - 1.
                                Dim FltBuf As Single = 0, ByrBuf As Byte() = New Byte((Tif.ScanlineSize - 1)) {}

                                For offsetY As Integer = 0 To _NumRow - 1
                                    Tif.ReadScanline(ByrBuf, offsetY)

                                    Dim offsetX As Integer = 0, ColInd As Integer = 0
                                    While offsetX < ByrBuf.Length
                                        FltBuf = BitConverter.ToSingle(ByrBuf, offsetX)

                                        If Not Single.IsNaN(FltBuf) Then
                                            _ElvDat((_NumRow - (offsetY + 1)), ColInd) = FltBuf
                                            _NulVal = Math.Min(_NulVal, FltBuf)
                                        Else
                                            _ElvDat((_NumRow - (offsetY + 1)), ColInd) = Double.NaN
                                        End If

                                        offsetX += 4
                                        ColInd += 1

                                    End While

                                Next
                                For RowInd As Integer = 0 To _NumRow - 1
                                    For ColInd As Integer = 0 To _NumCol - 1
                                        If Double.IsNaN(_ElvDat(RowInd, ColInd)) Then _ElvDat(RowInd, ColInd) = _NulVal
                                    Next
                                Next
                            ElseIf Tif.IsTiled Then

                                ' ElvOfs is bytes per sample: a 256 by 256 tile of 4-byte floats
                                ' has a TileSize of 262144, giving 4.
                                Dim TilCol As Integer = Tif.GetField(TiffTag.TILEWIDTH)(0).ToInt()
                                Dim TilRow As Integer = Tif.GetField(TiffTag.TILELENGTH)(0).ToInt()

                                Dim TilSiz As Integer = Tif.TileSize

                                Dim ElvOfs As Integer = CInt(TilSiz / (TilCol * TilRow))

                                Dim RowCnt As Integer, ColCnt As Integer, TilBuf As Byte() = New Byte((TilSiz - 1)) {}
                                Dim NumCol As Integer, NumRow As Integer, BufInd As Integer, BufVal As Single = 0

                                While RowCnt < _NumRow
                                    ColCnt = 0
                                    While ColCnt < _NumCol
                                        ' ReadTile is given the raster pixel of the tile's
                                        ' top-left corner, and tiles are walked left to right,
                                        ' then top to bottom.
                                        Tif.ReadTile(TilBuf, 0, ColCnt, RowCnt, 0, 0)

                                        For TilRowInd As Integer = 0 To TilCol - 1

                                            For TilColInd As Integer = 0 To TilRow - 1

                                                ' Within a tile, TilRowInd is the column and
                                                ' TilColInd the row, as this offset shows. Stopping
                                                ' at the raster's right or bottom edge drops the
                                                ' padding of partial edge tiles. Values are rounded
                                                ' to six decimals and rows are flipped as for
                                                ' strips; the null value stays -9999 on this path.
                                                BufInd = (TilRowInd + (TilCol * TilColInd)) * ElvOfs

                                                If BufInd >= TilBuf.Length Then Exit For

                                                NumCol = ColCnt + TilRowInd
                                                NumRow = RowCnt + TilColInd

                                                If NumCol >= _NumCol Then Exit For
                                                If NumRow >= _NumRow Then Exit For

                                                BufVal = BitConverter.ToSingle(TilBuf, BufInd)
                                                _ElvDat(_NumRow - (NumRow + 1), NumCol) = Math.Round(BufVal, 6)

                                            Next

                                        Next

                                        ColCnt += TilCol
                                    End While

                                    RowCnt += TilRow
                                End While
                            End If
                        End If
                        Tif.Close()
                    End Using

                    _ValSur = True

                End If
            ' Other extensions go through an external program. It is unpacked from SupportExec.bin
            ' in the application folder into the temp folder, run hidden with -i and -o arguments,
            ' and waited on.
            Case Else
                'Extract Other Formats
                Dim TmpExe As String, TmpOut As String, SupExe As String
                TmpExe = IO.Path.GetTempPath & "DemZip.exe" : TmpOut = IO.Path.GetTempPath & "tempfile.asc"
                SupExe = My.Application.Info.DirectoryPath & "\SupportExec.bin"

                GenCompression.DecompressFile(SupExe, IO.Path.GetFileName(TmpExe), IO.Path.GetTempPath)
                ' Deleting any earlier output first means only a file written by this run can be
                ' imported.
                IO.File.Delete(TmpOut)

                Using GdbPrc As New Process
                    GdbPrc.StartInfo.UseShellExecute = False
                    GdbPrc.StartInfo.RedirectStandardOutput = True
                    GdbPrc.StartInfo.CreateNoWindow = True
                    GdbPrc.StartInfo.Arguments = "-i " & GenStrings.InQuotes(FilNam, ControlChars.Quote) & " -o " & GenStrings.InQuotes(TmpOut, ControlChars.Quote)
                    GdbPrc.StartInfo.FileName = TmpExe
                    GdbPrc.Start()
                    GdbPrc.WaitForExit()
                End Using

                ' The output is imported through the .ASC branch, always with full data. The
                ' nested call saves and restores the en-US culture, so the outer restore still
                ' returns the original culture; both temporary files are then deleted.
                If IO.File.Exists(TmpOut) Then Import(TmpOut)
                IO.File.Delete(TmpOut) : IO.File.Delete(TmpExe)
        End Select

        ' This tail fills in the elevation range when a reader left it unset: a full load scans
        ' every non-null cell, and an all-null grid gets 0 to 0. Header-only or failed reads just
        ' replace the sentinels with 0, so after Import neither elevation bound holds a Double
        ' extreme.
        If _ValSur And Not HdrOnl Then
            If _MinElv = Double.MaxValue Or _MaxElv = Double.MinValue Then
                _MinElv = Double.MaxValue : _MaxElv = Double.MinValue
                For RowInd As UInteger = 0 To _NumRow - 1
                    For ColInd As UInteger = 0 To _NumCol - 1
                        Dim ElvVal As Double = _ElvDat(RowInd, ColInd)
                        If ElvVal <> _NulVal Then
                            _MaxElv = Math.Max(_MaxElv, ElvVal)
                            _MinElv = Math.Min(_MinElv, ElvVal)
                        End If
                    Next
                Next
                If _MinElv = Double.MaxValue Or _MaxElv = Double.MinValue Then
                    _MinElv = 0 : _MaxElv = 0
                End If
            End If
        Else
            If _MinElv = Double.MaxValue Then _MinElv = 0
            If _MaxElv = Double.MinValue Then _MaxElv = 0
        End If
        System.Threading.Thread.CurrentThread.CurrentCulture = PrvCul
    End Sub
    ''' <summary>
    ''' Builds the point for node (RowInd, ColInd) on the same lattice the point builders use. The
    ''' elevation is returned as stored, null value included, and indices outside the array throw.
    ''' </summary>
    Public Function GridNodePnt(RowInd As Long, ColInd As Long) As Autodesk.AutoCAD.Geometry.Point3d
        Dim XcrVal As Double = _MinEas + (ColInd * _CelWid), YcrVal As Double = _MinNor + (RowInd * _CelHgt), ZcrVal As Double = _ElvDat(RowInd, ColInd)
        Return New Autodesk.AutoCAD.Geometry.Point3d(XcrVal, YcrVal, ZcrVal)
    End Function
    ''' <summary>
    ''' Widens all six bounds to include AddPnt; because the constructor's sentinels are opposite
    ''' extremes, the first call sets each bound to that point's coordinate.
    ''' </summary>
    Private Sub UpdateExtents(AddPnt As Autodesk.AutoCAD.Geometry.Point3d)
        _MinNor = Math.Min(_MinNor, AddPnt.Y) : _MaxNor = Math.Max(_MaxNor, AddPnt.Y)
        _MinEas = Math.Min(_MinEas, AddPnt.X) : _MaxEas = Math.Max(_MaxEas, AddPnt.X)
        _MinElv = Math.Min(_MinElv, AddPnt.Z) : _MaxElv = Math.Max(_MaxElv, AddPnt.Z)
    End Sub
End Class
