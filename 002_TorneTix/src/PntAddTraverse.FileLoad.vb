' Loads a survey raw-data file into the WrkGrd grid of the PntAddTraverse form, choosing the
' parser from the file extension (DRD, FBK, GSI, GTS7, LUP, PRJ, RW5 or SDR). The text formats are
' read line by line. Values such as the current station, instrument height or angle type are kept
' from earlier lines and copied into the rows that later lines produce. Some parsers add rows
' straight to WrkGrd with Rows.Add, and others pass each finished record to AddRecord. For the
' whole read the grid is disabled, its layout is suspended and its column auto-sizing is off;
' after the chosen parser returns, sizing is restored, the grid is re-enabled and the cursor is
' reset.
Imports DotNetSupp

Partial Public Class PntAddTraverse
    Inherits Form

#Region "File load"
    ''' <summary>
    ''' The grid is cleared first, so each load replaces what was shown rather than appending to it.
    ''' An extension that matches no case leaves the grid empty. Cells are addressed by position:
    ''' cell 0 takes the on/off flag, cell 2 takes codes such as "SP", "SS" or "TR", and cell 17,
    ''' the last value of every Rows.Add call here, takes the line's trailing text or comment.
    ''' </summary>
    Private Sub FileLoad(ByVal FilNam As String)
        Dim r As Integer
        ' The wait cursor stays on for the whole load and is only set back to the default at the
        ' end of the method.
        Me.Cursor = Cursors.WaitCursor
        GenSystem.DoEvents()
        ' Disabling the grid and suspending its layout keeps it from repainting and re-laying out
        ' after every added row. ResumeLayout and Enabled = True at the end undo both.
        WrkGrd.Enabled = False
        WrkGrd.SuspendLayout()
        WrkGrd.Rows.Clear()

        ' Availiable column width info -------------------------------
        For r = 0 To WrkGrd.ColumnCount - 1
            ' Per-column and grid-wide auto-sizing are both switched off, so adding rows does not
            ' remeasure every cell each time. The sizing modes are set again after loading.
            WrkGrd.Columns(r).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        Next

        WrkGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Reading Raw Data File ... ", False)
        ' The extension is compared without its dot and in upper case, so "job.fbk" and "JOB.FBK"
        ' both pick "FBK". A name with no extension gives an empty string and matches no case.
        Select Case System.IO.Path.GetExtension(FilNam).Replace(".", "").ToUpper
            Case "DRD"
                Using sr As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    Dim secID As String = sr.ReadLine()

                    ' The first line identifies the layout. Only the one header text listed here
                    ' is parsed; any other header leaves the grid empty.
                    Select Case secID
                        Case "AlreMex RawData 1.0"
                            ' These column indexes are converted with CDbl. Every other index
                            ' after 0 is stored as the raw string.
                            Dim dblColumns As New List(Of Integer)({7, 8, 9, 11, 12, 13, 14, 15, 16})
                            ' Fields are separated by the character with code 166, not by commas
                            ' or tabs, so a comma inside a field stays part of it.
                            Dim Quotes As Char() = New Char() {ChrW(166)}
                            ' The second line holds the row count, which must be numeric for CInt.
                            Dim rCnt As Integer = CInt(sr.ReadLine)
                            Dim sLin As String
                            Dim LinSplit() As String
                            Dim Itm As Integer
                            Dim cTmp As String

                            ' Exactly rCnt empty rows are created up front and then filled in
                            ' place by index, so the count has to match the number of data lines
                            ' that follow.
                            WrkGrd.Rows.Add(rCnt)
                            For i = 0 To rCnt - 1
                                sLin = sr.ReadLine
                                ' Field n is written to column n, so each line's field order must
                                ' match the grid's column order. A line with fewer fields leaves
                                ' the remaining cells of its row empty.
                                LinSplit = sLin.Split(Quotes)

                                For Itm = 0 To LinSplit.Length - 1
                                    If Itm = 0 Then  'onOFF column: Boolean
                                        cTmp = LinSplit(Itm)
                                        ' An empty first field leaves the flag cell at its
                                        ' default, because CBool of an empty string would throw.
                                        If cTmp.Length > 0 Then
                                            WrkGrd(Itm, i).Value = CBool(LinSplit(Itm))
                                        End If
                                    Else
                                        If dblColumns.Contains(Itm) Then
                                            ' Numeric fields that GenStrings.IsValid rejects are
                                            ' left unset instead of being passed to CDbl.
                                            If GenStrings.IsValid(LinSplit(Itm)) Then
                                                WrkGrd(Itm, i).Value = CDbl(LinSplit(Itm))
                                            End If
                                        Else
                                            WrkGrd(Itm, i).Value = LinSplit(Itm)
                                        End If
                                    End If
                                Next
                            Next

                    End Select
                    sr.Close()
                End Using
            Case "FBK"
                ' These values persist across lines. STN, BS and PRISM lines only update them, and
                ' each shot line copies whatever they hold at that moment into a new row. cTargH,
                ' lsVA and lsHA are never assigned, so cells 11 to 13 of FBK shot rows stay empty.
                Dim cFrom As String = ""
                Dim cTo As String = "SS"
                Dim cHa As String = "AR"
                Dim cInstH As String = ""
                Dim cImpSta As String = ""
                Dim cElev As String = ""
                Dim cNorth As String = ""
                Dim cPNum As String = ""
                Dim cPrism As String = ""
                Dim cEast As String = ""
                Dim cTargH As String = ""
                Dim lsVA As String = ""
                Dim lsHA As String = ""
                Dim cImpDwg As String = ""
                Using sr As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    While sr.Peek >= 0
                        ' Each line is trimmed, passed through GenStrings.StripDouble, split on
                        ' single spaces and unquoted token by token, so tokens are addressed by
                        ' position in lsAns. A blank line gives one empty token, which matches no
                        ' case.
                        Dim lsDataLine As String = GenStrings.StripDouble(sr.ReadLine().Trim)
                        Dim lsAns As New List(Of String)(lsDataLine.Split({" "c}))
                        For n = 0 To lsAns.Count - 1
                            lsAns(n) = GenStrings.UnQuote(lsAns(n))
                        Next
                        Select Case lsAns(0)
                            Case "AD", "F1", "FC1"  'AD_Angle and Distance, F1_Basic angle and distance, FC1_Basic angle, distance, leveling and coordinates from
                                ' cTo is "TR" for AD lines and "SS" for F1 and FC1 lines. Tokens
                                ' 2, 3, 4 and 5 go to cells 10, 5, 7 and 6. For example, "F1 A B C
                                ' D E" puts B in cell 10, C in cell 5, D in cell 7 and E in cell
                                ' 6.
                                cTo = IIf(lsAns(0) = "AD", "TR", "SS")
                                cImpSta = Trim(lsAns(3))
                                cElev = Trim(lsAns(5))
                                cNorth = Trim(lsAns(4))
                                cEast = Trim(lsAns(2))
                                ' Token 6 is optional. Without it, cImpDwg is reset, so an earlier
                                ' shot's value does not carry into this row.
                                If lsAns.Count > 6 Then
                                    cImpDwg = lsAns(6)
                                Else
                                    cImpDwg = ""
                                End If
                                WrkGrd.Rows.Add(True, cFrom, cTo, cHa, cInstH, cImpSta, cElev, cNorth, cPNum, cPrism, cEast, cTargH, lsVA, lsHA, "", "", "", cImpDwg)
                            Case "BS" 'Back Sight
                                cInstH = Trim(lsAns(1))
                            Case "HORIZ"
                                ' cHa starts as "AR" and this is its only assignment, so every FBK
                                ' shot row carries "AR" in cell 3.
                                If lsAns(1) & " " & lsAns(2) = "ANGLE RIGHT" Then cHa = "AR"
                            Case "PRISM"    'prism constant
                                cPrism = Trim(lsAns(1))
                            Case "NEZ"
                                If lsAns.Count > 5 Then
                                    cImpDwg = lsAns(5)
                                Else
                                    cImpDwg = ""
                                End If
                                ' This writes a coordinate-only row marked "SP". Tokens 1 to 4
                                ' fill cells 10 to 13 and the optional token 5 fills cell 17; no
                                ' station state is used.
                                WrkGrd.Rows.Add(True, "", "SP", "", "", "", "", "", "", "", lsAns(1), lsAns(2), lsAns(3), lsAns(4), "", "", "", cImpDwg)
                            Case "STN"
                                ' STN sets the from-station (cell 1) and cPNum (cell 8) for every
                                ' following shot until the next STN line.
                                cFrom = lsAns(1)
                                cPNum = lsAns(2)
                            Case "ZD"
                                ' Only the "VD" variant of a ZD line makes a row, always with "SS"
                                ' and "AZ". Its tokens 3, 4, 5, 2 and 6 go to cells 5, 7, 9, 10
                                ' and 17. "VA" lines are accepted and ignored.
                                Select Case lsAns(1)
                                    Case "VA"           ' Vertical Angle
                                    Case "VD"           ' Vertical Distance
                                        WrkGrd.Rows.Add(True, cFrom, "SS", "AZ", "", lsAns(3), "", lsAns(4), "", lsAns(5), lsAns(2), "", "", "", "", "", "", lsAns(6))
                                End Select
                        End Select
                    End While
                    sr.Close()
                End Using
            Case "GSI"
                ' cTo, cAz and cBakSta are never changed below, so every GSI record goes to
                ' AddRecord with "SS", "AR" and an empty back station. Angles, distance and
                ' heights keep their last value from one record to the next unless a later word
                ' replaces them.
                Dim cFrom As String = ""
                Dim cTo As String = "SS"
                Dim cAz As String = "AR"
                Dim cBakSta As String = ""
                Dim nHA As String = ""
                Dim nVA As String = ""
                Dim cLen As String = ""
                Dim cInstH As String = ""
                Dim cTargH As String = ""
                Dim cImpDwg As String = ""
                Dim nNorth As String = ""
                Dim nEast As String = ""
                Dim nElev As String = ""
                Dim cHR As String = ""
                Dim cDataRec As String = ""

                Dim recList As New List(Of String)
                Dim recArr As List(Of String) = System.IO.File.ReadAllLines(FilNam).ToList

                ' A first line that starts with "*" selects 24-character words; otherwise words
                ' are 16 characters wide. The width chosen from the first line is used for the
                ' whole file.
                Dim recordLen As Integer = IIf(recArr(0).StartsWith("*"), 24, 16)

                ' Lines are joined into logical records. After "*" is removed, every line starting
                ' with "11" begins a new record and any other line is appended to the current one,
                ' so a block spread over several lines is parsed as one string.
                For Each recLin As String In recArr
                    recLin = recLin.Replace("*", "")

                    If recLin.StartsWith("11") Then
                        If GenStrings.IsValid(cDataRec) Then recList.Add(cDataRec)
                        cDataRec = ""
                    End If

                    cDataRec &= recLin
                Next

                ' The final record is flushed here, since no later "11" line closes it.
                If GenStrings.IsValid(cDataRec) Then recList.Add(cDataRec)

                ' Coordinates and the code string are cleared for each record so they never leak
                ' into the next one, unlike the angles, distance and heights.
                For Each drd In recList
                    nNorth = ""
                    nEast = ""
                    nElev = ""
                    cHR = ""
                    ' GenStrings.SplitLength cuts the record into words of recordLen characters;
                    ' blank words are skipped below.
                    Dim rArr As List(Of String) = GenStrings.SplitLength(drd, recordLen, True)

                    For Each fld As String In rArr
                        If (GenStrings.IsValid(fld.Trim)) Then
                            fld = fld.Trim

                            ' In a trimmed word, the first two characters give the word type and
                            ' the data starts at index 7. For example, "21.324+12345670" gives
                            ' type "21" and data "12345670".
                            Dim cRecordType As String = fld.Substring(0, 2)
                            Dim cWordInfo As String = fld.Substring(2, 4)
                            Dim PtFnc As String = fld.Substring(4, 1)
                            Dim DataStr As String = fld.Substring(7)
                            ' Leading zeros are stripped, so each decimal point below is placed by
                            ' counting digits from the right end. NotAllZero decides whether the
                            ' value counts as present, and an absent value becomes a zero string.
                            Dim dataVal As String = DataStr.TrimStart("0"c)
                            Dim validDat As Boolean = NotAllZero(dataVal)

                            Select Case cRecordType
                                Case "11" 'Point No
                                    cImpDwg = dataVal
                                    If cFrom = "" Then cFrom = cImpDwg
                                Case "21" 'Hz Angle
                                    ' Angles keep four of the last five digits as decimals, so
                                    ' "12345670" becomes "123" & "." & "4567" = "123.4567" and the
                                    ' final digit is dropped.
                                    nHA = If(validDat, dataVal.Substring(0, dataVal.Length - 5) & "." & dataVal.Substring(dataVal.Length - 5, 4), "0.0000")
                                Case "22"
                                    nVA = If(validDat, dataVal.Substring(0, dataVal.Length - 5) & "." & dataVal.Substring(dataVal.Length - 5, 4), "0.0000")
                                Case "31"
                                    ' Lengths get three decimals, so "12345" becomes "12.345".
                                    cLen = If(validDat, dataVal.Substring(0, dataVal.Length - 3) & "." & dataVal.Substring(dataVal.Length - 3, 3), "0.000")
                                Case "71" To "79"
                                    If validDat Then
                                        ' Word types 71 to 79 are concatenated with single spaces
                                        ' in the order they appear, skipping values that
                                        ' NotAllZero rejects.
                                        cHR &= IIf(cHR.Length > 0, " ", "") & dataVal
                                    End If
                                ' Types 81/84, 82/85 and 83/86 each share a slot, so whichever
                                ' appears later in the record wins.
                                Case "81", "84"
                                    nEast = If(validDat, dataVal.Substring(0, dataVal.Length - 3) & "." & dataVal.Substring(dataVal.Length - 3, 3), "0.000")
                                Case "82", "85"
                                    nNorth = If(validDat, dataVal.Substring(0, dataVal.Length - 3) & "." & dataVal.Substring(dataVal.Length - 3, 3), "0.000")
                                Case "83", "86"
                                    ' Elevation gets two decimals and does not consult validDat.
                                    ' "12345" becomes "123.45", while a value of one or two digits
                                    ' is prefixed with "0.", so "5" becomes "0.5".
                                    If Len(dataVal) > 2 Then
                                        nElev = dataVal.Substring(0, dataVal.Length - 2) & "." & dataVal.Substring(dataVal.Length - 2, 2)
                                    Else
                                        nElev = "0." & dataVal
                                    End If
                                Case "87"
                                    ' When GenStrings.IsValid rejects the stripped value, the
                                    ' height becomes "0.00". Otherwise NotAllZero chooses between
                                    ' the three-decimal value and "0.000".
                                    If GenStrings.IsValid(dataVal.Trim) Then
                                        cTargH = If(validDat, dataVal.Substring(0, dataVal.Length - 3) & "." & dataVal.Substring(dataVal.Length - 3, 3), "0.000")
                                    Else
                                        cTargH = "0.00"
                                    End If
                                Case "88"
                                    cInstH = If(validDat, dataVal.Substring(0, dataVal.Length - 3) & "." & dataVal.Substring(dataVal.Length - 3, 3), "0.000")
                            End Select
                        End If
                    Next

                    ' cFrom is only filled by an "11" word while it is empty, and it is emptied
                    ' after each AddRecord. Each record therefore reports its own point number as
                    ' both from-station and cImpDwg, and a record without an "11" word is not
                    ' added.
                    If GenStrings.IsValid(cFrom) Then
                        AddRecord("T", cFrom, cTo, cAz, cBakSta, nHA, nVA, cLen, cInstH, cTargH, cImpDwg, nNorth, nEast, nElev, cHR)
                        cFrom = ""
                    End If
                Next

            Case "GTS7"  'SET outputfile
                Dim cBakSta As String = ""
                Dim cTo As String = ""
                Dim cHA As String = ""
                Dim cImpSta As String = ""
                Dim cLen As String = ""
                Dim InstH As String = ""
                Dim nSloDis As String = ""
                Dim nElev As String = ""
                Dim nInstH As String = ""
                Dim cCode As String = ""
                Dim cY As String = ""
                Dim cX As String = ""
                Dim cZ As String = ""
                Dim cDesc As String = ""
                ' cTo starts as "SS". LastCmd holds the command of the previous line, so that SD
                ' and XYZ lines can tell what they follow.
                cTo = "SS"
                Dim LastCmd As String = ""

                Dim TmpLin As String
                Dim CmdLine As String
                Dim CmdAry() As String
                Dim LinePos As Short
                Dim Cmd As String

                ' Open and input the file file
                FileOpen(1, FilNam, OpenMode.Input)
                ' The file is read through legacy VB file number 1, and the Finally block closes
                ' it even when parsing throws.
                Try
                Do
                    ' The exit test is at the bottom of the loop, so one line is read before EOF
                    ' is first checked.
                    TmpLin = LineInput(1)

                    ' Seperate out the command and data fields of the record
                    LinePos = InStr(TmpLin, Chr(32))
                    ' The command is the text up to the first space, and the rest of the line,
                    ' split on commas, is the data. For example, "BS 101,1.500" gives CmdLine "BS"
                    ' and CmdAry {"101", "1.500"}.
                    CmdLine = Trim(Mid(TmpLin, 1, LinePos))
                    ' Mid starts at the space itself, which Trim then removes; at most 1024
                    ' characters from that point are kept.
                    Cmd = Trim(Mid(TmpLin, LinePos, 1024))

                    ' Split out the data into an array
                    CmdAry = Split(Cmd, ",")

                    ' Commands are matched here without regard to case. LastCmd stores them as
                    ' written, so the SD and XYZ checks against it only match upper-case commands.
                    Select Case UCase(CmdLine)
                        ' BKB, BS, FS and SS only store values; no record is written until an SD
                        ' line arrives.
                        Case "BKB"
                            cImpSta = CmdAry(0)
                            cLen = CmdAry(1)
                            cHA = "AZ"

                        Case "BS"
                            cImpSta = CmdAry(0)
                            nInstH = CmdAry(1)
                            cTo = "TR"
                            cHA = "AZ"

                        Case "FS"
                            cCode = CmdAry(0)
                            nInstH = CmdAry(1)
                            cDesc = CmdAry(2)
                            cTo = "TR"
                            cHA = "AR"

                        Case "HV"
                            cLen = CmdAry(0)
                            InstH = CmdAry(1)

                        Case "SD"
                            cLen = CmdAry(0)
                            InstH = CmdAry(1)
                            nSloDis = CmdAry(2)
                            ' An SD line writes one record, chosen by the command on the line just
                            ' before it. After BS it uses direction type "AZ" with no code or
                            ' coordinates; after FS or SS it uses "AR" with code and coordinates.
                            ' After any other command nothing is written.
                            Select Case LastCmd
                                Case "BS"
                                    AddRecord("T", cBakSta, cTo, "AZ", "", cLen, InstH, nSloDis, nElev, nInstH, cImpSta, "", "", "", cDesc)
                                Case "FS"
                                    AddRecord("T", cBakSta, cTo, "AR", cImpSta, cLen, InstH, nSloDis, nElev, nInstH, cCode, cY, cX, cZ, cDesc)
                                Case "SS"
                                    AddRecord("T", cBakSta, cTo, "AR", cImpSta, cLen, InstH, nSloDis, nElev, nInstH, cCode, cY, cX, cZ, cDesc)
                            End Select
                            ' Coordinates and description are cleared after every SD, so they
                            ' belong only to the shot that used them.
                            cY = ""
                            cX = ""
                            cZ = ""
                            cDesc = ""

                        Case "SS"
                            cCode = CmdAry(0)
                            nInstH = CmdAry(1)
                            cDesc = CmdAry(2)
                            cTo = "SS"
                            cHA = "AR"

                        Case "STN"
                            cCode = CmdAry(0)
                            nElev = CmdAry(1)
                            cDesc = CmdAry(2)
                            ' The station's code becomes cBakSta, the from-station of every later
                            ' SD record, until another STN line.
                            cBakSta = cCode

                        Case "XYZ"
                            cX = CmdAry(0)
                            cY = CmdAry(1)
                            cZ = CmdAry(2)

                            If LastCmd = "STN" Then
                                ' An XYZ line directly after STN writes a coordinate-only "SP"
                                ' record for the station. cY (CmdAry(1)) is passed before cX
                                ' (CmdAry(0)), and the coordinates are cleared below whether or
                                ' not a record was written.
                                AddRecord("T", "", "SP", "", "", "", "", "", "", "", cCode, cY, cX, cZ, cDesc)
                            End If
                            cY = ""
                            cX = ""
                            cZ = ""
                            cDesc = ""
                    End Select
                    LastCmd = CmdLine
                Loop Until EOF(1)
                Finally
                    FileClose(1)
                End Try

            Case "LUP"
                ' This clears the rows a second time, right before the binary read.
                WrkGrd.Rows.Clear()
                ' A BinaryReader created without an encoding decodes text as UTF-8, and ReadChars
                ' counts characters. The fixed layout therefore stays in step with the bytes only
                ' while the text fields hold single-byte characters.
                Using fs As New System.IO.BinaryReader(System.IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                    Dim FileID As String
                    Dim Version As String
                    Dim Credits As String

                    Dim NumParts As Short
                    Dim PartCode As Short
                    Dim PartSize As Short
                    Dim Partition As Short
                    Dim Size As Short
                    Dim VRqType As Short

                    Dim ComData As String
                    Dim inst As String
                    Dim tgt As String
                    Dim FieldCode As String
                    Dim Units As String
                    Dim Unit As String
                    Dim pnt As String
                    Dim PntNam As String
                    Dim AZ As String
                    Dim HA As String
                    Dim SD As String
                    Dim HD As String
                    Dim Rmt As String
                    Dim nN As Double
                    Dim Zn As Short
                    Dim nE As Single
                    Dim nZ As Double
                    Dim VaLen As String
                    Dim VaMin As String
                    Dim VaSec As String
                    Dim ZaLen As Short
                    Dim ZaMin As Short
                    Dim ZaFlg As Short
                    Dim ZaSec As String
                    Dim NextPos As Short
                    Dim i As Short
                    Dim iPart As Integer
                    Dim iRec As Short
                    Dim nY As Single
                    Dim nX As Single
                    Dim nH As Single
                    Dim sNz As String
                    Dim sNn As String
                    Dim sNh As String
                    Dim sDesc As String

                    ' The header starts with a 10-character identifier and a 6-character version.
                    ' Only version "3.0" (after trimming) is parsed; any other version leaves the
                    ' grid empty.
                    FileID = New String(fs.ReadChars(10))
                    Version = New String(fs.ReadChars(6))

                    If Version.Trim = "3.0" Then
                        ' Next come the record count, 40 characters of credits, 46 skipped bytes,
                        ' a count of 20-byte blocks, two Int16 values and PartSize blocks of 18
                        ' bytes. Only the record count and the two block counts are used later,
                        ' and the NumParts records follow directly after these blocks.
                        NumParts = fs.ReadInt16()
                        Credits = New String(fs.ReadChars(40))
                        fs.ReadBytes(46)
                        Partition = fs.ReadInt16()

                        For i = 0 To Partition - 1
                            fs.ReadBytes(20)
                        Next

                        PartCode = fs.ReadInt16()
                        PartSize = fs.ReadInt16()

                        For iPart = 0 To PartSize - 1
                            fs.ReadBytes(18)
                        Next

                        ' Each record is 85 fixed bytes of text, Int16, Double and Single fields
                        ' in exactly this order, followed by Size characters of comment. Every
                        ' field must be read even when it is unused, or all later records would be
                        ' misaligned.
                        For iRec = 1 To NumParts
                            FieldCode = New String(fs.ReadChars(8))
                            VRqType = fs.ReadInt16()
                            Units = New String(fs.ReadChars(8))
                            nZ = fs.ReadDouble()
                            nN = fs.ReadDouble()
                            nH = fs.ReadSingle()
                            Zn = fs.ReadInt16()
                            NextPos = fs.ReadInt16()
                            ZaLen = fs.ReadInt16()
                            ZaMin = fs.ReadInt16()
                            ZaFlg = fs.ReadInt16()
                            pnt = New String(fs.ReadChars(8))
                            inst = New String(fs.ReadChars(1))
                            VaLen = New String(fs.ReadChars(7))
                            VaMin = New String(fs.ReadChars(7))
                            nE = fs.ReadSingle()
                            nX = fs.ReadSingle()
                            nY = fs.ReadSingle()
                            Size = fs.ReadInt16()
                            ComData = New String(fs.ReadChars(Size))

                            ' Records with VRqType 3 or more are read but not added. Type 1
                            ' becomes "TR" and any lower type becomes "SS".
                            If VRqType < 3 Then
                                tgt = FieldCode.Trim
                                Rmt = IIf(VRqType = 1, "TR", "SS")
                                AZ = ""
                                ' The one-character inst codes A, F, N, R and L map to direction
                                ' types. Any other code except B leaves AZ empty.
                                Select Case inst
                                    Case "A"                'Angle reading
                                        AZ = "AZ"
                                    Case "F"                'Angle reading flipped to face left
                                        AZ = "AR"
                                    Case "N"                'Angle reading flipped across N meridian
                                        AZ = "AL"
                                    Case "R"                'Angle reading right
                                        AZ = "DR"
                                    Case "L"                'Angle reading left
                                        AZ = "DL"
                                    Case "B"                'Bearing
                                        ' For a bearing, the first digit of VaLen gives the
                                        ' quadrant and is then replaced by a space. For example,
                                        ' "9451230" becomes " 451230" with AZ "NE", which the
                                        ' split below turns into " 45.1230" and, after Trim,
                                        ' "45.1230". A digit other than 9, 3, 1 or 7 leaves AZ
                                        ' empty.
                                        Select Case VaLen.Substring(0, 1)
                                            Case "9"        'NE
                                                AZ = "NE"
                                            Case "3"        'SE
                                                AZ = "SE"
                                            Case "1"        'SW
                                                AZ = "SW"
                                            Case "7"        'NW
                                                AZ = "NW"
                                        End Select
                                        VaLen = " " & VaLen.Substring(1, 6)
                                End Select
                                PntNam = pnt.Trim
                                ' Both 7-character angle texts get a decimal point after their
                                ' third character, so "0451230" becomes "045.1230".
                                VaSec = VaLen.Substring(0, 3) & "." & VaLen.Substring(3, 4)
                                ZaSec = VaMin.Substring(0, 3) & "." & VaMin.Substring(3, 4)
                                ' ToString on these Single and Double values follows the current
                                ' culture, so the decimal separator depends on the machine
                                ' settings.
                                SD = nE.ToString
                                HD = nX.ToString
                                HA = nY.ToString
                                Unit = Units.Trim
                                sNz = nZ.ToString
                                sNn = nN.ToString
                                sNh = nH.ToString
                                sDesc = ComData.Trim
                                AddRecord("T", tgt, Rmt, AZ, PntNam, VaSec.Trim, ZaSec.Trim, SD, HD, HA, Unit, sNz, sNn, sNh, sDesc)
                            End If

                        Next
                    End If
                    fs.Close()
                End Using

            Case "PRJ"  'Sokkia
                ' State spans lines: each "AC" line writes the shot collected since the previous
                ' AC and opens a new one. Values not cleared after a write, such as angles,
                ' distance, heights and point names, carry into the next shot.
                Dim InsCmd As String = ""
                Dim CurInst As String = ""
                Dim inst As String = ""
                Dim rmt As String = ""
                Dim AZ As String = ""
                Dim PrvInst As String = ""
                Dim HA As String = ""
                Dim VA As String = ""
                Dim Dist As String = ""
                Dim InstH As String = ""
                Dim RmtH As String = ""
                Dim N As String = ""
                Dim Nrth As String = ""
                Dim E As String = ""
                Dim Z As String = ""
                Dim CodeFld As String = ""
                Dim sLine As String
                Dim sCode As String
                Dim sData As String

                FileOpen(1, FilNam, OpenMode.Input)

                Try
                Do
                    sLine = LineInput(1).Trim
                    ' The two-letter code is upper-cased, so codes match in any case. The AC
                    ' values stored in InsCmd are compared exactly as written.
                    sCode = UCase(Mid(sLine, 1, 2))
                    ' Each line is a two-letter code, one separator character, then the data. A
                    ' line shorter than that gives empty data.
                    sData = Strings.Right(sLine, Math.Max(0, Len(sLine) - 3))

                    Select Case sCode
                        Case "AC"
                            If GenStrings.IsValid(CurInst) Then
                                Select Case CurInst
                                    Case "OS", "SS", "BS"
                                        ' rmt is "SP" after OS and BS, so those shots are written
                                        ' as coordinate-only rows, while SS shots are written with
                                        ' angles and distance. A "PR" shot writes nothing.
                                        If rmt = "SP" Then
                                            AddRecord("T", "", rmt, "", "", "", "", "", "", "", N, Nrth, E, Z, CodeFld)
                                        Else
                                            AddRecord("T", inst, rmt, AZ, PrvInst, HA, VA, Dist, InstH, RmtH, N, Nrth, E, Z, CodeFld)
                                        End If
                                        ' Only coordinates and code are cleared after a write.
                                        Nrth = ""
                                        E = ""
                                        Z = ""
                                        CodeFld = ""
                                    Case "PR"
                                End Select
                            End If

                            ' An AC value other than OS, BS or SS keeps the previous rmt. CurInst
                            ' takes that value, so the shot it opens is never written, neither at
                            ' the next AC nor at end of file.
                            InsCmd = sData
                            Select Case InsCmd
                                Case "OS"   'Open Station
                                    rmt = "SP"
                                Case "BS"   'Resection foresight turn
                                    rmt = "SP"
                                Case "SS"   'Store Station
                                    rmt = "SS"
                            End Select
                            CurInst = InsCmd

                        Case "DS"   'Distance Slope
                            Dist = sData

                        Case "HZ"   'Horizontal Angle
                            HA = sData
                            AZ = "AR"

                        Case "IH"   'Instrument Height
                            InstH = sData

                        Case "PD"   'Prism Offset
                            CodeFld = sData

                        Case "PN"   'Point Number
                            ' The meaning of a point number depends on the open command. After OS
                            ' it is both the point and the instrument station, after SS only the
                            ' point, and after BS both the point and PrvInst.
                            Select Case InsCmd
                                Case "OS"       'Open Station
                                    N = sData
                                    inst = sData
                                Case "SS"       'Store Station
                                    N = sData
                                Case "BS"       'Resection foresight turn
                                    PrvInst = sData
                                    N = sData
                            End Select

                        Case "SH"   'Slope Height
                            RmtH = sData

                        Case "VT"   'Vertical Angle
                            VA = sData

                        Case "XC", "XX"  'Easting
                            E = sData

                        Case "YC", "YY"  'Northing
                            Nrth = sData

                        Case "ZC", "ZZ"  'Elevation
                            Z = sData
                    End Select
                Loop Until EOF(1)

                ' The last shot has no later "AC" line, so it is written here.
                Select Case CurInst
                    Case "OS", "SS", "BS"
                        If rmt = "SP" Then
                            AddRecord("T", "", rmt, "", "", "", "", "", "", "", N, Nrth, E, Z, CodeFld)
                        Else
                            AddRecord("T", inst, rmt, AZ, PrvInst, HA, VA, Dist, InstH, RmtH, N, Nrth, E, Z, CodeFld)
                        End If
                End Select
                Finally
                    FileClose(1)
                End Try

            Case "RW5"  'ADTG
                Dim row As Integer = 0
                ' A first field in this list marks a data record, whose two-letter fields are
                ' parsed into datRecord.
                Dim PntType() As String = {"BK", "OC", "SP", "TR", "SS", "FD", "FR", "BD", "BR", "LS"}
                Dim PntTypLst As New List(Of String)(PntType)

                ' These are the keys of datRecord, one per value the grid rows need. Every key
                ' starts as "" so the lookups below never miss.
                Dim PntChar() As String = {"OP", "PC", "AT", "BP", "HA", "VA", "SD", "HI", "HR", "PT", "NC", "EC", "EL", "DE"}
                Dim Columns As New List(Of String)(PntChar)

                Dim datRecord As New Dictionary(Of String, String)
                ' RcdMst lists the point numbers already written by SP, TR or SS lines or by red
                ' comment rows. A comment line that repeats a written shot is therefore turned
                ' into a row at most once.
                Dim RcdMst As New List(Of String)
                For Each ky In Columns
                    datRecord.Add(ky, "")
                Next

                Using sR As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    While sR.Peek >= 0
                        Dim lRd = sR.ReadLine().Trim
                        If GenStrings.IsValid(lRd) Then
                            Dim lAry As New List(Of String)(lRd.Split(","c))
                            Dim recTyp = PntTypLst.Contains(lAry(0))
                            ' newRec is non-zero for a line whose first field is in PntType, or
                            ' for a comment line that carries both ",OP" and ",FP". Other lines
                            ' are not parsed, but they still reach the row Select below.
                            Dim newRec As Integer = (If(PntTypLst.Contains(lAry(0)), 1, 0) + If(lRd.StartsWith("--") AndAlso lRd.Contains(",OP") AndAlso lRd.Contains(",FP"), 1, 0))

                            If newRec > 0 Then
                                Dim dtChar As String
                                Dim dtValue As String
                                For i = 1 To lAry.Count - 1
                                    ' Each field after the first is a two-letter code followed by
                                    ' its value. For example, "BRN45.1230E" gives code "BR" and
                                    ' value "N45.1230E".
                                    dtChar = lAry(i).Substring(0, 2)
                                    dtValue = lAry(i).Substring(2)

                                    Select Case dtChar
                                        Case "PN"       'Point number
                                            datRecord("PT") = dtValue
                                        ' The codes "N " and "E " include the trailing space, so
                                        ' they only match fields that begin with "N " or "E ".
                                        Case "N "       'north value
                                            datRecord("NC") = dtValue
                                        Case "E "       'east value
                                            datRecord("EC") = dtValue
                                        Case "HD"       'Horizontal Distance
                                            ' A horizontal distance is stored in the SD slot, and
                                            ' VA is set to "90.0000" with it.
                                            datRecord("SD") = dtValue
                                            datRecord("VA") = "90.0000"
                                        Case "FP"       'if freestation point is in file
                                            datRecord("PT") = dtValue

                                        Case "AZ", "AL", "AR", "DL", "DR"     'Direction
                                            datRecord("AT") = dtChar
                                            datRecord("HA") = dtValue

                                        Case "BR"       'Bearing
                                            ' A bearing value keeps its first and last letters as
                                            ' the quadrant and its middle as the angle, so
                                            ' "N45.1230E" gives AT "NE" and HA "45.1230".
                                            datRecord("AT") = dtValue.Substring(0, 1) & dtValue.Substring(dtValue.Length - 1, 1)
                                            datRecord("HA") = dtValue.Substring(1, dtValue.Length - 2)
                                        Case "ZE"       'Zenith Angle
                                            datRecord("VA") = dtValue
                                        Case "VA"       'Vertical Angle
                                            ' Unsigned vertical angles get a leading "+", so
                                            ' "5.3000" is stored as "+5.3000" while "-5.3000" is
                                            ' kept as it is.
                                            datRecord("VA") = IIf(dtValue.StartsWith("-"), dtValue, "+" & dtValue)
                                        Case "--"       'comment line (has all data of the line that is passed.
                                            datRecord("DE") = dtValue
                                        Case Else
                                            ' Any other code that is a datRecord key, such as OP,
                                            ' BP, HI, HR or EL, is stored directly; unknown codes
                                            ' are dropped.
                                            If datRecord.ContainsKey(dtChar) Then
                                                datRecord(dtChar) = dtValue
                                            End If
                                    End Select
                                Next
                            End If

                            ' The row written depends on the first two characters of the first
                            ' field, whether or not the line was parsed above.
                            Select Case lAry(0).Substring(0, 2)
                                Case "SP"
                                    ' SP lines give a coordinate row with point, NC, EC and EL in
                                    ' cells 10 to 13.
                                    WrkGrd.Rows.Add(True, "", "SP", "", "", "", "", "", "", "", datRecord("PT"), datRecord("NC"), datRecord("EC"), datRecord("EL"), "", "", "", datRecord("DE"))

                                    RcdMst.Add(datRecord("PT"))

                                Case "TR", "SS"
                                    WrkGrd.Rows.Add(True, datRecord("OP"), lAry(0), datRecord("AT"), datRecord("BP"), datRecord("HA"), datRecord("VA"), datRecord("SD"), datRecord("HI"), datRecord("HR"), datRecord("PT"), "", "", "", "", "", "", datRecord("DE"))

                                    RcdMst.Add(datRecord("PT"))
                                Case "BD", "FD", "BR", "FR"
                                    ' BD, FD, BR and FR lines are added switched off and drawn in
                                    ' grey from cell 1 onward. Cell 0 keeps its colour, and RcdMst
                                    ' is not updated.
                                    row = WrkGrd.Rows.Add(False, datRecord("OP"), lAry(0), datRecord("AT"), datRecord("BP"), datRecord("HA"), datRecord("VA"), datRecord("SD"), datRecord("HI"), datRecord("HR"), datRecord("PT"), "", "", "", "", "", "", datRecord("DE"))

                                    'make Back record and foresight record readonly
                                    For j = 1 To WrkGrd.ColumnCount - 1
                                        WrkGrd(j, row).Style.ForeColor = System.Drawing.Color.FromArgb(255, 192, 192, 192)
                                    Next
                                Case "--"   'comment line
                                    Dim IsSto As Boolean = False

                                    ' A comment carrying both OP and FP becomes a red row only the
                                    ' first time its point number appears. Its type is the first
                                    ' field without "--", so "--SS" gives "SS".
                                    If lRd.Contains(",OP") AndAlso lRd.Contains(",FP") AndAlso Not (RcdMst.Contains(datRecord("PT"))) Then
                                        RcdMst.Add(datRecord("PT"))
                                        IsSto = True
                                    End If

                                    If IsSto Then
                                        row = WrkGrd.Rows.Add(True, datRecord("OP"), lAry(0).Replace("--", ""), datRecord("AT"), datRecord("BP"), datRecord("HA"), datRecord("VA"), datRecord("SD"), datRecord("HI"), datRecord("HR"), datRecord("PT"), "", "", "", "", "", "", datRecord("DE"))
                                        'color code comments that are ghosted Shot records from backsight
                                        For j = 1 To WrkGrd.ColumnCount - 1
                                            WrkGrd(j, row).Style.ForeColor = System.Drawing.Color.FromArgb(255, 255, 0, 0)
                                        Next
                                    Else
                                        ' Any other comment becomes a switched-off "--" row
                                        ' holding the whole line with every "--" removed. Its
                                        ' visibility is taken from ShoCom once, at load time.
                                        row = WrkGrd.Rows.Add(False, "", "--", "", "", "", "", "", "", "", "", "", "", "", "", "", "", lRd.Replace("--", ""))
                                        'hide hidden comment messages that don't have a record because the backsight was not used.
                                        WrkGrd.Rows(row).Visible = ShoCom.Checked
                                    End If
                            End Select

                            ' After every non-empty line, all values except OP, BP, HI and HR are
                            ' cleared. The occupied point, backsight point and the two heights
                            ' thus carry forward into later shots, while per-shot values do not.
                            Dim keepCols As New List(Of String)({"OP", "BP", "HI", "HR"})
                            For Each ky In Columns
                                If Not (keepCols.Contains(ky)) Then
                                    datRecord(ky) = ""
                                End If
                            Next
                        End If
                    End While
                    sR.Close()
                End Using

            Case "SDR"  'Sokkia
                ' instNO and RcdMst are shared by both layouts. RcdMst holds every point number
                ' already written from an 08 or an 09 line, so a later line with the same point
                ' number is skipped even if its type differs.
                Dim instNO = ""
                Dim RcdMst As New List(Of String)
                Using sR As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    Dim H1 = sR.ReadLine.Trim 'file identifier
                    ' Only a first line starting with "00NMSDR" is parsed. Characters 4 to 8 name
                    ' the layout, so "00NMSDR33 ..." gives "SDR33".
                    If H1.StartsWith("00NMSDR") Then     'NMSDR   SDR33  1.12.2.83   06.27.06  10:14:30
                        Dim fileType As String = H1.Substring(4, 5)     '"SDR33" 'Could be SDR33 or SDR22 (Matrics and SFX units)
                        ' SHT and SVT are set by 02 and 03 lines and copied into cells 8 and 9 of
                        ' every later 09 row; before any such line they are 0.
                        Dim SHT As Double
                        Dim SVT As Double
                        Select Case fileType
                            Case "SDR22"    'revision/version file format
                                Dim Lin2 As String
                                Dim START As String
                                Dim OBJNO As String
                                Dim sVA As String
                                Dim dDist As Double
                                Dim svNo As Double
                                Dim svEl As Double
                                Dim svEa As Double
                                Dim Cmnt As String
                                Dim ptNo As String

                                ' Lines are fixed-column, with fields read by start position and
                                ' length, so each line must be long enough for the fields its type
                                ' reads. Type 08 gives an "SP" coordinate row and type 09 an "SS"
                                ' row with "AR"; other types only update header values or are
                                ' ignored.
                                Do While sR.Peek >= 0
                                    Lin2 = sR.ReadLine.Trim     'get next line of file string

                                    Select Case Lin2.Substring(0, 2)
                                        Case "02"
                                            SHT = GenStrings.ToDouble(Lin2.Substring(38, 10).Trim)
                                        Case "03"
                                            SVT = GenStrings.ToDouble(Lin2.Substring(4).Trim)
                                        Case "07" 'Header 7
                                            instNO = Lin2.Substring(8, 4).Trim
                                        Case "08"
                                            ptNo = Lin2.Substring(4, 4).Trim
                                            svNo = GenStrings.ToDouble(Lin2.Substring(8, 10).Trim)
                                            svEa = GenStrings.ToDouble(Lin2.Substring(18, 10).Trim)
                                            svEl = GenStrings.ToDouble(Lin2.Substring(28, 10).Trim)
                                            Cmnt = Lin2.Substring(38).Trim
                                            If Not RcdMst.Contains(ptNo) Then
                                                WrkGrd.Rows.Add(True, "", "SP", "", "", "", "", "", "", "", ptNo, svNo, svEa, svEl, "", "", "", Cmnt)
                                                RcdMst.Add(ptNo)
                                            End If
                                        Case "09"
                                            START = Lin2.Substring(4, 4).Trim
                                            ' The 09 angle fields are decimal numbers, turned into
                                            ' angle text with GenConvert.Dec2Dms. The field at 32
                                            ' goes to cell 5 and the one at 22 to cell 6.
                                            OBJNO = GenConvert.Dec2Dms(GenStrings.ToDouble(Lin2.Substring(32, 10).Trim), 0)
                                            sVA = GenConvert.Dec2Dms(GenStrings.ToDouble(Lin2.Substring(22, 10).Trim), 0)
                                            dDist = GenStrings.ToDouble(Lin2.Substring(12, 10).Trim)
                                            Cmnt = Lin2.Substring(42).Trim
                                            ptNo = Lin2.Substring(8, 4).Trim
                                            If Not RcdMst.Contains(ptNo) Then
                                                WrkGrd.Rows.Add(True, START, "SS", "AR", instNO, OBJNO, sVA, dDist, SHT, SVT, ptNo, "", "", "", "", "", "", Cmnt)
                                                RcdMst.Add(ptNo)
                                            End If

                                    End Select
                                Loop

                            Case "SDR33"
                                Dim Lin2 As String

                                Dim START As String

                                Dim OBJNO As String
                                Dim sVA As String
                                Dim dDist As Double
                                Dim svNo As Double

                                Dim svEl As Double
                                Dim svEa As Double
                                Dim Cmnt As String

                                Dim ptNo As String
                                ' This layout has the same record types as SDR22, but in
                                ' 16-character fields. An 08 line, for example, holds ptNo at 4,
                                ' svNo at 20, svEa at 36 and svEl at 52, with the comment from 68.
                                Do While sR.Peek >= 0
                                    Lin2 = sR.ReadLine.Trim 'get next line of file string
                                    Select Case Lin2.Substring(0, 2)
                                        Case "02"
                                            SHT = GenStrings.ToDouble(Lin2.Substring(68, 16).Trim)
                                        Case "03"
                                            SVT = GenStrings.ToDouble(Lin2.Substring(4).Trim)
                                        Case "07"
                                            instNO = Lin2.Substring(20, 16).Trim
                                        Case "08"
                                            ptNo = Lin2.Substring(4, 16).Trim
                                            svNo = GenStrings.ToDouble(Lin2.Substring(20, 16).Trim)
                                            svEa = GenStrings.ToDouble(Lin2.Substring(36, 16).Trim)
                                            svEl = GenStrings.ToDouble(Lin2.Substring(52, 16).Trim)
                                            Cmnt = Lin2.Substring(68).Trim
                                            If Not RcdMst.Contains(ptNo) Then
                                                WrkGrd.Rows.Add(True, "", "SP", "", "", "", "", "", "", "", ptNo, svNo, svEa, svEl, "", "", "", Cmnt)
                                                RcdMst.Add(ptNo)
                                            End If
                                        Case "09"
                                            START = Lin2.Substring(4, 16).Trim
                                            ' In this layout the angle at 68 fills cell 5 and the
                                            ' one at 52 fills cell 6; the distance is at 36 and
                                            ' the comment starts at 84.
                                            OBJNO = GenConvert.Dec2Dms(GenStrings.ToDouble(Lin2.Substring(68, 16).Trim), 0)
                                            sVA = GenConvert.Dec2Dms(GenStrings.ToDouble(Lin2.Substring(52, 16).Trim), 0)
                                            dDist = GenStrings.ToDouble(Lin2.Substring(36, 16).Trim)
                                            Cmnt = Lin2.Substring(84).Trim
                                            ptNo = Lin2.Substring(20, 16).Trim
                                            If Not RcdMst.Contains(ptNo) Then
                                                WrkGrd.Rows.Add(True, START, "SS", "AR", instNO, OBJNO, sVA, dDist, SHT, SVT, ptNo, "", "", "", "", "", "", Cmnt)
                                                RcdMst.Add(ptNo)
                                            End If
                                    End Select
                                Loop
                        End Select
                    End If
                    sR.Close()
                End Using
        End Select

        ' The final status line is echoed to the same active editor that showed the start message.
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Reading Raw Data File ... Done.", True)

        ' Set column sizing -------------------------------------------------------------
        For j As Short = 0 To WrkGrd.ColumnCount - 2
            ' Every column but the last sizes to its contents, the last one fills the remaining
            ' width, and row heights follow their cells.
            WrkGrd.Columns(j).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Next
        WrkGrd.Columns(WrkGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        WrkGrd.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        WrkGrd.AutoResizeColumns()
        ' AutoResize runs once here, over all loaded rows, instead of after each added row.
        WrkGrd.AutoResizeRows()
        ' This undoes the SuspendLayout and Enabled = False set at the start.
        WrkGrd.ResumeLayout()
        WrkGrd.Enabled = True
        ' Set column sizing -------------------------------------------------------------
        Me.Cursor = Cursors.Default
        GenSystem.DoEvents()
    End Sub
#End Region
End Class
