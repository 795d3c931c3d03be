' Provides Word export, spelling numbers as English words, and settings editing for the legal
' description writer form. TbrWrd_Click copies all of RtfBox into a running or newly started Word
' through the clipboard. NumberAsText spells a numeric string; it uses the NumberText table that
' BuildArray fills and HundredsTensUnits for each three-digit group. Settings move between LegSet
' and the shared VarDic dictionary: PrpFieldsGet copies them into VarDic before saving or
' exporting, and PrpFieldsSet copies them back after importing or resetting. TplTyp selects which
' VarDic template SetRtb edits, through TplNam, and SetRtb_Validated writes the edits back as
' HTML.
Imports DotNetSupp
Imports System.Runtime.InteropServices

Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gets Word through COM late binding and pastes the whole of RtfBox at the start of Word's
    ''' current selection. It uses the running instance if there is one; otherwise it starts a new
    ''' visible instance with a blank document. Any failure, including Word not being available, is
    ''' echoed to the active editor instead of being raised, and the cursor is reset either way.
    ''' </summary>
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim Wrd As Object
            Try
                ' GetActiveObject throws when no Word instance is registered as running, and that
                ' exception is what sends control to the Catch that creates one.
                Wrd = Marshal.GetActiveObject("Word.Application")
            Catch ex As Exception
                Wrd = CreateObject("Word.Application")
                With Wrd
                    .Application.Visible = True
                    .Documents.Add
                End With
            End Try

            ' DoEvents lets a newly created Word window and document finish appearing before the
            ' paste.
            GenSystem.DoEvents()
            If IsNothing(Wrd) Then Exit Try
            ' SetRtb_Validated skips its save while IsInit is true; the flag is raised only around
            ' the SelectAll.
            IsInit = True
            RtfBox.SelectAll()
            IsInit = False
            ' Copy goes through the system clipboard and replaces whatever the user had there.
            RtfBox.Copy()
            With Wrd
                ' Direction 1 is Word's collapse-to-start, so the paste goes in before any
                ' selected text instead of overwriting it.
                .Selection.Collapse(Direction:=1)
                .Selection.Paste
            End With
        Catch ex As Exception
            SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.ToString, True)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Spells a numeric string in English words. ChkDol picks the mode: "and" inserts "and" after
    ''' hundreds, "check" appends "and NN/100", "dollar" appends Dollars and Cents, and anything
    ''' else reads the decimals digit by digit after "Point". Malformed input returns a string
    ''' starting "Error - " instead of throwing. Example in check mode: "1,234.567" yields digits
    ''' "1234" and cents "57", giving "One Thousand Two Hundred Thirty Four and 57/100".
    ''' </summary>
    Private Function NumberAsText(ByVal NumberIn As Object, Optional ByVal ChkDol As String = "") As String
        Dim strNumber, strDecimals, strHunBillions, strCents As String
        Dim strReturn, strPreFix As String
        Dim lngThousands, lngHunBillions As Long
        Dim lngHundreds, lngCheckX As Long
        Dim decCents As Decimal
        Dim intSpaces, intX As Integer
        Dim booAND, booDol, booCheck As Boolean

        strReturn = "" : strDecimals = "" : strHunBillions = "" : strPreFix = ""
        ' Check the ChkDol string for extra requests 
        Select Case ChkDol.ToLower
            Case "and" : booAND = True
            ' "dollar" also sets booCheck just below, so it gets check-style cent rounding, while
            ' the booDol output branch, tested first, decides the wording.
            Case "dollar" : booDol = True
        End Select
        ' Include "Dollars and xx/100" if $$ 
        booCheck = If(ChkDol.ToLower = "check" Or ChkDol.ToLower = "dollar", True, False)

        ' Build translation array "NumberText"
        If IsNothing(NumberText) Then BuildArray()

        ' Check to see if valid number is trying to be converted 
        NumberIn = Trim(NumberIn)
        ' Passing IsNumeric is not enough; comma placement and digit-only groups are checked again
        ' below.
        If Not IsNumeric(NumberIn) Then
            strReturn = "Error - Number improperly formed"
            GoTo NumberAsTextExit
        End If

        ' Separate Leading Sign, Integers, and Decimals 
        intSpaces = InStr(NumberIn, ".")
        ' intSpaces holds the position of the decimal point, or one past the end when there is
        ' none, so the comma scan below walks only the integer part.
        If intSpaces > 0 Then
            strDecimals = Mid$(NumberIn, intSpaces + 1)
            strNumber = Strings.Left(NumberIn, intSpaces - 1)
        Else
            intSpaces = Len(NumberIn) + 1
            strNumber = NumberIn
        End If

        ' Check for proper comma usage in the integer portion of the String
        ' Also checks for any double decimal strings
        If InStr(NumberIn, ",,") Or InStr(NumberIn, ",.") Or InStr(NumberIn, ".,") Or InStr(strDecimals, ",") Then
            ' Doubled commas, a comma touching the decimal point, and any comma in the decimals
            ' are rejected outright.
            strReturn = "Error - Improper use of commas"
            GoTo NumberAsTextExit
        ElseIf InStr(NumberIn, ",") Then
            ' Rebuilds strNumber right to left without its commas. Each comma needs a multiple of
            ' three digits to its right: intSpaces - intX - 1 counts the characters between the
            ' comma and the point, and subtracting the commas already passed leaves the digit
            ' count. For "12,34", 6-3-1 = 2 digits, so it is an error; for "1,234", 6-2-1 = 3, so
            ' it is accepted.
            lngCheckX = 0 : strNumber = ""
            For intX = intSpaces - 1 To 1 Step -1
                If Not (Mid$(NumberIn, intX, 1) Like "[,]") Then
                    strNumber = Mid$(NumberIn, intX, 1) & strNumber
                Else
                    lngCheckX = lngCheckX + 1
                    If (intSpaces - intX - lngCheckX) Mod 3 <> 0 Then
                        strReturn = "Error - Improper use of commas"
                        GoTo NumberAsTextExit
                    End If
                End If
            Next intX 'intX
        End If

        ' Check for "+" or "-" at the beginning of the number string
        If Strings.Left(strNumber, 1) Like "[+-]" Then
            ' The comma scan copies the sign along with the digits, so the sign is stripped here.
            ' It comes back as a word only at the very end, so error returns never carry it.
            strPreFix = IIf(Strings.Left(strNumber, 1) = "-", "Minus ", "Plus ")
            strNumber = Mid(strNumber, 2)
        End If

        ' Adjust Decimals for Cents 
        If booCheck Then
            ' Val(".") is 0, so a number with no decimals gets cents "00". Cents are rounded to
            ' two places here.
            decCents = Val("." & strDecimals)
            ' Check to see if rounding to the next dollar is neccessary 
            strDecimals = Mid$(Format(decCents, "0.00"), 3, 2)
            ' For 0.995 and above, Format gives "1.00", so the cents become "00" and one is
            ' carried into the integer digits. All nines grow by a digit ("999" becomes "1000").
            ' Otherwise trailing nines turn to zeros and the next digit up is incremented, so
            ' "199.996" becomes 200 with cents "00".
            If decCents >= 0.995 Then
                ' Round integers if the decimals round to the next Dollar 
                If strNumber = StrDup(Len(strNumber), "9") Then
                    strNumber = "1" & StrDup(Len(strNumber), "0")
                Else
                    For intX = Len(strNumber) To 1 Step -1
                        If Mid$(strNumber, intX, 1) = "9" Then
                            Mid$(strNumber, intX, 1) = "0"
                        Else
                            Mid$(strNumber, intX, 1) = Val(Mid$(strNumber, intX, 1)) + 1
                            Exit For
                        End If
                    Next 'intX
                End If
            End If
        End If

        ' Split String into Hundred Millions if strNumber is too large
        If Len(strNumber) > 9 Then
            ' Digits above the lowest nine go to strHunBillions as a count of billions, and at
            ' most nine of them are allowed, so up to 18 integer digits. For example,
            ' "123456789012" splits into "123" and "456789012".
            strHunBillions = Strings.Left(strNumber, Len(strNumber) - 9)
            strNumber = Strings.Right(strNumber, 9)
        End If

        ' Check for outlying errors
        If Len(strHunBillions) > 9 Then
            strReturn = "Error - Number too large"
            GoTo NumberAsTextExit
        ElseIf Not (strNumber Like StrDup(Len(strNumber), "#")) Or _
               Not (strHunBillions Like StrDup(Len(strHunBillions), "#")) And _
               Len(strHunBillions) > 0 Then
            ' And binds tighter than Or here: the low part must be all digits, and the high part
            ' must be all digits when present. This catches leftovers that IsNumeric accepted,
            ' such as an exponent letter.
            strReturn = "Error - Number improperly formed"
            GoTo NumberAsTextExit
        End If


        lngThousands = 0
        ' The billions count is split into Quadrillion, Trillion and Billion groups, each spelled
        ' by HundredsTensUnits. For example, 1002003 billions gives "One Quadrillion Two Trillion
        ' Three Billion ".
        If strHunBillions.Length > 0 Then lngThousands = CLng(CDbl(strHunBillions))

        If lngThousands > 999999 Then
            lngHunBillions = lngThousands \ 1000000
            strReturn = strReturn & HundredsTensUnits(lngHunBillions) & "Quadrillion "
            lngThousands = lngThousands - (lngHunBillions * 1000000)
        End If

        ' Build the thousands string 
        If lngThousands > 999 Then
            lngHunBillions = lngThousands \ 1000
            strReturn = strReturn & HundredsTensUnits(lngHunBillions) & "Trillion "
            lngThousands = lngThousands - (lngHunBillions * 1000)
        End If

        ' Build the Billions string
        If lngThousands > 0 Then
            strReturn = strReturn & HundredsTensUnits(CInt(lngThousands)) & "Billion "
        End If

        ' Build the rest of the string
        lngHundreds = CLng(CDbl(strNumber))

        ' "Zero " is used only when nothing at all is spelled; with a billions group and a zero
        ' low part, the result ends at that group, such as "Five Billion ".
        If lngHundreds = 0 And strHunBillions = "" Then strReturn = "Zero "

        ' The low nine digits are grouped the same way into Million, Thousand and the final
        ' hundreds.
        If lngHundreds > 999999 Then
            lngHunBillions = lngHundreds \ 1000000
            strReturn = strReturn & HundredsTensUnits(lngHunBillions) & "Million "
            lngHundreds = lngHundreds - (lngHunBillions * 1000000)
        End If

        ' Build the hundreds string 
        If lngHundreds > 999 Then
            lngHunBillions = lngHundreds \ 1000
            strReturn = strReturn & HundredsTensUnits(lngHunBillions) & "Thousand "
            lngHundreds = lngHundreds - (lngHunBillions * 1000)
        End If

        If lngHundreds > 0 Then
            ' Below 100, with no higher group, there is no hundreds word for "and" to follow, so
            ' the flag is dropped.
            If CDbl(strNumber) < 100 And strHunBillions = "" Then booAND = False
            ' HundredsTensUnits puts "and " before the tens and units of this last group, so 1050
            ' in "and" mode reads "One Thousand and Fifty" and 250 reads "Two Hundred and Fifty".
            strReturn = strReturn & HundredsTensUnits(CInt(lngHundreds), booAND)
        End If

        If booDol Then
            ' strDecimals is always two digits here because "dollar" also set booCheck. Zero cents
            ' give an empty strCents, so no "and ... Cents" part is added.
            strCents = HundredsTensUnits(CInt(strDecimals))
            ' Append "Dollars" to Integers
            If strReturn = "One " Then
                strReturn = strReturn & "Dollar"
            Else
                strReturn = strReturn & "Dollars"
            End If
            ' Append "Cents" to Decimals
            If Len(strCents) > 0 Then
                strReturn = strReturn & " and " & strCents
                If strCents = "One " Then
                    strReturn = strReturn & "Cent"
                Else
                    strReturn = strReturn & "Cents"
                End If
            End If
        ElseIf booCheck Then
            ' Each spelled word already ends with a space, so "and" needs no extra one before it.
            strReturn = strReturn & "and " & Strings.Left(strDecimals & "00", 2)
            ' Append "/100" for the Check
            strReturn = strReturn & "/100"
        ElseIf Len(strDecimals) > 0 Then
            ' Each decimal digit is read separately: "3.14" gives "Three Point One Four".
            strReturn = strReturn & "Point"
            For intX = 1 To Len(strDecimals)
                strReturn = strReturn & " " & NumberText(CInt(Mid$(strDecimals, intX, 1)))
            Next intX 'intX
        End If

        strReturn = strPreFix & strReturn

' Error paths jump here and skip the sign prefix.
NumberAsTextExit:
        Return strReturn
    End Function

    ''' <summary>
    ''' Fills NumberText with 28 words: indexes 0-19 hold Zero to Nineteen and 20-27 hold Twenty to
    ''' Ninety, so a tens digit t maps to index t + 18. NumberAsText builds the table on first use.
    ''' </summary>
    Private Sub BuildArray()
        ReDim NumberText(0 To 27)
        NumberText(0) = "Zero" : NumberText(1) = "One" : NumberText(2) = "Two" : NumberText(3) = "Three" : NumberText(4) = "Four"
        NumberText(5) = "Five" : NumberText(6) = "Six" : NumberText(7) = "Seven" : NumberText(8) = "Eight" : NumberText(9) = "Nine"
        NumberText(10) = "Ten" : NumberText(11) = "Eleven" : NumberText(12) = "Twelve" : NumberText(13) = "Thirteen" : NumberText(14) = "Fourteen"
        NumberText(15) = "Fifteen" : NumberText(16) = "Sixteen" : NumberText(17) = "Seventeen" : NumberText(18) = "Eighteen" : NumberText(19) = "Nineteen"
        NumberText(20) = "Twenty" : NumberText(21) = "Thirty" : NumberText(22) = "Forty" : NumberText(23) = "Fifty" : NumberText(24) = "Sixty"
        NumberText(25) = "Seventy" : NumberText(26) = "Eighty" : NumberText(27) = "Ninety"
    End Sub

    ''' <summary>
    ''' Spells 0 to 999 as words, each followed by a space, and returns "" for 0. Values 1-20 come
    ''' straight from the table; above 20 it uses a tens word then a units word, so 345 gives "Three
    ''' Hundred Forty Five " and 20 gives "Twenty ". UseAnd puts "and " before any nonzero
    ''' tens-and-units part, whether or not a hundreds word came first.
    ''' </summary>
    Private Function HundredsTensUnits(ByVal TestValue As Integer, Optional ByVal UseAnd As Boolean = False) As String
        Dim TensHuns As Integer

        HundredsTensUnits = ""

        If TestValue > 99 Then
            TensHuns = TestValue \ 100
            HundredsTensUnits = NumberText(TensHuns) & " Hundred "
            TestValue = TestValue - (TensHuns * 100)
        End If

        If UseAnd AndAlso TestValue > 0 Then HundredsTensUnits = HundredsTensUnits & "and "

        If TestValue > 20 Then
            TensHuns = TestValue \ 10
            HundredsTensUnits = HundredsTensUnits & NumberText(TensHuns + 18) & " "
            TestValue = TestValue - (TensHuns * 10)
        End If

        If TestValue > 0 Then HundredsTensUnits = HundredsTensUnits & NumberText(TestValue) & " "

    End Function

    ''' <summary>
    ''' Wraps what GenStrings.Extract returns from the selected KeyWds entry in brackets and pastes
    ''' it into SetRtb through the clipboard, which replaces the clipboard's contents. Focusing
    ''' SetRtb first restores the caret that its LostFocus handler saved, so the token lands where
    ''' the user left off.
    ''' </summary>
    Private Sub KeyIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KeyIns.Click
        Dim BufStr As String

        BufStr = GenStrings.Extract(KeyWds.Text, "[", "]")
        My.Computer.Clipboard.SetText("[" & BufStr & "]")
        SetRtb.Focus()
        SetRtb.Paste()
    End Sub

    ''' <summary>
    ''' Copies each listed LegSet setting into VarDic under a fixed key, ready for VariablesExport
    ''' or VariablesPut. The three list-backed settings are stored as indexes found by IndexOf in
    ''' CasLst, DesLst and RawLst, not as strings. PrpFieldsSet reads the same keys back.
    ''' </summary>
    Private Sub PrpFieldsGet()
        VarDic("BrgNor") = LegSet.BrgNor
        VarDic("BrgSou") = LegSet.BrgSou
        VarDic("BrgEas") = LegSet.BrgEas
        VarDic("BrgWes") = LegSet.BrgWes
        VarDic("BrgDeg") = LegSet.BrgDeg
        VarDic("BrgMin") = LegSet.BrgMin
        VarDic("BrgSec") = LegSet.BrgSec

        VarDic("PrcAng") = LegSet.PrcAng
        VarDic("PrcDis") = LegSet.PrcDis
        VarDic("PrcCrd") = LegSet.PrcCrd
        VarDic("PrcAr1") = LegSet.PrcAr1
        VarDic("PrcAr2") = LegSet.PrcAr2
        VarDic("UseCom") = LegSet.UseCom

        VarDic("HunWds") = LegSet.HunWds

        VarDic("WrdBrg") = LegSet.WrdBrg
        VarDic("WrdDis") = LegSet.WrdDis
        VarDic("WrdCrd") = LegSet.WrdCrd
        VarDic("WrdAr1") = LegSet.WrdAr1
        VarDic("WrdAr2") = LegSet.WrdAr2

        VarDic("CrdNor") = LegSet.CrdNor
        VarDic("CrdNoe") = LegSet.CrdNoe
        VarDic("CrdEas") = LegSet.CrdEas
        VarDic("CrdSoe") = LegSet.CrdSoe
        VarDic("CrdSou") = LegSet.CrdSou
        VarDic("CrdSow") = LegSet.CrdSow
        VarDic("CrdWes") = LegSet.CrdWes
        VarDic("CrdNow") = LegSet.CrdNow
        VarDic("CrdOvr") = LegSet.CrdOvr

        VarDic("DesCas") = CasLst.IndexOf(LegSet.CasStr)
        VarDic("DesRad") = LegSet.DesRad
        VarDic("DesSrc") = DesLst.IndexOf(LegSet.DesSrc)

        VarDic("LinBrk") = LegSet.LinBrk
        VarDic("RawOpt") = RawLst.IndexOf(LegSet.RawStr)

        VarDic("EndStr") = LegSet.EndStr
        VarDic("PasStr") = LegSet.PasStr
        VarDic("PoiChk") = LegSet.PoiChk
        VarDic("TanTol") = LegSet.TanTol
    End Sub

    ''' <summary>
    ''' Copies VarDic back into LegSet and turns the three stored indexes back into entries of
    ''' CasLst, DesLst and RawLst. Layout of PrpGrd is suspended during the writes, and the grid is
    ''' refreshed afterwards so it redraws.
    ''' </summary>
    Private Sub PrpFieldsSet()
        PrpGrd.SuspendLayout()

        LegSet.BrgNor = VarDic("BrgNor")
        LegSet.BrgSou = VarDic("BrgSou")
        LegSet.BrgEas = VarDic("BrgEas")
        LegSet.BrgWes = VarDic("BrgWes")
        LegSet.BrgDeg = VarDic("BrgDeg")
        LegSet.BrgMin = VarDic("BrgMin")
        LegSet.BrgSec = VarDic("BrgSec")

        LegSet.PrcAng = VarDic("PrcAng")
        LegSet.PrcDis = VarDic("PrcDis")
        LegSet.PrcCrd = VarDic("PrcCrd")
        LegSet.PrcAr1 = VarDic("PrcAr1")
        LegSet.PrcAr2 = VarDic("PrcAr2")
        LegSet.UseCom = VarDic("UseCom")

        LegSet.HunWds = VarDic("HunWds")

        LegSet.WrdBrg = VarDic("WrdBrg")
        LegSet.WrdDis = VarDic("WrdDis")
        LegSet.WrdCrd = VarDic("WrdCrd")
        LegSet.WrdAr1 = VarDic("WrdAr1")
        LegSet.WrdAr2 = VarDic("WrdAr2")

        LegSet.CrdNor = VarDic("CrdNor")
        LegSet.CrdNoe = VarDic("CrdNoe")
        LegSet.CrdEas = VarDic("CrdEas")
        LegSet.CrdSoe = VarDic("CrdSoe")
        LegSet.CrdSou = VarDic("CrdSou")
        LegSet.CrdSow = VarDic("CrdSow")
        LegSet.CrdWes = VarDic("CrdWes")
        LegSet.CrdNow = VarDic("CrdNow")
        LegSet.CrdOvr = VarDic("CrdOvr")

        LegSet.CasStr = CasLst(VarDic("DesCas"))
        LegSet.DesRad = VarDic("DesRad")
        LegSet.DesSrc = DesLst(VarDic("DesSrc"))

        LegSet.LinBrk = VarDic("LinBrk")
        LegSet.RawStr = RawLst(VarDic("RawOpt"))

        LegSet.EndStr = VarDic("EndStr")
        LegSet.PasStr = VarDic("PasStr")
        LegSet.PoiChk = VarDic("PoiChk")
        LegSet.TanTol = VarDic("TanTol")

        PrpGrd.ResumeLayout()
        PrpGrd.Refresh()
    End Sub

    ''' <summary>
    ''' Mirrors each grid edit into VarDic, keyed by the edited property's name, with the value
    ''' converted to a string; the changed item is accessed late-bound through CObj.
    ''' </summary>
    Private Sub PrpGrd_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PrpGrd.PropertyValueChanged
        Dim StrPro As String
        Dim StrVal As String

        With CObj(e.ChangedItem)
            StrPro = .PropertyName
            StrVal = .PropertyValue

            VarDic(StrPro) = StrVal
        End With

    End Sub

    ''' <summary>
    ''' Setting SelectedIndex to -1 runs TplTyp_SelectedIndexChanged with no matching case, which
    ''' clears and disables the keyword list. PrpFieldsGet runs only after the user confirms, so
    ''' cancelling leaves VarDic as it was.
    ''' </summary>
    Private Sub SetExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetExp.Click
        TplTyp.SelectedIndex = -1

        Using FilDlg As New SaveFileDialog()
            ' Set Filters
            FilDlg.Filter = "AlreMex Legal Description Settings (*.dld)|*.dld"
            ' The default data folder is used only when no debugger is attached; RestoreDirectory
            ' puts the process's current directory back after the dialog closes.
            If Not Debugger.IsAttached Then FilDlg.InitialDirectory = MapDefault.GenDatFol
            FilDlg.RestoreDirectory = True

            If FilDlg.ShowDialog() = DialogResult.OK Then
                PrpFieldsGet()
                VariablesExport(FilDlg.FileName)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Imports settings from a chosen file and reloads the editor and LegSet from them.
    ''' </summary>
    Private Sub SetImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetImp.Click

        Using FilDlg As New OpenFileDialog()
            ' Set Filters
            FilDlg.Filter = "AlreMex Legal Description Settings (*.dld)|*.dld"
            If Not Debugger.IsAttached Then FilDlg.InitialDirectory = MapDefault.GenDatFol
            FilDlg.RestoreDirectory = True

            If FilDlg.ShowDialog() = DialogResult.OK Then
                TplTyp.SelectedIndex = -1
                VariablesImport(FilDlg.FileName)
                ' The editor is cleared and Modified reset so SetRtb_Validated cannot write old
                ' editor text over an imported template; PrpFieldsSet then pushes the imported
                ' values into LegSet.
                SetRtb.Clear()
                SetRtb.Modified = False
                PrpFieldsSet()
                ' Because the index was dropped to -1 first, setting 0 is always a real change, so
                ' the handler reloads the first template from the new VarDic.
                TplTyp.SelectedIndex = 0
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Follows the same sequence as import but starts from VariablesInit; DoEvents lets the
    ''' reloaded controls repaint before the handler returns.
    ''' </summary>
    Private Sub SetRes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetRes.Click
        TplTyp.SelectedIndex = -1

        VariablesInit()
        PrpFieldsSet()
        SetRtb.Clear()
        SetRtb.Modified = False
        TplTyp.SelectedIndex = 0
        GenSystem.DoEvents()
    End Sub

    Private Sub SetRtb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetRtb.GotFocus
        ' The caret is kept in CurPos while SetRtb has no focus and restored here, so keyword
        ' insertion pastes where the user left the caret.
        SetRtb.SelectionStart = CurPos
    End Sub

    Private Sub SetRtb_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetRtb.LostFocus
        CurPos = SetRtb.SelectionStart
    End Sub

    Private Sub SetRtb_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetRtb.Validated
        ' Stores the editor's HTML in VarDic under the current TplNam, so this save has to happen
        ' before TplNam switches to another template. It is skipped during IsInit or when nothing
        ' changed, and clearing Modified stops a later validation from storing the same text
        ' again.
        If Not IsInit AndAlso SetRtb.Modified Then
            VarDic(TplNam) = GenRichTextBox.GetHtml(SetRtb)
            SetRtb.Modified = False
        End If
    End Sub

    Private Sub SetSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetSav.Click
        ' The grid values go into VarDic first, so VariablesPut persists the current settings.
        PrpFieldsGet()
        VariablesPut()
    End Sub

    ''' <summary>
    ''' Reloads VarDic through VariablesGet, then drops the editor text and reselects via -1 then 0,
    ''' so the first template comes from the reloaded dictionary.
    ''' </summary>
    Private Sub SetUnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetUnd.Click
        TplTyp.SelectedIndex = -1

        VariablesGet()
        SetRtb.Clear()
        SetRtb.Modified = False
        TplTyp.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Maps the template index to its VarDic key in TplNam and fills KeyWds with the tokens that
    ''' template accepts. Beginnings use TemplateBegCom, boundary templates add TemplateBndCom,
    ''' indexes 5-8 share TemplateCrvCom, and index 4 lists its own line-segment set. An index with
    ''' no case, such as -1, keeps TplNam as it was and reloads that template.
    ''' </summary>
    Private Sub TplTyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TplTyp.SelectedIndexChanged
        KeyWds.Items.Clear()
        KeyWds.Enabled = False
        KeyIns.Enabled = False
        KeyWds.SelectedIndex = -1

        Select Case TplTyp.SelectedIndex
            Case 0
                TemplateBegCom()
                TplNam = "RefBeg"
            Case 1
                TplNam = "RefEnd"
            Case 2
                TemplateBegCom()
                TemplateBndCom()
                TplNam = "BndBeg"
            Case 3
                TemplateBndCom()
                TplNam = "BndEnd"
            Case 4
                KeyWds.Items.Add("[NorAzi]      North Azimuth")
                KeyWds.Items.Add("[SouAzi]      South Azimuth")
                KeyWds.Items.Add("[AliName]     Alignment Name")
                KeyWds.Items.Add("[AliSide]     Alignment Side (Left/Right)")
                KeyWds.Items.Add("[AliStation]  Alignment Formatted Station")
                KeyWds.Items.Add("[AliOffset]   Alignment Offset Distance")
                KeyWds.Items.Add("[Bearing]     Bearing")
                KeyWds.Items.Add("[CallNum]     Sequential Call Number")
                KeyWds.Items.Add("[CardMaj]     Cardinal Direction (4)")
                KeyWds.Items.Add("[CardMin]     Cardinal Direction (8) ")
                KeyWds.Items.Add("[Distance]    Distance")
                KeyWds.Items.Add("[DistanceF]   Distance * (1/0.3048)")
                KeyWds.Items.Add("[DistanceM]   Distance / (1/0.3048)")
                KeyWds.Items.Add("[DistanceW]   Distance Words")
                KeyWds.Items.Add("[ParName]     Parcel Name")
                KeyWds.Items.Add("[ParDesc]     Parcel Description")
                KeyWds.Items.Add("[PassPnts]    Passthru Points Found")
                KeyWds.Items.Add("[PntNorth]    Point North Coordinate")
                KeyWds.Items.Add("[PntEast]     Point East Coordinate")
                KeyWds.Items.Add("[PntDesc]     Point Description")
                TplNam = "LinSeg"
            Case 5
                TemplateCrvCom()
                TplNam = "CrvTan"
            Case 6
                TemplateCrvCom()
                TplNam = "CrvCom"
            Case 7
                TemplateCrvCom()
                TplNam = "CrvRev"
            Case 8
                TemplateCrvCom()
                TplNam = "CrvNon"
            Case 9
                TemplateEndCom()
                TplNam = "Header"
            Case 10
                TemplateEndCom()
                TplNam = "Footer"
        End Select

        ' The list and insert button are enabled only when the template has tokens; RefEnd adds
        ' none, so both stay disabled.
        If KeyWds.Items.Count > 0 Then
            KeyWds.Enabled = True
            KeyIns.Enabled = True
            KeyWds.SelectedIndex = 0
        End If

        GenRichTextBox.SetHtml(SetRtb, VarDic(TplNam))
        ' Modified is cleared after loading so SetRtb_Validated does not take the load itself as
        ' an edit.
        SetRtb.Modified = False

    End Sub

    ''' <summary>
    ''' Adds the alignment, parcel and point tokens shared by the RefBeg and BndBeg templates.
    ''' </summary>
    Private Sub TemplateBegCom()
        KeyWds.Items.Add("[AliName]      Alignment Name")
        KeyWds.Items.Add("[AliSide]      Alignment Side (Left/Right)")
        KeyWds.Items.Add("[AliStation]   Alignment Formatted Station")
        KeyWds.Items.Add("[AliOffset]    Alignment Offset Distance")
        KeyWds.Items.Add("[ParName]      Parcel Name")
        KeyWds.Items.Add("[ParDesc]      Parcel Description")
        KeyWds.Items.Add("[PntNorth]     Point North Coordinate")
        KeyWds.Items.Add("[PntEast]      Point East Coordinate")
        KeyWds.Items.Add("[PntDesc]      Point Description")
    End Sub

    ''' <summary>
    ''' Adds area tokens in four units plus the parcel name and description, used by BndBeg and
    ''' BndEnd.
    ''' </summary>
    Private Sub TemplateBndCom()
        KeyWds.Items.Add("[AreaSF]       Area in Square Feet")
        KeyWds.Items.Add("[AreaAC]       Area in Acres")
        KeyWds.Items.Add("[AreaSM]       Area in Square Meters")
        KeyWds.Items.Add("[AreaHE]       Area in Hectares")
        KeyWds.Items.Add("[ParName]      Parcel Name")
        KeyWds.Items.Add("[ParDesc]      Parcel Description")
    End Sub

End Class
