Imports System.Globalization
Imports System.IO
Imports System.Text
Imports DotNetSupp

Partial Public Class GridFile

    ''' <summary>
    ''' Writes the grid to FilNam in the format its extension names, the inverse of Import for
    ''' MapWorks grids (.msg), ESRI ASCII (.asc) and float (.flt with its .hdr) grids, Surfer ASCII
    ''' and Carlson grids (.grd: FilOpt 1 Carlson, otherwise Surfer, see GrdOutputOption), comma
    ''' separated node points (.csv) and 3d faces of the cells (.dxf). Other formats are refused
    ''' with a message. Nodes are cell centres; null nodes keep the null value (Surfer's blank in
    ''' .grd). False when nothing was written.
    ''' </summary>
    Public Function Export(ByVal FilNam As String, Optional ByVal FilOpt As Integer = 0) As Boolean
        ' Nothing is written and False is returned for an empty or unsized grid, before the thread
        ' culture is touched.
        If _ElvDat Is Nothing OrElse _NumRow < 1 OrElse _NumCol < 1 Then Return False
        ' The caller's culture is saved so the Finally block can restore it. Every exit path,
        ' including the Return False for an unknown extension, passes through that block.
        Dim PrvCul As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Under the invariant culture, every ToString("R") writes a period as its decimal
        ' separator whatever the user's locale. "R" writes a Double so that reading the text back
        ' gives the same value.
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Try
            ' The extension alone picks the format and is compared in upper case, so "grid.Asc"
            ' and "grid.ASC" are treated the same.
            Select Case Path.GetExtension(FilNam).ToUpper
                Case ".MSG"
                    Dim MsgHdr As New GridSupport.GridHeader
                    ' The header is filled field by field from the grid's own members. FilePut
                    ' then writes the structure and the elevation array back to back.
                    MsgHdr.HdrStr = GridSupport.GrdIds : MsgHdr.HdrVer = 1
                    MsgHdr.DesStr = If(_DesStr, "") : MsgHdr.PrjCod = GenStrings.ToInteger(_PrjCod)
                    MsgHdr.CreNam = If(_CreNam, "") : MsgHdr.DatTim = _DatTim
                    MsgHdr.EasMin = _MinEas : MsgHdr.NorMin = _MinNor : MsgHdr.EasMax = _MaxEas : MsgHdr.NorMax = _MaxNor
                    MsgHdr.ElvMin = _MinElv : MsgHdr.ElvMax = _MaxElv
                    MsgHdr.NumRow = _NumRow : MsgHdr.NumCol = _NumCol
                    MsgHdr.CelWid = _CelWid : MsgHdr.CelHgt = _CelHgt : MsgHdr.Rotate = _RotAng : MsgHdr.NulVal = _NulVal
                    ' Binary mode writes into an existing file from its start without truncating
                    ' it. Deleting first keeps a longer old file from leaving stale bytes after
                    ' the new data.
                    If File.Exists(FilNam) Then File.Delete(FilNam)
                    Dim MsgNum As Integer = FreeFile()
                    FileOpen(MsgNum, FilNam, OpenMode.Binary)
                    FilePut(MsgNum, MsgHdr)
                    FilePut(MsgNum, _ElvDat)
                    FileClose(MsgNum)
                Case ".ASC", ".FLT"
                    ' The .asc and .flt formats share this header. Nodes are cell centres, so the
                    ' lower-left values are labelled xllcenter and yllcenter, and only the cell
                    ' width is written as cellsize.
                    Dim HdrLst As New List(Of String) From {
                        "ncols " & _NumCol, "nrows " & _NumRow,
                        "xllcenter " & _MinEas.ToString("R"), "yllcenter " & _MinNor.ToString("R"),
                        "cellsize " & _CelWid.ToString("R"), "nodata_value " & _NulVal.ToString("R")}
                    If Path.GetExtension(FilNam).ToUpper = ".ASC" Then
                        Using AscWrt As New StreamWriter(FilNam, False, Encoding.ASCII)
                            For Each HdrLin As String In HdrLst
                                AscWrt.WriteLine(HdrLin)
                            Next
                            ' Rows run from the north to the south.
                            For RowInd As Integer = _NumRow - 1 To 0 Step -1
                                Dim RowVal(_NumCol - 1) As String
                                For ColInd As Integer = 0 To _NumCol - 1
                                    RowVal(ColInd) = _ElvDat(RowInd, ColInd).ToString("R")
                                Next
                                AscWrt.WriteLine(String.Join(" ", RowVal))
                            Next
                        End Using
                    Else
                        ' BinaryWriter always writes little-endian. This header line states that
                        ' byte order, and the header goes to a .hdr file beside the .flt.
                        HdrLst.Add("byteorder LSBFIRST")
                        File.WriteAllLines(Path.ChangeExtension(FilNam, ".hdr"), HdrLst.ToArray)
                        Using FltWrt As New BinaryWriter(File.Open(FilNam, FileMode.Create))
                            For RowInd As Integer = _NumRow - 1 To 0 Step -1
                                For ColInd As Integer = 0 To _NumCol - 1
                                    ' Each value is narrowed to a 4-byte Single, so elevations
                                    ' lose precision beyond about seven significant digits.
                                    FltWrt.Write(CSng(_ElvDat(RowInd, ColInd)))
                                Next
                            Next
                        End Using
                    End If
                Case ".GRD"
                    Using GrdWrt As New StreamWriter(FilNam, False, Encoding.ASCII)
                        If FilOpt = 1 Then
                            ' Carlson: extents, intervals, then one value a line ("N" for none).
                            GrdWrt.WriteLine(_MinNor.ToString("R")) : GrdWrt.WriteLine(_MinEas.ToString("R"))
                            GrdWrt.WriteLine(_MaxNor.ToString("R")) : GrdWrt.WriteLine(_MaxEas.ToString("R"))
                            ' Carlson takes interval counts, not node counts. For example, a grid
                            ' of 5 rows and 8 columns writes 4 and 7.
                            GrdWrt.WriteLine(_NumRow - 1) : GrdWrt.WriteLine(_NumCol - 1)
                            For RowInd As Integer = 0 To _NumRow - 1
                                For ColInd As Integer = 0 To _NumCol - 1
                                    ' Null nodes are compared exactly against _NulVal and written
                                    ' as "N". Rows run from the south, unlike the .asc layout.
                                    GrdWrt.WriteLine(If(_ElvDat(RowInd, ColInd) = _NulVal, "N", _ElvDat(RowInd, ColInd).ToString("R")))
                                Next
                            Next
                        Else
                            ' Surfer ASCII: the corner node is given half a cell before the first
                            ' node, as Import reads it; rows from the south.
                            Dim MinVal As Double = Double.MaxValue, MaxVal As Double = Double.MinValue
                            ' The z range in the Surfer header is taken from non-null nodes only,
                            ' so the null value cannot stretch it.
                            For Each ElvVal As Double In _ElvDat
                                If ElvVal <> _NulVal Then MinVal = Math.Min(MinVal, ElvVal) : MaxVal = Math.Max(MaxVal, ElvVal)
                            Next
                            ' When every node is null the range stays inverted, with MinVal above
                            ' MaxVal, and it is reported as 0 0.
                            If MinVal > MaxVal Then MinVal = 0 : MaxVal = 0
                            Dim LowEas As Double = _MinEas - _CelWid * 0.5, LowNor As Double = _MinNor - _CelHgt * 0.5
                            GrdWrt.WriteLine("DSAA")
                            GrdWrt.WriteLine(_NumCol & " " & _NumRow)
                            GrdWrt.WriteLine(LowEas.ToString("R") & " " & (LowEas + _CelWid * (_NumCol - 1)).ToString("R"))
                            GrdWrt.WriteLine(LowNor.ToString("R") & " " & (LowNor + _CelHgt * (_NumRow - 1)).ToString("R"))
                            GrdWrt.WriteLine(MinVal.ToString("R") & " " & MaxVal.ToString("R"))
                            For RowInd As Integer = 0 To _NumRow - 1
                                Dim RowVal(_NumCol - 1) As String
                                For ColInd As Integer = 0 To _NumCol - 1
                                    ' Null nodes are written as Surfer's blank value and not as
                                    ' _NulVal.
                                    RowVal(ColInd) = If(_ElvDat(RowInd, ColInd) = _NulVal, "1.70141e38", _ElvDat(RowInd, ColInd).ToString("R"))
                                Next
                                GrdWrt.WriteLine(String.Join(" ", RowVal))
                            Next
                        End If
                    End Using
                Case ".CSV"
                    Using CsvWrt As New StreamWriter(FilNam, False, Encoding.ASCII)
                        For RowInd As Integer = 0 To _NumRow - 1
                            For ColInd As Integer = 0 To _NumCol - 1
                                ' Null nodes are skipped entirely, so the file holds only real
                                ' points. A node's easting is _MinEas + ColInd * _CelWid, so with
                                ' _MinEas 500 and _CelWid 10, column 2 gives 520.
                                If _ElvDat(RowInd, ColInd) <> _NulVal Then
                                    CsvWrt.WriteLine((_MinEas + ColInd * _CelWid).ToString("R") & "," &
                                                     (_MinNor + RowInd * _CelHgt).ToString("R") & "," & _ElvDat(RowInd, ColInd).ToString("R"))
                                End If
                            Next
                        Next
                    End Using
                Case ".DXF"
                    Using DxfWrt As New StreamWriter(FilNam, False, Encoding.ASCII)
                        ' A bare ENTITIES section with no header section is written, with each
                        ' group code and value on its own line.
                        DxfWrt.WriteLine("0" & vbCrLf & "SECTION" & vbCrLf & "2" & vbCrLf & "ENTITIES")
                        ' Each cell is bounded by the nodes at (RowInd, ColInd) and one step north
                        ' and east of it. That is why both loops stop one short, so a 3 by 4 grid
                        ' yields at most 2 × 3 = 6 faces.
                        For RowInd As Integer = 0 To _NumRow - 2
                            For ColInd As Integer = 0 To _NumCol - 2
                                Dim CrnRow As Integer() = {RowInd, RowInd + 1, RowInd + 1, RowInd}
                                Dim CrnCol As Integer() = {ColInd, ColInd, ColInd + 1, ColInd + 1}
                                ' A face is emitted only when all four corners carry data. A
                                ' single null node suppresses up to the four cells that touch it.
                                If Array.TrueForAll(New Integer() {0, 1, 2, 3}, Function(CrnIdx) _ElvDat(CrnRow(CrnIdx), CrnCol(CrnIdx)) <> _NulVal) Then
                                    DxfWrt.WriteLine("0" & vbCrLf & "3DFACE" & vbCrLf & "8" & vbCrLf & "0")
                                    For CrnIdx As Integer = 0 To 3
                                        ' The corners go counter-clockwise from the south-west,
                                        ' using group codes 10–13 for x, 20–23 for y and 30–33 for
                                        ' z on layer 0.
                                        DxfWrt.WriteLine((10 + CrnIdx) & vbCrLf & (_MinEas + CrnCol(CrnIdx) * _CelWid).ToString("R"))
                                        DxfWrt.WriteLine((20 + CrnIdx) & vbCrLf & (_MinNor + CrnRow(CrnIdx) * _CelHgt).ToString("R"))
                                        DxfWrt.WriteLine((30 + CrnIdx) & vbCrLf & _ElvDat(CrnRow(CrnIdx), CrnCol(CrnIdx)).ToString("R"))
                                    Next
                                End If
                            Next
                        Next
                        DxfWrt.WriteLine("0" & vbCrLf & "ENDSEC" & vbCrLf & "0" & vbCrLf & "EOF")
                    End Using
                Case Else
                    ' An unsupported extension is reported on the command line and no file is
                    ' created.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Grid export to " & Path.GetExtension(FilNam) & " files is not available.", True)
                    Return False
            End Select
            Return True
        Finally
            ' Restoring here also covers exceptions thrown by the file APIs, so the thread never
            ' stays on the invariant culture.
            Threading.Thread.CurrentThread.CurrentCulture = PrvCul
        End Try
    End Function

End Class
