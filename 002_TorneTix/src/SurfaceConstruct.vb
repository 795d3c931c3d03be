Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class TinSurface

    ''' <summary>
    ''' An empty, not yet valid surface.
    ''' </summary>
    Public Sub New()
        _BndLst = New List(Of Point3d)
        _CurNam = "" : _CurKey = "" : _DesStr = "" : _PrjCod = "" : _LnkFil = ""
        _DatTim = Now : _StoTim = Now
        _ExtBox = New Extents3d
        _EdgLst = New List(Of TinEdge)
        _TriLst = New List(Of TinTriangle)
        _PntLst = New List(Of Point3d)
    End Sub

    ''' <summary>
    ''' The surface kept in the drawing under KeyNam (see LoadTin).
    ''' </summary>
    Public Sub New(ByVal KeyNam As String)
        Me.New()
        LoadTin(KeyNam, False)
    End Sub

End Class

Partial Public Class GridSurface

    ''' <summary>
    ''' An empty, not yet valid grid.
    ''' </summary>
    Public Sub New()
        _CurNam = "" : _DesStr = "" : _PrjCod = "" : _LnkFil = ""
        _DatTim = Now
        _NulVal = -32767
        _ExtBox = New Extents3d
    End Sub

    ''' <summary>
    ''' A grid named SurNam of square cells CelSiz wide whose nodes cover the plan extents GrdExt
    ''' from its lower left corner, every node null until elevations are applied.
    ''' </summary>
    Public Sub New(ByVal SurNam As String, ByVal GrdExt As Extents3d, ByVal CelSiz As Double)
        Me.New()
        _CurNam = SurNam
        If CelSiz <= 0 Then Exit Sub
        _CelWid = CelSiz : _CelHgt = CelSiz
        _NumCol = CInt(Math.Floor((GrdExt.MaxPoint.X - GrdExt.MinPoint.X) / CelSiz + 1.0E-9)) + 1
        _NumRow = CInt(Math.Floor((GrdExt.MaxPoint.Y - GrdExt.MinPoint.Y) / CelSiz + 1.0E-9)) + 1
        _ExtBox = New Extents3d(New Point3d(GrdExt.MinPoint.X, GrdExt.MinPoint.Y, GrdExt.MinPoint.Z),
                                New Point3d(GrdExt.MinPoint.X + (_NumCol - 1) * CelSiz, GrdExt.MinPoint.Y + (_NumRow - 1) * CelSiz, GrdExt.MaxPoint.Z))
        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
        For RowIdx As Integer = 0 To _NumRow - 1
            For ColIdx As Integer = 0 To _NumCol - 1
                _ElvDat(RowIdx, ColIdx) = _NulVal
            Next
        Next
    End Sub

End Class

Partial Public Class Triangle

    ''' <summary>
    ''' The centroid (Centroid), rounded to RndDec decimals; -1 for no rounding.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal RndDec As Integer) As Point3d
        Get
            Return Centroid(RndDec)
        End Get
    End Property

End Class

Partial Public Class GridFile

    ''' <summary>
    ''' The node points with elevations, every StpVal-th row and column (Points).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal StpVal As Integer) As List(Of Point3d)
        Get
            Return Points(StpVal)
        End Get
    End Property

End Class
