' Holds settings as plain get/set properties whose Category, Description and DisplayName
' attributes let a System.ComponentModel-aware editor, such as a PropertyGrid, group and label
' them. Three string properties also name a TypeConverter, so the editor offers a fixed drop-down
' list for them; DesCasCls and DesSrcCls, at the end, define two of those lists. No property
' validates, transforms or raises change notifications, so ranges and defaults are left to
' whatever code fills and reads the object. Each property is backed by the private field declared
' right after it, so unset strings start as Nothing, Booleans as False and numbers as zero.
Imports System.ComponentModel
''' <summary>
''' Friend limits the class to its own assembly; with no explicit constructor, a new instance
''' carries only the field defaults until its properties are set.
''' </summary>
Friend Class LegSetClass
#Region "Properties"
#Region "Bearings"
    ''' <summary>
    ''' Getters and setters pass values through unchanged; an unset value reads back as Nothing, not
    ''' an empty string, so code that concatenates or measures these strings must allow for that.
    ''' </summary>
    <Category("Bearings")> <Description("Text string to use for the north indicator.")> <DisplayName("North")> Public Property BrgNor() As String
        Get
            Return _BrgNor
        End Get
        Set(ByVal value As String)
            _BrgNor = value
        End Set
    End Property
    Private _BrgNor As String
    <Category("Bearings")> <Description("Text string to use for the south indicator.")> <DisplayName("South")> Public Property BrgSou() As String
        Get
            Return _BrgSou
        End Get
        Set(ByVal value As String)
            _BrgSou = value
        End Set
    End Property
    Private _BrgSou As String
    <Category("Bearings")> <Description("Text string to use for the east indicator.")> <DisplayName("East")> Public Property BrgEas() As String
        Get
            Return _BrgEas
        End Get
        Set(ByVal value As String)
            _BrgEas = value
        End Set
    End Property
    Private _BrgEas As String
    <Category("Bearings")> <Description("Text string to use for the west indicator.")> <DisplayName("West")> Public Property BrgWes() As String
        Get
            Return _BrgWes
        End Get
        Set(ByVal value As String)
            _BrgWes = value
        End Set
    End Property
    Private _BrgWes As String
    ''' <summary>
    ''' CrdOvr sits in the Bearings category while its description refers to the words held in the
    ''' Cardinals category, but nothing in this class links the two.
    ''' </summary>
    <Category("Bearings")> <Description("Override primary quadrants with words.")> <DisplayName("Override")> Public Property CrdOvr() As Boolean
        Get
            Return _CrdOvr
        End Get
        Set(ByVal value As Boolean)
            _CrdOvr = value
        End Set
    End Property
    Private _CrdOvr As Boolean
#End Region

#Region "Breaks"
    ''' <summary>
    ''' Any Integer is accepted, including zero and negative counts, since the setter stores the
    ''' value without a range check.
    ''' </summary>
    <Category("Breaks")> <Description("The number of line breaks after each output call.")> <DisplayName("Line Breaks")> Public Property LinBrk() As Integer
        Get
            Return _LinBrk
        End Get
        Set(ByVal value As Integer)
            _LinBrk = value
        End Set
    End Property
    Private _LinBrk As Integer
#End Region

