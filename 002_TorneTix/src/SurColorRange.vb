' Lets the user pick 3DFACE objects in the active drawing and recolor each one from a table of
' value thresholds and RGB colors, keyed on a per-face value chosen by three radio options. The
' table lives in WrkGrd: column 0 is the threshold, columns 1 to 3 are red, green and blue, and
' column 4 shows a swatch painted by GenerateSample. Rows come from RngBld (interpolated between
' two swatch colors), LoadColorTable (a .clr text file), or hand edits, and TbrSav writes them
' back out in the same format. SelObj must fill OidLst before Accept is enabled, and Accept
' applies the table inside one transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp

Imports System.Runtime.InteropServices
Imports System.Text

Public Class SurColorRange
    ''' <summary>
    ''' Path of the last color table loaded or saved, offered as the default name in the next save
    ''' dialog.
    ''' </summary>
    Private LstFil As String = ""
    ''' <summary>
    ''' Object ids from the most recent successful selection; replaced, not appended, on each new
    ''' selection.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Key for this form's registry values and help topic.
    ''' </summary>
    Private ObjKey As String = "SurColRng"

    Private Class RangeCompare

        Implements IComparer

        ''' <summary>
        ''' Orders grid rows ascending by the numeric value of column 0, so "5" sorts before "10"
        ''' where a text sort would not.
        ''' </summary>
        Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim Col1 As DataGridViewRow = CType(x, DataGridViewRow)
            Dim Col2 As DataGridViewRow = CType(y, DataGridViewRow)

            If CDbl(Col1.Cells(0).Value) > CDbl(Col2.Cells(0).Value) Then Return 1
            If CDbl(Col1.Cells(0).Value) < CDbl(Col2.Cells(0).Value) Then Return -1
            Return 0
        End Function

    End Class

    Private Sub Accept_Click(sender As Object, e As System.EventArgs) Handles Accept.Click

        ' *** initialize

        If OidLst.Count > 0 Then

            ' *** setup lookup table

            Dim ColDir As New Dictionary(Of Double, Color)

            ' Stops one short of RowCount, so the grid's final row is never read into the table.
            For NdxGrd = 0 To WrkGrd.RowCount - 2
                Dim RngVal As Double = CType(WrkGrd(0, NdxGrd).Value, Double)
                Dim NewRed As Integer = CInt(WrkGrd(1, NdxGrd).Value)
                Dim NewGrn As Integer = CInt(WrkGrd(2, NdxGrd).Value)
                Dim NewBlu As Integer = CInt(WrkGrd(3, NdxGrd).Value)

                ' Dictionary.Add throws if two rows share the same threshold value.
                ColDir.Add(RngVal, Color.FromArgb(255, NewRed, NewGrn, NewBlu))
            Next

            ' *** lookup face parameter and process
            Dim LstPrc As Integer = 0
            Dim PrgVal As Integer
            Dim ObjCnt As Integer = 0
            Dim Facet As Face
            Dim FacPar As Double

            Dim CurDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim TmpDbs As Database = CurDoc.Database

            ' All face color changes go through this one transaction and are written only by the
            ' Commit at the end.
            Using CurTrn As Transaction = TmpDbs.TransactionManager.StartTransaction
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", 100)
                For Each ObjOid As ObjectId In OidLst
                    Facet = CurTrn.GetObject(ObjOid, OpenMode.ForWrite)
                    FacPar = 0

                    ' Exactly one option is expected to be checked; with none checked the face
                    ' value stays 0.
                    If ElvAvg.Checked Then
                        FacPar = SupExtFace.Average(Facet)
                    ElseIf NorAzi.Checked Then
                        FacPar = SupExtFace.Direction(Facet)
                    ElseIf PerSlp.Checked Then
                        FacPar = SupExtFace.Slope(Facet)
                    End If

                    ' Every threshold at or below the face value overwrites the color, so the last
                    ' matching entry wins. With rows 0, 10 and 20 in that order, a value of 15
                    ' matches 0 then 10 and ends with the color for 10; a value below every
                    ' threshold leaves the face color unchanged. With rows sorted ascending (see
                    ' TbrSrt), the result is the highest threshold not above the value.
                    For Each ColPar As KeyValuePair(Of Double, System.Drawing.Color) In ColDir
                        If FacPar >= ColPar.Key Then
                            Facet.Color = SupExtColor.System2Color(ColPar.Value)
                        End If
                    Next

                    ' ObjCnt is incremented after this check, so the first face reports 0 percent.
                    ' The bar is bumped only when the whole-number percentage rises: with 200
                    ' faces it moves every second face, and with fewer than 100 faces a single
                    ' face can advance it several points while giving only one bump.
                    PrgVal = CInt((ObjCnt / OidLst.Count) * 100)
                    If PrgVal > LstPrc Then
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        LstPrc = PrgVal
                    End If
                    ObjCnt += 1
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                CurTrn.Commit()
            End Using


        End If

        Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Seeds the color dialog with the current row's RGB and writes the chosen color back into
    ''' columns 1 to 3 before repainting that row's swatch.
    ''' </summary>
    Private Sub ColSel_Click(sender As Object, e As System.EventArgs) Handles ColSel.Click
        If WrkGrd.RowCount > 0 AndAlso WrkGrd.CurrentCell IsNot Nothing Then
            Dim SelRed As String = CType(WrkGrd(1, WrkGrd.CurrentCell.RowIndex).Value, String)
            Dim SelGrn As String = CType(WrkGrd(2, WrkGrd.CurrentCell.RowIndex).Value, String)
            Dim SelBlu As String = CType(WrkGrd(3, WrkGrd.CurrentCell.RowIndex).Value, String)
            Dim ColRgb As Color = Color.FromArgb(255, CInt(SelRed), CInt(SelGrn), CInt(SelBlu))

            Using SelDig As New ColorDialog
                SelDig.AllowFullOpen = True
                SelDig.AnyColor = True
                SelDig.Color = ColRgb
                SelDig.FullOpen = True

                If SelDig.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim NewRgb As Color = SelDig.Color
                    WrkGrd(1, WrkGrd.CurrentCell.RowIndex).Value = NewRgb.R
                    WrkGrd(2, WrkGrd.CurrentCell.RowIndex).Value = NewRgb.G
                    WrkGrd(3, WrkGrd.CurrentCell.RowIndex).Value = NewRgb.B
                    GenerateSample(WrkGrd.CurrentCell.RowIndex)
                End If
            End Using

        End If
    End Sub

    Private Sub GenSmp_Click(sender As Object, e As System.EventArgs) Handles GenSmp.Click
        ' *** generate color samples for each row

        For NdxGrd = 0 To WrkGrd.RowCount - 2
            GenerateSample(NdxGrd)
        Next

    End Sub

    ''' <summary>
    ''' The three option states are saved when the form closes so MainForm_Load can restore them
    ''' next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' *** save parameters

        GenRegistry.RegPutValue("MapWorks", ObjKey, "ElvAvg", ElvAvg.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "NorAzi", NorAzi.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PerSlp", PerSlp.Checked)
    End Sub

    ''' <summary>
    ''' Restores saved options, defaulting to slope when nothing is stored, and keeps Accept
    ''' disabled until SelObj makes a selection.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' *** setup tool icons

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        ' *** tag form caption

        If Not System.Diagnostics.Debugger.IsAttached Then
            Me.Text = AppSupport.AppVerNam & SupExtString.Space & Me.Text
        End If

        ' *** load input parameters

        ElvAvg.Checked = CBool(GenRegistry.RegGetValue(AppSupport.AppRegPth, ObjKey, _
                                    "ElvAvg", False))
        NorAzi.Checked = CBool(GenRegistry.RegGetValue(AppSupport.AppRegPth, ObjKey, _
                                    "NorAzi", False))
        PerSlp.Checked = CBool(GenRegistry.RegGetValue(AppSupport.AppRegPth, ObjKey, _
                                    "PerSlp", True))

        ' *** clear grid row selection

        WrkGrd.CurrentCell = Nothing

        Accept.Enabled = False
    End Sub

    Private Sub RngBld_Click(sender As Object, e As System.EventArgs) Handles RngBld.Click
        ' *** build range using specified values, bounded by min/max colors

        If MinVal.Text.Length > 0 AndAlso MaxVal.Text.Length > 0 AndAlso IntVal.Text.Length > 0 Then
            ' Non-numeric Min, Max or Interval text, or a zero Interval, returns silently and
            ' leaves the grid unchanged; only blank text shows a message.
            If IsNumeric(MinVal.Text) AndAlso IsNumeric(MaxVal.Text) AndAlso IsNumeric(IntVal.Text) AndAlso CDbl(IntVal.Text) <> 0 Then

                ' *** clear range data

                WrkGrd.Rows.Clear()

                ' *** parse input values

                Dim RngMnv As Double = CType(MinVal.Text, Double)
                Dim RngMxv As Double = CType(MaxVal.Text, Double)
                Dim RngInt As Double = CType(IntVal.Text, Double)

                ' *** parse color levels

                Dim MinClr As Color = RngMin.BackColor
                Dim MaxClr As Color = RngMax.BackColor

                ' Per-channel differences from the minimum to the maximum swatch color; converting
                ' to Integer first lets a difference go negative when the maximum channel is
                ' darker.
                Dim VecRed As Integer = CInt(MaxClr.R) - MinClr.R
                Dim VecGrn As Integer = CInt(MaxClr.G) - MinClr.G
                Dim VecBlu As Integer = CInt(MaxClr.B) - MinClr.B

                ' *** compute range steps and start building table

                Dim RngStp As Integer = CInt((RngMxv - RngMnv) / RngInt + 1)
                ' Each step's channels are interpolated linearly by RngPer. With Min 0, Max 100,
                ' Interval 25 and swatches black to pure red, the rows are 0, 25, 50, 75, 100 with
                ' red 0, 64, 128, 191, 255. An interval whose sign does not match Max minus Min
                ' adds no rows.
                For RngVal As Double = RngMnv To RngMxv Step RngInt
                    Dim CurRow As Integer = WrkGrd.Rows.Add
                    Dim RngPer As Double = (RngVal - RngMnv) / (RngMxv - RngMnv)
                    ' The threshold is stored as text with two decimals; later readers convert it
                    ' back with CType or CDbl.
                    WrkGrd(0, CurRow).Value = RngVal.ToString("f2")
                    WrkGrd(1, CurRow).Value = CInt(MinClr.R + (VecRed * RngPer))
                    WrkGrd(2, CurRow).Value = CInt(MinClr.G + (VecGrn * RngPer))
                    WrkGrd(3, CurRow).Value = CInt(MinClr.B + (VecBlu * RngPer))

                    GenerateSample(CurRow)
                Next

            End If
        Else
            MsgBox("Min/Max/Interval Values Cannot Be Blank", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    ''' <summary>
    ''' Shared by both range swatches; the chosen color becomes the button's BackColor, which RngBld
    ''' later reads as the range endpoint.
    ''' </summary>
    Private Sub RngPik_Click(sender As Object, e As System.EventArgs) Handles RngMin.Click, RngMax.Click

        Using SelDig As New ColorDialog
            SelDig.AllowFullOpen = True
            SelDig.AnyColor = True
            SelDig.FullOpen = True
            SelDig.Color = CType(sender.BackColor, Drawing.Color)

            If SelDig.ShowDialog() = Windows.Forms.DialogResult.OK Then
                sender.BackColor = SelDig.Color
            End If
        End Using

    End Sub

    Private Sub SelObj_Click(sender As Object, e As System.EventArgs) Handles SelObj.Click
        Dim CurSel As PromptSelectionResult

        ' *** setup selection filter(s)

        Dim SelAry As New List(Of TypedValue)
        ' DXF group code 0 (entity type) restricts the selection to 3DFACE entities only.
        SelAry.Add(New TypedValue(CInt(DxfCode.Start), "3DFACE"))
        Dim SelFil As New SelectionFilter(SelAry.ToArray)

        ' *** request selection set

        CurSel = SupExtEditor.ActEdt.GetSelection(SelFil)

        ' *** process selected objects

        If CurSel.Status = PromptStatus.OK Then
            ' A cancelled or empty selection leaves the previous list and Accept state as they
            ' were.
            OidLst = New List(Of ObjectId)(CurSel.Value.GetObjectIds)
            ResLbl.Text = "(" & OidLst.Count.ToString & ") Objects Selected"
            Accept.Enabled = True
        End If

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As System.EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    Private Sub TbrLod_Click(sender As Object, e As System.EventArgs) Handles TbrLod.Click

        Using GetLst As New OpenFileDialog
            GetLst.Filter = "Color Tables (*.clr)|*.clr"

            GetLst.Title = "Select Text File"

            If GetLst.ShowDialog() = Windows.Forms.DialogResult.OK Then
                LoadColorTable(GetLst.FileName)
            End If
        End Using

    End Sub

    Private Sub TbrNew_Click(sender As Object, e As System.EventArgs) Handles TbrNew.Click
        WrkGrd.Rows.Clear()
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As System.EventArgs) Handles TbrSav.Click

        Using SavLst As New SaveFileDialog
            SavLst.Filter = "Color Tables (*.clr)|*.clr"
            SavLst.Title = "Select Text File"
            If LstFil.Length > 0 Then
                SavLst.FileName = LstFil
            End If

            If SavLst.ShowDialog() = Windows.Forms.DialogResult.OK Then
                LstFil = SavLst.FileName

                ' File format: the header line "ColorMap 1 1", then one line per row of threshold,
                ' red, green and blue separated by single spaces; LoadColorTable expects exactly
                ' this layout.
                Using TxtBox As New System.IO.StreamWriter(LstFil, False, System.Text.Encoding.Default)
                    TxtBox.WriteLine("ColorMap 1 1")

                    For NdxGrd = 0 To WrkGrd.RowCount - 2
                        Dim RngVal As Double = CType(WrkGrd(0, NdxGrd).Value, Double)
                        Dim NewRed As String = CType(WrkGrd(1, NdxGrd).Value, String)
                        Dim NewGrn As String = CType(WrkGrd(2, NdxGrd).Value, String)
                        Dim NewBlu As String = CType(WrkGrd(3, NdxGrd).Value, String)

                        Dim NewVal As Integer = RGB(CInt(NewRed), CInt(NewGrn), CInt(NewBlu))
                        TxtBox.WriteLine(String.Format("{0} {1} {2} {3}", RngVal, NewRed, NewGrn, NewBlu))
                    Next

                    TxtBox.Close()
                End Using
            End If
        End Using

    End Sub

    Private Sub TbrSrt_Click(sender As Object, e As System.EventArgs) Handles TbrSrt.Click
        ' Sorting ascending matters for Accept, where the last matching threshold decides each
        ' face's color.
        WrkGrd.Sort(New RangeCompare)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As System.EventArgs) Handles TbrTbl.Click
        ' Works on a copy so the RGB columns can be dropped for the legend output without touching
        ' the working grid; the copy is disposed after sending.
        Dim CldGrd As DataGridView = GenDataGrid.Clone(WrkGrd)
        CldGrd.Columns.Remove("ColRed")
        CldGrd.Columns.Remove("ColBlu")
        CldGrd.Columns.Remove("ColGrn")

        CldGrd.Tag = "Color Legend"

        SupExtDataGrid.SendToTable(CldGrd)

        CldGrd.Dispose()
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As System.EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(WrkGrd, False)
    End Sub

    ''' <summary>
    ''' Commits each edit as soon as the cell is dirty, so the cell value is already updated when
    ''' other handlers read it.
    ''' </summary>
    Private Sub WrkGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WrkGrd.CurrentCellDirtyStateChanged
        ' *** make sure cell changes are committed

        If WrkGrd.IsCurrentCellDirty Then
            WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub WrkGrd_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit
        GenerateSample(e.RowIndex)
    End Sub

