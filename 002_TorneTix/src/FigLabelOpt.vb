' Edits a table of level values mapped to red, green and blue components, where column 4 is a
' sample whose back color shows each row's color. The form also holds checkboxes that switch
' drawing sub-options on and off. Rows come from RngBld, which blends linearly between the two
' color buttons' back colors over a min/max/interval range, from a .clr file read by
' LoadColorTable, or from manual edits, and each of these calls GenerateSample to repaint the
' sample. TbrSav writes the same plain format LoadColorTable reads, and LstFil holds the last path
' used by either. Option Strict Off lets the code treat cell Objects and the late-bound sender as
' strings, numbers or colors without casts, so bad cell text shows up as conversion exceptions at
' run time.
Option Strict Off

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports DotNetSupp

Partial Public Class FigLabelOpt

    ''' <summary>
    ''' Path of the last color table loaded or saved; LoadColorTable and TbrSav set it, and it
    ''' preloads the save dialog so repeated saves default to the same file.
    ''' </summary>
    Private LstFil As String = ""           'save/open file for table
    ''' <summary>
    ''' Passed with ActEdt to ShowHelp to pick the help for this form.
    ''' </summary>
    Private ObjKey As String = "FigLabInf"  'key for figure label options

    Private Class RangeCompare
        Implements IComparer
        ''' <summary>
        ''' Returns 1, -1 or 0 for the WrkGrd.Sort(IComparer) overload. Comparing text would put
        ''' "10.00" before "9.00"; here 9 &lt; 10 gives -1, so 9 sorts first. Level text that CDbl
        ''' cannot convert raises InvalidCastException during the sort.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim RowOne As DataGridViewRow = x
            Dim RowTwo As DataGridViewRow = y
            ' Orders rows by column 0 as numbers, because the cells hold Object, as text or as
            ' Double.
            If CDbl(RowOne.Cells(0).Value) > CDbl(RowTwo.Cells(0).Value) Then Return 1
            If CDbl(RowOne.Cells(0).Value) < CDbl(RowTwo.Cells(0).Value) Then Return -1
            Return 0
        End Function
    End Class

    '*** BUTTON CLICK EVENTS ***
    '*** ACCEPT OPTIONS ***
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Close()
    End Sub
    '*** CANCEL FORM ***
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub
    '*** EDIT COLOR ON SINGLE ROW ***
    Private Sub ColSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColSel.Click
        Dim ClrBeg As Color, StrBlu, StrGrn, StrRed As String
        ' The dialog starts on the row's present color, built from the three string cells through
        ' Option Strict Off conversion.
        If WrkGrd.RowCount > 0 AndAlso WrkGrd.CurrentCell IsNot Nothing Then
            StrRed = WrkGrd.Item(1, WrkGrd.CurrentCell.RowIndex).Value
            StrGrn = WrkGrd.Item(2, WrkGrd.CurrentCell.RowIndex).Value
            StrBlu = WrkGrd.Item(3, WrkGrd.CurrentCell.RowIndex).Value
            ClrBeg = Color.FromArgb(255, StrRed, StrGrn, StrBlu)
            Using ClrDia As New ColorDialog()
                ClrDia.AllowFullOpen = True
                ClrDia.AnyColor = True
                ClrDia.Color = ClrBeg
                ClrDia.FullOpen = True
                ' Only on OK are the three components written back as bytes and the sample
                ' repainted; Cancel leaves the row unchanged.
                If ClrDia.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    With ClrDia.Color
                        WrkGrd.Item(1, WrkGrd.CurrentCell.RowIndex).Value = .R
                        WrkGrd.Item(2, WrkGrd.CurrentCell.RowIndex).Value = .G
                        WrkGrd.Item(3, WrkGrd.CurrentCell.RowIndex).Value = .B
                    End With
                    GenerateSample(WrkGrd.CurrentCell.RowIndex)
                End If
            End Using
        End If
    End Sub
    '*** GENERATE SAMPLES FOR ROWS IN GRID ***
    Private Sub GenSmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenSmp.Click
        Dim iRow As Integer
        ' Stops at RowCount - 2, so the grid's last row gets no sample. That row is the empty
        ' entry row that LoadColorTable also steps over. With zero or one row the loop does not
        ' run.
        For iRow = 0 To WrkGrd.RowCount - 2
            GenerateSample(iRow)
        Next
    End Sub

    '*** BUILD COLOR TABLES ***
    '*** BUILD COLOR RANGES ***
    Private Sub RngBld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RngBld.Click
        Dim MinClr, MaxClr As Color
        Dim IrcRng As Integer
        ' Blank bounds show the message, while non-numeric bounds return silently with the grid
        ' intact.
        If MinVal.Text.Length > 0 AndAlso MaxVal.Text.Length > 0 Then
            If IsNumeric(MinVal.Text) AndAlso IsNumeric(MaxVal.Text) Then
                WrkGrd.Rows.Clear()
                'set beginning value
                Dim MinVlu As Double = MinVal.Text.ToDouble
                Dim MaxVlu As Double = MaxVal.Text.ToDouble  'set ending value
                Dim IntVlu As Double = IntVal.Text.ToDouble  'set interval
                MinClr = RngMin.BackColor
                MaxClr = RngMax.BackColor
                ' Signed differences between the end colors, so a channel may fall as the level
                ' rises.
                Dim CorRed As Integer = MaxClr.R - MinClr.R
                Dim CorGrn As Integer = MaxClr.G - MinClr.G
                Dim CorBlu As Integer = MaxClr.B - MinClr.B
                IrcRng = CInt((MaxVlu - MinVlu) / IntVlu + 1)
                For CntVlu As Double = MinVlu To MaxVlu Step IntVlu
                    Dim iRow As Integer = WrkGrd.Rows.Add
                    ' Fraction of the way from MinVlu to MaxVlu: 0 at the first row and 1 at the
                    ' last, and equal bounds give 0 to avoid dividing by zero. Example: Min 0, Max
                    ' 10, Interval 5, red (255,0,0) to blue (0,0,255) yields rows 0.00, 5.00 and
                    ' 10.00. At 5 the fraction is 0.5, so red is CInt(255 - 127.5) = 128 and blue
                    ' is CInt(127.5) = 128, since CInt rounds halves to even.
                    Dim clrMul As Double = If(MaxVlu = MinVlu, 0, (CntVlu - MinVlu) / (MaxVlu - MinVlu))
                    ' The level is stored as two-decimal text, which is why RangeCompare and
                    ' TbrSav convert it back to Double.
                    WrkGrd.Item(0, iRow).Value = CntVlu.ToString("f2")
                    WrkGrd.Item(1, iRow).Value = CInt(MinClr.R + CorRed * clrMul)
                    WrkGrd.Item(2, iRow).Value = CInt(MinClr.G + CorGrn * clrMul)
                    WrkGrd.Item(3, iRow).Value = CInt(MinClr.B + CorBlu * clrMul)
                    GenerateSample(iRow)
                Next
            End If
        Else
            MsgBox("Min/Max Values Cannot Be Blank", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    '*** MINIMUM COLOR VALUE ***
    '*** MAXIMUM COLOR VALUE ***
    Private Sub RngPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RngMin.Click, RngMax.Click
        ' Shared by both color buttons. Each button's own BackColor holds the chosen end color
        ' that RngBld reads, and sender is late-bound under Option Strict Off to get and set it.
        Using InpClr As New ColorDialog()
            InpClr.AllowFullOpen = True
            InpClr.AnyColor = True
            InpClr.FullOpen = True
            InpClr.Color = sender.BackColor
            If InpClr.ShowDialog() = DialogResult.OK Then
                sender.BackColor = InpClr.Color
            End If
        End Using
    End Sub
    '*** SORT TABLE BY RANGE VALUES ***
    Private Sub TbrSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSrt.Click
        Dim RngCom As New RangeCompare()
        WrkGrd.Sort(RngCom)
    End Sub

    '*** FIGURE DRAWING OPTIONS ***
    Private Sub DrwSeg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrwSeg.CheckedChanged
        ' Segment sub-options are usable only while segment drawing is checked; their own checked
        ' states are left as they are.
        SegArr.Enabled = DrwSeg.Checked
        SegGrd.Enabled = DrwSeg.Checked
        SegDis.Enabled = DrwSeg.Checked
    End Sub
    '*** DRAW VERTEX OPTIONS ***
    Private Sub DrwVtx_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrwVtx.CheckedChanged
        ' Vertex sub-options follow DrwVtx in the same way, keeping their checked states.
        VtxTic.Enabled = DrwVtx.Checked
        VtxSta.Enabled = DrwVtx.Checked
        VtxElv.Enabled = DrwVtx.Checked
    End Sub
    '*** Draw Elevation Markers ***
    Private Sub VtxElv_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VtxElv.CheckedChanged
        ' Elevation marker sub-options follow VtxElv alone.
        VtxLhl.Enabled = VtxElv.Checked
        VtxOhl.Enabled = VtxElv.Checked
    End Sub

    '*** FILE ACTIONS ***
    '*** EXCEL OUTPUT ***
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        ' Exports the full grid, color columns included, unlike TbrTbl, which drops them.
        SendToExcel(WrkGrd, False)
    End Sub
    '*** OPEN DATA FILE ***
    Private Sub TbrLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrLod.Click
        Using FilDat As New OpenFileDialog()
            FilDat.Filter = "Color Tables (*.clr)|*.clr"
            FilDat.Title = "Select Text File"
            If FilDat.ShowDialog = DialogResult.OK Then
                ' LoadColorTable replaces the grid only when the file's first line matches the
                ' save header.
                LoadColorTable(FilDat.FileName)
            End If
        End Using
    End Sub
    '*** WORD OUTPUT ***
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SendToWord(WrkGrd, False)
    End Sub

    '*** TOOL ACTIONS ***
    '*** DISPLAY HELP ***
    Private Sub TbrHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    '*** NEW TABLE ***
    Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        ' Clears rows only; LstFil is kept, so a later save still defaults to the last file.
        WrkGrd.Rows.Clear()
    End Sub
    '*** OUTPUT WEB VIEW ***
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SendToBrowser(WrkGrd)                         'send to web view
    End Sub

    '*** SAVE COLOR TABLE ***
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        Using FilTxt As New SaveFileDialog()
            FilTxt.Filter = "Color Tables (*.clr)|*.clr"
            FilTxt.Title = "Select Text File"
            If LstFil.Length > 0 Then FilTxt.FileName = LstFil
            If FilTxt.ShowDialog = Windows.Forms.DialogResult.OK Then
                LstFil = FilTxt.FileName        'set file to directory
                Using TxtWrt As New System.IO.StreamWriter(LstFil, False, System.Text.Encoding.Default)
                    Dim IzzClr As Integer, LvlVlu As Double, StrBlu, StrGrn, StrRed As String
                    ' Header that LoadColorTable requires as the first line. Each following line
                    ' is the level, red, green and blue, separated by single spaces.
                    TxtWrt.WriteLine("ColorMap 1 1")
                    ' Same bound as GenSmp_Click, so the entry row is not written.
                    For iRow As Integer = 0 To WrkGrd.RowCount - 2
                        ' The level text is converted to Double and written with default
                        ' formatting in the current culture, so "5.00" is saved as 5.
                        LvlVlu = WrkGrd.Item(0, iRow).Value
                        StrRed = WrkGrd.Item(1, iRow).Value
                        StrGrn = WrkGrd.Item(2, iRow).Value
                        StrBlu = WrkGrd.Item(3, iRow).Value
                        IzzClr = RGB(StrRed, StrGrn, StrBlu)
                        TxtWrt.WriteLine(String.Format("{0} {1} {2} {3}", LvlVlu, StrRed, StrGrn, StrBlu))
                    Next
                    TxtWrt.Close()
                End Using
            End If
        End Using
    End Sub

    '*** CREATE DATA TABLE ***
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        ' The red, green and blue columns are removed only from the grid that Clone returns. That
        ' grid is titled through its Tag, handed to SendToTable and then disposed here.
        Dim DatTbl As DataGridView = GenDataGrid.Clone(WrkGrd)
        DatTbl.Columns.Remove("ColRed")         'remove red column
        DatTbl.Columns.Remove("ColBlu")         'remove blue column
        DatTbl.Columns.Remove("ColGrn")         'remove green column
        DatTbl.Tag = "Color Legend"             'set tag name
        SendToTable(DatTbl)                     'send to table
        DatTbl.Dispose()                        'dispose of table
    End Sub

    '*** ON FORM LOAD ***
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Applies the dark style when chosen for ActEdt, and prefixes the product name to the
        ' title only outside a debugger session.
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)     'set darker gui format if selected by user
        If Not Debugger.IsAttached Then Text = "MapWorks " & Text
        LabFea.Enabled = False                  'disable feature lines for now
        LabFea.Checked = False                  'uncheck box for feature lines
        ' With no current cell, ColSel_Click does nothing until a row is picked.
        WrkGrd.CurrentCell = Nothing            'unselect cell
    End Sub

    '*** MANUALLY MODIFY TABLE VALUES ***
    '*** EDIT DIRTY CELL ***
    Private Sub WrkGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles WrkGrd.CurrentCellDirtyStateChanged
        ' Commits each pending edit at once, so cell values are current when CellEndEdit repaints
        ' the sample.
        If WrkGrd.IsCurrentCellDirty Then WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    '*** GENERATE NEW SAMPLE COLOR FOR EACH ROW IN GRID ***
    Private Sub WrkGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles WrkGrd.CellEndEdit
        Try
            ' Repaints after an edit to any cell in the row, the level column included. Three
            ' kinds of input end in the message and leave the old sample: text that does not
            ' convert, a number too large for Integer, or a component outside 0 to 255, for which
            ' Color.FromArgb raises ArgumentException.
            GenerateSample(e.RowIndex)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is ArgumentException _
            OrElse TypeOf ex Is OverflowException
            MsgBox("Color Values Must Be Whole Numbers From 0 To 255", MsgBoxStyle.Exclamation, Text)
        End Try
    End Sub
    '*** GENERATE SMAPLE COLOR ***
    Private Sub GenerateSample(ByVal GrdRow As Integer)
        ' Builds an opaque color from columns 1 to 3 and paints it as the back color of column 4.
        ' The cells are read as strings, so text that does not convert to an integer from 0 to 255
        ' makes it throw, and only CellEndEdit catches that.
        Dim IzzClr As Color, StrBlu, StrGrn, StrRed As String
        StrRed = WrkGrd.Item(1, GrdRow).Value
        StrGrn = WrkGrd.Item(2, GrdRow).Value
        StrBlu = WrkGrd.Item(3, GrdRow).Value
        IzzClr = Color.FromArgb(255, StrRed, StrGrn, StrBlu)
        WrkGrd.Item(4, GrdRow).Style.BackColor = IzzClr
    End Sub
    '*** LOAD DATA TABLE ***
    Private Sub LoadColorTable(ByVal FilNam As String)
        ' A missing file is ignored. A file with a different first line leaves the grid as it was
        ' but still becomes LstFil.
        If IO.File.Exists(FilNam) Then
            Using TxtRdr As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                Dim StrLin As String = TxtRdr.ReadLine  'read in first line
                If StrLin = "ColorMap 1 1" Then         'is correct color table
                    ' Layout is suspended around the clear and refill, so the grid is not laid out
                    ' again for every row.
                    WrkGrd.SuspendLayout()              'turn off table
                    WrkGrd.Rows.Clear()                 'clear out table
                    Do While TxtRdr.Peek >= 0           'continue to read
                        StrLin = TxtRdr.ReadLine        'read in value
                        Dim VluLst As Generic.List(Of String) = _
                            New List(Of String)(StrLin.Split(New Char() {" "c}))
                        ' Each line must hold at least four fields split on single spaces, the
                        ' first convertible by CDbl. The level is stored here as a Double rather
                        ' than the two-decimal text RngBld writes.
                        WrkGrd.Rows.Add(CDbl(VluLst(0)), VluLst(1), VluLst(2), VluLst(3))
                        ' RowCount - 2 is the row just added, because the entry row stays last.
                        GenerateSample(WrkGrd.RowCount - 2)
                    Loop
                    WrkGrd.ResumeLayout()               'resume table
                End If
                LstFil = FilNam                         'set file name to variable
                TxtRdr.Close()                          'close the reader
            End Using
        End If
    End Sub
End Class
