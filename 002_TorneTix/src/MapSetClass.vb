' Holds the mapping settings as plain properties that a Windows Forms PropertyGrid can show and
' edit. Each property reads and writes one private field. Its Description, Category and
' DisplayName attributes set the help text, the group and the label the grid shows. Folder
' properties get a browse button through FolderNameEditor. Two string settings are limited to
' drop-down choices by the StringConverter subclasses at the end: one lists drawing files found on
' disk, the other offers a fixed list of triangulation methods. Nothing here validates, loads or
' saves values, so what a caller or the grid stores is what it gets back.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design 'folder editor 
Imports System.Drawing

Public Class MapSetClass

#Region "Mapping Settings"

#Region "Settings Variables"

  ''' <summary>
  ''' Each property reads and writes one of these fields directly, with no range or format check.
  ''' Any value set in code or through the grid is returned unchanged.
  ''' </summary>
  Private VarAliStaFmt As String
  Private VarAliLeaFmt As String
  Private VarDisDwgWrn As Boolean
  Private VarDisGlyTog As Boolean
  Private VarDisFldOff As Boolean
  Private VarDisPlnLtp As Boolean
  Private VarGenBrgSpc As String
  Private VarGenDatFol As String
  Private VarGenDynUpd As Boolean
  Private VarGenMidOrd As String
  Private VarGenPntFol As String
  Private VarGenSymFol As String
  Private VarGenUseAzi As Boolean
  Private VarGenWebFol As String
  Private VarGeoBorBlk As String
  Private VarGeoBorLay As String
  ''' <summary>
  ''' Borehole scale is held as a Single. When it is edited in a grid, the text typed must convert
  ''' to a Single before the setter runs, so non-numeric input is refused there and never reaches
  ''' this field.
  ''' </summary>
  Private VarGeoBorScl As Single
  Private VarGeoBorTag As String
  Private VarGeoCstFil As String
  Private VarHtmBakCol As String
  Private VarHtmBdrCol As String
  Private VarHtmForCol As String
  Private VarHtmFntNam As String
  Private VarHtmFntSiz As String
  Private VarLblAreTpl As String
  Private VarLblLeaCrd As String
  Private VarLblCrvTop As String
  Private VarLblCrvBot As String
  Private VarLblCrvMin As String
  Private VarLblCrvSpc As String
  Private VarLblLinBlk As String
  Private VarLblLinVis As String
  Private VarLblLinTop As String
  Private VarLblLinBot As String
  Private VarLblLinMin As String
  Private VarLblLeaCrv As String
  Private VarLblLeaLin As String
  Private VarLblSlpTpl As String
  Private VarLblSclFac As String
  Private VarLblSizUpd As Boolean
  Private VarLblTxtOri As Boolean
  Private VarParIncExt As Boolean
  Private VarPntAttNam As String
  Private VarPntAttDes As String
  Private VarPntAttElv As String
  Private VarPntSymNam As String
  ''' <summary>
  ''' Decimal tolerance is a count of decimal places held as an Integer. No lower or upper bound is
  ''' applied here.
  ''' </summary>
  Private VarPntDecTol As Integer
  Private VarPntPmtDes As Boolean
  Private VarPntPmtElv As Boolean
  Private VarPntSizUpd As Boolean
  Private VarPntTxtFmt As String
  ''' <summary>
  ''' Contour colors are plain Integers. The 1-254 range named in their descriptions is not checked
  ''' by these fields or their setters.
  ''' </summary>
  Private VarSurColMaj As Integer
  Private VarSurColMin As Integer
  Private VarSurDrwCon As Boolean
  Private VarSurDrwInt As Single
  Private VarSurDrwMax As Integer
  Private VarSurDrwBnd As Boolean
  Private VarSurDrwTin As Boolean
  Private VarSurSptFmt As String
  Private VarSurTinMth As String

  ''' <summary>
  ''' The constructor assigns nothing. Every String field starts as Nothing, every Boolean as False
  ''' and every numeric field as 0 until a caller sets it.
  ''' </summary>
  Public Sub New()
  End Sub

#End Region

#Region "Alignment"

  ''' <summary>
  ''' The station format is stored as raw text. Whether it is a usable format string only shows up
  ''' where it is applied, not when it is set.
  ''' </summary>
  <Description("Format string for alignment (and other) station values."), Category("Alignment"), DisplayName("Station Format")> _
  Public Property AliStaFmtValue() As String
    Get
      Return VarAliStaFmt
    End Get
    Set(ByVal value As String)
      VarAliStaFmt = value
    End Set
  End Property

  <Description("Format string for leader based labels."), Category("Alignment"), DisplayName("Sta/Ofs Format")> _
  Public Property AliLeaFmtValue() As String
    Get
      Return VarAliLeaFmt
    End Get
    Set(ByVal value As String)
      VarAliLeaFmt = value
    End Set
  End Property

#End Region

#Region "Displays"


  ''' <summary>
  ''' Boolean settings like this one appear in the grid as a True/False drop-down, so the grid can
  ''' only store one of those two values.
  ''' </summary>
  <Description("Display important drawing warnings."), Category("Display"), DisplayName("Drawing Warnings")> _
  Public Property DisDwgWrnValue() As Boolean
    Get
      Return VarDisDwgWrn
    End Get
    Set(ByVal value As Boolean)
      VarDisDwgWrn = value
    End Set
  End Property

  <Description("Turn off FIELDDISPLAY when generating fields."), Category("Display"), DisplayName("Field Display")> _
   Public Property DisFldOffValue() As Boolean
    Get
      Return VarDisFldOff
    End Get
    Set(ByVal value As Boolean)
      VarDisFldOff = value
    End Set
  End Property


  <Description("Controls visibility of temporary graphic markers."), Category("Display"), DisplayName("Glyth Display")> _
  Public Property DisGlyTogValue() As Boolean
    Get
      Return VarDisGlyTog
    End Get
    Set(ByVal value As Boolean)
      VarDisGlyTog = value
    End Set
  End Property

  <Description("Overrule built-in generation allowing 3dPolylines to display linetypes."), Category("Display"), DisplayName("Polyline3d Ltype")> _
  Public Property DisPlnLtpValue() As Boolean
    Get
      Return VarDisPlnLtp
    End Get
    Set(ByVal value As Boolean)
      VarDisPlnLtp = value
    End Set
  End Property

#End Region

#Region "General"

  ''' <summary>
  ''' The "single space" default in the description is not applied by the constructor. This value
  ''' stays Nothing until something assigns it.
  ''' </summary>
  <Description("Character(s) to use a spacer between bearing letters and numbers (default is single space)."), Category("General"), DisplayName("Bearing Spacer")> _
  Public Property GenBrgSpcValue() As String
    Get
      Return VarGenBrgSpc
    End Get
    Set(ByVal value As String)
      VarGenBrgSpc = value
    End Set
  End Property

  <Description("Automatically update linked objects on change."), Category("General"), DisplayName("Dynamic Update")> _
  Public Property GenDynUpdValue() As Boolean
    Get
      Return VarGenDynUpd
    End Get
    Set(ByVal value As Boolean)
      VarGenDynUpd = value
    End Set
  End Property

  ''' <summary>
  ''' The EditorAttribute adds an ellipsis button in the grid that opens a folder browser and stores
  ''' the chosen path as text. Nothing here checks that the folder exists or contains any blocks.
  ''' </summary>
  <Description("Data folder containing default blocks in various categories."), Category("General"), DisplayName("Data Folder"), EditorAttribute(GetType(FolderNameEditor), GetType(UITypeEditor))> _
  Public Property GenDatFolValue() As String
    Get
      Return VarGenDatFol
    End Get
    Set(ByVal value As String)
      VarGenDatFol = value
    End Set
  End Property

  <Description("Default value for curve approximation tools."), Category("General"), DisplayName("Middle Ordinate")> _
  Public Property GenMidOrdValue() As Double
    Get
      Return VarGenMidOrd
    End Get
    Set(ByVal value As Double)
      VarGenMidOrd = value
    End Set
  End Property

  ''' <summary>
  ''' The folder path is stored only as a string. The point-symbol drop-down further down builds its
  ''' list from MapDefault.GenPntFol, not from this field directly.
  ''' </summary>
  <Description("Folder containing variations on survey point blocks."), Category("General"), DisplayName("Point Folder"), EditorAttribute(GetType(FolderNameEditor), GetType(UITypeEditor))> _
  Public Property GenPntFolValue() As String
    Get
      Return VarGenPntFol
    End Get
    Set(ByVal value As String)
      VarGenPntFol = value
    End Set
  End Property

  ''' <summary>
  ''' Uses the same folder browser editor as the data folder. The path is stored as text without
  ''' checks.
  ''' </summary>
  <Description("Default (root) folder for drawing symbols."), Category("General"), DisplayName("Symbol Folder"), EditorAttribute(GetType(FolderNameEditor), GetType(UITypeEditor))> _
  Public Property GenSymFolValue() As String
    Get
      Return VarGenSymFol
    End Get
    Set(ByVal value As String)
      VarGenSymFol = value
    End Set
  End Property

  <Description("Use azimuths instead of bearings in entry and reports."), Category("General"), DisplayName("Use Azimuths")> _
  Public Property GenUseAziValue() As Boolean
    Get
      Return VarGenUseAzi
    End Get
    Set(ByVal value As Boolean)
      VarGenUseAzi = value
    End Set
  End Property

  ''' <summary>
  ''' Uses the same folder browser editor. The setter accepts any path string, including one that
  ''' does not exist yet.
  ''' </summary>
  <Description("Default folder for downloaded content such as slippy tile images."), Category("General"), DisplayName("Web Folder"), EditorAttribute(GetType(FolderNameEditor), GetType(UITypeEditor))> _
  Public Property GenWebFolValue() As String
    Get
      Return VarGenWebFol
    End Get
    Set(ByVal value As String)
      VarGenWebFol = value
    End Set
  End Property

#End Region

#Region "Geotech"

  <Description("Default block name for boreholes."), Category("Geotech"), DisplayName("Borehole Block")> _
  Public Property GeoBorBlkValue() As String
    Get
      Return VarGeoBorBlk
    End Get
    Set(ByVal value As String)
      VarGeoBorBlk = value
    End Set
  End Property

  <Description("Default layer for new borehole inserts."), Category("Geotech"), DisplayName("Borehole Layer")> _
  Public Property GeoBorLayValue() As String
    Get
      Return VarGeoBorLay
    End Get
    Set(ByVal value As String)
      VarGeoBorLay = value
    End Set
  End Property

  ''' <summary>
  ''' As with the borehole scale field, the grid converts typed text to a Single before this setter
  ''' receives it.
  ''' </summary>
  <Description("Default scale for new borehole inserts."), Category("Geotech"), DisplayName("Borehole Scale")> _
  Public Property GeoBorSclValue() As Single
    Get
      Return VarGeoBorScl
    End Get
    Set(ByVal value As Single)
      VarGeoBorScl = value
    End Set
  End Property

  <Description("Block tag name for borehole identifier."), Category("Geotech"), DisplayName("Borehole TagName")> _
  Public Property GeoBorTagValue() As String
    Get
      Return VarGeoBorTag
    End Get
    Set(ByVal value As String)
      VarGeoBorTag = value
    End Set
  End Property

  ''' <summary>
  ''' The strata file path is a plain String without a file-picker editor, so it is typed in full.
  ''' Its existence is not checked.
  ''' </summary>
  <Description("Default strata definition path + file."), Category("Geotech"), DisplayName("Strata File Name")> _
  Public Property GeoCstFilValue() As String
    Get
      Return VarGeoCstFil
    End Get
    Set(ByVal value As String)
      VarGeoCstFil = value
    End Set
  End Property

#End Region

#Region "HtmlParms"

  ''' <summary>
  ''' HTML colors are kept as strings, not Color values, so no color conversion or validation
  ''' happens. The text is returned exactly as entered.
  ''' </summary>
  <Description("Background color for all html based reports."), Category("HtmlParms"), DisplayName("Background Color")> _
  Public Property HtmBakColValue() As String
    Get
      Return VarHtmBakCol
    End Get
    Set(ByVal value As String)
      VarHtmBakCol = value
    End Set
  End Property

  <Description("Border color for all html based report tables."), Category("HtmlParms"), DisplayName("Border Color")> _
  Public Property HtmBdrColValue() As String
    Get
      Return VarHtmBdrCol
    End Get
    Set(ByVal value As String)
      VarHtmBdrCol = value
    End Set
  End Property

  <Description("Border color for all html based report text."), Category("HtmlParms"), DisplayName("Foreground Color")> _
  Public Property HtmForColValue() As String
    Get
      Return VarHtmForCol
    End Get
    Set(ByVal value As String)
      VarHtmForCol = value
    End Set
  End Property

  <Description("Font name for all html based report text."), Category("HtmlParms"), DisplayName("Font Name")> _
  Public Property HtmFntNamValue() As String
    Get
      Return VarHtmFntNam
    End Get
    Set(ByVal value As String)
      VarHtmFntNam = value
    End Set
  End Property

  ''' <summary>
  ''' Font size is a string, so units or keywords typed into it are kept verbatim.
  ''' </summary>
  <Description("Font size for all html based report text."), Category("HtmlParms"), DisplayName("Font Size")> _
  Public Property HtmFntSizValue() As String
    Get
      Return VarHtmFntSiz
    End Get
    Set(ByVal value As String)
      VarHtmFntSiz = value
    End Set
  End Property

