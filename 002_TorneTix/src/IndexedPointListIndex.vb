Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class IndexedPointList

    Public Sub New()
        _DatLst = New List(Of Point3DX)
        _DatExt = New Extents3d
    End Sub

    ''' <summary>
    ''' Indexes the points: the extents, a grid of Divisions rows and columns over them (when
    ''' Divisions is not set, about 8 points a cell) and each point's row and column in it.
    ''' </summary>
    Public Sub Audit()
        If _DatLst.Count = 0 Then
            _DatExt = New Extents3d
            _RowHgt = 1.0 : _ColWid = 1.0
            _DatMod = False
            Exit Sub
        End If
        Dim MinX As Double = Double.MaxValue, MinY As Double = Double.MaxValue, MinZ As Double = Double.MaxValue
        Dim MaxX As Double = Double.MinValue, MaxY As Double = Double.MinValue, MaxZ As Double = Double.MinValue
        For Each CurPnt As Point3DX In _DatLst
            MinX = Math.Min(MinX, CurPnt.X) : MinY = Math.Min(MinY, CurPnt.Y) : MinZ = Math.Min(MinZ, CurPnt.Z)
            MaxX = Math.Max(MaxX, CurPnt.X) : MaxY = Math.Max(MaxY, CurPnt.Y) : MaxZ = Math.Max(MaxZ, CurPnt.Z)
        Next
        _DatExt = New Extents3d(New Point3d(MinX, MinY, MinZ), New Point3d(MaxX, MaxY, MaxZ))
        Dim DivNum As Integer = _NumDiv
        If DivNum < 1 Then DivNum = Math.Max(1, CInt(Math.Sqrt(_DatLst.Count / 8.0)))
        DivNum = Math.Min(DivNum, 30000)
        _RowHgt = If(MaxY > MinY, (MaxY - MinY) / DivNum, 1.0)
        _ColWid = If(MaxX > MinX, (MaxX - MinX) / DivNum, 1.0)
        For PntIdx As Integer = 0 To _DatLst.Count - 1
            Dim CurPnt As Point3DX = _DatLst(PntIdx)
            CurPnt.R = CInt((CurPnt.Y - MinY) / _RowHgt)
            CurPnt.C = CInt((CurPnt.X - MinX) / _ColWid)
            _DatLst(PntIdx) = CurPnt
        Next
        _DatMod = False
    End Sub

    ''' <summary>
    ''' Loads an index written by BinaryWrite: the count, row height, column width, extents, then
    ''' X, Y, Z, row, column and type of each point.
    ''' </summary>
    Public Sub BinaryRead(ByVal FilNam As String)
        Using BinRdr As New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
            Dim PntNum As Integer = BinRdr.ReadInt32()
            _RowHgt = BinRdr.ReadDouble()
            _ColWid = BinRdr.ReadDouble()
            Dim MinPnt As New Point3d(BinRdr.ReadDouble(), BinRdr.ReadDouble(), BinRdr.ReadDouble())
            Dim MaxPnt As New Point3d(BinRdr.ReadDouble(), BinRdr.ReadDouble(), BinRdr.ReadDouble())
            _DatExt = If(PntNum > 0, New Extents3d(MinPnt, MaxPnt), New Extents3d)
            _DatLst = New List(Of Point3DX)(Math.Max(0, PntNum))
            For PntIdx As Integer = 0 To PntNum - 1
                Dim CurPnt As New Point3DX
                CurPnt.X = BinRdr.ReadDouble() : CurPnt.Y = BinRdr.ReadDouble() : CurPnt.Z = BinRdr.ReadDouble()
                CurPnt.R = BinRdr.ReadInt16() : CurPnt.C = BinRdr.ReadInt16() : CurPnt.T = BinRdr.ReadInt16()
                _DatLst.Add(CurPnt)
            Next
        End Using
        _DatMod = False
    End Sub

End Class