#Region "Cardinals"
    ''' <summary>
    ''' The Cardinals category reuses display names such as North, East and West from Bearings; a
    ''' grid grouped by category keeps them apart, but an alphabetical flat view shows both North
    ''' entries side by side.
    ''' </summary>
    <Category("Cardinals")> <Description("Text string to use for cardinal north.")> <DisplayName("North")> Public Property CrdNor() As String
        Get
            Return _CrdNor
        End Get
        Set(ByVal value As String)
            _CrdNor = value
        End Set
    End Property
    Private _CrdNor As String
    <Category("Cardinals")> <Description("Text string to use for cardinal north east.")> <DisplayName("NorthEast")> Public Property CrdNoe() As String
        Get
            Return _CrdNoe
        End Get
        Set(ByVal value As String)
            _CrdNoe = value
        End Set
    End Property
    Private _CrdNoe As String
    <Category("Cardinals")> <Description("Text string to use for cardinal east.")> <DisplayName("East")> Public Property CrdEas() As String
        Get
            Return _CrdEas
        End Get
        Set(ByVal value As String)
            _CrdEas = value
        End Set
    End Property
    Private _CrdEas As String
    <Category("Cardinals")> <Description("Text string to use for cardinal south east.")> <DisplayName("SouthEast")> Public Property CrdSoe() As String
        Get
            Return _CrdSoe
        End Get
        Set(ByVal value As String)
            _CrdSoe = value
        End Set
    End Property
    Private _CrdSoe As String
    <Category("Cardinals")> <Description("Text string to use for cardinal south.")> <DisplayName("South")> Public Property CrdSou() As String
        Get
            Return _CrdSou
        End Get
        Set(ByVal value As String)
            _CrdSou = value
        End Set
    End Property
    Private _CrdSou As String
    <Category("Cardinals")> <Description("Text string to use for cardinal south west.")> <DisplayName("SouthWest")> Public Property CrdSow() As String
        Get
            Return _CrdSow
        End Get
        Set(ByVal value As String)
            _CrdSow = value
        End Set
    End Property
    Private _CrdSow As String
    <Category("Cardinals")> <Description("Text string to use for cardinal west.")> <DisplayName("West")> Public Property CrdWes() As String
        Get
            Return _CrdWes
        End Get
        Set(ByVal value As String)
            _CrdWes = value
        End Set
    End Property
    Private _CrdWes As String
    <Category("Cardinals")> <Description("Text string to use for cardinal north west.")> <DisplayName("NorthWest")> Public Property CrdNow() As String
        Get
            Return _CrdNow
        End Get
        Set(ByVal value As String)
            _CrdNow = value
        End Set
    End Property
    Private _CrdNow As String
#End Region

#Region "Characters"
    ''' <summary>
    ''' Degree, minute and second markers are free text, so a whole word works as well as a single
    ''' symbol; no length or content check applies.
    ''' </summary>
    <Category("Characters")> <Description("The word or character for degrees.")> <DisplayName("Degree")> Public Property BrgDeg() As String
        Get
            Return _BrgDeg
        End Get
        Set(ByVal value As String)
            _BrgDeg = value
        End Set
    End Property
    Private _BrgDeg As String
    <Category("Characters")> <Description("The word or character for minutes.")> <DisplayName("Minutes")> Public Property BrgMin() As String
        Get
            Return _BrgMin
        End Get
        Set(ByVal value As String)
            _BrgMin = value
        End Set
    End Property
    Private _BrgMin As String
    <Category("Characters")> <Description("The word or character for seconds.")> <DisplayName("Seconds")> Public Property BrgSec() As String
        Get
            Return _BrgSec
        End Get
        Set(ByVal value As String)
            _BrgSec = value
        End Set
    End Property
    Private _BrgSec As String
#End Region

#Region "Description"
    ''' <summary>
    ''' Through DesCasCls the editor only lets CasStr take one of that class's five labels, stored
    ''' as the label text itself, e.g. "Title Case"; code that sets the property directly bypasses
    ''' that list.
    ''' </summary>
    <Category("Description")> <Description("Apply case change to entire description text.")> <DisplayName("Case")> <TypeConverter(GetType(DesCasCls))> Public Property CasStr() As String
        Get
            Return _CasStr
        End Get
        Set(ByVal value As String)
            _CasStr = value
        End Set
    End Property
    Private _CasStr As String
    ''' <summary>
    ''' DesRad is a Single, unlike the Double used for TanTol, so values kept here have single
    ''' precision; a zero or negative radius is stored as given.
    ''' </summary>
    <Category("Description")> <Description("The radius to search for descriptions at boundary end points.")> <DisplayName("Find Radius")> Public Property DesRad() As Single
        Get
            Return _DesRad
        End Get
        Set(ByVal value As Single)
            _DesRad = value
        End Set
    End Property
    Private _DesRad As Single
    ''' <summary>
    ''' DesSrc goes through DesSrcCls and so holds "Full" or "Raw" when chosen in the editor, with
    ''' the converter's capitalisation rather than the lowercase shown in the description.
    ''' </summary>
    <Category("Description")> <Description("Description source field (raw/full).")> <DisplayName("Source")> <TypeConverter(GetType(DesSrcCls))> Public Property DesSrc() As String
        Get
            Return _DesSrc
        End Get
        Set(ByVal value As String)
            _DesSrc = value
        End Set
    End Property
    Private _DesSrc As String
