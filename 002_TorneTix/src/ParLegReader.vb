' Turns a pasted or opened metes-and-bounds description into a traverse grid and an AutoCAD
' polyline. DataEval reduces the uppercased text to one THENCE line per leg. PrcTxt then splits
' each line into words, picks out the bearing, distance, curve data and destination, and colours
' those spans in DesTxt. It adds one grid row per leg after the fixed POB row that FormatGrid
' creates. CalcGrid walks the rows from the POB, writes each leg's northing and easting and
' reports the closure, and DrwRes draws the rows as a polyline using the bulge column. The curve
' panel uses ExtCurveX to convert between a leg's bulge and its other curve values, and the grid
' can be scaled, exported or re-anchored at a picked point.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.IO

Partial Public Class ParLegReader

    '===================================================================================================
    '= Class Level Declarations
    '===================================================================================================
    Private ObjKey As String = "ParLegRed"
    ''' <summary>
    ''' Caption captured at the end of MainForm_Load, after any product prefix; the paste and open
    ''' handlers rebuild the title from it so a file name is never appended twice.
    ''' </summary>
    Private DiaCap As String = ""
    ''' <summary>
    ''' Set once at load from the editor's theme; the colouring steps in PrcTxt and FormatPage check
    ''' it to switch palettes and to force black text over highlights.
    ''' </summary>
    Private FrmDrk As Boolean = False

    Private Const BegWrd As String = "Thence"

    ''' <summary>
    ''' One word of a parsed line: its text with semicolons removed, and its character span within
    ''' the re-spaced copy of the line that PrcTxt builds, used to colour the word in DesTxt after
    ''' adding the line's offset.
    ''' </summary>
    Private Structure WordIndex
        Dim WrdStr As String
        ''' <summary>
        ''' Zero-based index of the word's first character; for the first word it keeps the
        ''' structure default of zero.
        ''' </summary>
        Dim WrdBeg As Int16
        ''' <summary>
        ''' Zero-based index one past the word's trailing space, so WrdBeg to WrdEnd covers the word
        ''' and that space; in "AB CD " AB gets 0 to 3 and CD gets 3 to 6.
        ''' </summary>
        Dim WrdEnd As Int16
        ''' <summary>
        ''' Taken before semicolons are removed, so it can exceed the length of WrdStr.
        ''' </summary>
        Dim WrdLen As Int16
    End Structure

    ''' <summary>
    ''' Recalculates coordinates and closure from the grid as it stands, which is needed after
    ''' editing bearings or distances or after applying SclDis.
    ''' </summary>
    Private Sub CalRes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalRes.Click
        CalcGrid()
    End Sub
    ''' <summary>
    ''' Converts a typed DDD.MMSS delta into decimal degrees in the delta field for the curve
    ''' solver; nothing is written when IsValid rejects the input.
    ''' </summary>
    Private Sub CrvDms_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CrvDms.Click
        Dim tmpDms As String = InputBox("Enter delta angle in DDD.MMSS format:", Me.Text)
        If IsValid(tmpDms) = True Then
            FDA.Text = Format(Dms2DD(tmpDms), FormatStr(8, False))
        End If
    End Sub
    ''' <summary>
    ''' Solves a curve from the two values named by the selected CmdLst entry, fills all eight curve
    ''' fields from the solution and writes the bulge into column 2 of the grid's current row; with
    ''' no entry selected nothing happens.
    ''' </summary>
    Private Sub CrvCal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CrvCal.Click
        If CmdLst.SelectedIndex > -1 Then
            Dim strCrv As String = ""
            Dim dblOp2 As Double = 0.0
            Dim dblOp3 As Double = 0.0
            Dim curExt As ExtCurveX

            ' Each entry maps to an ExtCurveX code, and the operand order belongs to the code
            ' rather than to the entry's wording: Delta, Chord passes the chord first and the
            ' delta second, and Radius, Chord passes the chord and then the radius.
            Select Case CmdLst.Text
                Case "Bulge, Chord"
                    strCrv = "BC"

                    dblOp2 = ToDouble(FBF.Text)
                    dblOp3 = ToDouble(FCL.Text)
                Case "Delta, Chord"
                    strCrv = "CD"

                    dblOp2 = ToDouble(FCL.Text)
                    dblOp3 = ToDouble(FDA.Text)
                Case "Delta, Radius"
                    strCrv = "DR"

                    dblOp2 = ToDouble(FDA.Text)
                    dblOp3 = ToDouble(FRD.Text)
                Case "Delta, Length"
                    strCrv = "DL"

                    dblOp2 = ToDouble(FDA.Text)
                    dblOp3 = ToDouble(FAL.Text)
                Case "Delta, Tangent"
                    strCrv = "DT"

                    dblOp2 = ToDouble(FDA.Text)
                    dblOp3 = ToDouble(FTD.Text)
                Case "Radius, Chord"
                    strCrv = "CR"

                    dblOp2 = ToDouble(FCL.Text)
                    dblOp3 = ToDouble(FRD.Text)
                Case "Radius, Length"
                    strCrv = "LR"

                    dblOp2 = ToDouble(FAL.Text)
                    dblOp3 = ToDouble(FRD.Text)
                Case "Radius, Tangent"
                    strCrv = "RT"

                    dblOp2 = ToDouble(FRD.Text)
                    dblOp3 = ToDouble(FTD.Text)
            End Select

            ' Results are shown only when CrvSol reports a solution; otherwise the fields and the
            ' grid are left untouched.
            curExt = New ExtCurveX(strCrv, dblOp2, dblOp3)

            If curExt.CrvSol = True Then
                FAL.Text = curExt.ArcLen.ToString
                FBF.Text = curExt.BulFac.ToString
                FCL.Text = curExt.ChdDis.ToString
                FDA.Text = curExt.TotDeg.ToString
                FED.Text = curExt.ExtDis.ToString
                FMO.Text = curExt.MidOrd.ToString
                FRD.Text = curExt.Radius.ToString
                FTD.Text = curExt.TanLen.ToString

                ' Uses the current cell's row, since WrkGrd_CellEnter enables CrvLyo only while a
                ' bulge cell after the POB is entered; coordinates are not recalculated here.
                WrkGrd.Item(2, WrkGrd.CurrentCell.RowIndex).Value = curExt.BulFac
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears both the raw and the processed text; the grid keeps its rows until the next
    ''' processing run.
    ''' </summary>
    Private Sub DesClr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesClr.Click
        DesRaw.Clear()
        DesTxt.Clear()
    End Sub
    ''' <summary>
    ''' Replaces the raw text with the clipboard text, drops any file name from the title and
    ''' processes the text at once; a clipboard without text leaves everything unchanged.
    ''' </summary>
    Private Sub DesPas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesPas.Click
        If My.Computer.Clipboard.ContainsText = True Then
            DesRaw.ResetText()
            DesRaw.Paste()
            Me.Text = DiaCap
            PrcTxt.PerformClick()
        Else
            MsgBox("Clipboard does not appear to contain text.", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    ''' <summary>
    ''' Ctrl+Enter reprocesses the raw text from the keyboard; the key is marked handled and focus
    ''' is returned to DesRaw after PrcTxt selects tab 1.
    ''' </summary>
    Private Sub DesRaw_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DesRaw.KeyDown
        If e.KeyCode = Keys.Enter AndAlso e.Control = True Then
            PrcTxt.PerformClick()
            e.Handled = True

            DesRaw.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Saves the raw description in the format chosen by the file extension; only .txt and .rtf are
    ''' written, so any other extension closes the dialog without saving. Empty text gives a message
    ''' instead.
    ''' </summary>
    Private Sub DesSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesSav.Click
        If DesRaw.Text.Length > 0 Then
            Dim DiaCtl As New SaveFileDialog
            With DiaCtl
                .Filter = "All Supported Formats|*.rtf;*.txt|" & _
                          "Rich Text Format (*.rtf)|*.rtf|" & _
                          "Plain Text Format (*.txt)|*.txt"

                .Title = "Save Document"

                If DiaCtl.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim fleFil As String = .FileName

                    ' Upper-casing the name before taking the extension lets the Select match .txt
                    ' and .TXT alike.
                    Dim StrExt As String = System.IO.Path.GetExtension(.FileName.ToUpper)

                    Select Case StrExt
                        Case ".TXT"
                            DesRaw.SaveFile(fleFil, RichTextBoxStreamType.PlainText)
                        Case ".RTF"
                            DesRaw.SaveFile(fleFil, RichTextBoxStreamType.RichText)
                    End Select
                End If
            End With

            DesRaw.Focus()
        Else
            MsgBox("Nothing To Save", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    ''' <summary>
    ''' Loads a description from an HTML, RTF or text file into DesRaw, puts the file name in the
    ''' caption and processes the text; cancelling only moves focus to DesTxt.
    ''' </summary>
    Private Sub DesOpn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesOpn.Click
        Dim OpnDia As New OpenFileDialog

        With OpnDia
            .Filter = "All Supported Formats|*.htm;*.rtf;*.txt|" & _
                      "Hypertext Markup Language (*.htm)|*.htm|" & _
                      "Rich Text Format (*.rtf)|*.rtf|" & _
                      "Plain Text Format (*.txt)|*.txt"

            .Title = "Open Document"

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim fleFil As String = .FileName

                ' Grid layout stays suspended through loading and through processing, which adds
                ' many rows, and resumes only after PrcTxt has finished.
                WrkGrd.SuspendLayout()

                Dim StrExt As String = System.IO.Path.GetExtension(fleFil).ToUpper

                Select Case StrExt
                    Case ".HTM"
                        ' HTML is converted to rich text through a hidden browser control, which
                        ' the Using block disposes once the text is copied.
                        Using brwBro As New WebBrowser
                            brwBro.Navigate(fleFil)

                            ' Pumps messages until the browser control stops loading the page. A
                            ' browser with no document (Mono's, which has no engine) loads nothing:
                            ' the page is then read from its file, as ParLegWriter reads one.
                            Do While brwBro.IsBusy = True AndAlso brwBro.Document IsNot Nothing
                                DoEvents()
                            Loop

                            If brwBro.Document IsNot Nothing Then
                                DesRaw.Rtf = RichText(brwBro)
                            Else
                                SetHtml(DesRaw, File.ReadAllText(fleFil))
                            End If
                        End Using
                    Case ".RTF"
                        ' RTF is loaded only when FileInUse reports the file free; otherwise the
                        ' raw text keeps its old contents, but the caption still changes and
                        ' processing still runs.
                        If FileInUse(fleFil) = False Then
                            DesRaw.LoadFile(fleFil, RichTextBoxStreamType.RichText)
                        Else
                            MsgBox("File Appears Open In Another Application", MsgBoxStyle.Exclamation)
                        End If
                    Case ".TXT"
                        DesRaw.LoadFile(fleFil, RichTextBoxStreamType.PlainText)
                End Select

                Me.Text = DiaCap & " [" & fleFil & "]"
                PrcTxt.PerformClick()
                WrkGrd.ResumeLayout()
            End If
        End With

        DesTxt.Focus()
    End Sub
    ''' <summary>
    ''' Draws the grid as one lightweight polyline in model space, reports its area and length, and
    ''' zooms to it; it needs the POB row plus at least two legs.
    ''' </summary>
    Private Sub DrwRes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrwRes.Click
        If WrkGrd.Rows.Count > 2 Then
            Dim dblAre As Double
            Dim dblLen As Double

            Dim extBnd As New Extents3d

            ' Everything is appended inside one transaction; the polyline's extents, area and
            ' length are read before the commit and used after it.
            Using dbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim modSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                ' Capacity hint of one vertex per row, the POB included.
                Using objPly As New Polyline(WrkGrd.Rows.Count)
                    For I As Integer = 0 To WrkGrd.Rows.Count - 1
                        Dim pt2XYC As Point2d
                        Dim dblX As Double
                        Dim dblY As Double
                        Dim dblV As Double

                        ' Column 4 holds the easting and column 3 the northing, matching CalcGrid
                        ' and GridPoint.
                        dblX = CDbl(WrkGrd(4, I).Value)
                        dblY = CDbl(WrkGrd(3, I).Value)
                        dblV = 0.0

                        If I < WrkGrd.RowCount - 1 _
                            AndAlso WrkGrd(2, I + 1).Value.ToString.Length > 0 Then
                            dblV = CDbl(WrkGrd(2, I + 1).Value)
                        End If

                        pt2XYC = New Point2d(dblX, dblY)

                        objPly.AddVertexAt(I, pt2XYC, dblV, 0.0, 0.0)
                    Next

                    modSpc.AppendEntity(objPly)
                    dbsTrn.AddNewlyCreatedDBObject(objPly, True)

                    extBnd = objPly.GeometricExtents
                    dblAre = objPly.Area
                    dblLen = objPly.Length
                End Using

                dbsTrn.Commit()
            End Using

            ' Zooms to the new polyline with the 0.05 factor passed to ZoomWindow, then echoes the
            ' area and length to three decimals.
            ZoomWindow(ActEdt, extBnd.MinPoint, extBnd.MaxPoint, 0.05)
            EchoString(ActEdt, "DS> Polyline Drawn, Area: " & _
                       dblAre.ToString("0.000") & ", Length: " & _
                       dblLen.ToString("0.000"), True)
            DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Shows the processed, highlighted description in a browser through the shared helper.
    ''' </summary>
    Private Sub DisBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisBro.Click
        GenRichTextBox.SendToBrowser(DesTxt)
    End Sub
    ''' <summary>
    ''' Stores the splitter width under the same registry key that MainForm_Load reads back.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
    End Sub
    ''' <summary>
    ''' Escape closes the form; because KeyPreview is set at load, this fires even when a child
    ''' control has focus.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Applies the dark palette when the editor uses a dark theme, prefixes the caption outside the
    ''' debugger, restores the splitter, prepares a grid holding only the POB row, and records the
    ''' final caption in DiaCap.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        FrmDrk = DarkTheme(ActEdt)
        If FrmDrk = True Then
            SetDark(Me, AppUseBlu)
        End If

        If Debugger.IsAttached _
            = False Then
            Me.Text = "MapWorks " & Me.Text
        End If

        ' Defaults to the current panel width when nothing was stored.
        SplCon.SplitterDistance _
            = CInt(RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width))

        LftLyo.Dock = DockStyle.Fill
        RgtLyo.Dock = DockStyle.Fill

        DesTxt.ReadOnly = True
        Me.KeyPreview = True

        FormatGrid()
        DiaCap = Me.Text
    End Sub
    ''' <summary>
    ''' Hides the form so the user can pick the POB in the drawing with only Endpoint snap on,
    ''' writes the point to the POB row, and recalculates when legs exist.
    ''' </summary>
    Private Sub PikPnt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PikPnt.Click
        Me.Hide()

        ' The previous snap setting is saved and restored after the prompt whatever its result, so
        ' a cancelled pick still gives back the user's snaps.
        Dim SisVar As Short = CShort(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("OSMODE"))

        EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", 1)

        Dim pntOpt As New PromptPointOptions(vbCrLf & "DS> Starting Point: ")
        pntOpt.AllowNone = False

        Dim pntRes As PromptPointResult = ActEdt.GetPoint(pntOpt)

        If pntRes.Status = PromptStatus.OK Then
            ' Northing goes into column 3 and easting into column 4; reprocessing the text later
            ' rebuilds the grid and returns the POB to the FormatGrid defaults.
            WrkGrd.Item(3, 0).Value = pntRes.Value.Y
            WrkGrd.Item(4, 0).Value = pntRes.Value.X

            If WrkGrd.RowCount > 1 Then CalcGrid()
        End If

        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", SisVar)

        Me.Show()
    End Sub
    ''' <summary>
    ''' Runs the whole parse. It normalises the raw text into THENCE lines in DesTxt and rebuilds
    ''' the grid. It then reads each line into a row of bearing, distance, bulge and destination,
    ''' colouring the spans it recognised, and finally recalculates coordinates and closure. Nothing
    ''' beyond DesTxt changes when DataEval returns fewer than two characters.
    ''' </summary>
    Private Sub PrcTxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcTxt.Click
        ' Highlight colours: the bearing and distance use ClrCal and ClrCur, a radius used for a
        ' chord curve uses ClrErr, resolved curve words use ClrFnd, and the destination uses
        ' ClrRoW; the dark set swaps in darker shades.
        Dim ClrCal As Color = Color.Yellow
        Dim ClrCur As Color = Color.Yellow
        Dim ClrErr As Color = Color.LightCyan
        Dim ClrFnd As Color = Color.PaleGreen
        Dim ClrRoW As Color = Color.Gainsboro

        If FrmDrk = True Then
            ClrCal = Color.Khaki
            ClrCur = Color.Khaki
            ClrErr = Color.MediumTurquoise
            ClrFnd = Color.LimeGreen
            ClrRoW = Color.DeepSkyBlue
        End If

        ' Any of these words marks the line as a candidate curve.
        Dim srtCal As New List(Of String)({"CHORD", "CURVE", "RADIUS"})

        DesTxt.Text = DataEval(DesRaw.Text.ToUpper)

        If DesTxt.Text.Length > 1 Then
            FormatPage()
            FormatGrid()

            ' Character offset of the current line's start within DesTxt.Text; it is added to word
            ' spans so the colouring lands on the right line.
            Dim intOfs As Int16 = 0
            ' Starts from the fresh POB row, so the running point and PntLst begin at easting
            ' 10000, northing 5000.
            Dim pntBeg As New Point3d(CDbl(WrkGrd(4, 0).Value), CDbl(WrkGrd(3, 0).Value), 0)

            ' Points reached so far in the parse; the tangent-curve case needs the last two of
            ' them to know the incoming direction.
            Dim PntLst As New List(Of Point3d)
            PntLst.Add(pntBeg)

            For Each SrcTxt In DesTxt.Lines
                If IsValid(SrcTxt) = True Then
                    ' The line is re-spaced the same way as in DataEval's plain-text branch, then
                    ' a trailing space is appended so the loop below closes the last word.
                    Dim strTmp As String = StripDouble(SrcTxt).Trim
                    Dim wrdTmp As New WordIndex
                    Dim wrdLst As New List(Of WordIndex)

                    For I As Integer = 0 To 9
                        strTmp = strTmp.Replace("N" & I.ToString, "N " & I.ToString)
                        strTmp = strTmp.Replace("S" & I.ToString, "S " & I.ToString)
                    Next

                    strTmp = strTmp & " "

                    Dim wrdStr As String = ""

                    ' Splits on single spaces and records each word's span; two spaces in a row
                    ' yield an empty word.
                    For I As Integer = 1 To strTmp.Length
                        Dim WrkStr As String = strTmp.Substring(I - 1, 1)

                        If WrkStr = " " Then
                            wrdTmp.WrdStr = wrdStr.Replace(";", "")
                            wrdTmp.WrdEnd = CShort(I)

                            wrdTmp.WrdLen = CShort(wrdStr.Length)
                            wrdLst.Add(wrdTmp)

                            wrdTmp.WrdBeg = CShort(I)
                            wrdTmp.WrdEnd = 0
                            wrdStr = ""
                        Else
                            wrdStr = wrdStr & WrkStr
                        End If
                    Next

                    ' The curve test runs over the raw word list, before unit words are removed.
                    Dim blnCrv As Boolean = False
                    For Each wrdTmp In wrdLst
                        If srtCal.Contains(wrdTmp.WrdStr) = True Then
                            blnCrv = True
                            Exit For
                        End If
                    Next

                    ' Unit words are dropped so degrees, minutes and seconds sit next to each
                    ' other: N 45 DEGREES 30 MINUTES 15 SECONDS E becomes N 45 30 15 E.
                    Dim delLst As New List(Of Integer)

                    Dim srtDeg As New List(Of String)({"DEGREES", "MINUTES", "SECONDS"})

                    For I As Integer = 0 To wrdLst.Count - 1
                        If srtDeg.Contains(wrdLst(I).WrdStr) = True Then
                            delLst.Add(I)
                        End If
                    Next

                    DeleteItems(wrdLst, delLst)

                    ' Word indexes found below: intBrg is the first N or S word, intDis the first
                    ' E or W word after it, and intCur the first number containing a decimal point
                    ' after that; -1 means not found. A distance without a decimal point is not
                    ' recognised.
                    Dim intBrg As Int16 = -1
                    Dim intDis As Int16 = -1
                    Dim strBrg As String = ""
                    Dim intCur As Int16 = -1
                    Dim strCur As String = ""

                    Dim dirNsA As New List(Of String)({"N", "NORTH", "S", "SOUTH"})
                    Dim dirEwA As New List(Of String)({"E", "EAST", "W", "WEST"})

                    For I As Integer = 0 To wrdLst.Count - 1
                        If dirNsA.Contains(wrdLst(I).WrdStr) = True Then
                            If intBrg = -1 Then intBrg = CShort(I)
                        ElseIf dirEwA.Contains(wrdLst(I).WrdStr) = True Then
                            If intBrg > -1 Then
                                If intDis = -1 Then intDis = CShort(I)
                            End If
                        ElseIf IsNumeric(wrdLst(I).WrdStr) = True Then
                            If wrdLst(I).WrdStr.Contains(".") Then
                                If intDis > -1 AndAlso I > intDis AndAlso intCur = -1 Then
                                    intCur = CShort(I)
                                End If
                            End If
                        End If
                    Next

                    ' Index 0 is the THENCE word, so a bearing must start at a later word; all
                    ' three parts must be found before the bearing is read.
                    If intBrg > 0 And intDis > 0 And intCur > 0 Then
                        ' A lone 0 is widened to 00 so zero minutes or seconds keep two digits
                        ' once the words are joined without spaces.
                        For I As Integer = intBrg To intDis
                            Dim wrdFix As WordIndex = wrdLst(I)
                            If wrdFix.WrdStr = "0" Then wrdFix.WrdStr = "00"
                            wrdLst(I) = wrdFix
                        Next

                        ' Joins the bearing words with no separator and strips direction words and
                        ' symbols: N 45°30'15" E gives N453015E, and N 45 0 15 E gives N450015E.
                        strBrg = JoinItems(wrdLst, intBrg, intDis)

                        strBrg = strBrg.Replace("NORTH", "N").Replace("SOUTH", "S")
                        strBrg = strBrg.Replace("°", "").Replace("'", "").Replace("’", "").Replace("""", "")

                        strBrg = strBrg.Replace("EAST", "E").Replace("WEST", "W")

                        ' The bearing span runs from the first direction word to the end of the E
                        ' or W word, shifted by the line's offset.
                        SetBackColor(DesTxt, intOfs + wrdLst(intBrg).WrdBeg, _
                                     intOfs + wrdLst(intDis).WrdEnd, ClrCal)

                        SetForeColor(DesTxt, intOfs + wrdLst(intBrg).WrdBeg, _
                                     intOfs + wrdLst(intDis).WrdEnd, Color.Black)
                    End If

                    ' The distance is kept as text here and converted when the row is added; on a
                    ' curve line it is taken as the chord length that CalcGrid steps along.
                    If intCur > 0 Then
                        strCur = wrdLst(intCur).WrdStr

                        SetBackColor(DesTxt, intOfs + wrdLst(intCur).WrdBeg, _
                                     intOfs + wrdLst(intCur).WrdEnd, ClrCur)

                        SetForeColor(DesTxt, intOfs + wrdLst(intCur).WrdBeg, _
                                     intOfs + wrdLst(intCur).WrdEnd, Color.Black)
                    End If

                    Dim strBul As String = ""

                    ' A curve word alone does not make a curve row: blnCrv ends true only when one
                    ' of the two cases below produces a bulge, otherwise the row's bulge cell is
                    ' greyed.
                    If blnCrv = True Then
                        Dim blnFnd As Boolean = False

                        ' Each fragment holds the keyword's index and the index of the first
                        ' following word other than OF, TO or THE; RADIUS OF 500.00 gives the
                        ' RADIUS index and the 500.00 index.
                        Dim frgCur As GenInteger.Int16Pair = WordFindFrag(wrdLst, "CURVE")
                        Dim frgRad As GenInteger.Int16Pair = WordFindFrag(wrdLst, "RADIUS")

                        If frgRad.Item1 > -1 AndAlso frgRad.Item2 > -1 Then
                            Dim strRad As String = wrdLst(frgRad.Item2).WrdStr
                            Dim dblRad As Double = ToDouble(strRad)

                            ' Case one: the line already gave a chord bearing and length, so the
                            ' bulge comes from the chord and the radius.
                            If IsValid(strBrg) = True AndAlso IsValid(strCur) = True Then
                                SetBackColor(DesTxt, intOfs + wrdLst(frgRad.Item1).WrdBeg, _
                                     intOfs + wrdLst(frgRad.Item2).WrdEnd, ClrErr)

                                If FrmDrk = True Then
                                    SetForeColor(DesTxt, intOfs + wrdLst(frgRad.Item1).WrdBeg, _
                                                 intOfs + wrdLst(frgRad.Item2).WrdEnd, Color.Black)
                                End If

                                Dim extCur As New ExtCurveX("CR", ToDouble(strCur), dblRad)
                                strBul = extCur.BulFac.ToString

                                If frgCur.Item2 > -1 Then
                                    SetBackColor(DesTxt, intOfs + wrdLst(frgCur.Item1).WrdBeg, _
                                                 intOfs + wrdLst(frgCur.Item2).WrdEnd, ClrFnd)

                                    If FrmDrk = True Then
                                        SetForeColor(DesTxt, intOfs + wrdLst(frgCur.Item1).WrdBeg, _
                                                     intOfs + wrdLst(frgCur.Item2).WrdEnd, Color.Black)
                                    End If

                                    ' Only the first letter of the word after CURVE is tested, so
                                    ' CURVE TO THE RIGHT gives R and the bulge goes through
                                    ' Inverted; any other word keeps its sign.
                                    Dim strDir As String = wrdLst(frgCur.Item2).WrdStr.Substring(0, 1)
                                    strBul = CStr(IIf(strDir = "R", Inverted(ToDouble(strBul)).ToString, strBul))
                                End If

                                blnFnd = True
                            Else
                                ' Case two: no chord was given, so the arc length after DISTANCE,
                                ' or after LENGTH when DISTANCE is absent, is combined with a LEFT
                                ' or RIGHT turn to build the chord from the previous leg's
                                ' direction.
                                Dim frgDis As GenInteger.Int16Pair = WordFindFrag(wrdLst, "DISTANCE")

                                If frgDis.Item1 = -1 Then frgDis = WordFindFrag(wrdLst, "LENGTH")

                                If frgDis.Item1 > -1 AndAlso frgDis.Item2 > -1 Then
                                    Dim strDis As String = wrdLst(frgDis.Item2).WrdStr
                                    Dim dblCur As Double = ToDouble(strDis)

                                    If dblCur > 0.0 Then
                                        Dim frgLft As GenInteger.Int16Pair = WordFindFrag(wrdLst, "LEFT")
                                        Dim frgRgt As GenInteger.Int16Pair = WordFindFrag(wrdLst, "RIGHT")

                                        If frgLft.Item1 > -1 OrElse frgRgt.Item1 > -1 Then
                                            ' Needs the last leg's two end points; on the first
                                            ' leg, or after legs with no bearing or distance, no
                                            ' curve is built.
                                            If PntLst.Count > 1 Then
                                                ' Central angle in radians is arc over radius, and
                                                ' tan of a quarter of it gives the size of the
                                                ' polyline bulge; with radius 100 and arc 50 the
                                                ' angle is 0.5 radian and the bulge about 0.1257.
                                                Dim dblRta As Double = dblCur / dblRad
                                                Dim dblHsc As Double = Math.Tan(dblRta / 4.0)

                                                Dim pnt2 As Point3d = PntLst(PntLst.Count - 1)
                                                Dim pnt1 As Point3d = PntLst(PntLst.Count - 2)

                                                ' The curve is taken as tangent to the incoming leg:
                                                ' the centre lies one radius from the leg's end, at
                                                ' 90 degrees to the right or 270 to the left of the
                                                ' leg's azimuth.
                                                Dim dblBZ1 As Double = Azimuth(pnt1, pnt2)
                                                Dim dblAZ1 As Double = CDbl(IIf(frgRgt.Item1 > 0, dblBZ1 + 90.0, dblBZ1 + 270.0))
                                                Dim pntCen As Point3d = PntPolar(pnt2, dblAZ1, dblRad, Double.MinValue)
                                                ' The radial line to the leg's end is turned by the
                                                ' central angle, plus for a right turn and minus for
                                                ' a left, to reach the curve's end; the chord from
                                                ' the leg's end to that point gives the bearing and
                                                ' length, 49.48 in the radius 100, arc 50 example.
                                                Dim dblBZ2 As Double = Azimuth(pntCen, pnt2)
                                                Dim dblAZ2 As Double = CDbl(IIf(frgRgt.Item1 > 0, dblBZ2 + ToDegrees(dblRta), dblBZ2 - ToDegrees(dblRta)))
                                                Dim pnt1L As Point3d = PntPolar(pntCen, dblAZ2, dblRad, Double.MinValue)

                                                strBrg = FmtBearing(Azimuth(pnt2, pnt1L), 0, 2)
                                                strCur = Distance(pnt2, pnt1L, False).ToString("0.00")

                                                ' A right turn takes the inverted bulge, matching
                                                ' case one.
                                                strBul = CStr(IIf(frgRgt.Item1 > 0, Inverted(dblHsc).ToString, dblHsc.ToString))

                                                If frgCur.Item1 > -1 AndAlso frgCur.Item2 > -1 Then
                                                    SetBackColor(DesTxt, intOfs + wrdLst(frgCur.Item1).WrdBeg, _
                                                                 intOfs + wrdLst(frgCur.Item2).WrdEnd, ClrFnd)
                                                End If

                                                SetBackColor(DesTxt, intOfs + wrdLst(frgRad.Item1).WrdBeg, _
                                                             intOfs + wrdLst(frgRad.Item2).WrdEnd, ClrFnd)

                                                SetBackColor(DesTxt, intOfs + wrdLst(frgDis.Item1).WrdBeg, _
                                                             intOfs + wrdLst(frgDis.Item2).WrdEnd, ClrFnd)

                                                If FrmDrk = True Then
                                                    If frgCur.Item1 > -1 AndAlso frgCur.Item2 > -1 Then
                                                        SetForeColor(DesTxt, intOfs + wrdLst(frgCur.Item1).WrdBeg, _
                                                                     intOfs + wrdLst(frgCur.Item2).WrdEnd, Color.Black)
                                                    End If

                                                    SetForeColor(DesTxt, intOfs + wrdLst(frgRad.Item1).WrdBeg, _
                                                                 intOfs + wrdLst(frgRad.Item2).WrdEnd, Color.Black)

                                                    SetForeColor(DesTxt, intOfs + wrdLst(frgDis.Item1).WrdBeg, _
                                                                 intOfs + wrdLst(frgDis.Item2).WrdEnd, Color.Black)
                                                End If

                                                blnFnd = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        blnCrv = blnFnd
                    End If

                    Dim desTmp As String = ""
                    Dim srtDes As New List(Of String)({"A", "AN", "THE"})

                    ' Scans backwards for the last TO not preceded by CURVE and takes the
                    ' remaining words as the leg's destination, skipping one leading A, AN or THE;
                    ' the span is coloured without its trailing space.
                    For I As Integer = wrdLst.Count - 1 To 0 Step -1
                        wrdTmp = wrdLst(I)
                        If wrdTmp.WrdStr = "TO" _
                            AndAlso wrdLst(I - 1).WrdStr <> "CURVE" Then
                            Dim intDes As Integer = I + 1

                            If srtDes.Contains(wrdLst(intDes).WrdStr) = True Then intDes += 1

                            desTmp = JoinItems(wrdLst, intDes, wrdLst.Count - 1, " ")

                            SetBackColor(DesTxt, intOfs + wrdLst(intDes).WrdBeg, _
                                         intOfs + wrdLst(wrdLst.Count - 1).WrdEnd - 1, ClrRoW)

                            If FrmDrk = True Then
                                SetForeColor(DesTxt, intOfs + wrdLst(intDes).WrdBeg, _
                                             intOfs + wrdLst(wrdLst.Count - 1).WrdEnd - 1, Color.Black)
                            End If

                            Exit For
                        End If
                    Next

                    ' Hyphens are removed last, after either the joined or the computed bearing
                    ' has been built.
                    strBrg = strBrg.Replace("-", "")

                    ' Row layout: bearing, distance, bulge or an empty string, empty northing and
                    ' easting for CalcGrid to fill, and the destination.
                    WrkGrd.Rows.Add(strBrg, ToDouble(strCur), _
                                    IIf(IsValid(strBul) = True, ToDouble(strBul), ""), _
                                    "", "", desTmp)

                    ' Grey marks the bulge cell as not a curve; WrkGrd_CellEnter tests for this
                    ' exact colour.
                    If blnCrv = False Then WrkGrd.Item(2, WrkGrd.Rows.Count - 1).Style.BackColor = Color.LightGray

                    ' Only legs with both a bearing and a distance advance the running point, so
                    ' PntLst holds the points that the next curve line may use.
                    If IsValid(strBrg) = True AndAlso IsValid(strCur) = True Then
                        Dim dblBrg As Double = Brg2Az(strBrg)
                        Dim dblCur As Double = ToDouble(strCur)

                        pntBeg = PntPolar(pntBeg, dblBrg, dblCur, Double.MinValue)
                        PntLst.Add(pntBeg)
                    End If

                    DoEvents()
                End If

                ' The plus one counts the single line-break character between entries of the
                ' RichTextBox Lines.
                intOfs += SrcTxt.Length + 1
            Next

            ' Coordinates are written by CalcGrid from the finished rows, not from the points
            ' gathered above.
            CalcGrid()

            WrkGrd.CurrentCell = Nothing
            DesTxt.SelectionStart = 0
            DesTxt.SelectionLength = 0

            If FrmDrk = False Then DesTxt.BackColor = SystemColors.Window

            TabCon.SelectTab(1)
        End If
    End Sub
    ''' <summary>
    ''' The export buttons hand the grid to shared helpers as it stands; none of them recalculates
    ''' first.
    ''' </summary>
    Private Sub ResBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResBro.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub
    Private Sub ResCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResCpy.Click
        GenDataGrid.SendToClipboard(WrkGrd)
    End Sub
    Private Sub ResExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResExl.Click
        GenDataGrid.SendToExcel(WrkGrd, True)
    End Sub
    Private Sub ResSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResSav.Click
        GenDataGrid.SendToFile(WrkGrd)
    End Sub
    Private Sub ResTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResTbl.Click
        SupExtDataGrid.SendToTable(WrkGrd)
    End Sub
    Private Sub ResWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResWrd.Click
        GenDataGrid.SendToWord(WrkGrd, True)
    End Sub
    ''' <summary>
    ''' Applies an operator and a factor, typed as two parts separated by one space, to every leg
    ''' distance and remembers the last entry in the registry; coordinates are not refreshed, so
    ''' CalRes must be run afterwards.
    ''' </summary>
    Private Sub SclDis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SclDis.Click
        Dim strHdr As String = ""
        strHdr = strHdr & "Enter a code and factor to apply to the distances shown in the grid." & vbCrLf & vbCrLf
        strHdr = strHdr & "Examples Below:" & vbCrLf
        strHdr = strHdr & "+ 0.0001 (Add 0.0001)" & vbCrLf
        strHdr = strHdr & "- 0.0001 (Subtract 0.0001)" & vbCrLf
        strHdr = strHdr & "* 3.2808 (Multiply by 3.2808)" & vbCrLf
        strHdr = strHdr & "/ 0.3048 (Divide by 0.3048)" & vbCrLf
        strHdr = strHdr & vbCrLf
        strHdr = strHdr & "After applying factors be sure to recalculate!" & vbCrLf & vbCrLf

        Dim strVal As String = CStr(RegGetValue("MapWorks", ObjKey, "AppFac", "* 1.0"))
        Dim strRes As String = InputBox(strHdr, "Factor Distances", strVal)

        ' An empty answer, as from Cancel, or the neutral * 1.0 does nothing.
        If strRes.Length > 0 AndAlso strRes <> "* 1.0" Then
            strVal = strRes
            Dim aryLst As New List(Of String)

            ' Splits on single spaces, so * 3.2808 gives two parts, while *3.2808 or two spaces in
            ' between give the wrong count and nothing is applied.
            aryLst = strVal.Trim.Split(" "c).ToList()

            If aryLst.Count = 2 Then
                Dim intIdx As Integer
                Dim dblCmp As Double
                Dim dblDis As Double

                ' Starts at row 1 because the POB row has no distance, and rows with an empty
                ' distance are skipped; with * 3.2808 a distance of 100 becomes 328.08.
                For intIdx = 1 To WrkGrd.Rows.Count - 1
                    If WrkGrd.Item(1, intIdx).Value.ToString.Length > 0 Then
                        dblCmp = ToDouble(aryLst(1))
                        dblDis = CDbl(WrkGrd.Item(1, intIdx).Value)

                        ' An operator other than these four leaves each distance unchanged, yet
                        ' the entry is still stored.
                        Select Case aryLst(0)
                            Case "+"
                                dblDis = dblDis + dblCmp
                            Case "-"
                                dblDis = dblDis - dblCmp
                            Case "*"
                                dblDis = dblDis * dblCmp
                            Case "/"
                                dblDis = dblDis / dblCmp
                        End Select

                        WrkGrd.Item(1, intIdx).Value = dblDis
                    End If
                Next

                RegPutValue("MapWorks", ObjKey, "AppFac", strVal)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The same ObjKey that names the registry key also selects the help topic.
    ''' </summary>
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Refreshes the curve panel whenever a bulge cell after the POB is entered. It clears the
    ''' eight fields, and for a non-grey cell with a non-zero bulge it solves the curve from the
    ''' bulge and the chord between this row's and the previous row's coordinates. The panel is
    ''' enabled for every non-grey bulge cell, even one with a zero bulge, so a curve can be entered
    ''' there.
    ''' </summary>
    Private Sub WrkGrd_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEnter
        Dim blnEnb As Boolean = False

        If e.RowIndex > 0 AndAlso e.ColumnIndex = 2 Then
            CmdLst.SelectedIndex = -1

            FAL.Text = ""
            FBF.Text = ""
            FCL.Text = ""
            FDA.Text = ""
            FED.Text = ""
            FMO.Text = ""
            FRD.Text = ""
            FTD.Text = ""

            If WrkGrd.Item(2, e.RowIndex).Style.BackColor <> Color.LightGray Then
                ' The chord is measured from grid coordinates, so these must be current; CalRes
                ' refreshes them after distances are edited.
                Dim dblBul As Double = ToDouble(WrkGrd.Item(2, e.RowIndex).Value.ToString)
                If dblBul.Equals(0.0) = False Then
                    Dim PntBeg As Point3d = GridPoint(e.RowIndex - 1)
                    Dim PntEnd As Point3d = GridPoint(e.RowIndex - 0)

                    Dim dblCrd As Double = Distance(PntBeg, PntEnd, False)

                    Dim curExt As New ExtCurveX("BC", dblBul, dblCrd)

                    If curExt.CrvSol = True Then
                        FAL.Text = curExt.ArcLen.ToString("N8")
                        FBF.Text = curExt.BulFac.ToString("N8")
                        FCL.Text = curExt.ChdDis.ToString("N8")
                        FDA.Text = curExt.TotDeg.ToString("N8")
                        FED.Text = curExt.ExtDis.ToString("N8")
                        FMO.Text = curExt.MidOrd.ToString("N8")
                        FRD.Text = curExt.Radius.ToString("N8")
                        FTD.Text = curExt.TanLen.ToString("N8")
                    End If
                End If

                blnEnb = True
            End If
        End If

        CrvLyo.Enabled = blnEnb
        WrkGrd.Refresh()
    End Sub

    ''' <summary>
    ''' Walks the grid from the POB, stepping along each leg by its bearing and distance and writing
    ''' the reached northing and easting into the row, then reports how far the last point misses
    ''' the POB.
    ''' </summary>
    Private Sub CalcGrid()
        Dim dblY As Double = CDbl(WrkGrd.Rows(0).Cells(3).Value)
        Dim dblX As Double = CDbl(WrkGrd.Rows(0).Cells(4).Value)

        Dim pntBeg As New Point3d(dblX, dblY, 0.0)
        Dim pntEnd As New Point3d
        Dim dblDis As Double = 0.0
        Dim strBrg As String
        Dim strLen As String

        pntEnd = pntBeg

        ' Rows lacking a bearing or a distance repeat the previous point and add nothing to the
        ' total.
        For I As Integer = 1 To WrkGrd.Rows.Count - 1
            strBrg = CStr(WrkGrd.Item(0, I).Value)
            strLen = CStr(WrkGrd.Item(1, I).Value)

            If IsValid(strBrg) = True And IsValid(strLen) = True Then
                Dim dblBrg As Double = Brg2Az(strBrg)
                Dim dblLen As Double = ToDouble(strLen)

                pntEnd = PntPolar(pntEnd, dblBrg, dblLen, Double.MinValue)

                dblDis = dblDis + dblLen
            End If

            WrkGrd.Item(3, I).Value = pntEnd.Y
            WrkGrd.Item(4, I).Value = pntEnd.X
        Next

        ' Closure is the gap between the last point and the POB: the northing and easting
        ' differences as absolute values, the azimuth from the last point back to the POB, and the
        ' gap's length.
        CloNor.Text = Format(Math.Abs(pntEnd.Y - pntBeg.Y), "0.0000")
        CloEas.Text = Format(Math.Abs(Math.Abs(pntEnd.X - pntBeg.X)), "0.0000")
        CloAzi.Text = FmtDmsAng(Azimuth(pntEnd, pntBeg), 0)
        Dim dblErr As Double = Distance(pntEnd, pntBeg, False)
        ' The precision ratio is the total length over the gap, so a total of 1000 with a gap of
        ' 0.05 gives 1/20,000; above a million it is capped in text, and a zero gap reads
        ' 1/Infinity.
        If dblErr > 0.0 Then
            Dim dblRat As Double = dblDis / dblErr

            If dblRat > 1000000.0 Then
                CloRat.Text = "1/1,000,000+"
            Else
                CloRat.Text = "1/" & Format(dblRat, "#,###")
            End If
        Else
            CloRat.Text = "1/Infinity"
        End If
        CloErr.Text = Format(dblErr, "0.0000")
        CloDis.Text = Format(dblDis, "0.000")
    End Sub
    ''' <summary>
    ''' Reduces a description to one leg per line, each starting with THENCE. Text that already
    ''' contains THENCE is cleaned of filler words and punctuation and split at line breaks and
    ''' semicolons; any other text is treated as one leg per line. The caller passes upper-case
    ''' text, and the matches here rely on that.
    ''' </summary>
    Private Function DataEval(ByVal ParTxt As String) As String
        Dim strPar As String = ""

        If ParTxt.Contains("THENCE") Then
            ParTxt = ParTxt.Replace(vbCrLf, vbCrLf)
            ' Phrases are shortened to the words PrcTxt looks for, and punctuation that would join
            ' or split words is dropped.
            ParTxt = ParTxt.Replace("THENCE CONTINUE", "THENCE")
            ParTxt = ParTxt.Replace("THENCE RUN", "THENCE")
            ParTxt = ParTxt.Replace(": THENCE", vbCrLf & "THENCE")
            ParTxt = ParTxt.Replace("CURVE TURNING", "CURVE")
            ParTxt = ParTxt.Replace("RIGHT OF WAY", "ROW")
            ParTxt = ParTxt.Replace("AND RUNNING", "")
            ParTxt = ParTxt.Replace("(", "")
            ParTxt = ParTxt.Replace(")", "")
            ParTxt = ParTxt.Replace(",", "")
            ParTxt = ParTxt.Replace("' ", "")
            ' Line feeds become spaces, so each original CR LF leaves a CR that the split below
            ' still finds, while the CR LF added after each semicolon survives.
            ParTxt = ParTxt.Replace(vbLf, " ")
            ParTxt = ParTxt.Replace(vbTab, " ")
            ' The code-page characters 147 and 148 are turned into plain double quotes.
            ParTxt = ParTxt.Replace(Chr(147), Chr(34))
            ParTxt = ParTxt.Replace(Chr(148), Chr(34))
            ParTxt = ParTxt.Replace("; ", ";" & vbCrLf)
            ParTxt = ParTxt.Replace("%%d", "°")
            ParTxt = ParTxt.Replace("º", "°")
            ParTxt = ParTxt.Replace("DEG ", "DEGREES ")
            ParTxt = ParTxt.Replace("DEG.", "DEGREES")
            ParTxt = ParTxt.Replace("MIN ", "MINUTES ")
            ParTxt = ParTxt.Replace("MIN.", "MINUTES")
            ParTxt = ParTxt.Replace("SEC ", "SECONDS ")
            ParTxt = ParTxt.Replace("SEC.", "SECONDS")

            ' Single-digit degrees gain a leading zero and direction letters are split from the
            ' digits that follow, so " 5°" becomes " 05°" and " N5" becomes " N 5".
            For I As Integer = 0 To 9
                ParTxt = ParTxt.Replace(" " & I.ToString & "°", " 0" & I.ToString & "°")
                ParTxt = ParTxt.Replace(" N" & I.ToString, " N " & I.ToString)
                ParTxt = ParTxt.Replace(" S" & I.ToString, " S " & I.ToString)
            Next

            ParTxt = ParTxt.Replace("""E ", """ E ")
            ParTxt = ParTxt.Replace("""W ", """ W ")

            ' Numbered items such as 12. become THENCE; counting down replaces 12. before 2. could
            ' match its tail and leave 1THENCE.
            For I As Integer = 99 To 1 Step -1
                ParTxt = ParTxt.Replace(I.ToString & ". ", "THENCE ")
            Next

            ParTxt = StripDouble(ParTxt)

            Dim strSrc As String
            Dim strLst As New List(Of String)
            Dim srcLst As New List(Of String)

            ' Text with no line break at all gets one before every THENCE so the legs split apart.
            If ParTxt.Contains(vbCrLf) = False Then
                ParTxt = ParTxt.Replace("THENCE", vbCrLf & "THENCE")
            End If

            ' Splits at CR and keeps only the trimmed pieces that start with THENCE, so preamble
            ' and closing text are dropped.
            srcLst = ParTxt.Split(CChar(vbCr)).ToList

            For Each strSrc In srcLst
                If strSrc.Trim.StartsWith("THENCE") = True Then
                    strLst.Add(strSrc.Trim)
                End If
            Next

            strPar = Joined(strLst, vbCrLf)
        Else
            ParTxt = ParTxt.Replace("COURSE:", "")
            ParTxt = ParTxt.Replace(vbTab, " ")

            ' Splits a direction letter from digits it touches, e.g. "N45" becomes "N 45", so the
            ' displayed text matches the word offsets used for colouring.
            For I As Integer = 0 To 9
                ParTxt = ParTxt.Replace("N" & I.ToString, "N " & I.ToString)
                ParTxt = ParTxt.Replace("S" & I.ToString, "S " & I.ToString)
            Next

            Dim strChr As String = ""

            ' CR is used as the line separator when present, otherwise LF; trailing separators are
            ' trimmed so no empty leg is produced at the end.
            If ParTxt.Contains(vbCr) Then
                strChr = vbCr
            ElseIf ParTxt.Contains(vbLf) Then
                strChr = vbLf
            End If

            If IsValid(strChr) = True Then
                Do While ParTxt.EndsWith(strChr) = True
                    ParTxt = ParTxt.Substring(0, ParTxt.Length - strChr.Length)
                Loop

                Dim srcStr As String

                Dim srcLst As List(Of String) = ParTxt.Split(CChar(strChr)).ToList()

                ' Each line becomes a THENCE line ended by a line feed.
                For Each srcStr In srcLst
                    strPar = strPar & _
                             "THENCE " & srcStr & vbLf
                Next
            End If

            strPar = StripDouble(strPar)
        End If

        Return strPar
    End Function
    ''' <summary>
    ''' Reads a row's coordinates, northing from column 3 and easting from column 4, as a point at
    ''' zero elevation.
    ''' </summary>
    Private Function GridPoint(ByVal RowInd As Integer) As Point3d
        Dim dblY As Double = CDbl(WrkGrd.Rows(RowInd).Cells(3).Value)
        Dim dblX As Double = CDbl(WrkGrd.Rows(RowInd).Cells(4).Value)

        Dim pntXyz As New Point3d(dblX, dblY, 0.0)

        Return pntXyz
    End Function
    ''' <summary>
    ''' Resets the grid to the single POB row at northing 5000 and easting 10000, with its bearing,
    ''' distance and bulge cells grey so they read as not a curve.
    ''' </summary>
    Private Sub FormatGrid()
        WrkGrd.Rows.Clear()
        WrkGrd.Rows.Add(Nothing, Nothing, Nothing, 5000.0, 10000.0, "POB")

        For I As Integer = 0 To 2
            WrkGrd.Item(I, WrkGrd.Rows.Count - 1).Style.BackColor = Color.LightGray
        Next
    End Sub
    ''' <summary>
    ''' Resets DesTxt's formatting before new highlighting: the whole text is selected, set to black
    ''' on white in the light theme and bulleted, and then the selection is cleared.
    ''' </summary>
    Private Sub FormatPage()
        DesTxt.BulletIndent = 20

        DesTxt.SelectionStart = 0
        DesTxt.SelectionLength = DesTxt.MaxLength

        If FrmDrk = False Then
            DesTxt.SelectionColor = Color.Black
            DesTxt.SelectionBackColor = Color.White
        End If

        DesTxt.SelectionBullet = True

        DesTxt.SelectionStart = 0
        DesTxt.SelectionLength = 0
    End Sub
    ''' <summary>
    ''' Finds a keyword and the word that carries its value. Item1 is the keyword's index and Item2
    ''' is the first later word that is not OF, TO or THE. Both stay -1 when the keyword is absent,
    ''' and Item2 stays -1 when nothing follows. A repeated keyword before any value moves Item1 to
    ''' the later one.
    ''' </summary>
    Private Function WordFindFrag(ByRef WrdLst As List(Of WordIndex), ByVal FndStr As String) As GenInteger.Int16Pair
        Dim frgTup As New GenInteger.Int16Pair
        frgTup.Item1 = -1
        frgTup.Item2 = -1

        Dim srtDes As New List(Of String)({"OF", "TO", "THE"})

        For I As Integer = 0 To WrdLst.Count - 1
            If WrdLst(I).WrdStr = FndStr Then
                frgTup.Item1 = CShort(I)
            Else
                If frgTup.Item1 > -1 Then
                    If srtDes.Contains(WrdLst(I).WrdStr) = False Then
                        frgTup.Item2 = CShort(I)
                        Exit For
                    End If
                End If
            End If
        Next

        Return frgTup
    End Function
    ''' <summary>
    ''' Removes the listed indexes, ascending as PrcTxt builds them, starting from the end so
    ''' earlier indexes do not shift: removing 2 and 5 takes 5 and then 2. The caller's index list
    ''' is left reversed.
    ''' </summary>
    Private Sub DeleteItems(ByRef WrdLst As List(Of WordIndex), ByVal DelLst As List(Of Integer))
        DelLst.Reverse()
        For Each I As Integer In DelLst
            WrdLst.RemoveAt(I)
        Next
    End Sub
    ''' <summary>
    ''' Joins the words from BegInd to EndInd inclusive with SepChr between them; the default empty
    ''' separator packs bearing words together, as in N453015E.
    ''' </summary>
    Private Function JoinItems(ByRef WrdLst As List(Of WordIndex), _
                               ByVal BegInd As Integer, ByVal EndInd As Integer, _
                               Optional ByVal SepChr As String = "") As String

        Dim ResStr As String = ""

        For I As Integer = BegInd To EndInd
            ResStr = ResStr & IIf(IsValid(ResStr) = True, SepChr, "")
            ResStr = ResStr & WrdLst(I).WrdStr
        Next

        Return ResStr
    End Function
End Class
