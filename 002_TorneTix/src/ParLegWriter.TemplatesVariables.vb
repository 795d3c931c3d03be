' Part of the ParLegWriter form: fills the KeyWds list with the bracketed placeholders a template
' may use, keeps settings in the shared VarDic and moves them between code defaults, the registry
' and a text file, and handles the formatting toolbar for the SetRtb editor. VariablesInit defines
' every key and, through the runtime type of each default, how later loads parse it. VariablesGet
' overlays registry values on those defaults, VariablesImport overlays a file on what VariablesGet
' produced, and VariablesPut and VariablesExport write VarDic back out. Each load therefore starts
' from VariablesInit's key set, which VariablesGet calls itself.
Imports System.IO
Imports System.Text
Imports DotNetSupp
Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PntDesRec is a Structure, so assigning it copies its two Double fields and its string
    ''' reference rather than sharing one record.
    ''' </summary>
    Private Structure PntDesRec
        Public LocNor As Double
        Public LocEas As Double
        Public DesStr As String
    End Structure
#Region "Global Dictionaries"
#End Region

#Region "Templates"
    ''' <summary>
    ''' Appends one entry per placeholder to KeyWds.Items, each the bracketed token padded with
    ''' spaces and followed by a label; nothing clears the list first, so calling this twice lists
    ''' every token twice.
    ''' </summary>
    Private Sub TemplateCrvCom()
        KeyWds.Items.Add("[AliName]      Alignment Name")
        KeyWds.Items.Add("[AliSide]      Alignment Side (Left/Right)")
        KeyWds.Items.Add("[AliStation]   Alignment Formatted Station")
        KeyWds.Items.Add("[AliOffset]    Alignment Offset Distance")
        KeyWds.Items.Add("[ArcLength]    Arc Length")
        ' The F and M labels describe scaling by 1/0.3048 in opposite directions: 100 times
        ' 1/0.3048 is about 328.08, while 100 divided by 1/0.3048 is 30.48.
        KeyWds.Items.Add("[ArcLengthF]   ArcLength * (1/0.3048)")
        KeyWds.Items.Add("[ArcLengthM]   ArcLength / (1/0.3048)")
        KeyWds.Items.Add("[ArcLengthW]   Arc Length (Words)")
        KeyWds.Items.Add("[BrgCenBeg]    Bearing Radius Point to Begin")
        KeyWds.Items.Add("[BrgBegCen]    Bearing Begin to Radius Point")
        KeyWds.Items.Add("[BrgCenEnd]    Bearing Radius Point to End")
        KeyWds.Items.Add("[BrgBegInt]    Bearing Begin to Intersection (PC>PI)")
        KeyWds.Items.Add("[BrgIntEnd]    Bearing Intersection to End (PI>PC)")
        KeyWds.Items.Add("[CallNum]      Sequential Call Number")
        KeyWds.Items.Add("[CardMaj]      Cardinal Direction (4)")
        KeyWds.Items.Add("[CardMin]      Cardinal Direction (8) ")
        KeyWds.Items.Add("[CenNorth]     Center Point Northing")
        KeyWds.Items.Add("[CenEast]      Center Point Easting")
        KeyWds.Items.Add("[ChordBrg]     Chord Bearing")
        KeyWds.Items.Add("[ChordDis]     Chord Distance")
        KeyWds.Items.Add("[ChordDisF]    ChordDis * (1/0.3048)")
        KeyWds.Items.Add("[ChordDisM]    ChordDis / (1/0.3048)")
        KeyWds.Items.Add("[ChordNor]     Chord North Azimuth")
        KeyWds.Items.Add("[ChordSou]     Chord South Azimuth")
        KeyWds.Items.Add("[ConcDir]      Concave Direction")
        KeyWds.Items.Add("[ConcCardMaj]  Concave Cardinal (4)")
        KeyWds.Items.Add("[ConcCardMin]  Concave Cardinal (8)")
        KeyWds.Items.Add("[External]     External Distance")
        KeyWds.Items.Add("[IntAngle]     Interior Angle")
        KeyWds.Items.Add("[IntNorth]     Intersection Point Northing")
        KeyWds.Items.Add("[IntEast]      Intersection Point Easting")
        KeyWds.Items.Add("[MidOrd]       Middle Ordinate")
        KeyWds.Items.Add("[NorBegCen]    North Azimuth Begin to Radius Point")
        KeyWds.Items.Add("[NorCenEnd]    North Azimuth Radius Point to End")
        KeyWds.Items.Add("[ParName]      Parcel Name")
        KeyWds.Items.Add("[ParDesc]      Parcel Description")
        KeyWds.Items.Add("[PntNorth]     Point North Coordinate")
        KeyWds.Items.Add("[PntEast]      Point East Coordinate")
        KeyWds.Items.Add("[PntDesc]      Point Description")
        KeyWds.Items.Add("[Radius]       Arc Radius")
        KeyWds.Items.Add("[RadiusF]      Radius * (1/0.3048)")
        KeyWds.Items.Add("[RadiusM]      Radius / (1/0.3048)")
        KeyWds.Items.Add("[RadiusW]      Arc Radius (Words)")
        KeyWds.Items.Add("[RevNon]       Reverse / Nothing")
        KeyWds.Items.Add("[SouBegCen]    South Azimuth Begin to Radius Point")
        KeyWds.Items.Add("[SouCenEnd]    South Azimuth Radius Point to End")
        KeyWds.Items.Add("[Tangent]      Tangent Length")
        KeyWds.Items.Add("[TurningLR]    Turning Left/Right")
    End Sub
    ''' <summary>
    ''' [ParName] and [ParDesc] also appear in TemplateCrvCom, so a caller that adds both lists
    ''' shows them twice.
    ''' </summary>
    Private Sub TemplateEndCom()
        KeyWds.Items.Add("[CloNor]       Closure North Difference")
        KeyWds.Items.Add("[CloEas]       Closure East Difference")
        KeyWds.Items.Add("[CloAzi]       Closing Azimuth")
        KeyWds.Items.Add("[CloDis]       Closure Error Distance")
        KeyWds.Items.Add("[CloTot]       Closure Total Distance")
        KeyWds.Items.Add("[CloRat]       Closure Ratio")
        KeyWds.Items.Add("[Date]         Process Date Short Format")
        KeyWds.Items.Add("[DateLong]     Process Date Long Format")
        KeyWds.Items.Add("[DwgName]      Active Drawing Name")
        KeyWds.Items.Add("[DwgPath]      Active Drawing Path")
        KeyWds.Items.Add("[ParName]      Parcel Name")
        KeyWds.Items.Add("[ParDesc]      Parcel Description")
        KeyWds.Items.Add("[Time]         Process Time Short Format")
        KeyWds.Items.Add("[TimeLong]     Process Time Long Format")
    End Sub
#End Region

#Region "Variables"
    ''' <summary>
    ''' Writes each VarDic entry as two lines, the key between asterisks and then the value's text,
    ''' overwriting FilNam in UTF-8; PrcDis with value 2 becomes "*PrcDis*" then "2".
    ''' VariablesImport reads the file back by pairing lines, so each value must stay on one line;
    ''' VariablesGet turns CRLF in string values into spaces for that reason.
    ''' </summary>
    Public Sub VariablesExport(ByVal FilNam As String)
        Using W As New StreamWriter(FilNam, False, System.Text.Encoding.UTF8)
            For Each KvpElm In VarDic
                W.WriteLine("*" + KvpElm.Key + "*")
                W.WriteLine(VarDic(KvpElm.Key))
            Next
            W.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Rebuilds VarDic from the registry, using VariablesInit's defaults both for the set of keys
    ''' and for each value's type.
    ''' </summary>
    Private Sub VariablesGet()
        VarDic.Clear()
        VariablesInit()
        ' VarDic is cleared and refilled below, which a Dictionary does not allow while it is
        ' being enumerated, so the defaults are first copied into RegDic and the loop walks that
        ' copy.
        Dim RegDic As New Dictionary(Of String, Object)
        For Each KvpElm In VarDic
            RegDic.Add(KvpElm.Key, KvpElm.Value)
        Next
        VarDic.Clear()
        For Each KvpElm In RegDic
            ' The cases below expect the part of the runtime type name after its last dot, such as
            ' Int32 from System.Int32.
            Dim ObjTyp As String = GenStrings.SplitLast(RegDic(KvpElm.Key).GetType.ToString, ".")
            ' The default from VariablesInit is passed as the last argument of the registry read
            ' for the same key.
            Dim RegVal As String = GenRegistry.RegGetValue("MapWorks", "LegWrtCfg", KvpElm.Key, RegDic(KvpElm.Key))
            ' Stored templates holding [Azimuth] or [ChordAzi] get [NorAzi] or [ChordNor] instead;
            ' [ChordNor] is the token TemplateCrvCom lists.
            RegVal = RegVal.Replace("[Azimuth]", "[NorAzi]")
            RegVal = RegVal.Replace("[ChordAzi]", "[ChordNor]")
            Select Case ObjTyp
                Case "Boolean"
                    VarDic.Add(KvpElm.Key, GenStrings.ToBoolean(RegVal.Trim))
                Case "Double"
                    VarDic.Add(KvpElm.Key, GenStrings.ToDouble(RegVal.Trim))
                Case "Int32"
                    VarDic.Add(KvpElm.Key, GenStrings.ToInteger(RegVal.Trim))
                Case "String"
                    ' Strings have CRLF replaced by a space so each value stays on one line, as
                    ' VariablesExport's two-lines-per-entry format needs.
                    VarDic.Add(KvpElm.Key, RegVal.Replace(vbCrLf, " "))
                ' BrgSec's default is the Char literal """"c, so its type name is Char and it
                ' lands here, stored as the registry string rather than as a Char.
                Case Else
                    VarDic.Add(KvpElm.Key, RegVal)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Loads settings from a file written by VariablesExport: VariablesGet first fills VarDic with
    ''' every known key and its type, then each key/value line pair in the file overwrites a
    ''' matching key.
    ''' </summary>
    Private Sub VariablesImport(ByVal FilNam As String)
        VariablesGet()
        Dim StrDoc As String = File.ReadAllText(FilNam, System.Text.Encoding.UTF8)
        ' Only CRLF separates lines here; a file that uses bare LF would stay as one long line and
        ' yield no pairs.
        Dim StrPas As String = StrDoc.Replace(vbCrLf, "¦")
        Dim StrShp As New List(Of String)(StrPas.Split(New Char() {"¦"c}))
        ' The loop runs up to Count and relies on the I + 1 check to skip an index with no value
        ' line: "*PrcDis*", "2" and the empty string after the final CRLF give Count 3, so only I
        ' = 0 is processed.
        For I As Integer = 0 To StrShp.Count Step 2
            If I + 1 < StrShp.Count Then
                Dim ElmKey As String = StrShp(I + 0).Trim.Replace("*", "")
                Dim ElmVal As String = StrShp(I + 1)
                ElmVal = ElmVal.Replace("[Azimuth]", "[NorAzi]")
                ElmVal = ElmVal.Replace("[ChordAzi]", "[ChordNor]")
                ' Keys not created by VariablesInit are ignored, so an import can change values
                ' but never add or drop keys.
                If VarDic.ContainsKey(ElmKey) Then
                    ' The target type comes from the value already in VarDic, so a key's type is
                    ' fixed by its VariablesInit default, not by the file's text.
                    Dim ObjTyp As String = GenStrings.SplitLast(VarDic(ElmKey).GetType.ToString, ".")
                    Select Case ObjTyp
                        Case "Boolean"
                            VarDic(ElmKey) = GenStrings.ToBoolean(ElmVal.Trim)
                        Case "Double"
                            VarDic(ElmKey) = GenStrings.ToDouble(ElmVal.Trim)
                        Case "Int32"
                            VarDic(ElmKey) = GenStrings.ToInteger(ElmVal.Trim)
                        Case "String"
                            ElmVal = GenStrings.ReplaceAll(ElmVal, vbCr, "")
                            ElmVal = GenStrings.ReplaceAll(ElmVal, vbLf, "")
                            VarDic(ElmKey) = ElmVal
                        Case Else
                            VarDic(ElmKey) = ElmVal
                    End Select
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears VarDic and adds every known key with its default; the runtime type of each default
    ''' drives parsing in VariablesGet and VariablesImport, so writing DesRad as 5 instead of 5.0
    ''' would switch it from Double to Int32 parsing.
    ''' </summary>
    Private Sub VariablesInit()
        VarDic.Clear()
        ' Templates mix <b> and <i> tags with bracketed tokens from the keyword lists; PasStr
        ' below wraps its tokens in braces instead.
        VarDic.Add("RefBeg", "<b>COMMENCING</b> at a <i>[PntDesc]</i> having coordinates of <b>N:[PntNorth]</b>, <b>E:[PntEast]</b>;")
        VarDic.Add("RefEnd", "which is the <b>POINT OF BEGINNING</b>.")
        VarDic.Add("BndBeg", "Beginning at a <i>[PntDesc]</i> having coordinates of <b>N:[PntNorth]</b>, <b>E:[PntEast]</b>;")
        VarDic.Add("BndEnd", "containing <b>[AreaSF]</b> square feet or <b>[AreaAC]</b> acres.")
        VarDic.Add("CrvTan", "thence in a [CardMin] direction with a tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("CrvCom", "thence in a [CardMin] direction with a compound tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("CrvRev", "thence in a [CardMin] direction with a reverse tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("CrvNon", "thence in a [CardMin] direction with a [RevNon] non-tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("LinSeg", "thence with a bearing of <b>[Bearing]</b> a distance of <b>[Distance]</b> feet to a <i>[PntDesc]</i>;")
        VarDic.Add("Header", "<b>Legal Description</b>")
        VarDic.Add("Footer", "This description was generated on [Date] at [Time], based on geometry in the drawing file [DwgPath][DwgName].")
        VarDic.Add("BrgNor", "N ")
        VarDic.Add("BrgSou", "S ")
        VarDic.Add("BrgEas", " E")
        VarDic.Add("BrgWes", " W")
        VarDic.Add("BrgDeg", "°")
        VarDic.Add("BrgMin", "'")
        VarDic.Add("BrgSec", """"c)
        ' DesCas, DesSrc and RawOpt default to the Integer 0, so every load parses them as Int32
        ' values.
        VarDic.Add("DesCas", 0)
        VarDic.Add("DesRad", 5.0)
        VarDic.Add("DesSrc", 0)
        VarDic.Add("PrcAng", 0)
        VarDic.Add("PrcDis", 2)
        VarDic.Add("PrcCrd", 2)
        VarDic.Add("PrcAr1", 2)
        VarDic.Add("PrcAr2", 3)
        VarDic.Add("UseCom", False)
        VarDic.Add("HunWds", False)
        VarDic.Add("LinBrk", 0)
        VarDic.Add("WrdBrg", False)
        VarDic.Add("WrdDis", False)
        VarDic.Add("WrdCrd", False)
        VarDic.Add("WrdAr1", False)
        VarDic.Add("WrdAr2", False)
        VarDic.Add("RawOpt", 0)
        VarDic.Add("CrdNor", "northerly")
        VarDic.Add("CrdNoe", "northeasterly")
        VarDic.Add("CrdEas", "easterly")
        VarDic.Add("CrdSoe", "southeasterly")
        VarDic.Add("CrdSou", "southerly")
        VarDic.Add("CrdSow", "southwesterly")
        VarDic.Add("CrdWes", "westerly")
        VarDic.Add("CrdNow", "northwesterly")
        VarDic.Add("CrdOvr", False)
        VarDic.Add("EndStr", "the point of beginning.")
        VarDic.Add("PasStr", "(passing through a {PntDesc} at {Distance})")
        VarDic.Add("PoiChk", False)
        VarDic.Add("TanTol", 2.5)
    End Sub

    ''' <summary>
    ''' Writes each VarDic entry to the same registry location VariablesGet reads, passing the value
    ''' object as it is.
    ''' </summary>
    Public Sub VariablesPut()
        For Each KvpElm In VarDic
            GenRegistry.RegPutValue("MapWorks", "LegWrtCfg", KvpElm.Key, VarDic(KvpElm.Key))
        Next
    End Sub
#End Region

#Region "Toolbar Actions"
    ''' <summary>
    ''' If SelectionFont is Nothing, as a RichTextBox reports for a selection spanning mixed fonts,
    ''' the click does nothing. Otherwise the new font carries only Bold or only Regular, so other
    ''' styles are dropped: bold italic text becomes Regular.
    ''' </summary>
    Private Sub TplBld_Click(sender As Object, e As EventArgs) Handles TplBld.Click
        If Not SetRtb.SelectionFont Is Nothing Then
            Dim CurFnt As System.Drawing.Font = SetRtb.SelectionFont
            Dim NewFntSty As System.Drawing.FontStyle
            If SetRtb.SelectionFont.Bold Then
                NewFntSty = Drawing.FontStyle.Regular
            Else
                NewFntSty = Drawing.FontStyle.Bold
            End If
            SetRtb.SelectionFont = New System.Drawing.Font(CurFnt.FontFamily, CurFnt.Size, NewFntSty)
        End If
    End Sub

    ''' <summary>
    ''' Clipboard and history buttons delegate straight to SetRtb's own Copy, Cut, Paste, Redo and
    ''' Undo.
    ''' </summary>
    Private Sub TplCpy_Click(sender As Object, e As EventArgs) Handles TplCpy.Click
        SetRtb.Copy()
    End Sub

    Private Sub TplCut_Click(sender As Object, e As EventArgs) Handles TplCut.Click
        SetRtb.Cut()
    End Sub

    ''' <summary>
    ''' Same pattern for italic: italic bold text becomes Regular, and plain or bold text becomes
    ''' italic only.
    ''' </summary>
    Private Sub TplIta_Click(sender As Object, e As EventArgs) Handles TplIta.Click
        If Not SetRtb.SelectionFont Is Nothing Then
            Dim CurFnt As System.Drawing.Font = SetRtb.SelectionFont
            Dim NewFntSty As System.Drawing.FontStyle
            If SetRtb.SelectionFont.Italic Then
                NewFntSty = Drawing.FontStyle.Regular
            Else
                NewFntSty = Drawing.FontStyle.Italic
            End If
            SetRtb.SelectionFont = New System.Drawing.Font(CurFnt.FontFamily, CurFnt.Size, NewFntSty)
        End If
    End Sub

    Private Sub TplPst_Click(sender As Object, e As EventArgs) Handles TplPst.Click
        SetRtb.Paste()
    End Sub

    Private Sub TplRdo_Click(sender As Object, e As EventArgs) Handles TplRdo.Click
        SetRtb.Redo()
    End Sub

    ''' <summary>
    ''' TplUnd toggles underline by the same rule, replacing the whole style with Underline or
    ''' Regular.
    ''' </summary>
    Private Sub TplUnd_Click(sender As Object, e As EventArgs) Handles TplUnd.Click
        If Not SetRtb.SelectionFont Is Nothing Then
            Dim CurFnt As System.Drawing.Font = SetRtb.SelectionFont
            Dim NewFntSty As System.Drawing.FontStyle
            If SetRtb.SelectionFont.Underline Then
                NewFntSty = Drawing.FontStyle.Regular
            Else
                NewFntSty = Drawing.FontStyle.Underline
            End If
            SetRtb.SelectionFont = New System.Drawing.Font(CurFnt.FontFamily, CurFnt.Size, NewFntSty)
        End If
    End Sub

    ''' <summary>
    ''' Undo goes through TplUdo, while TplUnd above is the underline toggle.
    ''' </summary>
    Private Sub TplUdo_Click(sender As Object, e As EventArgs) Handles TplUdo.Click
        SetRtb.Undo()
    End Sub
#End Region
End Class
