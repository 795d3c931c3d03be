Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class MapFile
    Inherits Object

    'Auxiliary variables
    Private _CreNam As String = ""
    Private _DesStr As String = ""
    Private _DatTim As Date = Now
    Private _EntLst As New List(Of Entity)
    ''' <summary>
    ''' The default target layer is the current layer read when the instance is built; later layer
    ''' changes in the drawing do not update it.
    ''' </summary>
    Private _CurLay As ObjectId = SupExtDatabase.ActDbs().Clayer
    Private _ExtDat As Boolean = False 'A boolean flag indicating the Add-Ins have created some extended entity XDATA
    Private _ValMap As Boolean = False
    Private _HdrOnl As Boolean = False
    Private _HorUni As Integer = 0
    ''' <summary>
    ''' Minimums start at Double.MaxValue and maximums at Double.MinValue, so the first coordinate
    ''' compared replaces each of them.
    ''' </summary>
    Private _MinEas As Double = Double.MaxValue 'Minimum Easting extent for the entire MAP file
    Private _MinNor As Double = Double.MaxValue 'Minimum Northing extent for the entire MAP file
    Private _MinElv As Double = Double.MaxValue 'Minimum Elevation extent for the entire MAP file
    Private _MaxEas As Double = Double.MinValue 'Maximum Easting extent for the entire MAP file
    Private _MaxNor As Double = Double.MinValue 'Maximum Northing extent for the entire MAP file
    Private _MaxElv As Double = Double.MinValue 'Maximum Elevation extent for the entire MAP file
    Private _XmlDic As Dictionary(Of String, String)
    Private _XmlExc As List(Of String)

    'File signature
    Public Property Creator As String
        Get
            Return _CreNam
        End Get
        Set(value As String)
            _CreNam = value
        End Set
    End Property
    Public Property DateTime As Date
        Get
            Return _DatTim
        End Get
        Set(value As Date)
            _DatTim = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return _DesStr
        End Get
        Set(value As String)
            _DesStr = value
        End Set
    End Property
    ''' <summary>
    ''' The getter hands out the live list, so callers add entities to it directly.
    ''' </summary>
    Public Property Entities As List(Of Entity)
        Get
            Return _EntLst
        End Get
        Set(value As List(Of Entity))
            _EntLst = value
        End Set
    End Property
    Public Property Extended As Boolean
        Get
            Return _ExtDat
        End Get
        Set(value As Boolean)
            _ExtDat = value
        End Set
    End Property
    ''' <summary>
    ''' Until any coordinate has been merged, minimum stays above maximum on every axis, so a file
    ''' with no points yields an inverted box.
    ''' </summary>
    Public ReadOnly Property Extents As Extents3d
        Get
            Dim MaxPt As Point3d
            Dim MinPt As New Point3d(_MinEas, _MinNor, _MinElv)
            MaxPt = New Point3d(_MaxEas, _MaxNor, _MaxElv)
            Dim Ext As New Extents3d(MinPt, MaxPt)
            Return Ext
        End Get
    End Property
    Public Property LayerId As ObjectId
        Get
            Return _CurLay
        End Get
        Set(value As ObjectId)
            _CurLay = value
        End Set
    End Property
    ''' <summary>
    ''' Starts False and has no public setter.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            Return _ValMap
        End Get
    End Property
End Class
