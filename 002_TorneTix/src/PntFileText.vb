' Imports survey points from a text file and saves them as a coordinate file. Open_Click loads the
' file into RawTxt and guesses whether its lines are comma, tab, other-character or fixed-width
' text, checking the matching type button. Process_Click splits each RawTxt line by the checked
' type into point, northing, easting, elevation and description cells of ResGrd. Save_Click turns
' those rows into SurveyPoint objects for PntFileWrite. Field numbers, fixed-width start and width
' boxes and the header-skip count are saved to the registry on close and restored on load, while
' DoGray and RangeShow keep the enabled boxes and the column ruler in step with the chosen type.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports DotNetSupp
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Public Partial Class PntFileText
    ''' <summary>
    ''' Registry subkey under MapWorks for this form's saved settings, also passed to ShowHelp as
    ''' the help key.
    ''' </summary>
    Private ObjKey As String = "PntFilTxt"

    Private Sub Open_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Open.Click
        If IsValid(PriFil.Text) Then
            If File.Exists(PriFil.Text) Then
                Dim RawLin As String
                ' Delimiter guess: 0 is fixed-width, 1 comma, 2 tab, 3 the FldOth text; it stays 0
                ' when no line holds any of them.
                Dim TxtTyp As Integer = 0
                Dim RawTxtTmp As String = ""
                Cursor = Cursors.WaitCursor
                DoEvents()
                Using FilRdr As New StreamReader(PriFil.Text, System.Text.Encoding.Default)
                    Do While FilRdr.Peek >= 0
                        RawLin = FilRdr.ReadLine()
                        ' Only the first line holding a delimiter sets the type, because later
                        ' lines skip this test once TxtTyp is non-zero; on that line a comma wins
                        ' over a tab, and a tab over the FldOth text.
                        If TxtTyp = 0 Then
                            If InStr(RawLin, ",") Then
                                TxtTyp = 1
                            ElseIf InStr(RawLin, vbTab) Then
                                TxtTyp = 2
                            ElseIf IsValid(FldOth.Text) And InStr(RawLin, FldOth.Text) Then
                                TxtTyp = 3
                            End If
                        End If
                        ' A CRLF is added only once the buffer has content, so leading empty lines
                        ' vanish and every line after that ends with CRLF: a file of "A" then "B"
                        ' becomes "A" CRLF "B" CRLF.
                        RawTxtTmp &= RawLin
                        RawTxtTmp &= IIf(RawTxtTmp.Length > 0, vbCrLf, "")
                    Loop
                    FilRdr.Close()
                End Using
                ' The text is built in full and assigned once, so the box is updated a single time
                ' rather than per line.
                RawTxt.SuspendLayout()
                RawTxt.Text = RawTxtTmp
                RawTxt.ResumeLayout()
                ' Process_Click reads these buttons, not TxtTyp, so the user can change the
                ' guessed type before processing.
                Select Case TxtTyp
                    Case 0
                        TypSpc.Checked = True
                    Case 1
                        TypCom.Checked = True
                    Case 2
                        TypTab.Checked = True
                    Case 3
                        TypOth.Checked = True
                End Select
                ' Enables the boxes that belong to the type just chosen.
                DoGray()
                Cursor = Cursors.Default
                DoEvents()
            Else
                MsgBox("Cannot Find File Specified", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("No File Specified", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Values are stored as the raw box text, under the same names MainForm_Load reads back.
        RegPutValue("MapWorks", ObjKey, "PntFld", PntFld.Text)
        RegPutValue("MapWorks", ObjKey, "NorFld", NorFld.Text)
        RegPutValue("MapWorks", ObjKey, "EasFld", EasFld.Text)
        RegPutValue("MapWorks", ObjKey, "ElvFld", ElvFld.Text)
        RegPutValue("MapWorks", ObjKey, "DesFld", DesFld.Text)
        RegPutValue("MapWorks", ObjKey, "PntBeg", PntBeg.Text)
        RegPutValue("MapWorks", ObjKey, "PntWid", PntWid.Text)
        RegPutValue("MapWorks", ObjKey, "NorBeg", NorBeg.Text)
        RegPutValue("MapWorks", ObjKey, "NorWid", NorWid.Text)
        RegPutValue("MapWorks", ObjKey, "EasBeg", EasBeg.Text)
        RegPutValue("MapWorks", ObjKey, "EasWid", EasWid.Text)
        RegPutValue("MapWorks", ObjKey, "ElvBeg", ElvBeg.Text)
        RegPutValue("MapWorks", ObjKey, "ElvWid", ElvWid.Text)
        RegPutValue("MapWorks", ObjKey, "DesBeg", DesBeg.Text)
        RegPutValue("MapWorks", ObjKey, "DesWid", DesWid.Text)
        RegPutValue("MapWorks", ObjKey, "HdrIgn", HdrIgn.Text)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then
            SetDark(Me, AppUseBlu)
        End If
        ' The product name is prefixed to the title only when no debugger is attached.
        If Not Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        ' HdrIgn offers 0 to 5 as the count of leading lines Process_Click skips.
        Dim TstLst As New List(Of String)(New String() {"0", "1", "2", "3", "4", "5"})
        HdrIgn.Items.AddRange(TstLst.ToArray)
        PntFld.Text = RegGetValue("MapWorks", ObjKey, "PntFld", "1")
        NorFld.Text = RegGetValue("MapWorks", ObjKey, "NorFld", "2")
        EasFld.Text = RegGetValue("MapWorks", ObjKey, "EasFld", "3")
        ElvFld.Text = RegGetValue("MapWorks", ObjKey, "ElvFld", "4")
        DesFld.Text = RegGetValue("MapWorks", ObjKey, "DesFld", "5")
        ' Fixed-width defaults are 1-based columns: point 1 to 8, northing 9 to 18, easting 20 to
        ' 29, elevation 30 to 39, description 40 to 69, so column 19 is unused.
        PntBeg.Text = RegGetValue("MapWorks", ObjKey, "PntBeg", "1")
        PntWid.Text = RegGetValue("MapWorks", ObjKey, "PntWid", "8")
        NorBeg.Text = RegGetValue("MapWorks", ObjKey, "NorBeg", "9")
        NorWid.Text = RegGetValue("MapWorks", ObjKey, "NorWid", "10")
        EasBeg.Text = RegGetValue("MapWorks", ObjKey, "EasBeg", "20")
        EasWid.Text = RegGetValue("MapWorks", ObjKey, "EasWid", "10")
        ElvBeg.Text = RegGetValue("MapWorks", ObjKey, "ElvBeg", "30")
        ElvWid.Text = RegGetValue("MapWorks", ObjKey, "ElvWid", "10")
        DesBeg.Text = RegGetValue("MapWorks", ObjKey, "DesBeg", "40")
        DesWid.Text = RegGetValue("MapWorks", ObjKey, "DesWid", "30")
        HdrIgn.Text = RegGetValue("MapWorks", ObjKey, "HdrIgn", "0")
        ' Lets the form's KeyDown see Escape even while a child control has focus.
        Me.KeyPreview = True
        ' Sets the enabled boxes to match whichever type button the designer left checked.
        DoGray()
    End Sub

    Private Sub PriSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PriSel.Click
        Dim SelFil As New OpenFileDialog()
        SelFil.Filter = "All Supported Formats|*.csv;*prn;*.txt|Comma Separated Values File (*.csv)|*.csv|Ascii Printer Files (*.prn)|*.prn|Ascii Text Files (*.txt)|*.txt"
        SelFil.Title = "Select Input File"
        If SelFil.ShowDialog = Windows.Forms.DialogResult.OK Then
            PriFil.Text = SelFil.FileName
        End If
        ' The dialog is disposed whether or not a file was chosen.
        SelFil.Dispose()
    End Sub

    Private Sub Process_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Process.Click
        If IsValid(RawTxt.Text) Then
            ResGrd.Rows.Clear()
            Cursor = Cursors.WaitCursor
            DoEvents()
            Dim StrPnt As String
            Dim StrNor As String
            Dim StrEas As String
            Dim StrElv As String
            Dim StrDes As String
            Dim TxtLin As Integer
            ' Used only by the delimited branch, so it stays empty for fixed-width text.
            Dim SplCha2 As String = ""
            If TypCom.Checked Then
                SplCha2 = ","
            ElseIf TypTab.Checked Then
                SplCha2 = vbTab
            ElseIf TypOth.Checked Then
                SplCha2 = FldOth.Text
            End If
            TxtLin = 0
            ' The trailing CRLF added by Open_Click leaves a final empty piece, which passes
            ' through the same IsValid test as any other line.
            For Each LinStr As String In Split(RawTxt.Text, vbCrLf)
                If IsValid(LinStr) Then
                    ' TxtLin counts only lines passing IsValid, so with HdrIgn at 2 the third such
                    ' line is the first row, and a defaulted point number for it is 3.
                    TxtLin += 1
                    If TxtLin > CInt(HdrIgn.Text) Then
                        If TypSpc.Checked Then
                            ' Mid returns a shorter or empty string when the line ends before the
                            ' range, so a short line gives blank cells here rather than an error.
                            StrPnt = If(IsValid(PntBeg.Text), Trim(Mid(LinStr, CInt(PntBeg.Text), CInt(PntWid.Text))), Format(TxtLin, "0"))
                            StrNor = Trim(Mid(LinStr, CInt(NorBeg.Text), CInt(NorWid.Text)))
                            StrEas = Trim(Mid(LinStr, CInt(EasBeg.Text), CInt(EasWid.Text)))
                            ' A missing elevation becomes "0.00" so Save_Click's CDbl always has a
                            ' number for that column.
                            StrElv = If(IsValid(ElvBeg.Text), Trim(Mid(LinStr, CInt(ElvBeg.Text), CInt(ElvWid.Text))), "0.00")
                            StrDes = If(IsValid(DesBeg.Text), Trim(Mid(LinStr, CInt(DesBeg.Text), CInt(DesWid.Text))), "")
                        Else
                            ' CChar keeps only the first character, so a multi-character FldOth
                            ' splits on its first character alone.
                            Dim TxtArr() As String = LinStr.Split(CChar(SplCha2))
                            ' Field numbers are 1-based: a PntFld of 1 reads TxtArr(0).
                            StrPnt = If(IsValid(PntFld.Text), Trim(TxtArr(CDbl(PntFld.Text) - 1)), Format(TxtLin, "0"))
                            StrNor = Trim(TxtArr(CInt(NorFld.Text) - 1))
                            StrEas = Trim(TxtArr(CInt(EasFld.Text) - 1))
                            If IsValid(ElvFld.Text) Then
                                StrElv = Trim(TxtArr(CInt(ElvFld.Text) - 1))
                            Else
                                StrElv = "0.00"
                            End If
                            StrDes = ""
                            If IsValid(DesFld.Text) Then
                                ' The description is read only from lines that hold the field
                                ' DesFld names.
                                If TxtArr.Length >= CDbl(DesFld.Text) Then
                                    StrDes = Trim(TxtArr(CDbl(DesFld.Text) - 1))
                                End If
                            End If
                        End If
                        ' Cell order must match the column indexes 0 to 4 that Save_Click reads
                        ' back.
                        ResGrd.Rows.Add(StrPnt, StrNor, StrEas, StrElv, StrDes)
                    End If
                End If
            Next
            Cursor = Cursors.Default
            DoEvents()
        Else
            MsgBox("Nothing to Process", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Save.Click
        If ResGrd.Rows.Count > 0 Then
            Dim SavFil As New SaveFileDialog()
            SavFil.Filter = ExtFilters(PntExportFilters)
            SavFil.Title = "Save Coordinate File"
            If SavFil.ShowDialog = Windows.Forms.DialogResult.OK Then
                Cursor = Cursors.WaitCursor
                ProgressInit(ActEdt, "Processing: ", ResGrd.Rows.Count)
                Dim PntLst As New List(Of SurveyPoint)
                Dim PntUse As SurveyPoint
                For RowCnt As Integer = 0 To ResGrd.Rows.Count - 1
                    PntUse = New SurveyPoint()
                    ' CStr and CDbl convert the grid cells back, so the northing, easting and
                    ' elevation cells must hold text that CDbl can parse.
                    PntUse.Point = CStr(ResGrd.Item(0, RowCnt).Value)
                    PntUse.Northing = CDbl(ResGrd.Item(1, RowCnt).Value)
                    PntUse.Easting = CDbl(ResGrd.Item(2, RowCnt).Value)
                    PntUse.Elevation = CDbl(ResGrd.Item(3, RowCnt).Value)
                    PntUse.RawDescription = CStr(ResGrd.Item(4, RowCnt).Value)
                    ' No expansion is done here; the full description is a copy of the raw one.
                    PntUse.FullDescription = PntUse.RawDescription
                    PntLst.Add(PntUse)
                    ' One bump per row matches the count given to ProgressInit.
                    ProgressBump(ActEdt)
                Next
                Cursor = Cursors.Default
                ProgressStop(ActEdt)
                ' PntFileWrite reports failure by returning False rather than raising, and the
                ' chosen filter decides nothing here beyond the file name.
                If Not PntFileWrite(SavFil.FileName, PntLst) Then
                    MsgBox("Error Creating File:" & vbCrLf & SavFil.FileName, MsgBoxStyle.Exclamation, Me.Text)
                End If
            End If
            SavFil.Dispose()
        Else
            MsgBox("Nothing in Grid to Save", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Entering or leaving either description box redraws the ruler for that field; the four
    ''' handlers below do the same for their own fields.
    ''' </summary>
    Private Sub DesEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesBeg.Enter, _
                                                                            DesBeg.Leave, _
                                                                            DesWid.Enter, _
                                                                            DesWid.Leave
        RangeShow("Des")
    End Sub

    Private Sub EasEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasBeg.Enter, _
                                                                            EasBeg.Leave, _
                                                                            EasWid.Enter, _
                                                                            EasWid.Leave
        RangeShow("Eas")
    End Sub

    Private Sub ElvEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElvBeg.Enter, _
                                                                            ElvBeg.Leave, _
                                                                            ElvWid.Enter, _
                                                                            ElvWid.Leave
        RangeShow("Elv")
    End Sub

    Private Sub NorEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles NorBeg.Enter, _
                                                                            NorBeg.Leave, _
                                                                            NorWid.Enter, _
                                                                            NorWid.Leave
        RangeShow("Nor")
    End Sub

    Private Sub PntEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles PntBeg.Enter, _
                                                                            PntBeg.Leave, _
                                                                            PntWid.Enter, _
                                                                            PntWid.Leave
        RangeShow("Pnt")
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Any type button click re-runs DoGray so the boxes match the new type at once.
    ''' </summary>
    Private Sub TypEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypCom.Click, _
                                                                               TypOth.Click, _
                                                                               TypSpc.Click, _
                                                                               TypTab.Click
        DoGray()
    End Sub

    ''' <summary>
    ''' Fixed-width mode enables the ruler and the start and width boxes and disables the
    ''' field-number boxes; every delimited mode does the reverse.
    ''' </summary>
    Private Sub DoGray()
        If TypSpc.Checked Then
            RulTop.Enabled = True
            RulBot.Enabled = True
            RulBar.Enabled = True
            PntFld.Enabled = False
            NorFld.Enabled = False
            EasFld.Enabled = False
            ElvFld.Enabled = False
            DesFld.Enabled = False
            PntBeg.Enabled = True
            PntWid.Enabled = True
            NorBeg.Enabled = True
            NorWid.Enabled = True
            EasBeg.Enabled = True
            EasWid.Enabled = True
            ElvBeg.Enabled = True
            ElvWid.Enabled = True
            DesBeg.Enabled = True
            DesWid.Enabled = True
        Else
            RulTop.Enabled = False
            RulBot.Enabled = False
            RulBar.Enabled = False
            PntFld.Enabled = True
            NorFld.Enabled = True
            EasFld.Enabled = True
            ElvFld.Enabled = True
            DesFld.Enabled = True
            PntBeg.Enabled = False
            PntWid.Enabled = False
            NorBeg.Enabled = False
            NorWid.Enabled = False
            EasBeg.Enabled = False
            EasWid.Enabled = False
            ElvBeg.Enabled = False
            ElvWid.Enabled = False
            DesBeg.Enabled = False
            DesWid.Enabled = False
        End If
        ' FldOth is editable only when the other-character type is chosen.
        If TypOth.Checked Then
            FldOth.Enabled = True
        Else
            FldOth.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Draws a one-line ruler in RulBar marking the columns of the named field, letter P, N, E, Z
    ''' or D.
    ''' </summary>
    Private Sub RangeShow(ByVal UseFld As String)
        Dim RulUse As String = ""
        Dim OfsUse As Integer
        Dim HedUse As String = ""
        Dim WidUse As Integer
        Select Case UseFld
            Case "Pnt"
                OfsUse = GenStrings.ToInteger(PntBeg.Text)
                WidUse = GenStrings.ToInteger(PntWid.Text)
                HedUse = "P"
            Case "Nor"
                OfsUse = GenStrings.ToInteger(NorBeg.Text)
                WidUse = GenStrings.ToInteger(NorWid.Text)
                HedUse = "N"
            Case "Eas"
                OfsUse = GenStrings.ToInteger(EasBeg.Text)
                WidUse = GenStrings.ToInteger(EasWid.Text)
                HedUse = "E"
            Case "Elv"
                OfsUse = GenStrings.ToInteger(ElvBeg.Text)
                WidUse = GenStrings.ToInteger(ElvWid.Text)
                HedUse = "Z"
            Case "Des"
                OfsUse = GenStrings.ToInteger(DesBeg.Text)
                WidUse = GenStrings.ToInteger(DesWid.Text)
                HedUse = "D"
        End Select

        If TypSpc.Checked Then
            ' When either value is zero or less the ruler keeps whatever it last showed.
            If OfsUse > 0 And WidUse > 0 Then
                ' With NorBeg 9 and NorWid 10 this gives 8 spaces then 10 N letters, so the
                ' letters sit over columns 9 to 18.
                RulUse = StrDup(OfsUse - 1, " ") & StrDup(WidUse, HedUse)
                RulBar.Text = RulUse
            End If
        Else
            ' Delimited text has no columns to mark, so the ruler is cleared.
            RulBar.Text = ""
        End If
    End Sub
End Class