#End Region

#Region "Labels"

  ''' <summary>
  ''' The \P marker stays in the stored string as literal characters; this class does no
  ''' substitution on templates.
  ''' </summary>
  <Description("Template for area labels, use \P for new line."), Category("Labels"), DisplayName("Area Template")> _
  Public Property LblAreTplValue() As String
    Get
      Return VarLblAreTpl
    End Get
    Set(ByVal value As String)
      VarLblAreTpl = value
    End Set
  End Property

  <Description("Template for top line of curve label."), Category("Labels"), DisplayName("Curve Top Line")> _
  Public Property LblCrvTopValue() As String
    Get
      Return VarLblCrvTop
    End Get
    Set(ByVal value As String)
      VarLblCrvTop = value
    End Set
  End Property

  <Description("Template for bottom line of curve label."), Category("Labels"), DisplayName("Curve Bottom Line")> _
  Public Property LblCrvBotValue() As String
    Get
      Return VarLblCrvBot
    End Get
    Set(ByVal value As String)
      VarLblCrvBot = value
    End Set
  End Property

  ''' <summary>
  ''' This length threshold is stored as a String. Any numeric comparison against segment lengths
  ''' requires parsing it first, and text that is not a number is still accepted here.
  ''' </summary>
  <Description("Curved segments less than this length are labeled with tags instead of labels."), Category("Labels"), DisplayName("Curve Minimum")> _
  Public Property LblCrvMinValue() As String
    Get
      Return VarLblCrvMin
    End Get
    Set(ByVal value As String)
      VarLblCrvMin = value
    End Set
  End Property

  ''' <summary>
  ''' The spacing factor is also held as text. A value such as "1.0" is stored as the characters
  ''' typed and is not parsed here.
  ''' </summary>
  <Description("Controls the looseness of characters around curve labels (default = 1.0, smaller number equals tighter text)."), Category("Labels"), DisplayName("Curve Spacing")> _
  Public Property LblCrvSpcValue() As String
    Get
      Return VarLblCrvSpc
    End Get
    Set(ByVal value As String)
      VarLblCrvSpc = value
    End Set
  End Property

  <Description("Block definition to use for linear labels (must reside in the data folder)."), Category("Labels"), DisplayName("Linear Block")> _
  Public Property LblLinBlkValue() As String
    Get
      Return VarLblLinBlk
    End Get
    Set(ByVal value As String)
      VarLblLinBlk = value
    End Set
  End Property

  ''' <summary>
  ''' The visibility parameter name is stored as free text. Nothing here checks it against the block
  ''' named by the linear block setting.
  ''' </summary>
  <Description("Default block visibility parameter (dynamic block must be used)."), Category("Labels"), DisplayName("Linear Visibility")> _
  Public Property LblLinVisValue() As String
    Get
      Return VarLblLinVis
    End Get
    Set(ByVal value As String)
      VarLblLinVis = value
    End Set
  End Property

  <Description("Template for top line of linear label (like direction/distance)."), Category("Labels"), DisplayName("Linear Top Line")> _
  Public Property LblLinTopValue() As String
    Get
      Return VarLblLinTop
    End Get
    Set(ByVal value As String)
      VarLblLinTop = value
    End Set
  End Property

  <Description("Template for bottom line of linear label (like direction/distance)."), Category("Labels"), DisplayName("Linear Bottom Line")> _
  Public Property LblLinBotValue() As String
    Get
      Return VarLblLinBot
    End Get
    Set(ByVal value As String)
      VarLblLinBot = value
    End Set
  End Property

  ''' <summary>
  ''' Like the curve minimum, this length threshold is a String with no numeric check on set.
  ''' </summary>
  <Description("Straight segments less than this length are labeled with tags instead of labels."), Category("Labels"), DisplayName("Linear Minimum")> _
  Public Property LblLinMinValue() As String
    Get
      Return VarLblLinMin
    End Get
    Set(ByVal value As String)
      VarLblLinMin = value
    End Set
  End Property

  <Description("Template for coordinate leader labels, use \P for new line."), Category("Labels"), DisplayName("Leader Coord")> _
  Public Property LblLeaCrdValue() As String
    Get
      Return VarLblLeaCrd
    End Get
    Set(ByVal value As String)
      VarLblLeaCrd = value
    End Set
  End Property

  <Description("Template for leader labels on curve segments, use \P for new line."), Category("Labels"), DisplayName("Leader Curve")> _
  Public Property LblLeaCrvValue() As String
    Get
      Return VarLblLeaCrv
    End Get
    Set(ByVal value As String)
      VarLblLeaCrv = value
    End Set
  End Property

  <Description("Template for leader labels on linear segments, use \P for new line."), Category("Labels"), DisplayName("Leader Linear")> _
  Public Property LblLeaLinValue() As String
    Get
      Return VarLblLeaLin
    End Get
    Set(ByVal value As String)
      VarLblLeaLin = value
    End Set
  End Property

  <Description("Default template for slope labels."), Category("Labels"), DisplayName("Slope Template")> _
  Public Property LblSlpTplValue() As String
    Get
      Return VarLblSlpTpl
    End Get
    Set(ByVal value As String)
      VarLblSlpTpl = value
    End Set
  End Property

  ''' <summary>
  ''' Stored flag only; this setter does not resize anything itself.
  ''' </summary>
  <Description("Resize existing labels when the TextSize variable changes."), Category("Labels"), DisplayName("TextSize Update")> _
  Public Property LblSizUpdValue() As Boolean
    Get
      Return VarLblSizUpd
    End Get
    Set(ByVal value As Boolean)
      VarLblSizUpd = value
    End Set
  End Property

  <Description("Orient labels to text readability (toward east) to avoid upside down labels."), Category("Labels"), DisplayName("Text Orientation")> _
  Public Property LblTxtOriValue() As Boolean
    Get
      Return VarLblTxtOri
    End Get
    Set(ByVal value As Boolean)
      VarLblTxtOri = value
    End Set
  End Property