#End Region

#Region "Other Strings"
    ''' <summary>
    ''' EndStr and PasStr are stored verbatim; any placeholder syntax inside them is interpreted
    ''' elsewhere, not by this class.
    ''' </summary>
    <Category("Other Strings")> <Description("The final string appended to the description.")> <DisplayName("Ending String")> Public Property EndStr() As String
        Get
            Return _EndStr
        End Get
        Set(ByVal value As String)
            _EndStr = value
        End Set
    End Property
    Private _EndStr As String
    <Category("Other Strings")> <Description("String template for  [].")> <DisplayName("Passthru String")> Public Property PasStr() As String
        Get
            Return _PasStr
        End Get
        Set(ByVal value As String)
            _PasStr = value
        End Set
    End Property
    Private _PasStr As String
#End Region

#Region "Raw File"
    ''' <summary>
    ''' RawStr offers the values RawOptCls supplies when edited in a grid; like the other
    ''' converter-backed properties, it holds the chosen text, not an index.
    ''' </summary>
    <Category("Raw File")> <Description("Output option as a raw data file.")> <DisplayName("Output")> <TypeConverter(GetType(RawOptCls))> Public Property RawStr() As String
        Get
            Return _RawStr
        End Get
        Set(ByVal value As String)
            _RawStr = value
        End Set
    End Property
    Private _RawStr As String
#End Region

#Region "Tangency"
    ''' <summary>
    ''' PoiChk is a plain switch; its description pairs it with TanTol below, but neither property
    ''' reads the other here.
    ''' </summary>
    <Category("Tangency")> <Description("Check for 180.0 degree angle to PI to determine tangency.")> <DisplayName("Point of Intersecton")> Public Property PoiChk() As Boolean
        Get
            Return _PoiChk
        End Get
        Set(ByVal value As Boolean)
            _PoiChk = value
        End Set
    End Property
    Private _PoiChk As Boolean
    ''' <summary>
    ''' Per its description TanTol is in seconds of arc, so a one-minute tolerance is 60 and a
    ''' one-degree tolerance is 3600; no sign or range check is made.
    ''' </summary>
    <Category("Tangency")> <Description("The tolerance angle (in seconds) for tangent determination.")> <DisplayName("Tolerance Angle")> Public Property TanTol() As Double
        Get
            Return _TanTol
        End Get
        Set(ByVal value As Double)
            _TanTol = value
        End Set
    End Property
    Private _TanTol As Double
#End Region

