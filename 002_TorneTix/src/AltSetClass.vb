' Holds one set of drawing options for labelled coordinates and grid geometry as plain,
' independently settable properties: which sides get coordinate labels, whether top and bottom
' labels rotate, the colour number, tic marks versus lines, tic and text sizes, and the target
' layer with its lock flag. Each property wraps a private field with no logic in either accessor,
' so a value read back is exactly the last one assigned. The System.ComponentModel attributes give
' component-model tooling a category, caption and help text for each entry.
Option Strict Off
Option Explicit On

''' <summary>
''' No rule links the properties: for example, CrdLft and CrdRgt may both be True, and DrwTic may be
''' False while TicSiz still holds a size.
''' </summary>
Friend Class AltSetClass
	
    ''' <summary>
    ''' All entries share the "Settings" category, so property-grid style tooling lists them
    ''' together under that heading and shows the DisplayName text rather than the short property
    ''' name.
    ''' </summary>
    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Label Coordinates on Left Side."), System.ComponentModel.DisplayName("Coordinates Left")> _
    Public Property CrdLft() As Boolean
        Get
            CrdLft = _CrdLft
        End Get
        Set(ByVal Value As Boolean)
            _CrdLft = Value
        End Set
    End Property
    Private _CrdLft As Boolean

    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Label Coordinates on Right Side."), System.ComponentModel.DisplayName("Coordinates Right")> _
    Public Property CrdRgt() As Boolean
        Get
            CrdRgt = _CrdRgt
        End Get
        Set(ByVal Value As Boolean)
            _CrdRgt = Value
        End Set
    End Property
    Private _CrdRgt As Boolean

    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Label Coordinates on Top Side."), System.ComponentModel.DisplayName("Coordinates Top")> _
    Public Property CrdTop() As Boolean
        Get
            CrdTop = _CrdTop
        End Get
        Set(ByVal Value As Boolean)
            _CrdTop = Value
        End Set
    End Property
    Private _CrdTop As Boolean

    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Label Coordinates on Bottom Side."), System.ComponentModel.DisplayName("Coordinates Bottom")> _
    Public Property CrdBot() As Boolean
        Get
            CrdBot = _CrdBot
        End Get
        Set(ByVal Value As Boolean)
            _CrdBot = Value
        End Set
    End Property
    Private _CrdBot As Boolean

    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Rotate Labels on Top/Bottom."), System.ComponentModel.DisplayName("Coordinates Rotate")> _
    Public Property CrdRot() As Boolean
        Get
            ' This property is backed by _CorRot, whose name differs from the property name; both
            ' accessors must keep pointing at the same field.
            CrdRot = _CorRot
        End Get
        Set(ByVal Value As Boolean)
            _CorRot = Value
        End Set
    End Property
    Private _CorRot As Boolean

    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Draw Color Number (0=ByBlock, 256=ByLayer)."), System.ComponentModel.DisplayName("Draw Geometry Color")> _
    Public Property DrwCol() As Integer
        Get
            ' Any integer is accepted and stored as given; the description documents 0 as ByBlock
            ' and 256 as ByLayer, and an unassigned instance holds 0.
            DrwCol = _DrwCol
        End Get
        Set(ByVal Value As Integer)
            _DrwCol = Value
        End Set
    End Property
    Private _DrwCol As Integer

    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Draw Tic Marks (Instead of Lines)."), System.ComponentModel.DisplayName("Draw Tic Marks")> _
    Public Property DrwTic() As Boolean
        Get
            DrwTic = _DrwTic
        End Get
        Set(ByVal Value As Boolean)
            _DrwTic = Value
        End Set
    End Property
    Private _DrwTic As Boolean


    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Tic Leg Size."), System.ComponentModel.DisplayName("Draw Tic Size")> _
    Public Property TicSiz() As Double
        Get
            ' Stored without a range check, so zero or negative sizes pass through unchanged; it
            ' starts at 0.0.
            TicSiz = _TicSiz
        End Get
        Set(ByVal Value As Double)
            _TicSiz = Value
        End Set
    End Property
    Private _TicSiz As Double

    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Label Text Size."), System.ComponentModel.DisplayName("Label Text Size")> _
    Public Property TxtSiz() As Double
        Get
            TxtSiz = _TxtSiz
        End Get
        Set(ByVal Value As Double)
            _TxtSiz = Value
        End Set
    End Property
    Private _TxtSiz As Double

    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Layer for Geometry."), System.ComponentModel.DisplayName("Draw Layer Name")> _
    Public Property LayNam() As String
        Get
            ' Until assigned, this returns Nothing rather than an empty string.
            LayNam = _LayNam
        End Get
        Set(ByVal Value As String)
            _LayNam = Value
        End Set
    End Property
    Private _LayNam As String

    <System.ComponentModel.Category("Settings"), System.ComponentModel.Description("Lock Layer to Protect."), System.ComponentModel.DisplayName("Draw Layer Lock")> _
    Public Property LayLok() As Boolean
        Get
            LayLok = _LayLok
        End Get
        Set(ByVal Value As Boolean)
            _LayLok = Value
        End Set
    End Property
    Private _LayLok As Boolean

    ''' <summary>
    ''' The constructor sets nothing, so every Boolean starts False, the numbers start at zero and
    ''' LayNam starts as Nothing.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