#Region "Utility Subs"

    ''' <summary>
    ''' Cell values may be numbers or strings depending on which routine wrote them, so each is
    ''' converted to text and then to Integer before building the opaque color for column 4.
    ''' </summary>
    Private Sub GenerateSample(ByVal GrdRow As Integer)
        Dim NewRed As String = CType(WrkGrd(1, GrdRow).Value, String)
        Dim NewGrn As String = CType(WrkGrd(2, GrdRow).Value, String)
        Dim NewBlu As String = CType(WrkGrd(3, GrdRow).Value, String)
        Dim ColRgb As Color = Drawing.Color.FromArgb(255, CInt(NewRed), CInt(NewGrn), CInt(NewBlu))
        WrkGrd(4, GrdRow).Style.BackColor = ColRgb
    End Sub

    Private Sub LoadColorTable(ByVal FilNam As String)
        ' *** check for file

        If System.IO.File.Exists(FilNam) Then
            Using TxtBox As New System.IO.StreamReader(FilNam, System.Text.Encoding.Default)
                Dim CurLin As String = TxtBox.ReadLine

                ' A file without this exact first line is ignored and the grid is left as it was,
                ' though LstFil is still updated below.
                If CurLin = "ColorMap 1 1" Then
                    WrkGrd.SuspendLayout()
                    WrkGrd.Rows.Clear()

                    Do While TxtBox.Peek >= 0
                        Dim CldRng As String = TxtBox.ReadLine
                        ' Fields are split on single spaces, so each data line needs at least four
                        ' space-separated values.
                        Dim RngAry As New List(Of String)(CldRng.Split(CChar(" ")))

                        WrkGrd.Rows.Add(CDbl(RngAry(0)), RngAry(1), RngAry(2), RngAry(3))
                        ' After Rows.Add, RowCount - 2 is taken as the index of the row just
                        ' added, the last row being the grid's trailing row.
                        GenerateSample(WrkGrd.RowCount - 2)
                    Loop
                    WrkGrd.ResumeLayout()
                End If

                LstFil = FilNam
                TxtBox.Close()
            End Using
        End If

    End Sub

#End Region

End Class
