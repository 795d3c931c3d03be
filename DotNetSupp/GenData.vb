Imports System.Data
Imports System.Globalization
Imports System.IO.Compression
Imports System.Xml.Linq
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Windows.Forms

Namespace DotNetSupp

    ''' <summary>Data table helpers: dBase field analysis and reading/writing tables as CSV, dBase, HTML and XML.</summary>
    Public Module GenDataTable

        ''' <summary>A dBase field: name, type (C character, N whole number, F decimal number, L logical, D date),
        ''' width and decimals.</summary>
        Public Class DataField
            ''' <summary>
            ''' Field name as written to or read from a dBase header; SaveDBF upper-cases it and
            ''' pads or cuts it to 11 bytes.
            ''' </summary>
            Public FldNam As String = ""
            ''' <summary>
            ''' The defaults, type C and width 1, are what AnalyzeValues gives a column that has
            ''' only blank values.
            ''' </summary>
            Public FldTyp As String = "C"
            ''' <summary>
            ''' Width in characters. For F it counts the sign, the integer digits, the point and the
            ''' decimals, so for example 5 holds "-3.25".
            ''' </summary>
            Public FldLen As Integer = 1
            Public FldDec As Integer = 0
        End Class

        ''' <summary>The name shown for a dBase field type.</summary>
        Public Function FieldName(ByVal FldTyp As String) As String
            ' Matching ignores case and a null type counts as empty, so "n" gives Numeric and
            ' Nothing gives Unknown.
            Select Case If(FldTyp, "").ToUpperInvariant
                Case "C" : Return "Character"
                Case "N" : Return "Numeric"
                Case "F" : Return "Float"
                Case "L" : Return "Logical"
                Case "D" : Return "Date"
                Case "M" : Return "Memo"
                Case Else : Return "Unknown"
            End Select
        End Function

        ' The field that holds all the values: L when all are True/False, N when all are whole numbers,
        ' F when all are numbers, C otherwise (blanks fit any type).
        Private Function AnalyzeValues(ByVal FldNam As String, ByVal Values As IEnumerable(Of String)) As DataField
            ' Each flag starts True and is cleared by the first non-blank value that breaks it.
            ' Any records whether any non-blank value was seen, so a column of blanks falls
            ' through to C.
            Dim AllLog As Boolean = True, AllInt As Boolean = True, AllNum As Boolean = True, Any As Boolean = False
            ' The widths start at 1, so the field is never narrower than one character. MaxInt
            ' counts integer digits plus a minus sign, and MaxDec counts decimals.
            Dim MaxLen As Integer = 1, MaxInt As Integer = 1, MaxDec As Integer = 0
            For Each Raw As String In If(Values, New List(Of String))
                Dim Val As String = If(Raw, "").Trim
                ' Width is measured before the blank test, so a column of blanks still gets width
                ' 1 (or more, after trimming) as a C field.
                MaxLen = Math.Max(MaxLen, Val.Length)
                If Val.Length = 0 Then Continue For
                Any = True
                Dim Up As String = Val.ToUpperInvariant
                ' Only true or false in any letter case counts as logical. A "1" or "0" column is
                ' typed numeric, not L.
                If Up <> "TRUE" AndAlso Up <> "FALSE" Then AllLog = False
                Dim Dbl As Double
                ' Invariant parsing means the point is the decimal separator and a comma is not
                ' accepted, so "1,5" makes the column text.
                If Double.TryParse(Val, NumberStyles.Float, CultureInfo.InvariantCulture, Dbl) Then
                    Dim Dec As Integer = GenStrings.DecLength(Val)
                    ' An exponent such as "1e5" makes the column non-integer even with no
                    ' decimals, because the number's width cannot be read from its digits.
                    If Dec > 0 OrElse Val.ToUpperInvariant.Contains("E") Then AllInt = False
                    MaxDec = Math.Max(MaxDec, Dec)
                    ' Integer width comes from the parsed value, not the text. "-120" gives
                    ' truncated 120, "120" has 3 digits, plus 1 for the sign, so 4. For "1e5" the
                    ' value 100000 gives 6.
                    MaxInt = Math.Max(MaxInt, Math.Truncate(Math.Abs(Dbl)).ToString("0", CultureInfo.InvariantCulture).Length + If(Dbl < 0, 1, 0))
                Else
                    ' Any text that is not a number rules out both numeric types. It may still be
                    ' logical, since AllLog is tested separately.
                    AllNum = False : AllInt = False
                End If
            Next
            Dim Fld As New DataField With {.FldNam = FldNam}
            ' The order sets priority. Logical is tested before numeric, but no value can be both,
            ' so the order only matters for a column with no values, where Any is False.
            If Any AndAlso AllLog Then
                Fld.FldTyp = "L" : Fld.FldLen = 1
            ElseIf Any AndAlso AllInt Then
                ' Example: "7", "-120" and a blank give N with width 4. The cap of 18 digits keeps
                ' the width within what a Long column and a dBase N field can hold.
                Fld.FldTyp = "N" : Fld.FldLen = Math.Min(18, MaxInt)
            ElseIf Any AndAlso AllNum Then
                MaxDec = Math.Min(MaxDec, 15)
                ' The width adds one character for the point. With integer width 2 ("-3" of
                ' "-3.25") and 2 decimals the field is 2+2+1 = 5. Decimals are capped at 15 and
                ' the width at 20.
                Fld.FldTyp = "F" : Fld.FldDec = MaxDec : Fld.FldLen = Math.Min(20, MaxInt + MaxDec + 1)
            Else
                ' A text field takes the longest trimmed value, capped at dBase's 254-character
                ' limit.
                Fld.FldTyp = "C" : Fld.FldLen = Math.Min(254, MaxLen)
            End If
            Return Fld
        End Function

        ''' <summary>One field for each name, typed and sized to hold all its values.</summary>
        Public Function FieldAnalyze(ByVal Fields As Dictionary(Of String, List(Of String))) As List(Of DataField)
            Dim Res As New List(Of DataField)
            ' A null dictionary gives an empty list rather than an error. A null value list is
            ' taken as empty in AnalyzeValues and gives a C field of width 1.
            If Fields Is Nothing Then Return Res
            For Each Kvp As KeyValuePair(Of String, List(Of String)) In Fields
                Res.Add(AnalyzeValues(Kvp.Key, Kvp.Value))
            Next
            Return Res
        End Function

        ''' <summary>A copy of the table (name, columns, rows) in which each text column takes the type that holds all
        ''' its values (Boolean, Integer, Long or Double), where every value reads back as the same text; other
        ''' columns keep their type. Blank text becomes DBNull in a typed column.</summary>
        Public Function FieldAnalyze(ByVal Tbl As DataTable) As DataTable
            Dim Res As New DataTable(Tbl.TableName)
            ' Deleted rows are left out because reading their values throws. This list drives both
            ' the type analysis and the rows copied below.
            Dim Rows As List(Of DataRow) = Tbl.Rows.Cast(Of DataRow).Where(Function(R) R.RowState <> DataRowState.Deleted).ToList
            For Each Col As DataColumn In Tbl.Columns
                Dim Typ As Type = Col.DataType
                If Typ Is GetType(String) Then
                    ' Null cells take part as blanks, so they fit any type.
                    Dim Vals As List(Of String) = Rows.Select(Function(R) If(R.IsNull(Col), "", CStr(R(Col)))).ToList
                    Dim Fld As DataField = AnalyzeValues(Col.ColumnName, Vals)
                    Select Case Fld.FldTyp
                        Case "L" : Typ = GetType(Boolean)
                        ' Whole numbers of up to 9 digits (the sign counted) fit Integer; wider
                        ' ones go to Long.
                        Case "N" : Typ = If(Fld.FldLen <= 9, GetType(Integer), GetType(Long))
                        Case "F" : Typ = GetType(Double)
                    End Select
                    Dim Chk As Type = Typ
                    ' Each non-blank value must read back unchanged after conversion, or the
                    ' column stays text. So "007" (giving "7"), "1.50" (giving "1.5"), "TRUE"
                    ' (giving "True") and " 5" (giving "5") all keep a column as String, and no
                    ' text is lost.
                    If Not Vals.All(Function(V) V.Trim.Length = 0 OrElse Convert.ToString(Convert.ChangeType(V, Chk, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture) = V) Then Typ = GetType(String)
                End If
                ' The result's columns follow the source order, so the row copy below can match
                ' them by index.
                Res.Columns.Add(Col.ColumnName, Typ)
            Next
            For Each Row As DataRow In Rows
                Dim NewRow As DataRow = Res.NewRow
                For I As Integer = 0 To Tbl.Columns.Count - 1
                    Dim Val As Object = Row(I)
                    If TypeOf Val Is DBNull Then Continue For
                    ' The conversion is needed only for a column whose type was changed above.
                    ' Unchanged columns copy the value as it is.
                    If Res.Columns(I).DataType IsNot Tbl.Columns(I).DataType Then
                        ' Blank text has no typed value. The new cell stays DBNull, as the summary
                        ' says.
                        If CStr(Val).Trim.Length = 0 Then Continue For
                        ' This cannot fail for a non-blank value, because the check above already
                        ' converted every such value with the same type and culture.
                        Val = Convert.ChangeType(Val, Res.Columns(I).DataType, CultureInfo.InvariantCulture)
                    End If
                    NewRow(I) = Val
                Next
                Res.Rows.Add(NewRow)
            Next
            Return Res
        End Function

        ''' <summary>One field for each column of the table, typed and sized to hold its values. A column named in
        ''' the translations takes the translated name; with ShortNames names are cut to dBase's 10 characters.</summary>
        Public Function FieldAnalyzeTable(ByVal Tbl As DataTable, Optional ByVal Translations As Dictionary(Of String, String) = Nothing,
                                          Optional ByVal ShortNames As Boolean = False) As List(Of DataField)
            Dim Res As New List(Of DataField)
            If Tbl Is Nothing Then Return Res
            For Each Col As DataColumn In Tbl.Columns
                Dim Vals As New List(Of String)
                For Each Row As DataRow In Tbl.Rows
                    If Row.RowState = DataRowState.Deleted Then Continue For
                    ' Values are turned into invariant text, so a Double column gives "1.5" and
                    ' the analysis sees it the way SaveDBF will write it.
                    Vals.Add(If(Row.IsNull(Col), "", Convert.ToString(Row(Col), CultureInfo.InvariantCulture)))
                Next
                Dim Fld As DataField = AnalyzeValues(Col.ColumnName, Vals)
                ' A Boolean column is forced to L even when all its cells are null, which
                ' AnalyzeValues alone would type as C.
                If Col.DataType Is GetType(Boolean) Then Fld.FldTyp = "L" : Fld.FldLen = 1 : Fld.FldDec = 0
                If Translations IsNot Nothing Then
                    For Each Kvp As KeyValuePair(Of String, String) In Translations
                        ' The first key equal to the column name, ignoring case, whose value
                        ' passes IsValid supplies the new name. Later matches are ignored.
                        If String.Equals(Kvp.Key, Col.ColumnName, StringComparison.OrdinalIgnoreCase) AndAlso GenStrings.IsValid(Kvp.Value) Then Fld.FldNam = Kvp.Value : Exit For
                    Next
                End If
                ' Cutting happens after translation, so a translated name can also be cut. Two
                ' names that agree in their first 10 characters end up the same.
                If ShortNames AndAlso Fld.FldNam.Length > 10 Then Fld.FldNam = Fld.FldNam.Substring(0, 10)
                Res.Add(Fld)
            Next
            Return Res
        End Function

        ''' <summary>The field descriptors in the header of a dBase file.</summary>
        Public Function DbfFields(ByVal DbfFil As String) As List(Of DataField)
            Dim Res As New List(Of DataField)
            Using Rdr As New BinaryReader(File.OpenRead(DbfFil))
                ' Offset 8 of a dBase header holds the header's total length as a little-endian
                ' 16-bit number, which is also BinaryReader's byte order.
                Rdr.BaseStream.Seek(8, SeekOrigin.Begin)
                Dim HdrLen As Integer = Rdr.ReadInt16
                ' Field descriptors start after the 32-byte file header and are 32 bytes each.
                Rdr.BaseStream.Seek(32, SeekOrigin.Begin)
                ' Reading stops at the header length even if the 0x0D terminator is missing, so a
                ' damaged header does not make the loop read record data as fields.
                While Rdr.BaseStream.Position + 32 <= HdrLen
                    Dim Dsc() As Byte = Rdr.ReadBytes(32)
                    ' The byte 0x0D ends the descriptor list.
                    If Dsc(0) = &HD Then Exit While
                    ' The name takes the first 11 bytes and is padded with zero bytes, so it is
                    ' cut at the first zero.
                    Dim Nam As String = Encoding.ASCII.GetString(Dsc, 0, 11)
                    Dim Nul As Integer = Nam.IndexOf(ChrW(0))
                    If Nul >= 0 Then Nam = Nam.Substring(0, Nul)
                    ' Byte 11 is the type letter, byte 16 the width and byte 17 the decimal count,
                    ' the same layout SaveDBF writes.
                    Res.Add(New DataField With {.FldNam = Nam.Trim, .FldTyp = ChrW(Dsc(11)).ToString, .FldLen = Dsc(16), .FldDec = Dsc(17)})
                End While
            End Using
            Return Res
        End Function

        ''' <summary>The columns' names.</summary>
        Public Function Names(ByVal Columns As IEnumerable(Of DataColumn)) As List(Of String)
            Dim Res As New List(Of String)
            If Columns Is Nothing Then Return Res
            For Each Col As DataColumn In Columns : Res.Add(Col.ColumnName) : Next
            Return Res
        End Function

        ' One CSV field, quoted when it holds a comma, a quote or a line break.
        Private Function CsvField(ByVal Val As Object) As String
            ' Invariant formatting keeps decimal points as points, so a number never adds a stray
            ' comma to the line.
            Dim Txt As String = If(Val Is Nothing OrElse TypeOf Val Is DBNull, "", Convert.ToString(Val, CultureInfo.InvariantCulture))
            ' Quotes inside are doubled and the field wrapped. For example, say "hi" is written as
            ' "say ""hi""". A field without these characters is written bare.
            If Txt.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then Txt = """" & Txt.Replace("""", """""") & """"
            Return Txt
        End Function

        ' The fields of one CSV line (quoted fields may hold commas and doubled quotes).
        Private Function CsvSplit(ByVal Lin As String) As List(Of String)
            ' InQ tracks whether the scan is inside a quoted section. Sb collects the current
            ' field across quoted and unquoted stretches.
            Dim Res As New List(Of String), Sb As New StringBuilder, InQ As Boolean = False
            Dim I As Integer = 0
            While I < Lin.Length
                Dim C As Char = Lin(I)
                If InQ Then
                    ' Inside quotes a doubled quote stands for one quote character. The extra
                    ' increment skips its second half.
                    If C = """"c AndAlso I + 1 < Lin.Length AndAlso Lin(I + 1) = """"c Then
                        Sb.Append(""""c) : I += 1
                    ElseIf C = """"c Then
                        InQ = False
                    Else
                        Sb.Append(C)
                    End If
                ElseIf C = """"c Then
                    InQ = True
                ElseIf C = ","c Then
                    Res.Add(Sb.ToString) : Sb.Clear()
                Else
                    Sb.Append(C)
                End If
                I += 1
            End While
            ' The last field is added after the loop, so a line ending in a comma gives a final
            ' empty field and an empty line gives one empty field.
            Res.Add(Sb.ToString)
            Return Res
        End Function

        ''' <summary>Writes the table as CSV with a header line of column names.</summary>
        Public Sub SaveCSV(ByVal Tbl As DataTable, ByVal FilNam As String)
            ' The file is replaced and written as UTF-8. StreamWriter with Encoding.UTF8 writes a
            ' byte-order mark first.
            Using Wrt As New StreamWriter(FilNam, False, Encoding.UTF8)
                ' Column names pass through CsvField too, so a name holding a comma is quoted and
                ' LoadCSV splits it back correctly.
                Wrt.WriteLine(String.Join(",", Tbl.Columns.Cast(Of DataColumn).Select(Function(C) CsvField(C.ColumnName))))
                For Each Row As DataRow In Tbl.Rows
                    ' Deleted rows are skipped because their ItemArray cannot be read.
                    If Row.RowState = DataRowState.Deleted Then Continue For
                    Wrt.WriteLine(String.Join(",", Row.ItemArray.Select(Function(V) CsvField(V))))
                Next
            End Using
        End Sub

        ''' <summary>Reads a CSV file with a header line into the table: the header's columns are added when
        ''' the table lacks them (as text) and each line becomes a row.</summary>
        Public Sub LoadCSV(ByVal Tbl As DataTable, ByVal FilNam As String)
            Dim Lns() As String = File.ReadAllLines(FilNam)
            ' An empty file leaves the table unchanged, with no columns added.
            If Lns.Length = 0 Then Exit Sub
            Dim Hdr As List(Of String) = CsvSplit(Lns(0))
            For Each Nam As String In Hdr
                ' Columns already in the table keep their own type, and values are converted to it
                ' below. Only new columns are text.
                If Not Tbl.Columns.Contains(Nam) Then Tbl.Columns.Add(Nam, GetType(String))
            Next
            For I As Integer = 1 To Lns.Length - 1
                ' Blank lines are skipped, so they add no empty rows.
                If Lns(I).Trim.Length = 0 Then Continue For
                Dim Vals As List(Of String) = CsvSplit(Lns(I))
                Dim Row As DataRow = Tbl.NewRow
                ' Only positions present in both the header and the line are filled. Extra values
                ' are dropped and missing ones stay null.
                For J As Integer = 0 To Math.Min(Hdr.Count, Vals.Count) - 1
                    ' An empty field leaves the cell DBNull instead of becoming empty text or
                    ' failing a numeric conversion.
                    If Vals(J).Length = 0 Then Continue For
                    Dim Col As DataColumn = Tbl.Columns(Hdr(J))
                    Try
                        ' Conversion uses the invariant culture, matching SaveCSV's output, so
                        ' "1.5" reads into a Double column as one and a half.
                        Row(Col) = Convert.ChangeType(Vals(J), Col.DataType, CultureInfo.InvariantCulture)
                    Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException
                        ' A value the column's type cannot hold stays empty.
                    End Try
                Next
                Tbl.Rows.Add(Row)
            Next
        End Sub

        ''' <summary>Puts the table on the clipboard as tab-separated text with a header line (it pastes into a sheet).</summary>
        Public Sub SaveClip(ByVal Tbl As DataTable)
            Dim Sb As New StringBuilder
            Sb.AppendLine(String.Join(vbTab, Tbl.Columns.Cast(Of DataColumn).Select(Function(C) C.ColumnName)))
            For Each Row As DataRow In Tbl.Rows
                If Row.RowState = DataRowState.Deleted Then Continue For
                ' Values use ToString, which follows the current culture, not the invariant text
                ' used by the CSV and dBase writers.
                Sb.AppendLine(String.Join(vbTab, Row.ItemArray.Select(Function(V) If(V Is Nothing OrElse TypeOf V Is DBNull, "", V.ToString))))
            Next
            ' Clipboard.SetText needs to run on an STA thread, as Windows Forms clipboard calls
            ' do.
            Clipboard.SetText(Sb.ToString)
        End Sub

        ''' <summary>Writes the table as an HTML page holding one table with a header row.</summary>
        Public Sub SaveHTML(ByVal Tbl As DataTable, ByVal FilNam As String)
            Dim Sb As New StringBuilder
            ' The table name and every cell are HTML-encoded, so characters such as < and & show
            ' as text instead of being read as markup.
            Sb.AppendLine("<html><head><title>" & WebUtility.HtmlEncode(Tbl.TableName) & "</title></head><body>")
            Sb.AppendLine("<table border=""1"" cellspacing=""0"" cellpadding=""2"">")
            Sb.Append("<tr>")
            For Each Col As DataColumn In Tbl.Columns : Sb.Append("<th>" & WebUtility.HtmlEncode(Col.ColumnName) & "</th>") : Next
            Sb.AppendLine("</tr>")
            For Each Row As DataRow In Tbl.Rows
                If Row.RowState = DataRowState.Deleted Then Continue For
                Sb.Append("<tr>")
                For Each V As Object In Row.ItemArray
                    Sb.Append("<td>" & WebUtility.HtmlEncode(If(V Is Nothing OrElse TypeOf V Is DBNull, "", V.ToString)) & "</td>")
                Next
                Sb.AppendLine("</tr>")
            Next
            Sb.AppendLine("</table></body></html>")
            ' The page is written in one call and replaces any existing file.
            File.WriteAllText(FilNam, Sb.ToString, Encoding.UTF8)
        End Sub

        ''' <summary>Writes the table as XML with its schema (a table without a name is named "Table").</summary>
        Public Sub SaveXML(ByVal Tbl As DataTable, ByVal FilNam As String)
            ' DataTable.WriteXml refuses a table without a name. This sets the default on the
            ' caller's table itself, not on a copy.
            If String.IsNullOrEmpty(Tbl.TableName) Then Tbl.TableName = "Table"
            ' The schema goes into the file so LoadData can rebuild the column types with
            ' XmlReadMode.ReadSchema.
            Tbl.WriteXml(FilNam, XmlWriteMode.WriteSchema)
        End Sub

        ''' <summary>Writes the data set (all its tables) as XML with its schema.</summary>
        Public Sub SaveData(ByVal Dst As DataSet, ByVal FilNam As String)
            Dst.WriteXml(FilNam, XmlWriteMode.WriteSchema)
        End Sub

        ''' <summary>Writes the table as XML with its schema (a table without a name is named "Table").</summary>
        Public Sub SaveData(ByVal Tbl As DataTable, ByVal FilNam As String)
            ' This delegates to SaveXML, so the default name rule applies here too.
            SaveXML(Tbl, FilNam)
        End Sub

        ''' <summary>Reads a table written by SaveData (or the table of that name in a saved data set, else its first)
        ''' into the table: the old rows are replaced and the file's columns added where the table lacks them.</summary>
        Public Sub LoadData(ByVal Tbl As DataTable, ByVal FilNam As String)
            Dim Dst As New DataSet
            ' The file is read into a separate data set before the target is cleared, so a read
            ' that throws leaves the target's rows intact.
            Dst.ReadXml(FilNam, XmlReadMode.ReadSchema)
            ' Clear removes the rows but keeps the columns. Load then adds any file columns the
            ' table lacks and fills the matching ones.
            Tbl.Clear()
            If Dst.Tables.Count = 0 Then Exit Sub
            ' The saved table is picked by the target's name, so a file saved from a data set can
            ' feed one of its tables. Otherwise the first table is used.
            Dim Src As DataTable = If(Dst.Tables.Contains(Tbl.TableName), Dst.Tables(Tbl.TableName), Dst.Tables(0))
            Using Rdr As DataTableReader = Src.CreateDataReader
                Tbl.Load(Rdr)
            End Using
        End Sub

        ''' <summary>Reads a data set written by SaveData into the data set (the old tables are replaced).</summary>
        Public Sub LoadData(ByVal Dst As DataSet, ByVal FilNam As String)
            ' Rows are cleared first, then the tables themselves, so ReadXml builds the tables and
            ' schema from the file instead of merging into old ones.
            Dst.Clear()
            Dst.Tables.Clear()
            Dst.ReadXml(FilNam, XmlReadMode.ReadSchema)
        End Sub

        ''' <summary>Fills the table from the grid: a column for each grid column (named by its header text)
        ''' and a row for each grid row but the new-row line.</summary>
        Public Sub LoadGrid(ByVal Tbl As DataTable, ByVal Grd As DataGridView)
            For Each GrdCol As DataGridViewColumn In Grd.Columns
                ' A column is named by its header text when IsValid accepts it, else by the grid
                ' column's Name. The row loop below repeats the same rule so both find the same
                ' column.
                Dim Nam As String = If(GenStrings.IsValid(GrdCol.HeaderText), GrdCol.HeaderText, GrdCol.Name)
                ' A grid column with no value type becomes text.
                If Not Tbl.Columns.Contains(Nam) Then Tbl.Columns.Add(Nam, If(GrdCol.ValueType, GetType(String)))
            Next
            For Each GrdRow As DataGridViewRow In Grd.Rows
                ' The new-row line is only the grid's input placeholder and carries no data.
                If GrdRow.IsNewRow Then Continue For
                Dim Row As DataRow = Tbl.NewRow
                For Each GrdCol As DataGridViewColumn In Grd.Columns
                    Dim Val As Object = GrdRow.Cells(GrdCol.Index).Value
                    Dim Col As DataColumn = Tbl.Columns(If(GenStrings.IsValid(GrdCol.HeaderText), GrdCol.HeaderText, GrdCol.Name))
                    ' Empty text in a non-text column is skipped, so it stays DBNull instead of
                    ' failing conversion. In a String column empty text is kept.
                    If Val Is Nothing OrElse TypeOf Val Is DBNull OrElse (TypeOf Val Is String AndAlso CStr(Val).Length = 0 AndAlso Col.DataType IsNot GetType(String)) Then Continue For
                    Try
                        Row(Col) = Convert.ChangeType(Val, Col.DataType, CultureInfo.InvariantCulture)
                    Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException
                        ' A cell whose value cannot be converted becomes null, so the row is still
                        ' added.
                        Row(Col) = DBNull.Value
                    End Try
                Next
                Tbl.Rows.Add(Row)
            Next
        End Sub

        ''' <summary>The index of the first column whose name starts with the text (case ignored; "NOR" finds
        ''' "Northing"), or -1.</summary>
        Public Function FindColumn(ByVal Tbl As DataTable, ByVal NamBeg As String) As Integer
            If Tbl Is Nothing OrElse NamBeg Is Nothing Then Return -1
            For Each Col As DataColumn In Tbl.Columns
                ' Names are trimmed before comparing, so a leading space does not stop a match. An
                ' empty NamBeg matches the first column.
                If Col.ColumnName.Trim.StartsWith(NamBeg, StringComparison.OrdinalIgnoreCase) Then Return Col.Ordinal
            Next
            Return -1
        End Function

        ''' <summary>Removes the rows whose cells are all empty (DBNull or blank text).</summary>
        Public Sub PurgeEmptyRows(ByVal Tbl As DataTable)
            If Tbl Is Nothing Then Exit Sub
            ' The loop runs from the end because RemoveAt shifts the rows after the one removed.
            For I As Integer = Tbl.Rows.Count - 1 To 0 Step -1
                Dim Row As DataRow = Tbl.Rows(I)
                ' Deleted rows are skipped because reading their ItemArray throws.
                If Row.RowState = DataRowState.Deleted Then Continue For
                ' A cell counts as empty when it is null, DBNull, or text that trims to nothing.
                ' RemoveAt takes the row out entirely rather than marking it deleted.
                If Row.ItemArray.All(Function(V) V Is Nothing OrElse TypeOf V Is DBNull OrElse V.ToString.Trim.Length = 0) Then Tbl.Rows.RemoveAt(I)
            Next
        End Sub

        ''' <summary>
        ''' These are the namespaces of SpreadsheetML elements, of the r:id relationship attribute,
        ''' and of package relationship parts. SaveXLSx, XlsRow and LoadXLSx build and match element
        ''' names with them, so elements in any other namespace are not found when reading.
        ''' </summary>
        Private ReadOnly XlsMain As XNamespace = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        Private ReadOnly XlsRel As XNamespace = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        Private ReadOnly PkgRel As XNamespace = "http://schemas.openxmlformats.org/package/2006/relationships"

        ''' <summary>Writes each table of the data set as a sheet of an Excel workbook (.xlsx), the file replaced.
        ''' With Header the first row holds the column names. Numbers are written as numbers, the rest as text.</summary>
        Public Sub SaveXLSx(ByVal Dst As DataSet, ByVal FilNam As String, Optional ByVal Header As Boolean = True)
            ' ZipArchiveMode.Create cannot open an existing file, so the old file is removed
            ' first.
            If File.Exists(FilNam) Then File.Delete(FilNam)
            Using Arc As ZipArchive = ZipFile.Open(FilNam, ZipArchiveMode.Create)
                Dim Sheets As New List(Of String)
                For Each Tbl As DataTable In Dst.Tables
                    ' An unnamed table is named from its position, so the third table becomes
                    ' "Sheet3" if it has no name.
                    Dim Nam As String = If(GenStrings.IsValid(Tbl.TableName), Tbl.TableName, "Sheet" & (Sheets.Count + 1).ToString)
                    ' Characters Excel does not allow in sheet names are removed, and the name is
                    ' then cut to Excel's 31-character limit.
                    Nam = New String(Nam.Where(Function(C) "[]:*?/\".IndexOf(C) < 0).ToArray)
                    If Nam.Length > 31 Then Nam = Nam.Substring(0, 31)
                    Sheets.Add(Nam)
                    Dim Rows As New List(Of XElement)
                    Dim RowNum As Integer = 0
                    If Header Then
                        ' With a header the data starts on row 2. Without one, on row 1.
                        RowNum += 1
                        Rows.Add(XlsRow(RowNum, Tbl.Columns.Cast(Of DataColumn).Select(Function(C) CObj(C.ColumnName))))
                    End If
                    For Each Row As DataRow In Tbl.Rows
                        If Row.RowState = DataRowState.Deleted Then Continue For
                        RowNum += 1
                        Rows.Add(XlsRow(RowNum, Row.ItemArray))
                    Next
                    ' The sheet holds only sheetData with no styles, so numbers and text show with
                    ' Excel's defaults.
                    Dim Sht As New XDocument(New XElement(XlsMain + "worksheet", New XElement(XlsMain + "sheetData", Rows)))
                    ' Sheets.Count already includes this sheet, so the first table is written as
                    ' sheet1.xml. The workbook entries below rely on this numbering.
                    ZipPart(Arc, "xl/worksheets/sheet" & Sheets.Count.ToString & ".xml", Sht)
                Next
                Dim CtNs As XNamespace = "http://schemas.openxmlformats.org/package/2006/content-types"
                ' The content-types part declares the types of .rels and .xml parts by extension,
                ' then overrides the workbook and each sheet part with its SpreadsheetML type.
                Dim Types As New XElement(CtNs + "Types",
                    New XElement(CtNs + "Default", New XAttribute("Extension", "rels"), New XAttribute("ContentType", "application/vnd.openxmlformats-package.relationships+xml")),
                    New XElement(CtNs + "Default", New XAttribute("Extension", "xml"), New XAttribute("ContentType", "application/xml")),
                    New XElement(CtNs + "Override", New XAttribute("PartName", "/xl/workbook.xml"), New XAttribute("ContentType", "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml")))
                For I As Integer = 1 To Sheets.Count
                    Types.Add(New XElement(CtNs + "Override", New XAttribute("PartName", "/xl/worksheets/sheet" & I.ToString & ".xml"),
                                           New XAttribute("ContentType", "application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml")))
                Next
                ZipPart(Arc, "[Content_Types].xml", New XDocument(Types))
                ' The package relationship points the reader to xl/workbook.xml as the main
                ' document.
                ZipPart(Arc, "_rels/.rels", New XDocument(New XElement(PkgRel + "Relationships",
                    New XElement(PkgRel + "Relationship", New XAttribute("Id", "rId1"), New XAttribute("Target", "xl/workbook.xml"),
                                 New XAttribute("Type", "http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument")))))
                Dim WbSheets As New XElement(XlsMain + "sheets")
                Dim WbRels As New XElement(PkgRel + "Relationships")
                For I As Integer = 1 To Sheets.Count
                    ' Sheet i is tied to relationship rIdi, which points to worksheets/sheeti.xml.
                    ' The sheet name shown in Excel comes from Sheets.
                    WbSheets.Add(New XElement(XlsMain + "sheet", New XAttribute("name", Sheets(I - 1)), New XAttribute("sheetId", I), New XAttribute(XlsRel + "id", "rId" & I.ToString)))
                    WbRels.Add(New XElement(PkgRel + "Relationship", New XAttribute("Id", "rId" & I.ToString), New XAttribute("Target", "worksheets/sheet" & I.ToString & ".xml"),
                                            New XAttribute("Type", "http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet")))
                Next
                ' The r prefix is declared on the root so the sheets' id attributes are written
                ' with it.
                ZipPart(Arc, "xl/workbook.xml", New XDocument(New XElement(XlsMain + "workbook", New XAttribute(XNamespace.Xmlns + "r", XlsRel.NamespaceName), WbSheets)))
                ZipPart(Arc, "xl/_rels/workbook.xml.rels", New XDocument(WbRels))
            End Using
        End Sub

        Private Sub ZipPart(ByVal Arc As ZipArchive, ByVal Nam As String, ByVal Doc As XDocument)
            ' Each entry's stream is closed before the next is created, because an archive in
            ' Create mode allows only one open entry at a time.
            Using Str As Stream = Arc.CreateEntry(Nam).Open
                Doc.Save(Str)
            End Using
        End Sub

        ''' <summary>
        ''' One SpreadsheetML row. Each non-null value becomes a cell whose A1 reference joins the
        ''' column letters to RowNum.
        ''' </summary>
        Private Function XlsRow(ByVal RowNum As Integer, ByVal Values As IEnumerable(Of Object)) As XElement
            Dim Row As New XElement(XlsMain + "row", New XAttribute("r", RowNum))
            Dim Col As Integer = 0
            For Each V As Object In Values
                ' The column advances before the null test, so a null leaves a gap and later
                ' values keep their own columns.
                Col += 1
                If V Is Nothing OrElse TypeOf V Is DBNull Then Continue For
                Dim Ref As String = GenExcelFunc.ColumnLetter(Col) & RowNum.ToString
                ' Numeric types are written bare in invariant form, for example 1.5 and never 1,5,
                ' so Excel reads them as numbers.
                If TypeOf V Is Double OrElse TypeOf V Is Single OrElse TypeOf V Is Decimal OrElse TypeOf V Is Integer OrElse
                   TypeOf V Is Long OrElse TypeOf V Is Short OrElse TypeOf V Is Byte OrElse TypeOf V Is UInteger Then
                    Row.Add(New XElement(XlsMain + "c", New XAttribute("r", Ref),
                                         New XElement(XlsMain + "v", Convert.ToString(V, CultureInfo.InvariantCulture))))
                ElseIf TypeOf V Is Boolean Then
                    ' Booleans use cell type b with 1 or 0.
                    Row.Add(New XElement(XlsMain + "c", New XAttribute("r", Ref), New XAttribute("t", "b"), New XElement(XlsMain + "v", If(CBool(V), "1", "0"))))
                Else
                    ' Anything else, dates included, is written as an inline string from ToString.
                    ' xml:space preserve keeps leading and trailing spaces.
                    Row.Add(New XElement(XlsMain + "c", New XAttribute("r", Ref), New XAttribute("t", "inlineStr"),
                                         New XElement(XlsMain + "is", New XElement(XlsMain + "t", New XAttribute(XNamespace.Xml + "space", "preserve"), V.ToString))))
                End If
            Next
            Return Row
        End Function

        ''' <summary>Reads each sheet of an Excel workbook (.xlsx) into a table of the data set, named as the sheet:
        ''' the first row gives the column names (text columns), the other rows the values.</summary>
        Public Sub LoadXLSx(ByVal Dst As DataSet, ByVal FilNam As String)
            Using Arc As ZipArchive = ZipFile.OpenRead(FilNam)
                Dim Shared1 As New List(Of String)
                Dim SstEnt As ZipArchiveEntry = Arc.GetEntry("xl/sharedStrings.xml")
                If SstEnt IsNot Nothing Then
                    Using Str As Stream = SstEnt.Open
                        For Each Si As XElement In XDocument.Load(Str).Root.Elements(XlsMain + "si")
                            ' A shared string can be made of several runs, so all its t texts are
                            ' joined. The list position is the index that type-s cells refer to.
                            Shared1.Add(String.Concat(Si.Descendants(XlsMain + "t").Select(Function(T) T.Value)))
                        Next
                    End Using
                End If
                Dim Rels As New Dictionary(Of String, String)
                Dim RelEnt As ZipArchiveEntry = Arc.GetEntry("xl/_rels/workbook.xml.rels")
                If RelEnt IsNot Nothing Then
                    Using Str As Stream = RelEnt.Open
                        For Each Rel As XElement In XDocument.Load(Str).Root.Elements(PkgRel + "Relationship")
                            ' Each relationship Id maps to its target path, which may be relative
                            ' to xl/ or start with /.
                            Rels(CStr(Rel.Attribute("Id"))) = CStr(Rel.Attribute("Target"))
                        Next
                    End Using
                End If
                Dim WbDoc As XDocument
                Using Str As Stream = Arc.GetEntry("xl/workbook.xml").Open
                    WbDoc = XDocument.Load(Str)
                End Using
                ' Sheets are read in workbook order, and each becomes a table named after the
                ' sheet.
                For Each Sht As XElement In WbDoc.Root.Element(XlsMain + "sheets").Elements(XlsMain + "sheet")
                    Dim Tgt As String = Nothing
                    If Not Rels.TryGetValue(CStr(Sht.Attribute(XlsRel + "id")), Tgt) Then Continue For
                    ' A target starting with / is absolute within the package. Otherwise it is
                    ' relative to xl/, so worksheets/sheet1.xml becomes xl/worksheets/sheet1.xml.
                    Tgt = If(Tgt.StartsWith("/"), Tgt.Substring(1), "xl/" & Tgt)
                    Dim ShtEnt As ZipArchiveEntry = Arc.GetEntry(Tgt)
                    If ShtEnt Is Nothing Then Continue For
                    Dim Tbl As New DataTable(CStr(Sht.Attribute("name")))
                    Using Str As Stream = ShtEnt.Open
                        Dim First As Boolean = True
                        For Each RowEl As XElement In XDocument.Load(Str).Descendants(XlsMain + "row")
                            Dim Vals As New Dictionary(Of Integer, String)
                            For Each Cel As XElement In RowEl.Elements(XlsMain + "c")
                                Dim Ref As String = CStr(Cel.Attribute("r"))
                                ' The column comes from the cell's reference. A cell without one
                                ' takes the position after the cells read so far.
                                Dim Col As Integer = If(Ref Is Nothing, Vals.Count + 1, GenExcelFunc.ExcelRowCol(Ref).Item2)
                                Dim Typ As String = CStr(Cel.Attribute("t"))
                                Dim V As XElement = Cel.Element(XlsMain + "v")
                                Dim Txt As String
                                Select Case Typ
                                    ' The value of a type-s cell is an index into the shared
                                    ' strings read above.
                                    Case "s" : Txt = If(V Is Nothing, "", Shared1(CInt(V.Value)))
                                    Case "inlineStr" : Txt = String.Concat(Cel.Descendants(XlsMain + "t").Select(Function(T) T.Value))
                                    ' Booleans become True or False text, which FieldAnalyze can
                                    ' later type as Boolean.
                                    Case "b" : Txt = If(V IsNot Nothing AndAlso V.Value = "1", "True", "False")
                                    ' Numbers, formula results and other types keep the raw text
                                    ' of v.
                                    Case Else : Txt = If(V Is Nothing, "", V.Value)
                                End Select
                                Vals(Col) = Txt
                            Next
                            ' Rows without cells are skipped, so the header is the first row that
                            ' has any cell.
                            If Vals.Count = 0 Then Continue For
                            If First Then
                                ' Columns run from 1 to the highest column used. Gaps and blank
                                ' headers are named ColumnN, and duplicates gain underscores. For
                                ' example, A1 "Name" and C1 "Name" give Name, Column2 and Name_.
                                For C As Integer = 1 To Vals.Keys.Max
                                    Dim Nam As String = If(Vals.ContainsKey(C) AndAlso Vals(C).Length > 0, Vals(C), "Column" & C.ToString)
                                    While Tbl.Columns.Contains(Nam) : Nam &= "_" : End While
                                    Tbl.Columns.Add(Nam, GetType(String))
                                Next
                                First = False
                            Else
                                Dim Row As DataRow = Tbl.NewRow
                                For Each Kvp As KeyValuePair(Of Integer, String) In Vals
                                    ' Values right of the last header column are dropped. Cells
                                    ' missing from a row stay null.
                                    If Kvp.Key <= Tbl.Columns.Count Then Row(Kvp.Key - 1) = Kvp.Value
                                Next
                                Tbl.Rows.Add(Row)
                            End If
                        Next
                    End Using
                    Dst.Tables.Add(Tbl)
                Next
            End Using
        End Sub

        ''' <summary>Writes the table as a dBase III file: fields typed and sized by FieldAnalyzeTable (names cut to 10).</summary>
        Public Sub SaveDBF(ByVal Tbl As DataTable, ByVal FilNam As String)
            ' Names are cut to 10 characters for the 11-byte name slot with its closing zero. The
            ' field list is in column order, so Row(I) below matches Flds(I).
            Dim Flds As List(Of DataField) = FieldAnalyzeTable(Tbl, Nothing, True)
            Dim Rows As List(Of DataRow) = Tbl.Rows.Cast(Of DataRow).Where(Function(R) R.RowState <> DataRowState.Deleted).ToList
            ' Each record starts with a one-byte deletion flag, followed by the fields at their
            ' full widths.
            Dim RecLen As Integer = 1 + Flds.Sum(Function(F) F.FldLen)
            ' Code page 28591 is ISO-8859-1, which maps each character to one byte, so a padded
            ' text of width n writes exactly n bytes.
            Dim Enc As Encoding = Encoding.GetEncoding(28591)
            Using Wrt As New BinaryWriter(File.Create(FilNam))
                Dim Tdy As Date = Date.Today
                ' The header starts with version byte 3 (dBase III without memo), then the
                ' last-update date as years since 1900, month and day.
                Wrt.Write(CByte(3))
                Wrt.Write(CByte(Tdy.Year - 1900)) : Wrt.Write(CByte(Tdy.Month)) : Wrt.Write(CByte(Tdy.Day))
                ' The record count is written as a 4-byte little-endian integer.
                Wrt.Write(Rows.Count)
                ' The header length covers the 32-byte header, 32 bytes per field and the 0x0D
                ' terminator. For 3 fields it is 32+96+1 = 129.
                Wrt.Write(CShort(32 + 32 * Flds.Count + 1))
                Wrt.Write(CShort(RecLen))
                ' 20 zero bytes complete the 32-byte header.
                Wrt.Write(New Byte(19) {})
                For Each Fld As DataField In Flds
                    Dim Nam() As Byte = Enc.GetBytes(Fld.FldNam.ToUpperInvariant)
                    ' The name is padded with zero bytes to 11, which DbfFields strips when
                    ' reading.
                    Array.Resize(Nam, 11)
                    Wrt.Write(Nam)
                    Wrt.Write(CByte(AscW(Fld.FldTyp(0))))
                    ' Each descriptor is 11 name bytes, a type byte, 4 reserved bytes, width,
                    ' decimals and 14 reserved bytes, 32 in all.
                    Wrt.Write(New Byte(3) {})
                    Wrt.Write(CByte(Fld.FldLen)) : Wrt.Write(CByte(Fld.FldDec))
                    Wrt.Write(New Byte(13) {})
                Next
                Wrt.Write(CByte(&HD))
                For Each Row As DataRow In Rows
                    ' A space in the deletion-flag byte marks the record as live.
                    Wrt.Write(CByte(&H20))
                    For I As Integer = 0 To Flds.Count - 1
                        Dim Fld As DataField = Flds(I)
                        Dim V As Object = Row(I)
                        Dim Txt As String = If(V Is Nothing OrElse TypeOf V Is DBNull, "", Convert.ToString(V, CultureInfo.InvariantCulture))
                        Select Case Fld.FldTyp
                            ' A blank logical is written as ?, which dBase reads as not set.
                            Case "L" : Txt = If(Txt.Length = 0, "?", If(GenStrings.ToBoolean(Txt), "T", "F"))
                            ' Decimals are fixed at the field's count, so 1 in a width-5,
                            ' 2-decimal field becomes "1.00" and then " 1.00".
                            Case "F" : If Txt.Length > 0 Then Txt = GenStrings.ToDouble(Txt).ToString("F" & Fld.FldDec, CultureInfo.InvariantCulture)
                            ' CLng rounds to the nearest whole number, with halves going to the
                            ' even number, so 2.5 becomes 2.
                            Case "N" : If Txt.Length > 0 Then Txt = CLng(GenStrings.ToDouble(Txt)).ToString(CultureInfo.InvariantCulture)
                        End Select
                        ' Text longer than the field is cut so each record keeps its fixed length.
                        If Txt.Length > Fld.FldLen Then Txt = Txt.Substring(0, Fld.FldLen)
                        ' Text is left-aligned and numbers right-aligned, as dBase expects.
                        Txt = If(Fld.FldTyp = "C", Txt.PadRight(Fld.FldLen), Txt.PadLeft(Fld.FldLen))
                        Wrt.Write(Enc.GetBytes(Txt))
                    Next
                Next
                ' The byte 0x1A marks the end of the file after the last record.
                Wrt.Write(CByte(&H1A))
            End Using
        End Sub

    End Module

    ''' <summary>Spreadsheet helpers: A1 references.</summary>
    Public Module GenExcelFunc

        ''' <summary>The column letters of a 1-based column number (1 A, 26 Z, 27 AA).</summary>
        Public Function ColumnLetter(ByVal Column As Integer) As String
            Dim Res As String = ""
            While Column > 0
                ' Columns are numbered from 1, so letters count in base 26 with no zero digit. For
                ' 28, (28-1) Mod 26 = 1 gives B, then (28-1)\26 = 1 gives A, so the result is AB.
                Dim Md As Integer = (Column - 1) Mod 26
                Res = ChrW(AscW("A"c) + Md) & Res
                Column = (Column - 1) \ 26
            End While
            ' Zero or a negative number gives empty text.
            Return Res
        End Function

        ''' <summary>The row (Item1) and column (Item2) numbers of an A1 reference ("AB12" gives 12 and 28).</summary>
        Public Function ExcelRowCol(ByVal Reference As String) As GenInteger.IntegerPair
            Dim Col As Integer = 0, Row As Integer = 0
            ' Letters and digits build the column and the row separately, whatever their order.
            ' Other characters are ignored, so "$B$3" gives row 3 and column 2, and empty text
            ' gives 0 and 0.
            For Each C As Char In If(Reference, "").Trim.ToUpperInvariant
                If C >= "A"c AndAlso C <= "Z"c Then
                    ' Each letter adds its place in the alphabet to the column read so far, times
                    ' 26. For "AB", A gives 1, then 1*26+2 gives 28.
                    Col = Col * 26 + (AscW(C) - AscW("A"c) + 1)
                ElseIf Char.IsDigit(C) Then
                    Row = Row * 10 + (AscW(C) - AscW("0"c))
                End If
            Next
            Return New GenInteger.IntegerPair(Row, Col)
        End Function

    End Module

End Namespace
