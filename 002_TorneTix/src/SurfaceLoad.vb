Imports System.Globalization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Reads back a surface kept in the drawing's MapWorks dictionary under KeyNam: embedded
''' (NAME[...]EMB, as SaveTin / SaveGrid write it) or linked (NAME[...]LNK, as SaveLink writes it,
''' read from the file it names).
''' </summary>
Friend Module SurfaceStore

    ''' <summary>
    ''' The Xrecord KeyNam of the MapWorks dictionary, opened for read in the caller's transaction;
    ''' Nothing when there is none.
    ''' </summary>
    Friend Function StoredRecord(ByVal KeyNam As String, ByVal CurTrn As Transaction) As Xrecord
        ' The lookup goes from the named objects dictionary to "MapWorks" to KeyNam. A missing
        ' level returns Nothing before GetAt is called on it.
        Dim ActDbs As Database = SupExtDatabase.ActDbs()
        Dim NodDic As DBDictionary = CType(CurTrn.GetObject(ActDbs.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
        If Not NodDic.Contains("MapWorks") Then Return Nothing
        Dim MapDic As DBDictionary = CType(CurTrn.GetObject(NodDic.GetAt("MapWorks"), OpenMode.ForRead), DBDictionary)
        If Not MapDic.Contains(KeyNam) Then Return Nothing
        ' An entry under KeyNam that is not an Xrecord also gives Nothing.
        Return TryCast(CurTrn.GetObject(MapDic.GetAt(KeyNam), OpenMode.ForRead), Xrecord)
    End Function

    ''' <summary>
    ''' A stored yyyyMMddHHmmss time; Now when the text is no such time.
    ''' </summary>
    Friend Function StoredDate(ByVal DatStr As Object) As Date
        Dim RetDat As Date
        ' Only an exact fourteen-digit invariant-culture value parses. Anything else falls back to
        ' the current time rather than stopping the load.
        If Date.TryParseExact(CStr(DatStr), "yyyyMMddHHmmss", CultureInfo.InvariantCulture, DateTimeStyles.None, RetDat) Then Return RetDat
        Return Now
    End Function

    ''' <summary>
    ''' The surface name inside the key's brackets.
    ''' </summary>
    Friend Function StoredName(ByVal KeyNam As String) As String
        ' For "NAME[Site A]EMB", BegIdx is 4 and EndIdx is 11, so Substring(5, 6) gives "Site A".
        ' Without a bracket pair in that order, the whole key is returned.
        Dim BegIdx As Integer = KeyNam.IndexOf("["c), EndIdx As Integer = KeyNam.LastIndexOf("]"c)
        If BegIdx < 0 OrElse EndIdx <= BegIdx Then Return KeyNam
        Return KeyNam.Substring(BegIdx + 1, EndIdx - BegIdx - 1)
    End Function

End Module

Partial Public Class TinSurface

    ''' <summary>
    ''' Loads the TIN stored under KeyNam. With HdrOnl only the header (name, description,
    ''' projection, dates, extents and the point and triangle counts) is read. False when the key
    ''' holds no TIN.
    ''' </summary>
    Public Function LoadTin(ByVal KeyNam As String, Optional ByVal HdrOnl As Boolean = False) As Boolean
        Dim GotTin As Boolean = False
        ' The transaction only reads. It is committed on every path that does not throw, including
        ' when no record exists.
        Using CurTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim TinRec As Xrecord = SurfaceStore.StoredRecord(KeyNam, CurTrn)
            If TinRec IsNot Nothing AndAlso TinRec.Data IsNot Nothing Then
                Dim TinVal As TypedValue() = TinRec.Data.AsArray
                ' In the linked layout, element 0 is the tag and element 1 is the file path.
                If TinVal.Length > 1 AndAlso CStr(TinVal(0).Value) = "TINLNK1" Then
                    ' Linked: the record names the file.
                    Dim FilNam As String = CStr(TinVal(1).Value)
                    ' The file is loaded only if it exists. The link path is kept even when it is
                    ' missing or fails to load.
                    GotTin = IO.File.Exists(FilNam) AndAlso LoadFile(FilNam)
                    _LnkFil = FilNam
                ElseIf TinVal.Length > 10 AndAlso CStr(TinVal(0).Value) = "TINHDR1" Then
                    _StoTim = SurfaceStore.StoredDate(TinVal(1).Value)
                    _DesStr = CStr(TinVal(2).Value)
                    _PrjCod = CStr(TinVal(3).Value)
                    _DatTim = SurfaceStore.StoredDate(TinVal(4).Value)
                    _ExtBox = New Extents3d(New Point3d(CDbl(TinVal(5).Value), CDbl(TinVal(6).Value), CDbl(TinVal(7).Value)),
                                            New Point3d(CDbl(TinVal(8).Value), CDbl(TinVal(9).Value), CDbl(TinVal(10).Value)))
                    ' From index 11 come an optional "TINTRI1" section (count, then three indices
                    ' per triangle) and then an optional "TINPTS1" section (count, then three
                    ' coordinates per point).
                    Dim ValIdx As Integer = 11
                    Dim TriLst As New List(Of TinTriangle)
                    Dim PntLst As New List(Of Point3d)
                    ' The check requires both the tag and its count to be present.
                    If ValIdx + 1 < TinVal.Length AndAlso CStr(TinVal(ValIdx).Value) = "TINTRI1" Then
                        Dim TriNum As Integer = CInt(TinVal(ValIdx + 1).Value)
                        ValIdx += 2
                        _TriCnt = CUInt(TriNum)
                        If Not HdrOnl Then
                            For TriItr As Integer = 0 To TriNum - 1
                                Dim TriVal As New TinTriangle
                                TriVal.Id1 = CInt(TinVal(ValIdx).Value)
                                TriVal.Id2 = CInt(TinVal(ValIdx + 1).Value)
                                TriVal.Id3 = CInt(TinVal(ValIdx + 2).Value)
                                TriLst.Add(TriVal)
                                ValIdx += 3
                            Next
                        Else
                            ' The header-only read still steps over the triangle values so the
                            ' points tag is found. With 2 triangles, the count is at 12, the
                            ' indices fill 13 to 18, and "TINPTS1" sits at 19.
                            ValIdx += 3 * TriNum
                        End If
                    End If
                    If ValIdx + 1 < TinVal.Length AndAlso CStr(TinVal(ValIdx).Value) = "TINPTS1" Then
                        Dim PntNum As Integer = CInt(TinVal(ValIdx + 1).Value)
                        ValIdx += 2
                        _PntCnt = CUInt(PntNum)
                        If Not HdrOnl Then
                            For PntItr As Integer = 0 To PntNum - 1
                                PntLst.Add(New Point3d(CDbl(TinVal(ValIdx).Value), CDbl(TinVal(ValIdx + 1).Value), CDbl(TinVal(ValIdx + 2).Value)))
                                ValIdx += 3
                            Next
                        End If
                    End If
                    ' A header-only read leaves the current lists untouched. A full read replaces
                    ' them and starts an empty edge list, since edges are not stored.
                    If Not HdrOnl Then
                        _TriLst = TriLst
                        _PntLst = PntLst
                        _EdgLst = New List(Of TinEdge)
                    End If
                    _LnkFil = ""
                    GotTin = True
                End If
                If GotTin Then
                    _CurNam = SurfaceStore.StoredName(KeyNam)
                    _CurKey = KeyNam
                    ' A full load is always marked valid. A header-only load counts as valid only
                    ' if points are already held from an earlier load.
                    _ValSur = Not HdrOnl OrElse _PntLst.Count > 0
                End If
            End If
            CurTrn.Commit()
        End Using
        Return GotTin
    End Function