#End Region

#Region "Parcels"

  <Description("Included extended parcel information in reports."), Category("Parcels"), DisplayName("Include Extended")> _
  Public Property ParIncExtValue() As Boolean
    Get
      Return VarParIncExt
    End Get
    Set(ByVal value As Boolean)
      VarParIncExt = value
    End Set
  End Property

#End Region

#Region "Points"

  ''' <summary>
  ''' The comma-separated tag list is held as one unsplit string. For example, "NAME,PT" is stored
  ''' exactly like that, with any spaces kept.
  ''' </summary>
  <Description("Attribute tags qualifying as point names (separate with commas)."), Category("Points"), DisplayName("Attribute Name Tags")> _
  Public Property PntAttNamValue() As String
    Get
      Return VarPntAttNam
    End Get
    Set(ByVal value As String)
      VarPntAttNam = value
    End Set
  End Property

  <Description("Attribute tags qualifying as point descriptions (separate with commas)."), Category("Points"), DisplayName("Attribute Desc Tags")> _
  Public Property PntAttDesValue() As String
    Get
      Return VarPntAttDes
    End Get
    Set(ByVal value As String)
      VarPntAttDes = value
    End Set
  End Property

  <Description("Attribute tags qualifying as point elevations (separate with commas)."), Category("Points"), DisplayName("Attribute Elev Tags")> _
  Public Property PntAttElvValue() As String
    Get
      Return VarPntAttElv
    End Get
    Set(ByVal value As String)
      VarPntAttElv = value
    End Set
  End Property

  ''' <summary>
  ''' Any Integer is accepted, including zero or a negative number.
  ''' </summary>
  <Description("The number of decimal place rounding for point coordinates to be considered equal."), Category("Points"), DisplayName("Decimal Tolerance")> _
  Public Property PntDecTolValue() As Integer
    Get
      Return VarPntDecTol
    End Get
    Set(ByVal value As Integer)
      VarPntDecTol = value
    End Set
  End Property

  <Description("Prompt for descriptions when creating points (command line tools)."), Category("Points"), DisplayName("Description Prompts")> _
  Public Property PntPmtDesValue() As Boolean
    Get
      Return VarPntPmtDes
    End Get
    Set(ByVal value As Boolean)
      VarPntPmtDes = value
    End Set
  End Property

  <Description("Prompt for elevations when creating points (command line tools)."), Category("Points"), DisplayName("Elevation Prompts")> _
  Public Property PntPmtElvValue() As Boolean
    Get
      Return VarPntPmtElv
    End Get
    Set(ByVal value As Boolean)
      VarPntPmtElv = value
    End Set
  End Property

  ''' <summary>
  ''' The TypeConverter attribute makes the grid fill this property's drop-down from PntSymCls. In
  ''' the grid, the value can only be one of the .dwg file names found at that moment. Code that
  ''' sets the property directly can still store any string.
  ''' </summary>
  <Description("Select the default point block for future placement."), Category("Points"), DisplayName("Point Symbol")> <TypeConverter(GetType(PntSymCls))> _
  Public Property PntSymNamValue() As String
    Get
      Return VarPntSymNam
    End Get
    Set(ByVal value As String)
      VarPntSymNam = value
    End Set
  End Property

  <Description("Resize existing points when the TextSize variable changes."), Category("Points"), DisplayName("TextSize Update")> _
  Public Property PntSizUpdValue() As Boolean
    Get
      Return VarPntSizUpd
    End Get
    Set(ByVal value As Boolean)
      VarPntSizUpd = value
    End Set
  End Property

  <Description("Default format for point file operations such as read."), Category("Points"), DisplayName("Text File Format")> _
  Public Property PntTxtFmtValue() As String
    Get
      Return VarPntTxtFmt
    End Get
    Set(ByVal value As String)
      VarPntTxtFmt = value
    End Set
  End Property

