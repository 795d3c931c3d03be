' Stores 3D points tagged with a grid row, column and integer type, and answers elevation and
' nearest-point queries at an XY location. Each query turns the location into a grid cell from the
' extents' minimum point, the row height and the column width. It then scans every stored point
' and keeps only those of the current PointType that lie within a few cells. PointNear returns the
' closest of these, while PointAt triangulates those within a radius and takes Z from the
' enclosing triangle. SetTypeData assigns types by list position after points are added,
' BinaryWrite saves the grid settings, extents and points, and Compare3dByXY orders points by X,
' then Y.
Imports DotNetSupp

Public Class Compare3dByXY
    Implements IComparer(Of Autodesk.AutoCAD.Geometry.Point3d)

    ''' <summary>
    ''' Orders by X, then by Y when X is equal, ignoring Z: (1,3,0) against (1,3,9) gives 0, and
    ''' (1,5) against (1,3) falls past both checks and returns 1. Exact Double.Equals is used, so X
    ''' values that differ only by rounding count as different.
    ''' </summary>
    Public Function Compare(ByVal PntOne As Autodesk.AutoCAD.Geometry.Point3d, ByVal PntTwo As Autodesk.AutoCAD.Geometry.Point3d) As Integer Implements IComparer(Of Autodesk.AutoCAD.Geometry.Point3d).Compare

        '1: PntOne is greater than PntTwo.
        '0: PntOne is equal to PntTwo.
        '-1: PntOne is less than PntTwo.

        If PntOne.X.Equals(PntTwo.X) Then
            If PntOne.Y.Equals(PntTwo.Y) Then
                Return 0
            End If
        End If

        If PntOne.X.Equals(PntTwo.X) AndAlso PntOne.Y < PntTwo.Y Then
            Return -1
        End If

        If PntOne.X < PntTwo.X Then
            Return -1
        End If

        Return 1
    End Function

End Class
Public Class IndexedPointList
    Implements IDisposable

    ''' <summary>
    ''' R and C are the grid cell used to narrow searches, and T is matched against PointType.
    ''' </summary>
    Private Structure Point3DX
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public R As Integer ' Row Index
        Public C As Integer ' Column Index
        Public T As Integer ' Type Value
    End Structure

    ''' <summary>
    ''' Queries consider only points whose T equals this value; points never given type data keep T
    ''' = 0, so they match only when this is 0.
    ''' </summary>
    Public Property PointType() As Integer
        Get
            Return _CurTyp
        End Get
        Set(ByVal value As Integer)
            _CurTyp = value
        End Set
    End Property
    Public ReadOnly Property Extents() As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Get
            Return _DatExt
        End Get
    End Property
    ''' <summary>
    ''' Add and AddList set _DatMod, which makes this False.
    ''' </summary>
    Public ReadOnly Property Indexed() As Boolean
        Get
            Return Not _DatMod
        End Get
    End Property
    Public Property Divisions() As Integer
        Get
            Return _NumDiv
        End Get
        Set(ByVal value As Integer)
            _NumDiv = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _RowHgt As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _ColWid As Double

    ''' <summary>
    ''' Pairs TypLst(i) with stored point i by position. A TypLst longer than the point list makes
    ''' the List indexer throw, and a shorter one leaves the remaining points unchanged.
    ''' </summary>
    Public Sub SetTypeData(ByVal TypLst As List(Of Integer))
        Dim i As Integer
        Dim TypPnt As New Point3DX
        For i = 0 To TypLst.Count - 1
            ' The List indexer returns a copy of the structure, so it must be read, changed and
            ' stored back for the new T to persist.
            TypPnt = _DatLst.Item(i)
            TypPnt.T = TypLst(i)
            _DatLst.Item(i) = TypPnt
        Next i
    End Sub
    ''' <summary>
    ''' Gathers points of the current type inside a cell window and within SrcRad in XY. With at
    ''' least three, it triangulates them and interpolates Z at PntLoc. Otherwise, or when no
    ''' triangle encloses PntLoc, it returns the default Point3d (0,0,0).
    ''' </summary>
    Public Function PointAt(ByVal PntLoc As Autodesk.AutoCAD.Geometry.Point3d, Optional ByVal SrcRad As Double = 100.0) As Autodesk.AutoCAD.Geometry.Point3d
        ' Is returned if nothing else is found.
        PointAt = New Autodesk.AutoCAD.Geometry.Point3d

        Dim ThrRad As Double = 0.0
        Dim MinInd As Integer = -1

        Dim TriPnts As New List(Of Autodesk.AutoCAD.Geometry.Point3d)

        Dim PntRow As Integer
        Dim PntCol As Integer

        ' The window spans at least two cells each way. For example, SrcRad 100 with row height 30
        ' gives CInt(3.33) = 3, so row offsets -2..2 pass the test below, while row height 80
        ' gives 1, which is raised to 2.
        Dim MaxRow As Integer = CInt(SrcRad / _RowHgt)
        If MaxRow < 2 Then MaxRow = 2
        Dim MaxCol As Integer = CInt(SrcRad / _ColWid)
        If MaxCol < 2 Then MaxCol = 2

        ' CInt rounds half to even, so an offset of 45 with row height 30 gives 1.5 and cell 2,
        ' while 75 gives 2.5 and also cell 2.
        PntRow = CInt((PntLoc.Y - _DatExt.MinPoint.Y) / _RowHgt)
        PntCol = CInt((PntLoc.X - _DatExt.MinPoint.X) / _ColWid)


        For CurInd As Integer = 0 To _DatLst.Count - 1
            If _DatLst.Item(CurInd).T = _CurTyp Then
                If (Math.Abs(_DatLst.Item(CurInd).R - PntRow) < MaxRow) Then
                    If (Math.Abs(_DatLst.Item(CurInd).C - PntCol) < MaxCol) Then
                        Dim XDif As Double = _DatLst.Item(CurInd).X - PntLoc.X
                        Dim YDif As Double = _DatLst.Item(CurInd).Y - PntLoc.Y
                        ThrRad = Math.Sqrt((YDif * YDif) + (XDif * XDif))
                        If ThrRad <= SrcRad Then
                            TriPnts.Add(New Autodesk.AutoCAD.Geometry.Point3d(_DatLst.Item(CurInd).X, _DatLst.Item(CurInd).Y, _DatLst.Item(CurInd).Z))
                        End If
                    End If
                End If
            End If
        Next CurInd
        ' Triangulation needs at least three points, so sparser neighbourhoods return the default
        ' point.
        If TriPnts.Count >= 3 Then

            Dim TriLst As List(Of Triangle) = Triangulation.Triangulate(TriPnts, False)

            Dim PntElv As Double
            ' Every triangle is tested, so if PntLoc lies on a shared edge and several enclose it,
            ' the last one's elevation wins.
            For Each CurTri As Triangle In TriLst
                If CurTri.Encloses(PntLoc, True) Then
                    PntElv = CurTri.ElevationAt(PntLoc)
                    PointAt = New Autodesk.AutoCAD.Geometry.Point3d(PntLoc.X, PntLoc.Y, PntElv)
                End If
            Next CurTri
        End If
    End Function
    ''' <summary>
    ''' Returns the default Point3d (0,0,0) when no point of the current type lies in the 3 by 3
    ''' cells around SrcLoc, even if one exists farther away.
    ''' </summary>
    Public Function PointNear(ByVal SrcLoc As Autodesk.AutoCAD.Geometry.Point3d) As Autodesk.AutoCAD.Geometry.Point3d
        ' Returns the Point3d of the X,Y,Z point thats closest to the 'SrcLoc' using only nine indexed points.
        Dim ThrRad As Double = 0.0
        Dim MinInd As Integer = -1
        Dim MinRad As Double = Double.MaxValue

        Dim PntRow As Integer
        Dim PntCol As Integer

        PntRow = CInt((SrcLoc.Y - _DatExt.MinPoint.Y) / _RowHgt)
        PntCol = CInt((SrcLoc.X - _DatExt.MinPoint.X) / _ColWid)


        Dim CurInd As Integer
        For CurInd = 0 To _DatLst.Count - 1
            If _DatLst.Item(CurInd).T = _CurTyp Then
                ' An offset under 2 allows -1, 0 and +1 in rows and in columns, giving nine cells.
                If (Math.Abs(_DatLst.Item(CurInd).R - PntRow) < 2) Then
                    If (Math.Abs(_DatLst.Item(CurInd).C - PntCol) < 2) Then
                        Dim XDif As Double = _DatLst.Item(CurInd).X - SrcLoc.X
                        Dim YDif As Double = _DatLst.Item(CurInd).Y - SrcLoc.Y
                        ThrRad = Math.Sqrt((YDif * YDif) + (XDif * XDif))
                        ' The strict comparison keeps the earliest stored point when distances
                        ' tie.
                        If ThrRad < MinRad Then
                            MinRad = ThrRad
                            MinInd = CurInd
                        End If
                    End If
                End If
            End If
        Next CurInd

        If MinInd = -1 Then
            Return New Autodesk.AutoCAD.Geometry.Point3d
        End If

        Return New Autodesk.AutoCAD.Geometry.Point3d(_DatLst.Item(MinInd).X, _DatLst.Item(MinInd).Y, _DatLst.Item(MinInd).Z)

    End Function

    ''' <summary>
    ''' Writes, in order: point count, row height, column width, the extents' min and max XYZ, then
    ''' for each point X, Y, Z as doubles and R, C, T as 16-bit integers. FileMode.Create overwrites
    ''' an existing file.
    ''' </summary>
    Public Sub BinaryWrite(ByVal FilNam As String)

        Using BinWrt As New IO.BinaryWriter(IO.File.Open(FilNam,
                                                         IO.FileMode.Create))
            GenBinary.WriteInt32(BinWrt, _DatLst.Count, 1)
            GenBinary.WriteDouble(BinWrt, _RowHgt, 1)
            GenBinary.WriteDouble(BinWrt, _ColWid, 1)
            GenBinary.WriteDouble(BinWrt, Extents.MinPoint.X, 1)
            GenBinary.WriteDouble(BinWrt, Extents.MinPoint.Y, 1)
            GenBinary.WriteDouble(BinWrt, Extents.MinPoint.Z, 1)
            GenBinary.WriteDouble(BinWrt, Extents.MaxPoint.X, 1)
            GenBinary.WriteDouble(BinWrt, Extents.MaxPoint.Y, 1)
            GenBinary.WriteDouble(BinWrt, Extents.MaxPoint.Z, 1)
            For Each CurPnt As Point3DX In _DatLst
                GenBinary.WriteDouble(BinWrt, CurPnt.X, 1)
                GenBinary.WriteDouble(BinWrt, CurPnt.Y, 1)
                GenBinary.WriteDouble(BinWrt, CurPnt.Z, 1)
                ' CShort throws OverflowException for values outside -32768..32767, so rows,
                ' columns and types must stay in that range to be saved.
                GenBinary.WriteInt16(BinWrt, CShort(CurPnt.R), 1)
                GenBinary.WriteInt16(BinWrt, CShort(CurPnt.C), 1)
                GenBinary.WriteInt16(BinWrt, CShort(CurPnt.T), 1)
            Next CurPnt

            BinWrt.Close()
        End Using
    End Sub
    ''' <summary>
    ''' New points get R, C and T of 0, so they match only PointType 0 until SetTypeData runs.
    ''' </summary>
    Public Sub Add(ByVal AddPnt As Autodesk.AutoCAD.Geometry.Point3d)
        Dim AddDat As New Point3DX
        AddDat.X = AddPnt.X
        AddDat.Y = AddPnt.Y
        AddDat.Z = AddPnt.Z
        _DatLst.Add(AddDat)
        _DatMod = True
    End Sub
    Public Sub AddList(ByVal AddLst As List(Of Autodesk.AutoCAD.Geometry.Point3d))
        ' One structure is reused, but each Add stores a copy of it, so later changes do not alter
        ' points already added.
        Dim AddDat As New Point3DX
        For Each CurPnt As Autodesk.AutoCAD.Geometry.Point3d In AddLst
            AddDat.X = CurPnt.X
            AddDat.Y = CurPnt.Y
            AddDat.Z = CurPnt.Z
            _DatLst.Add(AddDat)
        Next CurPnt
        _DatMod = True
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Count = _DatLst.Count
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _CurTyp As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _DatExt As Autodesk.AutoCAD.DatabaseServices.Extents3d
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _DatLst As List(Of Point3DX)
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _DatMod As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _NumDiv As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Disposed As Boolean

    ''' <summary>
    ''' After disposal _DatLst is Nothing, so no other member may be called.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal Disposing As Boolean)
        If Not Me._Disposed Then
            If Disposing Then
                _DatLst.Clear()
                _DatLst = Nothing
            End If
        End If
        ' Now ready for garbage collection
        Me._Disposed = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
