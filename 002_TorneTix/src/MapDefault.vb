Imports DotNetSupp

''' <summary>
''' The mapping settings that the settings dialog (MapSetForm, through a MapSetClass copy) edits and
''' the tools read. Each one is kept in the registry under the application settings section AppSet
''' and read once when the module is first used; a change is stored at once.
''' </summary>
Public Module MapDefault

    ''' <summary>
    ''' Base folder for the default data paths below: the application's own directory plus "\Data",
    ''' with no trailing separator, so each caller appends its own "\Points", "\Symbols", "\Web" or
    ''' "\Strata.xml".
    ''' </summary>
    Private Function AppDataFolder() As String
        Return My.Application.Info.DirectoryPath & "\Data"
    End Function

    ''' <summary>
    ''' Reads one named value from the AppSet section through GenRegistry, which is also handed the
    ''' default. Every field initializer below calls this once, and the result is then converted
    ''' with CStr, CBool, CDbl, CInt or CSng to the property's type.
    ''' </summary>
    Private Function GetSetting(ByVal SetNam As String, ByVal DefVal As Object) As Object
        Dim RegVal As Object = GenRegistry.RegGetValue("MapWorks", AppSet, SetNam, DefVal)
        ' An empty string stands in for "not set" only when the default is not itself a string. A
        ' Boolean default such as True is then returned instead of passing "" to CBool, which
        ' throws InvalidCastException. For a String default such as GenBrgSpc's " ", a stored ""
        ' is kept and returned as "".
        If RegVal Is Nothing OrElse (TypeOf RegVal Is String AndAlso TypeOf DefVal IsNot String AndAlso CStr(RegVal) = "") Then Return DefVal
        Return RegVal
    End Function

    ''' <summary>
    ''' Writes one value back to the same section and name that GetSetting reads. Every property
    ''' setter calls this at once, with no check that the value changed.
    ''' </summary>
    Private Sub PutSetting(ByVal SetNam As String, ByVal SetVal As Object)
        GenRegistry.RegPutValue("MapWorks", AppSet, SetNam, SetVal)
    End Sub
    ''' <summary>
    ''' The default "0+00.00", taken as a .NET custom numeric format, treats the + as a literal. So
    ''' 1234.5 would show as 12+34.50.
    ''' </summary>
    Private VarAliStaFmt As String = CStr(GetSetting("AliStaFmt", "0+00.00"))
    Public Property AliStaFmt() As String
        Get
            Return VarAliStaFmt
        End Get
        Set(ByVal value As String)
            ' The field is assigned before PutSetting runs. If the write throws, the new value
            ' still holds for the rest of the session but is not stored.
            VarAliStaFmt = value
            PutSetting("AliStaFmt", value)
        End Set
    End Property
    ''' <summary>
    ''' In MText, \P starts a new paragraph, so this default and the other leader templates
    ''' containing \P give one line per part.
    ''' </summary>
    Private VarAliLeaFmt As String = CStr(GetSetting("AliLeaFmt", "STA [ST,2]\POFF [OF,2]"))
    Public Property AliLeaFmt() As String
        Get
            Return VarAliLeaFmt
        End Get
        Set(ByVal value As String)
            VarAliLeaFmt = value
            PutSetting("AliLeaFmt", value)
        End Set
    End Property
    ''' <summary>
    ''' This and the other Boolean settings go through CBool. GetSetting's empty-string rule keeps
    ''' an unset or blanked value at its default here, never turning it into a conversion error.
    ''' </summary>
    Private VarDisDwgWrn As Boolean = CBool(GetSetting("DisDwgWrn", True))
    Public Property DisDwgWrn() As Boolean
        Get
            Return VarDisDwgWrn
        End Get
        Set(ByVal value As Boolean)
            VarDisDwgWrn = value
            PutSetting("DisDwgWrn", value)
        End Set
    End Property
    Private VarDisFldOff As Boolean = CBool(GetSetting("DisFldOff", True))
    Public Property DisFldOff() As Boolean
        Get
            Return VarDisFldOff
        End Get
        Set(ByVal value As Boolean)
            VarDisFldOff = value
            PutSetting("DisFldOff", value)
        End Set
    End Property
    Private VarDisGlyTog As Boolean = CBool(GetSetting("DisGlyTog", True))
    Public Property DisGlyTog() As Boolean
        Get
            Return VarDisGlyTog
        End Get
        Set(ByVal value As Boolean)
            VarDisGlyTog = value
            PutSetting("DisGlyTog", value)
        End Set
    End Property
    Private VarDisPlnLtp As Boolean = CBool(GetSetting("DisPlnLtp", False))
    Public Property DisPlnLtp() As Boolean
        Get
            Return VarDisPlnLtp
        End Get
        Set(ByVal value As Boolean)
            VarDisPlnLtp = value
            PutSetting("DisPlnLtp", value)
        End Set
    End Property
    ''' <summary>
    ''' The default is a single space. Because the default is a String, an empty value set through
    ''' the property survives a restart as "" instead of falling back to the space.
    ''' </summary>
    Private VarGenBrgSpc As String = CStr(GetSetting("GenBrgSpc", " "))
    Public Property GenBrgSpc() As String
        Get
            Return VarGenBrgSpc
        End Get
        Set(ByVal value As String)
            VarGenBrgSpc = value
            PutSetting("GenBrgSpc", value)
        End Set
    End Property
    Private VarGenDynUpd As Boolean = CBool(GetSetting("GenDynUpd", True))
    Public Property GenDynUpd() As Boolean
        Get
            Return VarGenDynUpd
        End Get
        Set(ByVal value As Boolean)
            VarGenDynUpd = value
            PutSetting("GenDynUpd", value)
        End Set
    End Property
    ''' <summary>
    ''' The default path comes from AppDataFolder when the module initializes. If a user sets
    ''' another folder, it is stored in full and AppDataFolder no longer matters for this setting.
    ''' </summary>
    Private VarGenDatFol As String = CStr(GetSetting("GenDatFol", AppDataFolder()))
    Public Property GenDatFol() As String
        Get
            Return VarGenDatFol
        End Get
        Set(ByVal value As String)
            VarGenDatFol = value
            PutSetting("GenDatFol", value)
        End Set
    End Property
    ''' <summary>
    ''' A Double default of 0.01. CDbl converts whatever GetSetting returns, and the setter stores
    ''' the value as given with no range check.
    ''' </summary>
    Private VarGenMidOrd As Double = CDbl(GetSetting("GenMidOrd", 0.01))
    Public Property GenMidOrd() As Double
        Get
            Return VarGenMidOrd
        End Get
        Set(ByVal value As Double)
            VarGenMidOrd = value
            PutSetting("GenMidOrd", value)
        End Set
    End Property
    ''' <summary>
    ''' Built from AppDataFolder plus "\Points". This is independent of GenDatFol, so changing
    ''' GenDatFol does not move this folder.
    ''' </summary>
    Private VarGenPntFol As String = CStr(GetSetting("GenPntFol", AppDataFolder() & "\Points"))
    Public Property GenPntFol() As String
        Get
            Return VarGenPntFol
        End Get
        Set(ByVal value As String)
            VarGenPntFol = value
            PutSetting("GenPntFol", value)
        End Set
    End Property
    Private VarGenSymFol As String = CStr(GetSetting("GenSymFol", AppDataFolder() & "\Symbols"))
    Public Property GenSymFol() As String
        Get
            Return VarGenSymFol
        End Get
        Set(ByVal value As String)
            VarGenSymFol = value
            PutSetting("GenSymFol", value)
        End Set
    End Property
    Private VarGenUseAzi As Boolean = CBool(GetSetting("GenUseAzi", False))
    Public Property GenUseAzi() As Boolean
        Get
            Return VarGenUseAzi
        End Get
        Set(ByVal value As Boolean)
            VarGenUseAzi = value
            PutSetting("GenUseAzi", value)
        End Set
    End Property
    Private VarGenWebFol As String = CStr(GetSetting("GenWebFol", AppDataFolder() & "\Web"))
    Public Property GenWebFol() As String
        Get
            Return VarGenWebFol
        End Get
        Set(ByVal value As String)
            VarGenWebFol = value
            PutSetting("GenWebFol", value)
        End Set
    End Property
    ''' <summary>
    ''' The default tile service address ends with "/", so callers can append tile paths straight
    ''' onto it. A user-entered address is stored exactly as typed, with or without that slash.
    ''' </summary>
    Private VarGenTilUrl As String = CStr(GetSetting("GenTilUrl", "http://s3.amazonaws.com/elevation-tiles-prod/terrarium/"))
    Public Property GenTilUrl() As String
        Get
            Return VarGenTilUrl
        End Get
        Set(ByVal value As String)
            VarGenTilUrl = value
            PutSetting("GenTilUrl", value)
        End Set
    End Property
    Private VarGeoBorBlk As String = CStr(GetSetting("GeoBorBlk", "BOREHOLE"))
    Public Property GeoBorBlk() As String
        Get
            Return VarGeoBorBlk
        End Get
        Set(ByVal value As String)
            VarGeoBorBlk = value
            PutSetting("GeoBorBlk", value)
        End Set
    End Property
    Private VarGeoBorLay As String = CStr(GetSetting("GeoBorLay", "GEO-BOREHOLES"))
    Public Property GeoBorLay() As String
        Get
            Return VarGeoBorLay
        End Get
        Set(ByVal value As String)
            VarGeoBorLay = value
            PutSetting("GeoBorLay", value)
        End Set
    End Property
    ''' <summary>
    ''' Single-precision settings use a Single default (1.0F) and CSng. This one and SurDrwInt are
    ''' the only Single values in the module.
    ''' </summary>
    Private VarGeoBorScl As Single = CSng(GetSetting("GeoBorScl", 1.0F))
    Public Property GeoBorScl() As Single
        Get
            Return VarGeoBorScl
        End Get
        Set(ByVal value As Single)
            VarGeoBorScl = value
            PutSetting("GeoBorScl", value)
        End Set
    End Property
    Private VarGeoBorTag As String = CStr(GetSetting("GeoBorTag", "BORENAME"))
    Public Property GeoBorTag() As String
        Get
            Return VarGeoBorTag
        End Get
        Set(ByVal value As String)
            VarGeoBorTag = value
            PutSetting("GeoBorTag", value)
        End Set
    End Property
    ''' <summary>
    ''' The default is a file path, not a folder: AppDataFolder plus "\Strata.xml". Setting it
    ''' stores the full path given.
    ''' </summary>
    Private VarGeoCstFil As String = CStr(GetSetting("GeoCstFil", AppDataFolder() & "\Strata.xml"))
    Public Property GeoCstFil() As String
        Get
            Return VarGeoCstFil
        End Get
        Set(ByVal value As String)
            VarGeoCstFil = value
            PutSetting("GeoCstFil", value)
        End Set
    End Property
    ''' <summary>
    ''' These colour defaults use the HTML "#RRGGBB" hex form, for example "#FFFFFF" for white and
    ''' "#808080" for mid grey. They are kept as plain strings with no check of that form.
    ''' </summary>
    Private VarHtmBakCol As String = CStr(GetSetting("HtmBakCol", "#FFFFFF"))
    Public Property HtmBakCol() As String
        Get
            Return VarHtmBakCol
        End Get
        Set(ByVal value As String)
            VarHtmBakCol = value
            PutSetting("HtmBakCol", value)
        End Set
    End Property
    Private VarHtmBdrCol As String = CStr(GetSetting("HtmBdrCol", "#808080"))
    Public Property HtmBdrCol() As String
        Get
            Return VarHtmBdrCol
        End Get
        Set(ByVal value As String)
            VarHtmBdrCol = value
            PutSetting("HtmBdrCol", value)
        End Set
    End Property
    Private VarHtmForCol As String = CStr(GetSetting("HtmForCol", "#000000"))
    Public Property HtmForCol() As String
        Get
            Return VarHtmForCol
        End Get
        Set(ByVal value As String)
            VarHtmForCol = value
            PutSetting("HtmForCol", value)
        End Set
    End Property
    Private VarHtmFntNam As String = CStr(GetSetting("HtmFntNam", "Arial"))
    Public Property HtmFntNam() As String
        Get
            Return VarHtmFntNam
        End Get
        Set(ByVal value As String)
            VarHtmFntNam = value
            PutSetting("HtmFntNam", value)
        End Set
    End Property
    ''' <summary>
    ''' The font size is kept as the text "2", not a number, so it passes through CStr unchanged.
    ''' Any parsing is left to the code that reads it.
    ''' </summary>
    Private VarHtmFntSiz As String = CStr(GetSetting("HtmFntSiz", "2"))
    Public Property HtmFntSiz() As String
        Get
            Return VarHtmFntSiz
        End Get
        Set(ByVal value As String)
            VarHtmFntSiz = value
            PutSetting("HtmFntSiz", value)
        End Set
    End Property
    ''' <summary>
    ''' Label templates mix literal text with bracketed code-and-number groups, and \P separates
    ''' lines. GetSetting returns them as stored, and an emptied template stays empty because the
    ''' default is a String.
    ''' </summary>
    Private VarLblAreTpl As String = CStr(GetSetting("LblAreTpl", "[AC,0] SQ FT\P[AA,3] AC"))
    Public Property LblAreTpl() As String
        Get
            Return VarLblAreTpl
        End Get
        Set(ByVal value As String)
            VarLblAreTpl = value
            PutSetting("LblAreTpl", value)
        End Set
    End Property
    Private VarLblCrvTop As String = CStr(GetSetting("LblCrvTop", "R=[RL,2] L=[AL,2]"))
    Public Property LblCrvTop() As String
        Get
            Return VarLblCrvTop
        End Get
        Set(ByVal value As String)
            VarLblCrvTop = value
            PutSetting("LblCrvTop", value)
        End Set
    End Property
    Private VarLblCrvBot As String = CStr(GetSetting("LblCrvBot", "D=[DA,0]"))
    Public Property LblCrvBot() As String
        Get
            Return VarLblCrvBot
        End Get
        Set(ByVal value As String)
            VarLblCrvBot = value
            PutSetting("LblCrvBot", value)
        End Set
    End Property
    ''' <summary>
    ''' Like LblCrvSpc and LblLinMin, this numeric-looking limit is held as a String ("5.0"). The
    ''' setter accepts any text, and turning it into a number falls to its readers.
    ''' </summary>
    Private VarLblCrvMin As String = CStr(GetSetting("LblCrvMin", "5.0"))
    Public Property LblCrvMin() As String
        Get
            Return VarLblCrvMin
        End Get
        Set(ByVal value As String)
            VarLblCrvMin = value
            PutSetting("LblCrvMin", value)
        End Set
    End Property
    Private VarLblCrvSpc As String = CStr(GetSetting("LblCrvSpc", "1.0"))
    Public Property LblCrvSpc() As String
        Get
            Return VarLblCrvSpc
        End Get
        Set(ByVal value As String)
            VarLblCrvSpc = value
            PutSetting("LblCrvSpc", value)
        End Set
    End Property
    Private VarLblLinBlk As String = CStr(GetSetting("LblLinBlk", "LabLinBlk"))
    Public Property LblLinBlk() As String
        Get
            Return VarLblLinBlk
        End Get
        Set(ByVal value As String)
            VarLblLinBlk = value
            PutSetting("LblLinBlk", value)
        End Set
    End Property
    Private VarLblLinVis As String = CStr(GetSetting("LblLinVis", "Standard"))
    Public Property LblLinVis() As String
        Get
            Return VarLblLinVis
        End Get
        Set(ByVal value As String)
            VarLblLinVis = value
            PutSetting("LblLinVis", value)
        End Set
    End Property
    ''' <summary>
    ''' The top and bottom line-label templates each hold one bracketed group by default. LblLeaLin
    ''' joins the same two groups with \P for leader labels.
    ''' </summary>
    Private VarLblLinTop As String = CStr(GetSetting("LblLinTop", "[BR,0]"))
    Public Property LblLinTop() As String
        Get
            Return VarLblLinTop
        End Get
        Set(ByVal value As String)
            VarLblLinTop = value
            PutSetting("LblLinTop", value)
        End Set
    End Property
    Private VarLblLinBot As String = CStr(GetSetting("LblLinBot", "[HD,2]"))
    Public Property LblLinBot() As String
        Get
            Return VarLblLinBot
        End Get
        Set(ByVal value As String)
            VarLblLinBot = value
            PutSetting("LblLinBot", value)
        End Set
    End Property
    Private VarLblLinMin As String = CStr(GetSetting("LblLinMin", "5.0"))
    Public Property LblLinMin() As String
        Get
            Return VarLblLinMin
        End Get
        Set(ByVal value As String)
            VarLblLinMin = value
            PutSetting("LblLinMin", value)
        End Set
    End Property
    ''' <summary>
    ''' The default produces two MText lines, one starting "N " and one starting "E ", each followed
    ''' by a bracketed group.
    ''' </summary>
    Private VarLblLeaCrd As String = CStr(GetSetting("LblLeaCrd", "N [NC,2]\PE [EC,2]"))
    Public Property LblLeaCrd() As String
        Get
            Return VarLblLeaCrd
        End Get
        Set(ByVal value As String)
            VarLblLeaCrd = value
            PutSetting("LblLeaCrd", value)
        End Set
    End Property
    Private VarLblLeaCrv As String = CStr(GetSetting("LblLeaCrv", "R=[RL,2]\PL=[AL,2]\PD=[DA,0]"))
    Public Property LblLeaCrv() As String
        Get
            Return VarLblLeaCrv
        End Get
        Set(ByVal value As String)
            VarLblLeaCrv = value
            PutSetting("LblLeaCrv", value)
        End Set
    End Property
    Private VarLblLeaLin As String = CStr(GetSetting("LblLeaLin", "[BR,0]\P[HD,2]"))
    Public Property LblLeaLin() As String
        Get
            Return VarLblLeaLin
        End Get
        Set(ByVal value As String)
            VarLblLeaLin = value
            PutSetting("LblLeaLin", value)
        End Set
    End Property
    ''' <summary>
    ''' The % after the bracket is literal text, so the default yields the bracketed value followed
    ''' by a percent sign.
    ''' </summary>
    Private VarLblSlpTpl As String = CStr(GetSetting("LblSlpTpl", "[PG,2]%"))
    Public Property LblSlpTpl() As String
        Get
            Return VarLblSlpTpl
        End Get
        Set(ByVal value As String)
            VarLblSlpTpl = value
            PutSetting("LblSlpTpl", value)
        End Set
    End Property
    Private VarLblSizUpd As Boolean = CBool(GetSetting("LblSizUpd", False))
    Public Property LblSizUpd() As Boolean
        Get
            Return VarLblSizUpd
        End Get
        Set(ByVal value As Boolean)
            VarLblSizUpd = value
            PutSetting("LblSizUpd", value)
        End Set
    End Property
    Private VarLblTxtOri As Boolean = CBool(GetSetting("LblTxtOri", True))
    Public Property LblTxtOri() As Boolean
        Get
            Return VarLblTxtOri
        End Get
        Set(ByVal value As Boolean)
            VarLblTxtOri = value
            PutSetting("LblTxtOri", value)
        End Set
    End Property
    Private VarParIncExt As Boolean = CBool(GetSetting("ParIncExt", False))
    Public Property ParIncExt() As Boolean
        Get
            Return VarParIncExt
        End Get
        Set(ByVal value As Boolean)
            VarParIncExt = value
            PutSetting("ParIncExt", value)
        End Set
    End Property
    ''' <summary>
    ''' PntAttNam, PntAttDes and PntAttElv each hold a comma-separated list of attribute names. This
    ''' default lists four names, and the other two list three each.
    ''' </summary>
    Private VarPntAttNam As String = CStr(GetSetting("PntAttNam", "POINT,PNT,NAME,NUMBER"))
    Public Property PntAttNam() As String
        Get
            Return VarPntAttNam
        End Get
        Set(ByVal value As String)
            VarPntAttNam = value
            PutSetting("PntAttNam", value)
        End Set
    End Property
    Private VarPntAttDes As String = CStr(GetSetting("PntAttDes", "DESC,DESCRIPTION,CODE"))
    Public Property PntAttDes() As String
        Get
            Return VarPntAttDes
        End Get
        Set(ByVal value As String)
            VarPntAttDes = value
            PutSetting("PntAttDes", value)
        End Set
    End Property
    Private VarPntAttElv As String = CStr(GetSetting("PntAttElv", "ELEV,ELEVATION,Z"))
    Public Property PntAttElv() As String
        Get
            Return VarPntAttElv
        End Get
        Set(ByVal value As String)
            VarPntAttElv = value
            PutSetting("PntAttElv", value)
        End Set
    End Property
    ''' <summary>
    ''' An Integer setting read through CInt, with a default of 3. Like the other Integer settings,
    ''' it is stored as given with no range check.
    ''' </summary>
    Private VarPntDecTol As Integer = CInt(GetSetting("PntDecTol", 3))
    Public Property PntDecTol() As Integer
        Get
            Return VarPntDecTol
        End Get
        Set(ByVal value As Integer)
            VarPntDecTol = value
            PutSetting("PntDecTol", value)
        End Set
    End Property
    Private VarPntPmtDes As Boolean = CBool(GetSetting("PntPmtDes", True))
    Public Property PntPmtDes() As Boolean
        Get
            Return VarPntPmtDes
        End Get
        Set(ByVal value As Boolean)
            VarPntPmtDes = value
            PutSetting("PntPmtDes", value)
        End Set
    End Property
    Private VarPntPmtElv As Boolean = CBool(GetSetting("PntPmtElv", True))
    Public Property PntPmtElv() As Boolean
        Get
            Return VarPntPmtElv
        End Get
        Set(ByVal value As Boolean)
            VarPntPmtElv = value
            PutSetting("PntPmtElv", value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False, read once like the others, and written through PutSetting by its setter
    ''' in the same way.
    ''' </summary>
    Private VarPntUseNam As Boolean = CBool(GetSetting("PntUseNam", False))
    ''' <summary>
    ''' Use the point name where a point carries no description (not on the settings dialog).
    ''' </summary>
    Public Property PntUseNam() As Boolean
        Get
            Return VarPntUseNam
        End Get
        Set(ByVal value As Boolean)
            VarPntUseNam = value
            PutSetting("PntUseNam", value)
        End Set
    End Property
    ''' <summary>
    ''' The default symbol name is "MWPOINT". It is kept as given, with no change of case.
    ''' </summary>
    Private VarPntSymNam As String = CStr(GetSetting("PntSymNam", "MWPOINT"))
    Public Property PntSymNam() As String
        Get
            Return VarPntSymNam
        End Get
        Set(ByVal value As String)
            VarPntSymNam = value
            PutSetting("PntSymNam", value)
        End Set
    End Property
    Private VarPntSizUpd As Boolean = CBool(GetSetting("PntSizUpd", False))
    Public Property PntSizUpd() As Boolean
        Get
            Return VarPntSizUpd
        End Get
        Set(ByVal value As Boolean)
            VarPntSizUpd = value
            PutSetting("PntSizUpd", value)
        End Set
    End Property
    ''' <summary>
    ''' This default is descriptive text rather than a code. Any value set here must match whatever
    ''' text the readers of this setting compare against.
    ''' </summary>
    Private VarPntTxtFmt As String = CStr(GetSetting("PntTxtFmt", "PNEZD (comma delimited)"))
    Public Property PntTxtFmt() As String
        Get
            Return VarPntTxtFmt
        End Get
        Set(ByVal value As String)
            VarPntTxtFmt = value
            PutSetting("PntTxtFmt", value)
        End Set
    End Property
    ''' <summary>
    ''' SurColMaj and SurColMin are Integers with defaults 1 and 8. They are converted with CInt and
    ''' stored as given.
    ''' </summary>
    Private VarSurColMaj As Integer = CInt(GetSetting("SurColMaj", 1))
    Public Property SurColMaj() As Integer
        Get
            Return VarSurColMaj
        End Get
        Set(ByVal value As Integer)
            VarSurColMaj = value
            PutSetting("SurColMaj", value)
        End Set
    End Property
    Private VarSurColMin As Integer = CInt(GetSetting("SurColMin", 8))
    Public Property SurColMin() As Integer
        Get
            Return VarSurColMin
        End Get
        Set(ByVal value As Integer)
            VarSurColMin = value
            PutSetting("SurColMin", value)
        End Set
    End Property
    Private VarSurDrwBnd As Boolean = CBool(GetSetting("SurDrwBnd", True))
    Public Property SurDrwBnd() As Boolean
        Get
            Return VarSurDrwBnd
        End Get
        Set(ByVal value As Boolean)
            VarSurDrwBnd = value
            PutSetting("SurDrwBnd", value)
        End Set
    End Property
    Private VarSurDrwTin As Boolean = CBool(GetSetting("SurDrwTin", True))
    Public Property SurDrwTin() As Boolean
        Get
            Return VarSurDrwTin
        End Get
        Set(ByVal value As Boolean)
            VarSurDrwTin = value
            PutSetting("SurDrwTin", value)
        End Set
    End Property
    ''' <summary>
    ''' An Integer upper count with a default of 100000. A value beyond Integer range in the store
    ''' would fail in CInt when the module initializes.
    ''' </summary>
    Private VarSurDrwMax As Integer = CInt(GetSetting("SurDrwMax", 100000))
    Public Property SurDrwMax() As Integer
        Get
            Return VarSurDrwMax
        End Get
        Set(ByVal value As Integer)
            VarSurDrwMax = value
            PutSetting("SurDrwMax", value)
        End Set
    End Property
    Private VarSurDrwCon As Boolean = CBool(GetSetting("SurDrwCon", False))
    Public Property SurDrwCon() As Boolean
        Get
            Return VarSurDrwCon
        End Get
        Set(ByVal value As Boolean)
            VarSurDrwCon = value
            PutSetting("SurDrwCon", value)
        End Set
    End Property
    ''' <summary>
    ''' A Single with a default of 1.0F. Zero or a negative value set through the property is stored
    ''' unchanged.
    ''' </summary>
    Private VarSurDrwInt As Single = CSng(GetSetting("SurDrwInt", 1.0F))
    Public Property SurDrwInt() As Single
        Get
            Return VarSurDrwInt
        End Get
        Set(ByVal value As Single)
            VarSurDrwInt = value
            PutSetting("SurDrwInt", value)
        End Set
    End Property
    ''' <summary>
    ''' As a .NET numeric format, "0.00" always shows two decimals, so 12.3 becomes "12.30" and 7
    ''' becomes "7.00".
    ''' </summary>
    Private VarSurSptFmt As String = CStr(GetSetting("SurSptFmt", "0.00"))
    Public Property SurSptFmt() As String
        Get
            Return VarSurSptFmt
        End Get
        Set(ByVal value As String)
            VarSurSptFmt = value
            PutSetting("SurSptFmt", value)
        End Set
    End Property
    ''' <summary>
    ''' The method is held as the name "Delaunay" in text. Any other string set here is stored
    ''' unchanged, and matching it is left to the code that reads it.
    ''' </summary>
    Private VarSurTinMth As String = CStr(GetSetting("SurTinMth", "Delaunay"))
    Public Property SurTinMth() As String
        Get
            Return VarSurTinMth
        End Get
        Set(ByVal value As String)
            VarSurTinMth = value
            PutSetting("SurTinMth", value)
        End Set
    End Property

End Module
