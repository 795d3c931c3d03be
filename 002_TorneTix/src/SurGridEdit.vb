' Edits an elevation grid in a table. Load imports a grid file into SurObj, copies its elevations
' into SurDat and fills WrkGrd with them, showing data row 0 as the bottom table row. Cell edits,
' factor operations, cuts, pastes and row or column changes update both SurDat and the table
' through the same row flip, so the two stay mirrored. Save ignores SurDat: it rebuilds the
' elevations from the table cells, resets SurObj's size and elevation range, then exports through
' SurObj. The factor and cell-edit handlers index SurDat, which holds data only after a load or a
' DatSync.
Option Explicit On
Option Strict On

Imports DotNetSupp

Public Class SurGridEdit

    ' constants
    Private Const FrmTit As String = "MapWorks Grid Editor"

    ' local objects
    Private SurFil As String                           ' Ascii Grid file name
    ''' <summary>
    ''' Holds the grid's size, extents, cell size and null value. Load and Save both go through it,
    ''' and Save overwrites its size and elevations from the table.
    ''' </summary>
    Private SurObj As New GridFile                     ' Grid Object
    ''' <summary>
    ''' Indexed (row, column) with row 0 at the bottom. Table row r shows data row RowCount - r - 1,
    ''' so with 5 rows table row 0 is data row 4.
    ''' </summary>
    Private SurDat(,) As Double = Nothing               ' Elevation Data
    Private ObjKey As String = "SurGrdEdt"       ' Objdid Key

    '************************************
    ' *** Copy Events
    '************************************
    Private Sub ClpCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCpy.Click
        ' Copying leaves the cells unchanged, so unlike cut and paste it needs no DatSync.
        GenDataGrid.Copy(WrkGrd)
    End Sub
    Private Sub ClpCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCut.Click
        GenDataGrid.Cut(WrkGrd)
        DatSync()
    End Sub
    Private Sub ClpPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpPst.Click
        GenDataGrid.Paste(WrkGrd)
        DatSync()
    End Sub

    '************************************
    ' *** Edt Events
    '************************************
    Private Sub ColAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColAdd.Click
        ' Each structural change resizes the table, so DatSync rebuilds SurDat to match before the
        ' next factor or cell edit indexes it.
        GenDataGrid.ColumnAdd(WrkGrd)
        DatSync()
    End Sub
    Private Sub ColDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColDel.Click
        GenDataGrid.ColumnDelete(WrkGrd)
        DatSync()
    End Sub
    Private Sub RowAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowAdd.Click
        GenDataGrid.RowAdd(WrkGrd)
        DatSync()
    End Sub
    Private Sub RowDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowDel.Click
        GenDataGrid.RowDelete(WrkGrd)
        DatSync()
    End Sub
    ' Reads the table back into SurDat after rows or columns are added or deleted, or cells cut or
    ' pasted, so the factor and the cell edits index the table's present size and values, mirrored as
    ' on load. A cell left empty or holding no number is a null elevation, as Save writes it.
    Private Sub DatSync()
        Dim R, C As Integer
        '
        SurObj.RowCount = WrkGrd.RowCount
        SurObj.ColumnCount = WrkGrd.ColumnCount
        ' ReDim without Preserve discards the old array. Every element is rewritten below,
        ' starting as the null value.
        ReDim SurDat(SurObj.RowCount - 1, SurObj.ColumnCount - 1)
        For R = 0 To SurObj.RowCount - 1
            For C = 0 To SurObj.ColumnCount - 1
                SurDat(R, C) = SurObj.NullValue
                ' Same row flip as on load: with 4 rows, data row 0 reads table row 3.
                If IsNumeric(WrkGrd.Item(C, SurObj.RowCount - R - 1).Value) Then SurDat(R, C) = CDbl(WrkGrd.Item(C, SurObj.RowCount - R - 1).Value)
            Next
        Next
    End Sub

    ' other events
    Private Sub FacOpt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FacOpt.SelectedIndexChanged
        ' Blank needs no number, so the value box is cleared and disabled. Every other choice
        ' clears it and opens it for input.
        If FacOpt.Text = "Blank" Then
            FacVal.Text = ""
            FacVal.Enabled = False
            FacVal.BackColor = Me.BackColor
        Else
            FacVal.Text = ""
            FacVal.Enabled = True
            FacVal.BackColor = SystemColors.Window
        End If
    End Sub
    Private Sub FacPrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FacPrc.Click
        Dim I, aCol, aRow As Integer, Fac As Double, NumChk As Boolean = True
        Dim aCel As DataGridViewCell
        '
        If FacOpt.Text <> "Blank" Then
            ' Any operation but Blank needs a numeric value, and Divide also refuses zero. When
            ' the check fails, nothing is changed.
            If Not IsNumeric(FacVal.Text) Then NumChk = False
            If NumChk AndAlso FacOpt.Text = "Divide" AndAlso CDbl(FacVal.Text) = 0 Then NumChk = False
        End If
        If NumChk Then
            ' Fac stays 0 only for Blank, because the check above already required a number for every
            ' other operation.
            Fac = 0 : If FacVal.Text.Length > 0 Then Fac = CDbl(FacVal.Text)

            ' The progress counter runs over the selected cells, one bump per cell.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", WrkGrd.SelectedCells.Count)
            For Each aCel In WrkGrd.SelectedCells
                ' Selected cells come as table positions, so the row is flipped to keep data and
                ' table aligned. For example, with 10 rows, table row 1 is data row 8.
                aRow = SurObj.RowCount - aCel.RowIndex - 1
                aCol = aCel.ColumnIndex
                '
                If FacOpt.Text = "Blank" Then
                    ' Blank stores the null value and empties the cell. This matches how load
                    ' leaves null cells empty and how Save reads empty cells back as null.
                    SurDat(aRow, aCol) = SurObj.NullValue
                    aCel.Value = ""
                Else
                    If FacOpt.Text = "Set" Then
                        ' Set writes Fac even into cells that held the null value.
                        SurDat(aRow, aCol) = Fac
                        aCel.Value = SurDat(aRow, aCol)
                    Else
                        ' The arithmetic options skip null cells, so a blank cell stays blank
                        ' instead of becoming the null value plus the factor.
                        If SurDat(aRow, aCol) <> SurObj.NullValue Then
                            Select Case FacOpt.Text
                                Case "Add"
                                    SurDat(aRow, aCol) = SurDat(aRow, aCol) + Fac
                                Case "Subtract"
                                    SurDat(aRow, aCol) = SurDat(aRow, aCol) - Fac
                                Case "Multiply"
                                    SurDat(aRow, aCol) = SurDat(aRow, aCol) * Fac
                                Case "Divide"
                                    SurDat(aRow, aCol) = SurDat(aRow, aCol) / Fac
                                Case "Invert"
                                    SurDat(aRow, aCol) = GenDouble.Inverted(SurDat(aRow, aCol))
                            End Select
                            aCel.Value = SurDat(aRow, aCol)
                        End If
                    End If
                End If
                ' Every selected cell is marked red, including null cells that the arithmetic
                ' skipped.
                aCel.Style.ForeColor = Color.Red
                '
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        End If
    End Sub

    '************************************
    ' *** File Events
    '************************************
    Private Sub FilLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilLod.Click
        Dim OpnDlg As New OpenFileDialog
        With OpnDlg
            .Filter = GenSystem.ExtFilters(GridSupport.GrdImportFilters)
            .Title = "Open Source File"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim I, J As Integer
                '
                SurFil = .FileName
                ' Import fills SurObj. Only a valid result replaces SurDat and the table, so a
                ' failed import leaves both as they were.
                SurObj.Import(SurFil, False)
                If SurObj.IsValid Then
                    SurDat = SurObj.Elevations
                    Me.Text = "MapWorks Grid Editor [" & SurFil & "]"
                    '
                    HorCrd.Text = SurObj.Extents.MinPoint.X.ToString("F2")
                    VerCrd.Text = SurObj.Extents.MinPoint.Y.ToString("F2")
                    NumRow.Text = CStr(SurObj.RowCount)
                    NumCol.Text = CStr(SurObj.ColumnCount)
                    CelHgt.Text = SurObj.CellHeight.ToString("F2")
                    CelWid.Text = SurObj.CellWidth.ToString("F2")
                    NulVal.Text = SurObj.NullValue.ToString("F2")
                    '
                    WrkGrd.Rows.Clear()
                    WrkGrd.Columns.Clear()
                    ' Scroll bars, layout and column auto-sizing are all turned off while filling,
                    ' so the table does not re-lay out for each added cell. All three are restored
                    ' after the loop.
                    WrkGrd.ScrollBars = ScrollBars.None
                    '
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Filling: ", SurObj.RowCount)
                    WrkGrd.SuspendLayout()
                    WrkGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    '
                    For I = 0 To SurObj.ColumnCount - 1                 ' fill header with numbers
                        ' Columns are named "_" plus the zero-based index and headed with the
                        ' one-based number.
                        WrkGrd.Columns.Add("_" & CStr(I), CStr(I + 1))
                    Next
                    WrkGrd.Rows.Add(SurObj.RowCount)                    ' add rows w/ number header
                    For I = 0 To SurObj.RowCount - 1
                        WrkGrd.Rows(I).HeaderCell.Value = CStr(I + 1)
                        WrkGrd.Rows(I).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                        For J = 0 To SurObj.ColumnCount - 1
                            ' Null elevations leave the cell empty, which Save and DatSync read
                            ' back as null.
                            If SurDat(I, J) <> SurObj.NullValue Then
                                WrkGrd.Item(J, SurObj.RowCount - I - 1).Value = SurDat(I, J)
                            End If
                        Next
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    WrkGrd.ScrollBars = ScrollBars.Both
                    ' F3 formats only the display; the cells keep the full Double value.
                    WrkGrd.DefaultCellStyle.Format = "F3"
                    WrkGrd.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    WrkGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                    WrkGrd.ResumeLayout()
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                    WrkGrd.Focus()
                End If
                '
            End If
        End With
    End Sub
    Private Sub FilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSav.Click
        Dim SavDlg As New SaveFileDialog
        With SavDlg
            .Filter = GenSystem.ExtFilters(GridSupport.GrdExportFilters)
            .Title = "Specify Target File"
            ' The dialog opens with the name of the loaded file.
            .FileName = SurFil
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim R, C, H As Integer, MinEle, MaxEle As Double
                '
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", WrkGrd.RowCount)
                SurObj.RowCount = WrkGrd.RowCount        ' RESET THE SIZE INCASE IT HAS CHANGED 
                SurObj.ColumnCount = WrkGrd.ColumnCount
                ' Min and max start at the opposite extremes so the first numeric cell sets both.
                ' If no cell holds a number, they reach SetElevRange unchanged.
                MinEle = Double.MaxValue
                MaxEle = Double.MinValue
                '
                Dim Dat(WrkGrd.RowCount, WrkGrd.ColumnCount) As Double
                ' Reads the table rather than SurDat, with the same row flip. An empty cell
                ' (Nothing) or a non-number becomes the null value and is left out of the range.
                For R = 0 To SurObj.RowCount - 1
                    For C = 0 To SurObj.ColumnCount - 1
                        If WrkGrd.Item(C, SurObj.RowCount - R - 1).Value Is Nothing Then
                            Dat(R, C) = SurObj.NullValue
                        Else
                            If Not IsNumeric(WrkGrd.Item(C, SurObj.RowCount - R - 1).Value) Then
                                Dat(R, C) = SurObj.NullValue
                            Else
                                Dat(R, C) = CDbl(WrkGrd.Item(C, SurObj.RowCount - R - 1).Value)
                                MinEle = Math.Min(MinEle, Dat(R, C))
                                MaxEle = Math.Max(MaxEle, Dat(R, C))
                            End If
                        End If
                    Next
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                '
                SurObj.SetElevRange(MinEle, MaxEle)
                SurObj.Elevations = Dat
                SurFil = .FileName
                ' H is taken from the dialog's chosen filter through GrdOutputOption and passed to
                ' Export.
                H = GridSupport.GrdOutputOption(GenForms.FilterString(SavDlg))
                ' A failed export only shows a message; the title below still changes to the new
                ' name.
                If Not SurObj.Export(SurFil, H) Then MsgBox("Error Creating File!", MsgBoxStyle.Critical, Me.Text)
                Me.Text = "MapWorks Grid Editor [" & SurFil & "]"
            End If
        End With
    End Sub

    ' other events
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SurObj = Nothing                          ' FREE UP THE OBJECT
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The prefix is added only when no debugger is attached. File load and save later replace
        ' the whole title anyway.
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub TblExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblExl.Click
        GenDataGrid.SendToExcel(WrkGrd, False)
    End Sub
    Private Sub TblPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblPrt.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub
    Private Sub TblTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblTbl.Click
        SupExtDataGrid.SendToTable(WrkGrd)
    End Sub
    Private Sub TblWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblWrd.Click
        GenDataGrid.SendToWord(WrkGrd, False)
    End Sub
    Private Sub WrkGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit
        WrkGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red      ' ADD MARKER FOR EDITS
        ' Mirrors the table row into the data row, as the load and factor code do. A cell left empty or
        ' holding no number is a null elevation, as Save writes it.
        SurDat(SurObj.RowCount - e.RowIndex - 1, e.ColumnIndex) = If(IsNumeric(WrkGrd.Item(e.ColumnIndex, e.RowIndex).Value), CDbl(WrkGrd.Item(e.ColumnIndex, e.RowIndex).Value), SurObj.NullValue)
    End Sub
    Private Sub WrkGrd_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEnter
        Dim Row, Col As String
        '
        Row = Format((SurObj.MinPoint.Y + (SurObj.RowCount - e.RowIndex - 1) * SurObj.CellHeight), "#,###,##0.00")
        Col = Format((SurObj.MinPoint.X + (e.ColumnIndex - 0) * SurObj.CellWidth), "#,###,##0.00")
        CurPos.Text = "N:" & Row & "  E:" & Col
    End Sub

End Class
