' Builds AutoCAD linetypes in the active drawing from a dialog that has two modes. In symbol mode,
' each checked key in SymLst is looked up in LtpDic, whose ¦-separated value gives the character,
' font name, preview size, bold flag, dash size and offset. A text style for that font is added if
' it is missing, and a three-segment linetype carrying the character is created. In text mode, the
' typed string becomes a two-segment linetype drawn with the style chosen in TxtSty. MainForm_Load
' must run first: it fills TxtSty and LtpDic, lists the keys in SymLst, then clears IsInit so
' LtypeDoGray can enable the controls for the chosen mode.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class GenLtpMan

    ''' <summary>
    ''' Starts True so LtypeDoGray ignores the CheckedChanged events raised while the form is being
    ''' built. MainForm_Load sets it False only after both lists are filled, then calls LtypeDoGray
    ''' once itself.
    ''' </summary>
    Dim IsInit As Boolean = True

    ''' <summary>
    ''' Its only use is as the key passed to ShowHelp from ShoHlp_Click.
    ''' </summary>
    Dim ObjKey As String = "GenLtpMan"

    ''' <summary>
    ''' Maps each name shown in SymLst to a ¦-separated record of six fields. Field 0 is the
    ''' character (an "&amp;H" code, a "U+" code point or a literal), field 1 the font name, field 2
    ''' the preview point size, field 3 "B" for a bold preview, field 4 the dash size and field 5
    ''' the vertical offset. Both Accept_Click and LtpLst_SelectedIndexChanged read these fields by
    ''' position, so their order must not change.
    ''' </summary>
    Dim LtpDic As New Dictionary(Of String, String)
    'The Windows Environment Dir
    Dim WinDir As String = System.Environment.GetEnvironmentVariable("WINDIR")

#Region "Events"

    ''' <summary>
    ''' Writes the chosen linetypes into the active drawing inside one transaction, then either
    ''' shows the single error message gathered or closes the dialog. The transaction is committed
    ''' in every branch, but the error branches add no records, so committing them leaves the
    ''' drawing as it was.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim ErrMsg As String = String.Empty
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            'Open Or Create The LineType Table As Write
            Dim ActLtpTbl As LinetypeTable = CType(AcTrans.GetObject(ActDbs.LinetypeTableId, OpenMode.ForWrite), LinetypeTable)
            ' Opened for write in both modes because symbol mode may add a style for a symbol's
            ' font; text mode only reads from it.
            Dim ActTxsTbl As TextStyleTable = CType(AcTrans.GetObject(ActDbs.TextStyleTableId, OpenMode.ForWrite), TextStyleTable)

            If UseSym.Checked = True Then       'USING SYMBOLS

                ' With nothing checked, no progress display is started, and ErrMsg keeps the
                ' dialog open.
                If SymLst.CheckedItems.Count > 0 Then

                    'Create The LineTypes
                    ProgressInit(ActEdt, "Creating: ", SymLst.CheckedItems.Count)
                    ' Each checked key is handled independently, so one already in the drawing
                    ' does not stop the others from being created.
                    For Each LtpKey As String In SymLst.CheckedItems

                        ' An existing linetype with the same name is left exactly as it is, not
                        ' updated from LtpDic.
                        If ActLtpTbl.Has(LtpKey) = False Then   'skip types already in the drawing
                            ' The key always exists here because SymLst is filled only from
                            ' LtpDic's keys in MainForm_Load.
                            Dim LtpVal As String = LtpDic.Item(LtpKey)
                            ' Splits the record into its six fields. A record with fewer fields
                            ' would make the positional Item calls below throw.
                            Dim LtpLst As New List(Of String)(LtpVal.Split("¦"))

                            ' Removes spaces and uppercases the font name so it serves both as the
                            ' text style name and as the Select Case key below; for example "Abc
                            ' 2" becomes "ABC2".
                            Dim SymNme As String = LtpLst.Item(1).ToUpper.Replace(" ", "") 'WINGDINGS
                            Dim SymPth As String = LtpLst.Item(1)                               'Wingdings
                            ' Val reads the leading number, so "-0.10" gives -0.10. A negative
                            ' value makes segments 1 and 2 gaps, and the same value also sets the
                            ' symbol's x offset.
                            Dim SymSiz As Double = Val(LtpLst.Item(4)) 'Dims Dash
                            Dim SymOfs As Double = Val(LtpLst.Item(5)) 'Offset
                            Dim SymChr As String = "" 'The Symbol Character
                            ' Decodes field 0 the same way LtpLst_SelectedIndexChanged does, so
                            ' the preview and the linetype show the same character; keep the two
                            ' in step. An "&H" field is passed whole to CInt. A "U+" field keeps
                            ' exactly the four characters after the prefix, so "U+221E" becomes
                            ' "&H221E" before CInt. Anything else is used as typed.
                            If LtpLst.Item(0).StartsWith("&H") Then
                                SymChr = ChrW(CInt(LtpLst.Item(0)))
                            ElseIf LtpLst.Item(0).StartsWith("U+") Then
                                SymChr = ChrW(CInt("&H" & LtpLst.Item(0).Substring(2, 4)))
                            Else
                                SymChr = LtpLst.Item(0)
                            End If

                            'Add A Style If The Symbol font is Not In The file
                            If ActTxsTbl.Has(SymNme) = False Then
                                ' Maps each font name used in LtpDic to its file name. A name not
                                ' listed in these cases would leave FilNme empty, and the path
                                ' would then end at the Fonts folder itself.
                                Dim FilNme As String = "" 'The true Windows File name
                                Select Case SymNme
                                    Case "ROMANS" : FilNme = "ROMANS__.TTF"
                                    Case "SYMBOL" : FilNme = "SYMBOL.TTF"
                                    Case "WEBDINGS" : FilNme = "WEBDINGS.TTF"
                                    Case "WINGDINGS" : FilNme = "WINGDING.TTF"
                                    Case "WINGDINGS2" : FilNme = "WINGDNG2.TTF"
                                    Case "WINGDINGS3" : FilNme = "WINGDNG3.TTF"
                                End Select
                                ' Built from WINDIR, read once when the form is created, with the
                                ' file name lowercased.
                                Dim FilPth As String = WinDir & "\Fonts\" & FilNme.ToLower

                                'Checks IF The font file exists In the Windows > Fonts Folder
                                If Not IO.File.Exists(FilPth) Then
                                    ' A missing file only produces a warning. The text style is
                                    ' still created below, pointing at that path.
                                    MsgBox("Font File [" & FilPth & "] Missing", MsgBoxStyle.Exclamation, Me.Text)
                                End If

                                'Create The New TextStyleTableRecord
                                Dim NewTxtSty As New TextStyleTableRecord
                                ' Naming the style SymNme lets the later ActTxsTbl.Item(SymNme)
                                ' lookup find it. It also makes the Has check for the next symbol
                                ' in the same font succeed, so each font's style is created at
                                ' most once per drawing.
                                NewTxtSty.Name = SymNme
                                ' The record is added to the table first, its FileName is set
                                ' afterwards, and AddNewlyCreatedDBObject must follow so the
                                ' transaction takes ownership and commits the new record.
                                ActTxsTbl.Add(NewTxtSty)
                                NewTxtSty.FileName = FilPth
                                AcTrans.AddNewlyCreatedDBObject(NewTxtSty, True)
                            End If

                            ' Accumulates the absolute length of all three segments; with a dash
                            ' size of -0.10 it ends at 0.5 + 0.10 + 0.10 = 0.70, which becomes
                            ' PatternLength.
                            Dim TxtLen As Double = 0                    'Used to Figure The Pattern Length

                            'Create The New LinetypeTableRecord
                            Dim NewLnTyp As New LinetypeTableRecord
                            ' The LtpDic key is used unchanged as the linetype name, which is also
                            ' the name the Has check above tests.
                            NewLnTyp.Name = LtpKey
                            NewLnTyp.AsciiDescription = LtpKey & "Linetype ---- " & LtpKey & " ----"
                            ' Three segments: a 0.5 drawn dash, a gap holding the symbol, and a
                            ' trailing gap of the same size.
                            NewLnTyp.NumDashes = 3

                            NewLnTyp.SetDashLengthAt(0, 0.5)                                    'Line Portion
                            TxtLen += 0.5

                            ' With the table's negative dash sizes this segment is a gap, and the
                            ' symbol is placed in it.
                            NewLnTyp.SetDashLengthAt(1, SymSiz)                                 'Text Portion
                            TxtLen += Math.Abs(SymSiz)
                            NewLnTyp.SetShapeNumberAt(1, 0)                                     'Shape Number
                            ' x is half the dash size and y comes from field 5; for example, -0.10
                            ' and -0.05 give an offset of (-0.05, -0.05).
                            NewLnTyp.SetShapeOffsetAt(1, New Vector2d(SymSiz / 2, SymOfs))      'x=Centers the Symbol in the Dash Section; y=Offsets the Symbol Anchor
                            ' Every symbol uses the same fixed scale, whatever its preview size in
                            ' field 2.
                            NewLnTyp.SetShapeScaleAt(1, 0.1)                                    'Character Scale
                            NewLnTyp.SetShapeIsUcsOrientedAt(1, False)                          'Locked Orientation
                            NewLnTyp.SetShapeRotationAt(1, 0)                                   'Rotation
                            ' Finds the style either already present in the drawing or just added
                            ' above within this transaction.
                            NewLnTyp.SetShapeStyleAt(1, ActTxsTbl.Item(SymNme))                 'The Text Style(font)
                            NewLnTyp.SetTextAt(1, SymChr)                                       'The String that represents the Text

                            ' Repeats the dash size so the space after the symbol matches the
                            ' space that holds it.
                            NewLnTyp.SetDashLengthAt(2, SymSiz)                                 'Trailing Space
                            TxtLen += Math.Abs(SymSiz)
                            ' Must equal the summed segment lengths, so any change to a
                            ' SetDashLengthAt value above needs a matching change to TxtLen.
                            NewLnTyp.PatternLength = TxtLen

                            ActLtpTbl.Add(NewLnTyp)
                            AcTrans.AddNewlyCreatedDBObject(NewLnTyp, True)
                        End If

                        ' Runs for skipped keys as well, so the progress display reaches the count
                        ' passed to ProgressInit.
                        ProgressBump(ActEdt)
                    Next LtpKey

                    ' Stops the progress display after every checked key has been handled, whether
                    ' it was created or skipped.
                    ProgressStop(ActEdt)
                Else
                    ErrMsg = "No Linetypes Checked"
                End If

            Else                                'USING TEXT

                ' The trimmed text decides whether anything was typed, but the untrimmed
                ' TxtStr.Text is what gets stored, drawn and measured below, so leading and
                ' trailing spaces count toward the length.
                If GenStrings.IsValid(TxtStr.Text.Trim) = True Then
                    ' Slashes are spelled out as FS and BS before RepairSymbolName adjusts any
                    ' characters not valid in a symbol name, so "A/B" becomes "AFSB".
                    Dim LtpNme As String = SymbolUtilityServices.RepairSymbolName(TxtStr.Text.Trim.Replace("/", "FS").Replace("\", "BS"), False)
                    ' An existing linetype of the same name is never overwritten; the error
                    ' message keeps the dialog open instead.
                    If ActLtpTbl.Has(LtpNme) = False Then

                        'Create The New LinetypeTableRecord
                        Dim NewLnTyp As New LinetypeTableRecord
                        NewLnTyp.Name = LtpNme
                        ' The raw text, not the repaired name, is kept as the description.
                        NewLnTyp.Comments = TxtStr.Text
                        ' Two segments: a 3.0 drawn dash that carries the text, followed by a gap
                        ' sized to fit the text.
                        NewLnTyp.NumDashes = 2
                        NewLnTyp.SetDashLengthAt(0, 3.0)  'The Normal Length
                        ' The gap grows by 0.185 per character, so a 4-character string gives
                        ' -0.74.
                        NewLnTyp.SetDashLengthAt(1, -0.185 * TxtStr.Text.Length)  'The Text
                        ' The text is attached to segment 0, the drawn dash, at scale 0.125 with
                        ' the offset set below.
                        NewLnTyp.SetTextAt(0, TxtStr.Text)
                        NewLnTyp.SetShapeScaleAt(0, 0.125)
                        ' Looks up the style chosen in TxtSty by name; only its ObjectId is used
                        ' afterwards.
                        Dim AcTxsTbx As TextStyleTableRecord = CType(ActTxsTbl.Item(TxtSty.Text).GetObject(OpenMode.ForRead), TextStyleTableRecord)
                        NewLnTyp.SetShapeStyleAt(0, AcTxsTbx.ObjectId)
                        NewLnTyp.SetShapeOffsetAt(0, New Vector2d(0.1, -0.03125))
                        ' Must stay equal to the absolute sum of the two segments; for 4
                        ' characters that is 3.0 + 0.74 = 3.74.
                        NewLnTyp.PatternLength = 3.0 + 0.185 * TxtStr.Text.Length

                        ActLtpTbl.Add(NewLnTyp)
                        AcTrans.AddNewlyCreatedDBObject(NewLnTyp, True)
                    Else
                        ErrMsg = "Text Linetype Exists"
                    End If
                Else
                    ErrMsg = "No Text Specified"
                End If

            End If

            ' Reached in every path. The error paths arrive here without having added any records.
            AcTrans.Commit()
        End Using

        ' Any message keeps the dialog open so the input can be corrected; an empty message means
        ' the work is done and the form closes.
        If GenStrings.IsValid(ErrMsg) = True Then
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Me.Text)
        Else
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Closes without starting a transaction, so the drawing is left untouched.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Previews the selected symbol in PreLbl, using the font named in field 1 at the point size in
    ''' field 2. SymLst.Text is the selected key, and SymLst holds only LtpDic keys, so the lookup
    ''' finds a record.
    ''' </summary>
    Private Sub LtpLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SymLst.SelectedIndexChanged
        Dim LtpStr As String = LtpDic.Item(SymLst.Text)
        Dim LtpLst As New List(Of String)(LtpStr.Split("¦"))
        ' Any value other than "B" gives a regular-weight preview.
        If LtpLst.Item(3) = "B" Then
            PreLbl.Font = New Font(LtpLst.Item(1), CInt(LtpLst.Item(2)), FontStyle.Bold)
        Else
            PreLbl.Font = New Font(LtpLst.Item(1), CInt(LtpLst.Item(2)), FontStyle.Regular)
        End If


        ' Same character decoding as in Accept_Click; keep both in step so the preview matches the
        ' created linetype.
        If LtpLst.Item(0).StartsWith("&H") Then
            PreLbl.Text = ChrW(CInt(LtpLst.Item(0)))
        ElseIf LtpLst.Item(0).StartsWith("U+") Then
            PreLbl.Text = ChrW(CInt("&H" & LtpLst.Item(0).Substring(2, 4)))
        Else
            PreLbl.Text = LtpLst.Item(0)
        End If

    End Sub

    ''' <summary>
    ''' Prepares the dialog: applies the dark theme when the editor uses one, fills TxtSty from the
    ''' drawing and LtpDic from the table below, lists the keys in SymLst, and only then ends
    ''' initialization.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) = True Then GenForms.SetDark(Me, AppUseBlu)

        'Sets The Title
        If System.Diagnostics.Debugger.IsAttached = False Then
            ' The title prefix is added only when no debugger is attached.
            Me.Text = "MapWorks " & Me.Text
        End If

        'Reads The TextStyleTable For Valid Symbol Font Names
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
            ' Read through the transaction started on the line above.
            Dim AcTxsTbl As TextStyleTable = CType(ActDbs.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)

            For Each AcObjeTdx As ObjectId In AcTxsTbl
                Dim AcTxsTbx As TextStyleTableRecord = CType(AcTrans.GetObject(AcObjeTdx, OpenMode.ForRead), TextStyleTableRecord)
                ' Skips erased styles, shape-file styles and styles dependent on an external
                ' reference, so only styles defined in this drawing and backed by text fonts are
                ' offered.
                If AcTxsTbx.IsErased = False AndAlso AcTxsTbx.IsShapeFile = False AndAlso AcTxsTbx.IsDependent = False Then
                    ' Names are listed in uppercase.
                    TxtSty.Items.Add(AcTxsTbx.Name.ToUpper)
                End If
            Next AcObjeTdx
        End Using
        ' Set as text rather than by selecting an item, so it does not need to match the uppercase
        ' entries in the list.
        TxtSty.Text = "Standard"                       'Sets The Text Style To Use

        'Adds All Of The Unicode Characters And Dims
        LtpDic.Add("Airplane", "&H0x51¦Wingdings¦14¦R¦-0.10¦-0.05")
        ' Each key must be unique because Dictionary.Add throws on a duplicate. Every value
        ' follows the six-field layout described at LtpDic, and entries sharing a font mostly
        ' share the same dash size and offset.
        LtpDic.Add("ArrowBoldL", "&H0xC5¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowBoldR", "&H0xC6¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowBoldU", "&H0xC7¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowBoldD", "&H0xC8¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowClockF", "&H0x50¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowClockR", "&H0x51¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowDotL", "&H0x33¦Wingdings 3¦16¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowDotR", "&H0x34¦Wingdings 3¦16¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowDotU", "&H0x35¦Wingdings 3¦16¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowDotD", "&H0x36¦Wingdings 3¦16¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowDoubleL", "&H0x37¦Webdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowDoubleR", "&H0x38¦Webdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowFlaredL", "&H0xB9¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowFlaredR", "&H0xBA¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowFlaredU", "&H0xBB¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowFlaredD", "&H0xBC¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowHeavyL1", "&H0xB1¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowHeavyL2", "&H0xB2¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowHeavyR1", "&H0xB3¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowHeavyR2", "&H0xB4¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowHollowL", "&H0x76¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowHollowR", "&H0x77¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowHollowU", "&H0x72¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowHollowD", "&H0x73¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowOutlineL", "&H0xEF¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowOutlineR", "&H0xF0¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowOutlineU", "&H0xF1¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowOutlineD", "&H0xF2¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowOutlineLR", "&H0xF3¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowOutlineUD", "&H0xF4¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowOutlineUL", "&H0xF5¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowOutlineUR", "&H0xF6¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowOutlineDL", "&H0xF7¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowOutlineDR", "&H0xF8¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRibbonDL", "&H0xC3¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRibbonDR", "&H0xC4¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRibbonUL", "&H0xC5¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRibbonUR", "&H0xC6¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRibbonLU", "&H0xC7¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRibbonRU", "&H0xC8¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRibbonLD", "&H0xC9¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRibbonRD", "&H0xCA¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRoundL", "&H0xDB¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRoundR", "&H0xDC¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRoundU", "&H0xDD¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowRoundD", "&H0xDE¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowShadowL", "&H0x5A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowShadowR", "&H0x5B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSharpL", "&H0xD7¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSharpR", "&H0xD8¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSharpU", "&H0xD9¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSharpD", "&H0xDA¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidL1", "&H0x7C¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidL2", "&H0x83¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidL3", "&H0x74¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidR1", "&H0x7D¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidR2", "&H0x84¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidR3", "&H0x75¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidU1", "&H0x7E¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidU2", "&H0x81¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidU3", "&H0x70¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidD1", "&H0x80¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidD2", "&H0x82¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowSolidD3", "&H0x71¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowStopL", "&H0x29¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowStopR", "&H0x2A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowStopU", "&H0x2B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowStopD", "&H0x2C¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowStubbyL", "&H0xB5¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowStubbyR", "&H0xB6¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowStubbyU", "&H0xB7¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowStubbyD", "&H0xB8¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThinL", "&H0xDF¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThinR", "&H0xE0¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThinU", "&H0xE1¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThinD", "&H0xE2¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThinUL", "&H0xE3¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThinUR", "&H0xE4¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThinDL", "&H0xE5¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThinDR", "&H0xE6¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThickL", "&H0xE7¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThickR", "&H0xE8¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThickU", "&H0xE9¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThickD", "&H0xEA¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThickUL", "&H0xEB¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThickUR", "&H0xEC¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThickDL", "&H0xED¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowThickDR", "&H0xEE¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowTwinL", "&H0x48¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowTwinR", "&H0x49¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowTwinU", "&H0x4A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowTwinD", "&H0x4B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowTwinLR", "&H0x44¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowTwinUD", "&H0x45¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowU1", "&H0x4C¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowU2", "&H0x4D¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowU3", "&H0x4E¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ArrowU4", "&H0x4F¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Asterick5A", "&H0xD4¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick5B", "&H0xD5¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick5C", "&H0xD6¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick5D", "&H0xD7¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick5E", "&H0xD8¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick5F", "&H0xD9¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick6A", "&H0xDA¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick6B", "&H0xDB¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick6C", "&H0xDC¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick6D", "&H0xDD¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick6E", "&H0xDE¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick6F", "&H0xDF¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick8A", "&H0xE0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick8B", "&H0xE1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick8C", "&H0xE2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick8D", "&H0xE3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Asterick8E", "&H0xE4¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("AsterickTri", "&H0xF9¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("BicyclePath", "&H0x62¦Webdings¦20¦R¦-0.12¦-0.03")
        LtpDic.Add("Bomb", "&H0x4D¦Wingdings¦14¦R¦-0.10¦-0.05")
        ' "U+" entries carry exactly four hex digits after the prefix, as the Substring(2, 4)
        ' calls expect.
        LtpDic.Add("BoundaryLine", "U+E100¦Romans¦12¦B¦-0.10¦-0.05")
        LtpDic.Add("BoxCross1", "&H0x78¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("BoxCross2", "&H0xD5¦Wingdings¦14¦R¦-0.12¦-0.05")
        LtpDic.Add("BoxCross3", "&H0xD6¦Wingdings¦14¦R¦-0.12¦-0.05")
        LtpDic.Add("BoxCheck0", "&H0xFD¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("BoxCheck1", "&H0xFE¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Bullet", "&H0xB7¦Symbol¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Centerline", "U+2104¦Romans¦12¦B¦-0.10¦-0.05")
        LtpDic.Add("Checkmark", "&H0xFC¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("CircleThin", "&H0xA1¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("CircleMed", "&H0xA2¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("CircleThick", "&H0xA3¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("CircleBullet1", "&H0xA4¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("CircleBullet2", "&H0xA5¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("CircleCross1", "&H0x55¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("CircleCross2", "&H0x56¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("CircleDot", "&H0x9D¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("CirclePlus1", "&H0xC5¦Symbol¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("CirclePlus2", "&H0xB1¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("CircleSlash1", "&H0x57¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("CircleSlash2", "&H0x58¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("CircleSquare1", "&H0x80¦Wingdings 2¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("CircleStar", "&H0xB5¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock1", "&H0xB7¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock2", "&H0xB8¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock3", "&H0xB9¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock4", "&H0xBA¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock5", "&H0xBB¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock6", "&H0xBC¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock7", "&H0xBD¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock8", "&H0xBE¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock9", "&H0xBF¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock10", "&H0xC0¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock11", "&H0xC1¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Clock12", "&H0xC2¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Copyright", "&H0xD3¦Symbol¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Cross0", "&H0xCD¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Cross1", "&H0xCE¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Cross2", "&H0xCF¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Cross3", "&H0xD0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Cross4", "&H0xD1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Cross5", "&H0xD2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Cross6", "&H0xD3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("CrossDots", "&H0xF8¦Wingdings 2¦14¦R¦-0.12¦-0.07")
        LtpDic.Add("Diamond0", "&H0xAB¦Wingdings 2¦14¦R¦-0.08¦-0.07")
        LtpDic.Add("Diamond1", "&H0xAC¦Wingdings 2¦14¦R¦-0.09¦-0.07")
        LtpDic.Add("Diamond2", "&H0xAD¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Diamond3", "&H0xAE¦Wingdings 2¦14¦R¦-0.11¦-0.07")
        LtpDic.Add("Diamond4", "&H0xAF¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Diamond5", "&H0xB0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Diamond6", "&H0xB1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Diamond7", "&H0xB2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Diamond8", "&H0xB3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("FaceFlat", "&H0x4B¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("FaceHappy", "&H0x4A¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("FaceSad", "&H0x4C¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("FeeLine", "U+E101¦Romans¦12¦B¦-0.10¦-0.05")
        LtpDic.Add("FingerDown", "&H0x48¦Wingdings¦16¦R¦-0.10¦-0.05")
        LtpDic.Add("FingerLeft", "&H0x45¦Wingdings¦16¦R¦-0.10¦-0.05")
        LtpDic.Add("FingerRight", "&H0x46¦Wingdings¦16¦R¦-0.10¦-0.05")
        LtpDic.Add("FingerUp", "&H0x47¦Wingdings¦16¦R¦-0.10¦-0.05")
        LtpDic.Add("HalfCircleL", "&H0xBA¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("HalfCircleR", "&H0xBB¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("HalfCircleU", "&H0xBC¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("HalfCircleD", "&H0xBD¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Hexagon1", "&H0xC2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Hexagon2", "&H0xC3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Infinity", "U+221E¦Romans¦14¦B¦-0.10¦-0.05")
        LtpDic.Add("MineralLine", "U+E102¦Romans¦12¦B¦-0.10¦-0.05")
        LtpDic.Add("Number0B", "&H0x74¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number0W", "&H0x69¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number1B", "&H0x75¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number1W", "&H0x6A¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number2B", "&H0x76¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number2W", "&H0x6B¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number3B", "&H0x77¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number3W", "&H0x6C¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number4B", "&H0x78¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number4W", "&H0x6D¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number5B", "&H0x79¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number5W", "&H0x6E¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number6B", "&H0x7A¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number6W", "&H0x6F¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number7B", "&H0x7B¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number7W", "&H0x70¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number8B", "&H0x7C¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number8W", "&H0x71¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number9B", "&H0x7D¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Number9W", "&H0x72¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Octagon1", "&H0xC4¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Octagon2", "&H0xC5¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("PropertyLine", "U+214A¦Romans¦12¦B¦-0.10¦-0.05")
        LtpDic.Add("Pentagon1", "&H0xC0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Pentagon2", "&H0xC1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Plus0", "&H0xC6¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Plus1", "&H0xC7¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Plus2", "&H0xC8¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Plus3", "&H0xC9¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Plus4", "&H0xCA¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Plus5", "&H0xCB¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Plus6", "&H0xCC¦Wingdings 2¦14¦R¦-0.13¦-0.07")
        LtpDic.Add("Registered", "&H0xD2¦Symbol¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Rhombus0", "&H0xB4¦Wingdings 2¦14¦R¦-0.06¦-0.07")
        LtpDic.Add("Rhombus1", "&H0xB5¦Wingdings 2¦14¦R¦-0.06¦-0.07")
        LtpDic.Add("Rhombus2", "&H0xB6¦Wingdings 2¦14¦R¦-0.06¦-0.07")
        LtpDic.Add("Rhombus3", "&H0xB7¦Wingdings 2¦14¦R¦-0.08¦-0.07")
        LtpDic.Add("Rhombus4", "&H0xB8¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Rhombus5", "&H0xB9¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("RectRound", "&H0x35¦Wingdings 2¦14¦R¦-0.15¦-0.07")
        LtpDic.Add("ShipWheel", "&H0x5D¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("SkullBones", "&H0x4E¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Square01", "&H0xA0¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Square02", "&H0xA1¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Square03", "&H0xA2¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Square04", "&H0xA3¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Square05", "&H0xA4¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Square06", "&H0xA5¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Square07", "&H0xA6¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Square08", "&H0xA7¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Square09", "&H0xA8¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Square10", "&H0xA9¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("Square11", "&H0xAA¦Wingdings 2¦14¦R¦-0.10¦-0.07")
        LtpDic.Add("SquarePlus", "&H0xB0¦Wingdings¦14¦B¦-0.10¦-0.05")
        LtpDic.Add("Star03Pt", "&H0xA9¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Star04Pt", "&H0xAA¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Star05Pt", "&H0xAB¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Star06Pt", "&H0xAC¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Star08Pt", "&H0xAD¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Star12Pt", "&H0xAE¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("Telephone", "&H0xC5¦Webdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ThumbDown", "&H0x44¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("ThumbUp", "&H0x43¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("WeatherRain", "&H0x53¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("WeatherSnow", "&H0x54¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("WeatherSun", "&H0x52¦Wingdings¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("WedgeLL", "&H0x78¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("WedgeLR", "&H0x79¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("WedgeUL", "&H0x7A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        LtpDic.Add("WedgeUR", "&H0x7B¦Wingdings 3¦14¦R¦-0.10¦-0.05")

        'Now add the alpha options to the box
        For Each LtpNme As KeyValuePair(Of String, String) In LtpDic
            ' Keys are added to SymLst in the order the dictionary enumerates them.
            SymLst.Items.Add(LtpNme.Key)
        Next
        ' The frame caption shows how many entries LtpDic holds.
        LtpFrm.Text = "Linetypes (" & LtpDic.Count.ToString & ")"

        ' Cleared only after both lists are filled, so the LtypeDoGray call below is the first one
        ' that takes effect.
        IsInit = False

        ' Matches the enabled controls to whichever mode button is checked when the form loads.
        LtypeDoGray()

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey selects the help entry shown for this dialog.
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Checks every symbol; Accept_Click then creates each one that is not already in the drawing.
    ''' </summary>
    Private Sub SymAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SymAll.Click
        Dim i As Integer
        For i = 0 To SymLst.Items.Count - 1
            SymLst.SetItemChecked(i, True)
        Next i
    End Sub

    ''' <summary>
    ''' Clears every check, after which Accept_Click reports that nothing is checked.
    ''' </summary>
    Private Sub SymNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SymNon.Click
        Dim i As Integer
        For i = 0 To SymLst.Items.Count - 1
            SymLst.SetItemChecked(i, False)
        Next i
    End Sub

    ''' <summary>
    ''' Shows the typed text in PreLbl, using the name in TxtSty as a font name at 14 points. Blank
    ''' or whitespace-only text leaves the previous preview in place.
    ''' </summary>
    Private Sub TxtStr_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtStr.TextChanged
        If GenStrings.IsValid(TxtStr.Text.Trim) = True Then
            PreLbl.Font = New Font(TxtSty.Text, 14, FontStyle.Regular)
            PreLbl.Text = TxtStr.Text
        End If
    End Sub

    ''' <summary>
    ''' Re-runs LtypeDoGray so both control groups follow the current state of both mode buttons.
    ''' </summary>
    Private Sub UseSym_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseSym.CheckedChanged
        LtypeDoGray()
    End Sub

    ''' <summary>
    ''' Same as the symbol handler, so a change to either button updates both groups.
    ''' </summary>
    Private Sub UseTxt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseTxt.CheckedChanged
        LtypeDoGray()
    End Sub


#End Region 'Events

#Region "Subs"

    ''' <summary>
    ''' Enables the symbol controls from UseSym and the text controls from UseTxt, reading each flag
    ''' separately so each group follows its own button.
    ''' </summary>
    Private Sub LtypeDoGray()
        ' Does nothing until MainForm_Load clears IsInit, so CheckedChanged events raised during
        ' loading change nothing.
        If IsInit = True Then Exit Sub                  'If we are initializing quit

        SymBar.Enabled = UseSym.Checked
        SymLst.Enabled = UseSym.Checked
        TxtStl.Enabled = UseTxt.Checked
        TxtSty.Enabled = UseTxt.Checked
        TxtTxl.Enabled = UseTxt.Checked
        TxtStr.Enabled = UseTxt.Checked
    End Sub

#End Region 'Subs

End Class
