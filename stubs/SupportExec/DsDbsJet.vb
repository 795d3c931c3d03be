' Stand-in for DsDbsJet.exe, the Access (Jet) database helper: it hands the reading on to mdbtools
' (mdb-tables, mdb-schema, mdb-export) and gives back what the plug-in's Db* functions read.
Imports System.Data
Imports System.Globalization

Namespace SupportExec
    Module DsDbsJet
        ' /GetTables file | /GetFields file table: one name a line (CR LF).
        ' /GetDataTable file table xsd xml | /GetDataSet file xsd xml: schema and data written as XML.
        Function Run(ByVal ArgArr As String()) As Integer
            If ArgArr.Length < 2 Then Return 1
            ' Jet finds a table whatever the case of its name; mdbtools wants it as stored.
            If ArgArr.Length > 2 AndAlso ArgArr(0).ToUpperInvariant <> "/GETDATASET" Then
                ArgArr(2) = If(TableList(ArgArr(1)).FirstOrDefault(Function(T) String.Equals(T, ArgArr(2), StringComparison.OrdinalIgnoreCase)), ArgArr(2))
            End If
            Select Case ArgArr(0).ToUpperInvariant
                Case "/GETTABLES"
                    For Each TblNam As String In TableList(ArgArr(1)) : Console.Write(TblNam & vbCrLf) : Next
                Case "/GETFIELDS"
                    If ArgArr.Length < 3 Then Return 1
                    For Each FldDef As String() In FieldList(ArgArr(1), ArgArr(2)) : Console.Write(FldDef(0) & vbCrLf) : Next
                Case "/GETDATATABLE"
                    If ArgArr.Length < 5 Then Return 1
                    Dim DatTbl As DataTable = ReadTable(ArgArr(1), ArgArr(2))
                    DatTbl.WriteXmlSchema(ArgArr(3))
                    DatTbl.WriteXml(ArgArr(4))
                Case "/GETDATASET"
                    If ArgArr.Length < 4 Then Return 1
                    Dim DatSet As New DataSet
                    For Each TblNam As String In TableList(ArgArr(1)) : DatSet.Tables.Add(ReadTable(ArgArr(1), TblNam)) : Next
                    DatSet.WriteXmlSchema(ArgArr(2))
                    DatSet.WriteXml(ArgArr(3))
                Case Else : Return 1
            End Select
            Return 0
        End Function

        ' The user tables, one a line from mdb-tables.
        Private Function TableList(FilNam As String) As List(Of String)
            Return MdbTool("mdb-tables", "-1", FilNam).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList
        End Function

        ' The table's columns as {name, type} from mdb-schema's lines "[name]  type,".
        Private Function FieldList(FilNam As String, TblNam As String) As List(Of String())
            Dim ResLst As New List(Of String())
            For Each LinStr As String In MdbTool("mdb-schema", "-T", TblNam, FilNam).Split(vbLf)
                Dim ColMat = Text.RegularExpressions.Regex.Match(LinStr, "^\s+\[(.+)\]\s+(.+?),?\s*$")
                If ColMat.Success Then ResLst.Add({ColMat.Groups(1).Value, ColMat.Groups(2).Value})
            Next
            Return ResLst
        End Function

        ' The table's rows from mdb-export, in columns typed after mdb-schema (else strings).
        Private Function ReadTable(FilNam As String, TblNam As String) As DataTable
            Dim DatTbl As New DataTable(TblNam)
            For Each FldDef As String() In FieldList(FilNam, TblNam) : DatTbl.Columns.Add(FldDef(0), ColumnType(FldDef(1))) : Next
            Dim RowLst As List(Of List(Of Object)) = ParseCsv(MdbTool("mdb-export", "-B", "-D", "%Y-%m-%d %H:%M:%S", "-T", "%Y-%m-%d %H:%M:%S", FilNam, TblNam))
            For Ix As Integer = 1 To RowLst.Count - 1
                Dim NewRow As DataRow = DatTbl.NewRow
                For Cx As Integer = 0 To Math.Min(RowLst(Ix).Count, DatTbl.Columns.Count) - 1
                    Dim ColVal As Object = RowLst(Ix)(Cx)
                    If ColVal IsNot DBNull.Value Then ColVal = Convert.ChangeType(ColVal, DatTbl.Columns(Cx).DataType, CultureInfo.InvariantCulture)
                    NewRow(Cx) = ColVal
                Next
                DatTbl.Rows.Add(NewRow)
            Next
            Return DatTbl
        End Function

        Private Function ColumnType(TypNam As String) As Type
            Select Case TypNam
                Case "Boolean" : Return GetType(Boolean)
                Case "Byte", "Integer", "Long Integer" : Return GetType(Integer)
                Case "Single", "Double", "Currency", "Numeric" : Return GetType(Double)
                Case "DateTime" : Return GetType(DateTime)
            End Select
            Return GetType(String)
        End Function

        ' mdb-export's CSV: text is always quoted, so an empty unquoted field is a null.
        Private Function ParseCsv(TxtStr As String) As List(Of List(Of Object))
            Dim RowLst As New List(Of List(Of Object)), CurRow As New List(Of Object), FldStr As New Text.StringBuilder
            Dim InQuo As Boolean = False, WasQuo As Boolean = False
            For Ix As Integer = 0 To TxtStr.Length - 1
                Dim ChrVal As Char = TxtStr(Ix)
                If InQuo Then
                    If ChrVal <> """"c Then
                        FldStr.Append(ChrVal)
                    ElseIf Ix + 1 < TxtStr.Length AndAlso TxtStr(Ix + 1) = """"c Then
                        FldStr.Append(ChrVal) : Ix += 1
                    Else
                        InQuo = False
                    End If
                ElseIf ChrVal = """"c Then
                    InQuo = True : WasQuo = True
                ElseIf ChrVal = ","c OrElse ChrVal = vbLf Then
                    CurRow.Add(If(WasQuo OrElse FldStr.Length > 0, CObj(FldStr.ToString), DBNull.Value))
                    FldStr.Clear() : WasQuo = False
                    If ChrVal = vbLf Then RowLst.Add(CurRow) : CurRow = New List(Of Object)
                ElseIf ChrVal <> vbCr Then
                    FldStr.Append(ChrVal)
                End If
            Next
            Return RowLst
        End Function

        ' Runs one of the mdbtools programs and returns what it printed.
        Private Function MdbTool(ExeNam As String, ParamArray ArgLst As String()) As String
            Using ToolPrc As New Diagnostics.Process
                ToolPrc.StartInfo.FileName = ExeNam
                ToolPrc.StartInfo.Arguments = String.Join(" ", ArgLst.Select(Function(A) """" & A.Replace("""", "\""") & """"))
                ToolPrc.StartInfo.UseShellExecute = False
                ToolPrc.StartInfo.RedirectStandardOutput = True
                ToolPrc.StartInfo.StandardOutputEncoding = Text.Encoding.UTF8
                ToolPrc.StartInfo.EnvironmentVariables("LC_NUMERIC") = "C"
                ToolPrc.Start()
                Return ToolPrc.StandardOutput.ReadToEnd
            End Using
        End Function
    End Module
End Namespace
