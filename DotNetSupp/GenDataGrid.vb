Imports System.Data
Imports System.Diagnostics
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Windows.Forms

Namespace DotNetSupp

    ''' <summary>Data grid view helpers: editing rows and columns, the clipboard, files, and sending the grid
    ''' to the clipboard, a file, the web browser, a spreadsheet or a text document.</summary>
    Public Module GenDataGrid

        ''' <summary>What goes out when a grid is printed or copied: all rows or only the selected ones.</summary>
        Public Enum PrntClpMod
            AllRows = 0
            SelectedRows = 1
        End Enum

        ' The rows that go out: the selected rows when asked and there are some, else all but the new-row line.
        Private Function OutRows(ByVal Grd As DataGridView, ByVal Mode As PrntClpMod) As List(Of DataGridViewRow)
            Dim Rows As New List(Of DataGridViewRow)
            For Each Row As DataGridViewRow In Grd.Rows
                If Row.IsNewRow OrElse Not Row.Visible Then Continue For
                If Mode = PrntClpMod.SelectedRows AndAlso Grd.SelectedRows.Count > 0 AndAlso Not Row.Selected Then Continue For
                Rows.Add(Row)
            Next
            Return Rows
        End Function

        Private Function OutColumns(ByVal Grd As DataGridView) As List(Of DataGridViewColumn)
            Return Grd.Columns.Cast(Of DataGridViewColumn).Where(Function(C) C.Visible).OrderBy(Function(C) C.DisplayIndex).ToList
        End Function

        Private Function CellText(ByVal Cel As DataGridViewCell) As String
            If Cel.Value Is Nothing OrElse TypeOf Cel.Value Is DBNull Then Return ""
            Dim Fmt As Object = Cel.FormattedValue
            Return If(Fmt Is Nothing, Cel.Value.ToString, Fmt.ToString)
        End Function

        ' The grid as lines of tab-separated text, a header line first.
        Private Function GridText(ByVal Grd As DataGridView, ByVal Mode As PrntClpMod, ByVal Sep As String) As String
            Dim Cols As List(Of DataGridViewColumn) = OutColumns(Grd)
            Dim Sb As New StringBuilder
            Sb.AppendLine(String.Join(Sep, Cols.Select(Function(C) C.HeaderText)))
            For Each Row As DataGridViewRow In OutRows(Grd, Mode)
                Sb.AppendLine(String.Join(Sep, Cols.Select(Function(C) CellText(Row.Cells(C.Index)))))
            Next
            Return Sb.ToString
        End Function

        ''' <summary>Puts the whole grid (header line and rows, tab-separated) on the clipboard.</summary>
        <Extension()>
        Public Sub SendToClipboard(ByVal Grd As DataGridView)
            Clipboard.SetText(GridText(Grd, PrntClpMod.AllRows, vbTab))
        End Sub

        ''' <summary>Asks for a file and writes the grid to it: CSV for .csv, tab-separated text otherwise.</summary>
        <Extension()>
        Public Sub SendToFile(ByVal Grd As DataGridView)
            Using Dlg As New SaveFileDialog With {.Filter = "Comma Separated Values (*.csv)|*.csv|Tab Separated Text (*.txt)|*.txt", .AddExtension = True}
                If Dlg.ShowDialog <> DialogResult.OK Then Exit Sub
                Dim Sep As String = If(Path.GetExtension(Dlg.FileName).ToLowerInvariant = ".csv", ",", vbTab)
                If Sep = "," Then
                    Dim Cols As List(Of DataGridViewColumn) = OutColumns(Grd)
                    Dim Sb As New StringBuilder
                    Sb.AppendLine(String.Join(",", Cols.Select(Function(C) CsvText(C.HeaderText))))
                    For Each Row As DataGridViewRow In OutRows(Grd, PrntClpMod.AllRows)
                        Sb.AppendLine(String.Join(",", Cols.Select(Function(C) CsvText(CellText(Row.Cells(C.Index))))))
                    Next
                    File.WriteAllText(Dlg.FileName, Sb.ToString)
                Else
                    File.WriteAllText(Dlg.FileName, GridText(Grd, PrntClpMod.AllRows, vbTab))
                End If
            End Using
        End Sub

        Private Function CsvText(ByVal Txt As String) As String
            If Txt.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then Return """" & Txt.Replace("""", """""") & """"
            Return Txt
        End Function

        ''' <summary>The grid as an HTML table (header row, then the rows) under an optional title.
        ''' Border is the table's border width; Fnt the font named in the table (the grid's when Nothing).</summary>
        Public Function GridToHtml(ByVal Grd As DataGridView, Optional ByVal Title As String = "", Optional ByVal Border As Integer = 0,
                                   Optional ByVal Fnt As Font = Nothing, Optional ByVal Mode As PrntClpMod = PrntClpMod.AllRows) As String
            Dim UseFnt As Font = If(Fnt, Grd.Font)
            Dim Cols As List(Of DataGridViewColumn) = OutColumns(Grd)
            Dim Sb As New StringBuilder
            If GenStrings.IsValid(Title) Then Sb.AppendLine("<h3>" & WebUtility.HtmlEncode(Title) & "</h3>")
            Sb.AppendLine("<table border=""" & Border.ToString & """ cellspacing=""0"" cellpadding=""3"" style=""font-family:'" & UseFnt.Name &
                          "'; font-size:" & UseFnt.SizeInPoints.ToString(CultureInfo.InvariantCulture) & "pt; border-collapse:collapse"">")
            If Grd.ColumnHeadersVisible Then
                Sb.Append("<tr>")
                If Grd.RowHeadersVisible Then Sb.Append("<th></th>")
                For Each Col As DataGridViewColumn In Cols : Sb.Append("<th>" & WebUtility.HtmlEncode(Col.HeaderText) & "</th>") : Next
                Sb.AppendLine("</tr>")
            End If
            For Each Row As DataGridViewRow In OutRows(Grd, Mode)
                Sb.Append("<tr>")
                If Grd.RowHeadersVisible Then Sb.Append("<th>" & WebUtility.HtmlEncode(If(Row.HeaderCell.Value, "").ToString) & "</th>")
                For Each Col As DataGridViewColumn In Cols
                    Sb.Append("<td>" & WebUtility.HtmlEncode(CellText(Row.Cells(Col.Index))) & "</td>")
                Next
                Sb.AppendLine("</tr>")
            Next
            Sb.AppendLine("</table>")
            Return Sb.ToString
        End Function

        ''' <summary>Writes the page to a file in the temporary folder and opens it in the web browser; returns the file.</summary>
        Public Function ShowHtml(ByVal Html As String) As String
            Dim FilNam As String = Path.Combine(Path.GetTempPath, "DS" & GenDateTime.DateTimeKey() & ".htm")
            File.WriteAllText(FilNam, Html, Encoding.UTF8)
            Try
                Process.Start(New ProcessStartInfo(FilNam) With {.UseShellExecute = True})
            Catch ex As Exception When TypeOf ex Is System.ComponentModel.Win32Exception OrElse TypeOf ex Is InvalidOperationException
                ' No browser is registered: the page stays in the temporary folder.
            End Try
            Return FilNam
        End Function

        ''' <summary>Shows the grid as a page in the web browser.</summary>
        <Extension()>
        Public Sub SendToBrowser(ByVal Grd As DataGridView)
            ShowHtml("<html><body>" & vbCrLf & GridToHtml(Grd, If(Grd.FindForm Is Nothing, "", Grd.FindForm.Text), 1) & "</body></html>")
        End Sub

        ''' <summary>Puts the grid into a new workbook of the spreadsheet program (header row bold, then the rows;
        ''' numbers as numbers) and shows it. With SelOnly only the selected rows go, when some are selected.</summary>
        <Extension()>
        Public Sub SendToExcel(ByVal Grd As DataGridView, Optional ByVal SelOnly As Boolean = False)
            Dim Cols As List(Of DataGridViewColumn) = OutColumns(Grd)
            Dim Rows As List(Of DataGridViewRow) = OutRows(Grd, If(SelOnly, PrntClpMod.SelectedRows, PrntClpMod.AllRows))
            Dim ExcApp As Object = CreateObject("Excel.Application")
            Dim WrkBok As Object = ExcApp.Workbooks.Add()
            Dim WrkSht As Object = WrkBok.ActiveSheet
            For C As Integer = 0 To Cols.Count - 1
                WrkSht.Cells(1, C + 1).Value = Cols(C).HeaderText
                WrkSht.Cells(1, C + 1).Font.Bold = True
            Next
            For R As Integer = 0 To Rows.Count - 1
                For C As Integer = 0 To Cols.Count - 1
                    Dim Val As Object = Rows(R).Cells(Cols(C).Index).Value
                    If Val Is Nothing OrElse TypeOf Val Is DBNull Then Continue For
                    WrkSht.Cells(R + 2, C + 1).Value = If(IsNumber(Val), Val, CellText(Rows(R).Cells(Cols(C).Index)))
                Next
            Next
            ExcApp.Visible = True
        End Sub

        Private Function IsNumber(ByVal Val As Object) As Boolean
            Return TypeOf Val Is Double OrElse TypeOf Val Is Single OrElse TypeOf Val Is Decimal OrElse TypeOf Val Is Integer OrElse
                   TypeOf Val Is Long OrElse TypeOf Val Is Short OrElse TypeOf Val Is Byte
        End Function

        ''' <summary>Puts the grid into a table of a new document of the word processor and shows it.
        ''' With SelOnly only the selected rows go, when some are selected.</summary>
        <Extension()>
        Public Sub SendToWord(ByVal Grd As DataGridView, Optional ByVal SelOnly As Boolean = False)
            Dim Cols As List(Of DataGridViewColumn) = OutColumns(Grd)
            Dim Rows As List(Of DataGridViewRow) = OutRows(Grd, If(SelOnly, PrntClpMod.SelectedRows, PrntClpMod.AllRows))
            If Cols.Count = 0 Then Exit Sub
            Dim WrdApp As Object = CreateObject("Word.Application")
            Dim WrdDoc As Object = WrdApp.Documents.Add()
            Dim WrdTbl As Object = WrdDoc.Tables.Add(WrdDoc.Range(0, 0), Rows.Count + 1, Cols.Count)
            For C As Integer = 0 To Cols.Count - 1
                WrdTbl.Cell(1, C + 1).Range.Text = Cols(C).HeaderText
            Next
            For R As Integer = 0 To Rows.Count - 1
                For C As Integer = 0 To Cols.Count - 1
                    WrdTbl.Cell(R + 2, C + 1).Range.Text = CellText(Rows(R).Cells(Cols(C).Index))
                Next
            Next
            WrdApp.Visible = True
        End Sub

        ''' <summary>Sorts the grid by the column: "A" ascending, "D" descending (numbers by value).</summary>
        Public Sub Sort(ByVal Grd As DataGridView, ByVal ColIdx As Integer, ByVal Direction As String)
            If Grd Is Nothing OrElse ColIdx < 0 OrElse ColIdx >= Grd.Columns.Count Then Exit Sub
            Dim Dsc As Boolean = If(Direction, "A").Trim.ToUpperInvariant.StartsWith("D")
            If Grd.DataSource IsNot Nothing Then
                Grd.Sort(Grd.Columns(ColIdx), If(Dsc, System.ComponentModel.ListSortDirection.Descending, System.ComponentModel.ListSortDirection.Ascending))
            Else
                Grd.Sort(New CellComparer(ColIdx, Dsc))
            End If
        End Sub

        ' Compares two rows by one column: numbers by value before text, text without case; empty cells last.
        Private Class CellComparer
            Implements IComparer
            Private ReadOnly ColIdx As Integer, Dsc As Boolean
            Public Sub New(ByVal ColIdx As Integer, ByVal Dsc As Boolean)
                Me.ColIdx = ColIdx : Me.Dsc = Dsc
            End Sub
            Public Function Compare(ByVal X As Object, ByVal Y As Object) As Integer Implements IComparer.Compare
                Dim Vx As Object = DirectCast(X, DataGridViewRow).Cells(ColIdx).Value
                Dim Vy As Object = DirectCast(Y, DataGridViewRow).Cells(ColIdx).Value
                Dim Tx As String = If(Vx Is Nothing OrElse TypeOf Vx Is DBNull, "", Vx.ToString)
                Dim Ty As String = If(Vy Is Nothing OrElse TypeOf Vy Is DBNull, "", Vy.ToString)
                If Tx.Length = 0 OrElse Ty.Length = 0 Then Return -(Tx.Length.CompareTo(Ty.Length))
                Dim Nx, Ny As Double
                Dim IsX As Boolean = Double.TryParse(Tx, NumberStyles.Float, CultureInfo.CurrentCulture, Nx)
                Dim IsY As Boolean = Double.TryParse(Ty, NumberStyles.Float, CultureInfo.CurrentCulture, Ny)
                Dim Res As Integer
                If IsX AndAlso IsY Then
                    Res = Nx.CompareTo(Ny)
                ElseIf IsX Then
                    Res = -1
                ElseIf IsY Then
                    Res = 1
                Else
                    Res = String.Compare(Tx, Ty, StringComparison.CurrentCultureIgnoreCase)
                End If
                Return If(Dsc, -Res, Res)
            End Function
        End Class

        ''' <summary>A new grid (not shown) with the same columns and a copy of the rows' values.</summary>
        Public Function Clone(ByVal Grd As DataGridView) As DataGridView
            Dim NewGrd As New DataGridView With {.AllowUserToAddRows = False}
            For Each Col As DataGridViewColumn In Grd.Columns
                NewGrd.Columns.Add(DirectCast(Col.Clone, DataGridViewColumn))
            Next
            For Each Row As DataGridViewRow In Grd.Rows
                If Row.IsNewRow Then Continue For
                Dim Idx As Integer = NewGrd.Rows.Add()
                For C As Integer = 0 To Grd.Columns.Count - 1
                    NewGrd.Rows(Idx).Cells(C).Value = Row.Cells(C).Value
                Next
                NewGrd.Rows(Idx).HeaderCell.Value = Row.HeaderCell.Value
            Next
            Return NewGrd
        End Function

        ''' <summary>Adds a column at the end, named and headed by its number (1-based).</summary>
        Public Sub ColumnAdd(ByVal Grd As DataGridView)
            Dim Nam As String = (Grd.Columns.Count + 1).ToString
            Dim Idx As Integer = Grd.Columns.Add(Nam, Nam)
            Grd.Columns(Idx).SortMode = DataGridViewColumnSortMode.NotSortable
        End Sub

        ''' <summary>Adds a column of the type, Width characters wide, its values shown with the format ("0.00").</summary>
        Public Sub ColumnAdd(ByVal Grd As DataGridView, ByVal Name As String, ByVal ValType As Type, ByVal Width As Integer, ByVal Format As String)
            Dim Col As New DataGridViewTextBoxColumn With {.Name = Name, .HeaderText = Name, .ValueType = ValType}
            Col.DefaultCellStyle.Format = Format
            If ValType IsNot Nothing AndAlso ValType IsNot GetType(String) Then Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Col.Width = Math.Max(Col.MinimumWidth, CInt(Width * TextRenderer.MeasureText("0", Grd.Font).Width + 8))
            Grd.Columns.Add(Col)
        End Sub

        ''' <summary>Deletes the selected columns, or the current cell's column when none is selected.</summary>
        Public Sub ColumnDelete(ByVal Grd As DataGridView)
            Dim Del As New List(Of DataGridViewColumn)
            For Each Col As DataGridViewColumn In Grd.SelectedColumns : Del.Add(Col) : Next
            If Del.Count = 0 AndAlso Grd.CurrentCell IsNot Nothing Then Del.Add(Grd.Columns(Grd.CurrentCell.ColumnIndex))
            For Each Col As DataGridViewColumn In Del
                Grd.Columns.Remove(Col)
            Next
        End Sub

        ''' <summary>Adds an empty row at the end (before the new-row line).</summary>
        Public Sub RowAdd(ByVal Grd As DataGridView)
            If Grd.Columns.Count = 0 Then Exit Sub
            If Grd.DataSource IsNot Nothing Then
                Dim Tbl As DataTable = TryCast(Grd.DataSource, DataTable)
                If Tbl IsNot Nothing Then Tbl.Rows.Add(Tbl.NewRow)
            Else
                Dim Idx As Integer = Grd.Rows.Add()
                Grd.CurrentCell = Grd.Rows(Idx).Cells(FirstVisible(Grd))
            End If
        End Sub

        ''' <summary>Inserts an empty row above the current row (at the end when there is none).</summary>
        Public Sub RowInsert(ByVal Grd As DataGridView)
            If Grd.Columns.Count = 0 Then Exit Sub
            If Grd.CurrentRow Is Nothing OrElse Grd.CurrentRow.IsNewRow OrElse Grd.DataSource IsNot Nothing Then
                RowAdd(Grd)
            Else
                Dim Idx As Integer = Grd.CurrentRow.Index
                Grd.Rows.Insert(Idx, 1)
                Grd.CurrentCell = Grd.Rows(Idx).Cells(FirstVisible(Grd))
            End If
        End Sub

        Private Function FirstVisible(ByVal Grd As DataGridView) As Integer
            For Each Col As DataGridViewColumn In Grd.Columns
                If Col.Visible Then Return Col.Index
            Next
            Return 0
        End Function

        ' The rows the user marked: the selected rows, else the rows of the selected cells.
        Private Function MarkedRows(ByVal Grd As DataGridView) As List(Of Integer)
            Dim Idx As New SortedSet(Of Integer)
            For Each Row As DataGridViewRow In Grd.SelectedRows
                If Not Row.IsNewRow Then Idx.Add(Row.Index)
            Next
            If Idx.Count = 0 Then
                For Each Cel As DataGridViewCell In Grd.SelectedCells
                    If Not Grd.Rows(Cel.RowIndex).IsNewRow Then Idx.Add(Cel.RowIndex)
                Next
            End If
            Return Idx.ToList
        End Function

        ''' <summary>Deletes the selected rows (or the rows of the selected cells).</summary>
        Public Sub RowDelete(ByVal Grd As DataGridView)
            Dim Idx As List(Of Integer) = MarkedRows(Grd)
            For I As Integer = Idx.Count - 1 To 0 Step -1
                Grd.Rows.RemoveAt(Idx(I))
            Next
        End Sub

        ' Moves the marked rows to their new places (unbound grids), keeping them selected.
        Private Sub MoveRows(ByVal Grd As DataGridView, ByVal Target As Func(Of Integer, Integer, Integer, Integer))
            If Grd.DataSource IsNot Nothing Then Exit Sub
            Dim Idx As List(Of Integer) = MarkedRows(Grd)
            If Idx.Count = 0 Then Exit Sub
            Dim Last As Integer = Grd.Rows.Count - If(Grd.AllowUserToAddRows, 2, 1)
            Dim Mov As New List(Of DataGridViewRow)
            For Each I As Integer In Idx : Mov.Add(Grd.Rows(I)) : Next
            Dim Dst As Integer = Target(Idx.First, Idx.Last, Last)
            ' The current cell is let go first: Mono's grid fails moving it off a row being removed.
            Dim ColIdx As Integer = If(Grd.CurrentCell Is Nothing, FirstVisible(Grd), Grd.CurrentCell.ColumnIndex)
            Grd.CurrentCell = Nothing
            For Each Row As DataGridViewRow In Mov : Grd.Rows.Remove(Row) : Next
            Dst = Math.Max(0, Math.Min(Dst, Grd.Rows.Count - If(Grd.AllowUserToAddRows, 1, 0)))
            Grd.ClearSelection()
            For K As Integer = 0 To Mov.Count - 1
                Grd.Rows.Insert(Dst + K, Mov(K))
                Mov(K).Selected = True
            Next
            Grd.CurrentCell = Mov(0).Cells(ColIdx)
            Mov(0).Selected = True
            For Each Row As DataGridViewRow In Mov : Row.Selected = True : Next
        End Sub

        ''' <summary>Moves the selected rows one place up.</summary>
        Public Sub MoveRowsUp(ByVal Grd As DataGridView)
            MoveRows(Grd, Function(First, Last, LastRow) First - 1)
        End Sub

        ''' <summary>Moves the selected rows one place down.</summary>
        Public Sub MoveRowsDown(ByVal Grd As DataGridView)
            MoveRows(Grd, Function(First, Last, LastRow) If(Last >= LastRow, First, First + 1))
        End Sub

        ''' <summary>Moves the selected rows to the top.</summary>
        Public Sub MoveRowsToTop(ByVal Grd As DataGridView)
            MoveRows(Grd, Function(First, Last, LastRow) 0)
        End Sub

        ''' <summary>Moves the selected rows to the bottom.</summary>
        Public Sub MoveRowsToBottom(ByVal Grd As DataGridView)
            MoveRows(Grd, Function(First, Last, LastRow) Integer.MaxValue)
        End Sub

        ' The selected cells as tab-separated lines, in the block that holds them.
        Private Function SelectedText(ByVal Grd As DataGridView) As String
            If Grd.SelectedCells.Count = 0 Then Return ""
            Dim Cels As List(Of DataGridViewCell) = Grd.SelectedCells.Cast(Of DataGridViewCell).ToList
            Dim Cols As List(Of Integer) = Cels.Select(Function(C) C.ColumnIndex).Distinct.OrderBy(Function(I) Grd.Columns(I).DisplayIndex).ToList
            Dim Rows As List(Of Integer) = Cels.Select(Function(C) C.RowIndex).Distinct.OrderBy(Function(I) I).ToList
            Dim Sb As New StringBuilder
            For Each R As Integer In Rows
                Sb.AppendLine(String.Join(vbTab, Cols.Select(Function(C) If(Grd(C, R).Selected, CellText(Grd(C, R)), ""))))
            Next
            Return Sb.ToString
        End Function

        ''' <summary>Copies the selected cells to the clipboard as tab-separated text.</summary>
        <Extension()>
        Public Sub Copy(ByVal Grd As DataGridView)
            Dim Txt As String = SelectedText(Grd)
            If Txt.Length > 0 Then Clipboard.SetText(Txt)
        End Sub

        ''' <summary>Copies the selected cells to the clipboard and empties them.</summary>
        <Extension()>
        Public Sub Cut(ByVal Grd As DataGridView)
            Copy(Grd)
            For Each Cel As DataGridViewCell In Grd.SelectedCells
                If Not Cel.ReadOnly AndAlso Not Grd.Rows(Cel.RowIndex).IsNewRow Then Cel.Value = Nothing
            Next
        End Sub

        ''' <summary>Pastes the clipboard's tab-separated text from the current cell on, adding rows as needed
        ''' (columns past the last are dropped).</summary>
        <Extension()>
        Public Sub Paste(ByVal Grd As DataGridView)
            If Not Clipboard.ContainsText OrElse Grd.Columns.Count = 0 Then Exit Sub
            Dim Lns As New List(Of String)(Clipboard.GetText.Replace(vbCrLf, vbLf).Split(ControlChars.Lf))
            If Lns.Count > 0 AndAlso Lns(Lns.Count - 1).Length = 0 Then Lns.RemoveAt(Lns.Count - 1)
            Dim R0 As Integer = If(Grd.CurrentCell Is Nothing, 0, Grd.CurrentCell.RowIndex)
            Dim C0 As Integer = If(Grd.CurrentCell Is Nothing, FirstVisible(Grd), Grd.CurrentCell.ColumnIndex)
            For I As Integer = 0 To Lns.Count - 1
                Dim R As Integer = R0 + I
                While R >= Grd.Rows.Count - If(Grd.AllowUserToAddRows, 1, 0)
                    If Grd.DataSource IsNot Nothing Then Exit Sub
                    Grd.Rows.Add()
                End While
                Dim Vals() As String = Lns(I).Split(ControlChars.Tab)
                For J As Integer = 0 To Vals.Length - 1
                    If C0 + J >= Grd.Columns.Count Then Exit For
                    Dim Cel As DataGridViewCell = Grd(C0 + J, R)
                    If Not Cel.ReadOnly Then Cel.Value = Vals(J)
                Next
            Next
        End Sub

        ''' <summary>Fills the grid with the table's columns and rows (values copied, the grid not bound).</summary>
        Public Sub FillFromData(ByVal Grd As DataGridView, ByVal Tbl As DataTable)
            Grd.DataSource = Nothing
            Grd.Rows.Clear() : Grd.Columns.Clear()
            If Tbl Is Nothing Then Exit Sub
            ' Mono sizes the columns over the new row as each column comes, before that row holds
            ' the column's cell: columns are sized once all are in.
            Dim Fit As DataGridViewAutoSizeColumnsMode = Grd.AutoSizeColumnsMode
            Grd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            For Each Col As DataColumn In Tbl.Columns
                Dim Idx As Integer = Grd.Columns.Add(Col.ColumnName, If(String.IsNullOrEmpty(Col.Caption), Col.ColumnName, Col.Caption))
                Grd.Columns(Idx).ValueType = Col.DataType
            Next
            Grd.AutoSizeColumnsMode = Fit
            For Each Row As DataRow In Tbl.Rows
                If Row.RowState = DataRowState.Deleted Then Continue For
                Grd.Rows.Add(Row.ItemArray)
            Next
        End Sub

        ''' <summary>Shows the table in the grid (the grid bound to it).</summary>
        Public Sub GridFromTable(ByVal Grd As DataGridView, ByVal Tbl As DataTable)
            Grd.Columns.Clear()
            Grd.DataSource = Tbl
        End Sub

        ''' <summary>Fills the grid with one row a key: the key in the first column, the value in the second
        ''' (two columns "Name" and "Value" are made when the grid has fewer).</summary>
        Public Sub FillFromDictionary(ByVal Grd As DataGridView, ByVal Dic As IDictionary(Of String, String))
            Grd.DataSource = Nothing
            Grd.Rows.Clear()
            If Grd.Columns.Count < 2 Then
                Grd.Columns.Clear()
                Grd.Columns.Add("Name", "Name") : Grd.Columns.Add("Value", "Value")
            End If
            If Dic Is Nothing Then Exit Sub
            For Each Kvp As KeyValuePair(Of String, String) In Dic
                Grd.Rows.Add(Kvp.Key, Kvp.Value)
            Next
        End Sub

        ''' <summary>Asks for a file (of the filter) and writes the grid's rows to it, tab-separated, a line a row;
        ''' returns the file, or "" when cancelled.</summary>
        Public Function FileSave(ByVal Grd As DataGridView, ByVal Filter As String) As String
            Using Dlg As New SaveFileDialog With {.Filter = GenSystem.ExtFilters(New String() {Filter}), .AddExtension = True}
                If Dlg.ShowDialog <> DialogResult.OK Then Return ""
                Dim Sb As New StringBuilder
                For Each Row As DataGridViewRow In Grd.Rows
                    If Row.IsNewRow Then Continue For
                    Sb.AppendLine(String.Join(vbTab, Row.Cells.Cast(Of DataGridViewCell).Select(Function(C)
                                                                                                    Return If(C.Value Is Nothing OrElse TypeOf C.Value Is DBNull, "", Convert.ToString(C.Value, CultureInfo.InvariantCulture))
                                                                                                End Function)))
                Next
                File.WriteAllText(Dlg.FileName, Sb.ToString)
                Return Dlg.FileName
            End Using
        End Function

        ''' <summary>Replaces the grid's rows with those of a file written by FileSave. With no file name given, asks
        ''' for one (of the filter); returns the file read, or "" when cancelled.</summary>
        Public Function FileLoad(ByVal Grd As DataGridView, ByVal Filter As String, ByVal FilNam As String) As String
            If String.IsNullOrEmpty(FilNam) Then
                Using Dlg As New OpenFileDialog With {.Filter = GenSystem.ExtFilters(New String() {Filter}), .CheckFileExists = True}
                    If Dlg.ShowDialog <> DialogResult.OK Then Return ""
                    FilNam = Dlg.FileName
                End Using
            End If
            If Grd.DataSource Is Nothing Then Grd.Rows.Clear()
            For Each Lin As String In File.ReadAllLines(FilNam)
                If Lin.Length = 0 Then Continue For
                Dim Vals() As String = Lin.Split(ControlChars.Tab)
                If Grd.Columns.Count = 0 Then Exit For
                Dim Idx As Integer = Grd.Rows.Add()
                For C As Integer = 0 To Math.Min(Vals.Length, Grd.Columns.Count) - 1
                    Dim Col As DataGridViewColumn = Grd.Columns(C)
                    If TypeOf Col Is DataGridViewCheckBoxColumn Then
                        Grd(C, Idx).Value = GenStrings.ToBoolean(Vals(C))
                    ElseIf Col.ValueType IsNot Nothing AndAlso Col.ValueType IsNot GetType(String) AndAlso Col.ValueType IsNot GetType(Object) AndAlso Vals(C).Length > 0 Then
                        Try
                            Grd(C, Idx).Value = Convert.ChangeType(Vals(C), Col.ValueType, CultureInfo.InvariantCulture)
                        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException
                            Grd(C, Idx).Value = Vals(C)
                        End Try
                    Else
                        Grd(C, Idx).Value = Vals(C)
                    End If
                Next
            Next
            Return FilNam
        End Function

    End Module

End Namespace