End Class

Partial Public Class GridSurface

    ''' <summary>
    ''' Loads the grid stored under KeyNam: its header from the Xrecord's DSMW_GRIDHEADER XData
    ''' and its elevations, row by row, from the data after GRDDAT1. False when the key holds no
    ''' grid.
    ''' </summary>
    Public Function LoadGrid(ByVal KeyNam As String) As Boolean
        Dim GotGrd As Boolean = False
        Using CurTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim GrdRec As Xrecord = SurfaceStore.StoredRecord(KeyNam, CurTrn)
            If GrdRec IsNot Nothing AndAlso GrdRec.Data IsNot Nothing Then
                Dim GrdVal As TypedValue() = GrdRec.Data.AsArray
                If GrdVal.Length > 1 AndAlso CStr(GrdVal(0).Value) = "GRDLNK1" Then
                    Dim FilNam As String = CStr(GrdVal(1).Value)
                    GotGrd = IO.File.Exists(FilNam) AndAlso LoadFile(FilNam)
                    _LnkFil = FilNam
                ElseIf GrdVal.Length > 0 AndAlso CStr(GrdVal(0).Value) = "GRDDAT1" Then
                    Dim HdrBuf As ResultBuffer = GrdRec.GetXDataForApplication(GrdHdrAid)
                    If HdrBuf IsNot Nothing Then
                        Dim HdrVal As TypedValue() = HdrBuf.AsArray
                        ' Length > 16 makes index 16 valid. Indices 0 and 1 of the header are not
                        ' read here.
                        If HdrVal.Length > 16 Then
                            _DesStr = CStr(HdrVal(2).Value)
                            _PrjCod = CStr(HdrVal(3).Value)
                            _DatTim = SurfaceStore.StoredDate(HdrVal(4).Value)
                            _ExtBox = New Extents3d(New Point3d(CDbl(HdrVal(5).Value), CDbl(HdrVal(6).Value), CDbl(HdrVal(7).Value)),
                                                    New Point3d(CDbl(HdrVal(8).Value), CDbl(HdrVal(9).Value), CDbl(HdrVal(10).Value)))
                            _NumRow = CInt(HdrVal(11).Value)
                            _NumCol = CInt(HdrVal(12).Value)
                            _CelWid = CDbl(HdrVal(13).Value)
                            _CelHgt = CDbl(HdrVal(14).Value)
                            _Rotate = CDbl(HdrVal(15).Value)
                            _NulVal = CDbl(HdrVal(16).Value)
                            ' Math.Max keeps the array at least 1 by 1, so zero counts still leave
                            ' a non-null elevation array.
                            Dim ElvDat(Math.Max(_NumRow - 1, 0), Math.Max(_NumCol - 1, 0)) As Double
                            Dim ValIdx As Integer = 1
                            For RowIdx As Integer = 0 To _NumRow - 1
                                For ColIdx As Integer = 0 To _NumCol - 1
                                    ' Values are read row by row. Missing trailing values become
                                    ' null nodes: a 3×4 grid with 10 stored values (indices 1 to
                                    ' 10) leaves nodes (2,2) and (2,3) null. Extra values are
                                    ' ignored.
                                    ElvDat(RowIdx, ColIdx) = If(ValIdx < GrdVal.Length, CDbl(GrdVal(ValIdx).Value), _NulVal)
                                    ValIdx += 1
                                Next
                            Next
                            _ElvDat = ElvDat
                            _LnkFil = ""
                            GotGrd = True
                        End If
                    End If
                End If
                If GotGrd Then
                    _CurNam = SurfaceStore.StoredName(KeyNam)
                    _ValSur = True
                End If
            End If
            CurTrn.Commit()
        End Using
        Return GotGrd
    End Function

End Class

Partial Public Class GridSurface

    ''' <summary>
    ''' Sets the elevation range of the extents to the lowest and highest node that holds a value;
    ''' the plan extents stay.
    ''' </summary>
    Private Sub UpdateBounds()
        If _ElvDat Is Nothing Then Exit Sub
        ' Starting at the opposite extremes lets the first non-null node set both the minimum and
        ' the maximum.
        Dim MinElv As Double = Double.MaxValue, MaxElv As Double = Double.MinValue
        For Each ElvVal As Double In _ElvDat
            ' Nodes are skipped only when they exactly equal the null value.
            If ElvVal <> _NulVal Then
                MinElv = Math.Min(MinElv, ElvVal)
                MaxElv = Math.Max(MaxElv, ElvVal)
            End If
        Next
        ' When every node is null, MinElv is still greater than MaxElv, so the extents keep their
        ' previous elevations.
        If MinElv > MaxElv Then Exit Sub
        _ExtBox = New Extents3d(New Point3d(_ExtBox.MinPoint.X, _ExtBox.MinPoint.Y, MinElv),
                                New Point3d(_ExtBox.MaxPoint.X, _ExtBox.MaxPoint.Y, MaxElv))
    End Sub

End Class