#Region "Units"
    ''' <summary>
    ''' The Prc values are digit counts and the Wrd flags select word output, paired by unit:
    ''' angles, distances, coordinates and two kinds of area. None is range-checked, so a negative
    ''' precision is stored as given.
    ''' </summary>
    <Category("Units")> <Description("The decimal precision for angular values.")> <DisplayName("Angular Values")> Public Property PrcAng() As Integer
        Get
            Return _PrcAng
        End Get
        Set(ByVal value As Integer)
            _PrcAng = value
        End Set
    End Property
    Private _PrcAng As Integer
    <Category("Units")> <Description("Use words for angular values.")> <DisplayName("Angular Words")> Public Property WrdBrg() As Boolean
        Get
            Return _WrdBrg
        End Get
        Set(ByVal value As Boolean)
            _WrdBrg = value
        End Set
    End Property
    Private _WrdBrg As Boolean
    <Category("Units")> <Description("The decimal precision for distance values.")> <DisplayName("Distance Values")> Public Property PrcDis() As Integer
        Get
            Return _PrcDis
        End Get
        Set(ByVal value As Integer)
            _PrcDis = value
        End Set
    End Property
    Private _PrcDis As Integer
    <Category("Units")> <Description("Use words for distance values.")> <DisplayName("Distance Words")> Public Property WrdDis() As Boolean
        Get
            Return _WrdDis
        End Get
        Set(ByVal value As Boolean)
            _WrdDis = value
        End Set
    End Property
    Private _WrdDis As Boolean
    <Category("Units")> <Description("The decimal precision for coordinate values.")> <DisplayName("Coordinate Values")> Public Property PrcCrd() As Integer
        Get
            Return _PrcCrd
        End Get
        Set(ByVal value As Integer)
            _PrcCrd = value
        End Set
    End Property
    Private _PrcCrd As Integer
    <Category("Units")> <Description("Use words for coordinate values.")> <DisplayName("Coordinate Words")> Public Property WrdCrd() As Boolean
        Get
            Return _WrdCrd
        End Get
        Set(ByVal value As Boolean)
            _WrdCrd = value
        End Set
    End Property
    Private _WrdCrd As Boolean
    <Category("Units")> <Description("The decimal precision for primary area values.")> <DisplayName("Primary Areas")> Public Property PrcAr1() As Integer
        Get
            Return _PrcAr1
        End Get
        Set(ByVal value As Integer)
            _PrcAr1 = value
        End Set
    End Property
    Private _PrcAr1 As Integer
    <Category("Units")> <Description("Use words for primary area values.")> <DisplayName("Primary Words")> Public Property WrdAr1() As Boolean
        Get
            Return _WrdAr1
        End Get
        Set(ByVal value As Boolean)
            _WrdAr1 = value
        End Set
    End Property
    Private _WrdAr1 As Boolean
    <Category("Units")> <Description("The decimal precision for secondary area values.")> <DisplayName("Secondary Areas")> Public Property PrcAr2() As Integer
        Get
            Return _PrcAr2
        End Get
        Set(ByVal value As Integer)
            _PrcAr2 = value
        End Set
    End Property
    Private _PrcAr2 As Integer
    <Category("Units")> <Description("Use words for secondary area values.")> <DisplayName("Secondary Words")> Public Property WrdAr2() As Boolean
        Get
            Return _WrdAr2
        End Get
        Set(ByVal value As Boolean)
            _WrdAr2 = value
        End Set
    End Property
    Private _WrdAr2 As Boolean
    ''' <summary>
    ''' UseCom and HunWds are independent Booleans; nothing here stops both from being set together.
    ''' </summary>
    <Category("Units")> <Description("Use commas for numbers over one thousand.")> <DisplayName("Use Commas")> Public Property UseCom() As Boolean
        Get
            Return _UseCom
        End Get
        Set(ByVal value As Boolean)
            _UseCom = value
        End Set
    End Property
    Private _UseCom As Boolean
    <Category("Units")> <Description("Express decimal values as 'hundreths'.")> <DisplayName("Hundreds Words")> Public Property HunWds() As Boolean
        Get
            Return _HunWds
        End Get
        Set(ByVal value As Boolean)
            _HunWds = value
        End Set
    End Property
    Private _HunWds As Boolean
#End Region
#End Region
End Class

''' <summary>
''' Derives from StringConverter to supply a standard value list; because GetStandardValuesSupported
''' and GetStandardValuesExclusive both return True, a PropertyGrid shows a drop-down and accepts
''' only listed text.
''' </summary>
Friend Class DesCasCls
    Inherits StringConverter

    ''' <summary>
    ''' The array order is the order shown in the drop-down; the property stores the chosen string,
    ''' not its position, so reordering only changes display order, while renaming an entry changes
    ''' the values that get stored.
    ''' </summary>
    Private _DesCasArr As String() = New String() {"No Change", "Upper Case", "Lower Case", "Sentence Case", "Title Case"}

    ''' <summary>
    ''' A new StandardValuesCollection wraps the same instance array on every call.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Return New TypeConverter.StandardValuesCollection(_DesCasArr)
    End Function

    ''' <summary>
    ''' Returning True tells the editor a list exists; without it the grid shows a plain text box.
    ''' </summary>
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Returning True makes the list exclusive, so the editor rejects typed text that is not one of
    ''' the entries.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Works exactly like DesCasCls but with a two-entry list, so DesSrc can only be picked as Full or
''' Raw in the editor.
''' </summary>
Friend Class DesSrcCls
    Inherits StringConverter

    Private _DesSrcArr As String() = New String() {"Full", "Raw"}

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Return New TypeConverter.StandardValuesCollection(_DesSrcArr)
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class