#End Region

#Region "Surface"

  ''' <summary>
  ''' The grid accepts any Integer the text converts to, for example 300 or -1, because the 1-254
  ''' limit is not enforced here.
  ''' </summary>
  <Description("Default color number (1-254) for major contours or major contour layers created."), Category("Surface"), DisplayName("Contour Color (Major)")> _
  Public Property SurColMajValue() As Integer
    Get
      Return VarSurColMaj
    End Get
    Set(ByVal value As Integer)
      VarSurColMaj = value
    End Set
  End Property

  <Description("Default color number (1-254) for minor contours or minor contour layers created."), Category("Surface"), DisplayName("Contour Color (Minor)")> _
  Public Property SurColMinValue() As Integer
    Get
      Return VarSurColMin
    End Get
    Set(ByVal value As Integer)
      VarSurColMin = value
    End Set
  End Property

  <Description("When generating surfaces (stored in drawing), generate bounding corner geometry."), Category("Surface"), DisplayName("Draw Bounding Corners")> _
  Public Property SurDrwBndValue() As Boolean
    Get
      Return VarSurDrwBnd
    End Get
    Set(ByVal value As Boolean)
      VarSurDrwBnd = value
    End Set
  End Property

  <Description("When generating surfaces (stored in drawing), generate tin triangles geometry."), Category("Surface"), DisplayName("Draw TIN Geometry")> _
  Public Property SurDrwTinValue() As Boolean
    Get
      Return VarSurDrwTin
    End Get
    Set(ByVal value As Boolean)
      VarSurDrwTin = value
    End Set
  End Property

  ''' <summary>
  ''' The triangle limit is an unbounded Integer, so zero and negative numbers are stored as given.
  ''' </summary>
  <Description("When generating surfaces (stored in drawing), the maximum number of triangles for SubDMesh."), Category("Surface"), DisplayName("Draw SubDMesh Maximum")> _
  Public Property SurDrwMaxValue() As Integer
    Get
      Return VarSurDrwMax
    End Get
    Set(ByVal value As Integer)
      VarSurDrwMax = value
    End Set
  End Property

  <Description("When generating surfaces (stored in drawing), generate contour geometry."), Category("Surface"), DisplayName("Draw TIN Contours")> _
  Public Property SurDrwConValue() As Boolean
    Get
      Return VarSurDrwCon
    End Get
    Set(ByVal value As Boolean)
      VarSurDrwCon = value
    End Set
  End Property

  ''' <summary>
  ''' The interval is a Single with no check for zero or negative values.
  ''' </summary>
  <Description("When generating contours, the minor interval to use (major = 5x)."), Category("Surface"), DisplayName("Draw Contour Interval")> _
  Public Property SurDrwIntValue() As Single
    Get
      Return VarSurDrwInt
    End Get
    Set(ByVal value As Single)
      VarSurDrwInt = value
    End Set
  End Property

  ''' <summary>
  ''' The format string is stored exactly as typed, including any backslash escapes. It is not
  ''' interpreted at set time.
  ''' </summary>
  <Description("Format string for spot elevations (foot mark must be escaped, use example 0.0\' for feet at one decimal place."), Category("Surface"), DisplayName("Spot Elevation Format")> _
  Public Property SurSptFmtValue() As String
    Get
      Return VarSurSptFmt
    End Get
    Set(ByVal value As String)
      VarSurSptFmt = value
    End Set
  End Property

  ''' <summary>
  ''' Through the grid, only the two entries from TinMthCls can be chosen. A direct assignment in
  ''' code bypasses that list and may store any string.
  ''' </summary>
  <Description("Select the default triangulation method to use."), Category("Surface"), DisplayName("Tin Method")> <TypeConverter(GetType(TinMthCls))> _
  Public Property SurTinMthValue() As String
    Get
      Return VarSurTinMth
    End Get
    Set(ByVal value As String)
      VarSurTinMth = value
    End Set
  End Property

