' Holds one survey point: its name, coordinates, descriptions, drawing ObjectId, layer, extended
' attributes and tag. Northing, easting and elevation are stored separately and are also exposed
' together as Location, with X as easting, Y as northing and Z as elevation.
Option Explicit On
Option Strict On

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class SurveyPoint

#Region "Private Fields"

    ''' <summary>
    ''' PointList.Audit treats exactly this value as an unnamed point and moves such points to the
    ''' end.
    ''' </summary>
    Private _Point As String = "<Auto>"
    Private _Northing As Double
    Private _Easting As Double
    Private _Elevation As Double
    Private _RawDescription As String = ""
    Private _FullDescription As String = ""
    Private _ObjectId As ObjectId
    Private _IsValid As Boolean
    Private _Layer As String
    Private _Extended As Dictionary(Of String, String) = Nothing
    Private _Tag As String = ""

#End Region

#Region "Public Properties"

    Public Property Easting() As Double
        Get
            Return _Easting
        End Get
        Set(ByVal Value As Double)
            _Easting = Value
        End Set
    End Property

    Public Property Elevation() As Double
        Get
            Return _Elevation
        End Get
        Set(ByVal Value As Double)
            _Elevation = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter copies the incoming dictionary, so later changes to the caller's dictionary do
    ''' not reach this point. Assigning Nothing is ignored and keeps the current value. The getter
    ''' returns the stored dictionary itself, so edits made through it do change this point.
    ''' </summary>
    Public Property Extended() As Dictionary(Of String, String)
        Get
            Return _Extended
        End Get
        Set(ByVal Value As Dictionary(Of String, String))
            If Value IsNot Nothing Then
                _Extended = New Dictionary(Of String, String)(Value)
            End If
        End Set
    End Property

    Public Property FullDescription() As String
        Get
            ' The value is recomputed from RawDescription through Points.FullDescParse on every
            ' read.
            Return Points.FullDescParse(Me._RawDescription)
        End Get
        Set(ByVal Value As String)
            _FullDescription = Value
        End Set
    End Property

    Public Property IsValid() As Boolean
        Get
            Return _IsValid
        End Get
        Set(ByVal Value As Boolean)
            _IsValid = Value
        End Set
    End Property

    Public Property Layer() As String
        Get
            Return _Layer
        End Get
        Set(ByVal Value As String)
            _Layer = Value
        End Set
    End Property

    ''' <summary>
    ''' Each read builds a new Point3d from the three stored fields. Setting it updates all three
    ''' together.
    ''' </summary>
    Public Property Location() As Point3d
        Get
            ' Set return value
            Return New Point3d(_Easting, _Northing, _Elevation)
        End Get
        Set(ByVal Value As Point3d)
            ' Set variables
            _Northing = Value.Y
            _Easting = Value.X
            _Elevation = Value.Z
        End Set
    End Property

    Public Property Northing() As Double
        Get
            Return _Northing
        End Get
        Set(ByVal Value As Double)
            _Northing = Value
        End Set
    End Property

    Public Property ObjectId() As ObjectId
        Get
            Return _ObjectId
        End Get
        Set(ByVal Value As ObjectId)
            _ObjectId = Value
        End Set
    End Property

    Public Property Point() As String
        Get
            Return _Point
        End Get
        Set(ByVal Value As String)
            _Point = Value
        End Set
    End Property

    Public Property RawDescription() As String
        Get
            Return Me._RawDescription
        End Get
        Set(ByVal Value As String)
            _RawDescription = Value
        End Set
    End Property

    Public Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(ByVal Value As String)
            _Tag = Value
        End Set
    End Property

#End Region

#Region "Public Methods"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Uses the same X, Y and Z mapping as Location; the name stays "&lt;Auto&gt;".
    ''' </summary>
    Public Sub New(ByVal PntLoc As Point3d)

        ' Set variables
        Me._Northing = PntLoc.Y
        Me._Easting = PntLoc.X
        Me._Elevation = PntLoc.Z
    End Sub

    ''' <summary>
    ''' Produces CRLF-separated "label: value" lines. Extended entries follow a line of 30 dashes,
    ''' and only when Extended is set. FullDescription, Layer and Tag are not shown.
    ''' </summary>
    Public Overrides Function ToString() As String

        ' Set return value
        ToString = ""
        ToString &= "Point: " & Me.Point & vbCrLf
        ToString &= "Northing: " & Me.Northing.ToString & vbCrLf
        ToString &= "Easting: " & Me.Easting.ToString & vbCrLf
        ToString &= "Elevation: " & Me.Elevation.ToString & vbCrLf
        ToString &= "Description: " & Me.RawDescription.ToString
        If Me.Extended IsNot Nothing Then
            ToString &= vbCrLf & StrDup(30, "-")
            For Each KvpCur As KeyValuePair(Of String, String) In Me.Extended
                ToString &= vbCrLf & KvpCur.Key & ": " & KvpCur.Value
            Next KvpCur
        End If

    End Function

#End Region

End Class