#End Region

#End Region

End Class

#Region "Type Converter"

''' <summary>
''' Supplies the list of point symbol names for the point-symbol property. The list comes from the
''' .dwg files in one folder, and the user is restricted to picking from it.
''' </summary>
Public Class PntSymCls : Inherits StringConverter

  ''' <summary>
  ''' Builds the list each time the grid asks for it, so files added or removed on disk appear the
  ''' next time the drop-down opens. Each full path is cut down to its bare file name. For example,
  ''' a file Ctr.dwg in the folder becomes the entry "Ctr".
  ''' </summary>
  Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
    ' Only the top level of the folder is searched. GetFiles throws if the folder does not exist,
    ' and a three-letter extension pattern like "*.dwg" also matches longer extensions that begin
    ' with "dwg". The order of the returned names comes from GetFiles and is not sorted here.
    Dim Symset() As String = IO.Directory.GetFiles(MapDefault.GenPntFol, "*.dwg")
    ' Overwrites each array slot in place, so the same array that held full paths is what gets
    ' returned.
    For indx As Integer = 0 To Symset.Length - 1
      Symset(indx) = IO.Path.GetFileNameWithoutExtension(Symset(indx))
    Next
    ' An empty folder produces an empty collection, leaving the drop-down with no choices.
    Return New TypeConverter.StandardValuesCollection(Symset)
  End Function

  ''' <summary>
  ''' Returning True tells the grid to show a drop-down for this property instead of a plain text
  ''' box.
  ''' </summary>
  Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Returning True makes the list exclusive, so the grid will not accept typed text outside the
  ''' listed names.
  ''' </summary>
  Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
    Return True
  End Function

End Class

''' <summary>
''' Offers a fixed list of triangulation method names for the Tin Method property and limits the
''' grid to those choices.
''' </summary>
Public Class TinMthCls : Inherits StringConverter

  Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
    ' In VB, Dim Setups(1) sets the upper bound to 1, which gives exactly two slots, indexes 0 and
    ' 1. Adding a third method requires raising that bound and assigning index 2.
    Dim Setups(1) As String
    Setups(0) = "Delaunay"
    Setups(1) = "Dwyer"
    Return New TypeConverter.StandardValuesCollection(Setups)

  End Function

  ''' <summary>
  ''' True switches the grid to a drop-down for this property.
  ''' </summary>
  Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
    Return True
  End Function

  ''' <summary>
  ''' True stops the user from typing a name other than the two listed.
  ''' </summary>
  Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
    Return True
  End Function

End Class

#End Region
