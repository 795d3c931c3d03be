Imports System.Data.SqlClient
Imports System.IO
Imports Community.CsharpSqlite.SQLiteClient
Imports System.Text
Imports System.Globalization
Imports System.Security.Cryptography

Friend Module ComSqlLite

    Sub Test()

        '-- Connection string for a common file name.
        Dim dat() As Byte = Nothing
        Dim FilNam As String = "D:\Temp\TestFile.sqlite"
        Dim srcConnStr As String = "Data Source=" & FilNam

    End Sub

    '-- Quote a table or column name for use in SQL
    Private Function QuoteName(ByVal Nam As String) As String
        ' Doubles any embedded double quote and wraps the result in double quotes, so a name like
        ' a"b becomes "a""b" and reserved words or spaces are accepted as identifiers.
        Return """" & Nam.Replace("""", """""") & """"
    End Function

    '-- Should put in a dataset
    Function GetSqlDataSet(ByVal FilNam As String) As DataSet

        Dim connStr As String = "Data Source=" & FilNam
        Dim SQLDat As New DataSet

        ' The DataSet is named after the file without its extension, so Tix.sqlite gives Tix.
        SQLDat.DataSetName = Path.GetFileNameWithoutExtension(FilNam)
        ' No constraints are enforced, so loading rows into the tables cannot raise constraint
        ' errors.
        SQLDat.EnforceConstraints = False

        Using connection As SqliteConnection = New SqliteConnection(connStr)

            connection.Open()
            Dim schema As DataTable = connection.GetSchema("Tables")

            '-- For each table in database load it into data set
            For i As Integer = 0 To schema.Rows.Count - 1

                ' The table name is read from the third column of the schema row.
                Dim TblNam As String = schema.Rows(i)(2).ToString()
                ' Tables.Add with no argument creates a table with a default name, which is
                ' replaced on the next line.
                Dim Tbl As DataTable = SQLDat.Tables.Add

                With Tbl
                    .TableName = TblNam
                End With

                '-- Create Table Info (e.g. columns)
                Dim TbInfCommand As New SqliteCommand("PRAGMA table_info(" & QuoteName(TblNam) & ")", connection)
                Using TbInfReader As SqliteDataReader = TbInfCommand.ExecuteReader()
                    If TbInfReader.HasRows Then
                        If TbInfReader.Read Then
                            Do
                                Dim ColNam As String = TbInfReader.GetString(TbInfReader.GetOrdinal("name"))
                                Dim ColTyp As String = TbInfReader.GetString(TbInfReader.GetOrdinal("type"))
                                ' Upper-casing makes the match case-insensitive, but the whole
                                ' declared type must match. For example, "char(10)" becomes
                                ' CHAR(10) and maps to String through the CHAR prefix, while
                                ' "VARCHAR(20)" falls through to Object.
                                Dim SysTyp As String = ColTyp.ToUpper()
                                '-- int, string, float
                                Select Case SysTyp
                                    Case "BIGINT"
                                        Tbl.Columns.Add(ColNam, GetType(System.Int64))
                                    Case "BLOB"
                                        Tbl.Columns.Add(ColNam, GetType(System.Object))
                                    Case "BOOLEAN"
                                        Tbl.Columns.Add(ColNam, GetType(System.Boolean))
                                    Case "DECIMAL", "DOUBLE", "FLOAT", "NUMERIC", "REAL"
                                        Tbl.Columns.Add(ColNam, GetType(System.Double))
                                    ' INT and INTEGER map to Int64, like BIGINT.
                                    Case "INT", "INTEGER"
                                        Tbl.Columns.Add(ColNam, GetType(System.Int64))
                                    Case "TEXT"
                                        Tbl.Columns.Add(ColNam, GetType(System.String))
                                    Case Else
                                        If SysTyp.StartsWith("CHAR") Then
                                            Tbl.Columns.Add(ColNam, GetType(System.String))
                                        Else
                                            ' Any other declared type, including an empty one,
                                            ' becomes Object.
                                            Tbl.Columns.Add(ColNam, GetType(System.Object))
                                        End If
                                End Select
                            Loop While TbInfReader.Read()
                        End If
                    End If
                End Using

                '-- Read Rows to data table
                Dim QueString As String = "SELECT * FROM " & QuoteName(TblNam)

                Using TblRowComm As SqliteCommand = New SqliteCommand(QueString, connection)
                    Using DatReader As SqliteDataReader = TblRowComm.ExecuteReader()
                        ' Load matches reader columns to the prepared columns by name.
                        Tbl.Load(DatReader)
                    End Using
                End Using

            Next
            connection.Close()

        End Using

        Return SQLDat

    End Function

    Sub PutSqlDataSet(ByVal FilNam As String, ByVal DatSet As DataSet)

        ' The file is removed first, so every CREATE TABLE runs against an empty database instead
        ' of failing on an existing table.
        If File.Exists(FilNam) Then File.Delete(FilNam)
        DatSet.EnforceConstraints = False

        Dim ConStr As String = "Data Source=" & FilNam

        '-- Copy database connection
        Using Connection As SqliteConnection = New SqliteConnection(ConStr)

            Connection.Open()

            '-- Load Tables Into New Database
            For Each SrcTable As DataTable In DatSet.Tables

                '-- Create New Table
                Dim ColLst As String = ""
                Dim QueString As String = ""
                Dim TblNam As String = SrcTable.TableName

                '-- Make columns
                QueString += "CREATE TABLE " & QuoteName(TblNam) & " ("

                For j As Integer = 0 To SrcTable.Columns.Count - 1

                    QueString &= IIf(j > 0, ", ", "")
                    Dim SrcColumn As DataColumn = SrcTable.Columns(j)
                    Dim ColTyp As System.Type = SrcColumn.DataType

                    If ColTyp Is GetType(System.Double) Then
                        QueString += QuoteName(SrcColumn.ColumnName) & " double"
                    ElseIf ColTyp Is GetType(System.Int32) Then
                        QueString += QuoteName(SrcColumn.ColumnName) & " integer"
                    ElseIf ColTyp Is GetType(System.Int64) Then
                        QueString += QuoteName(SrcColumn.ColumnName) & " bigint"
                    ElseIf ColTyp Is GetType(System.String) Then
                        Dim StrLen As Integer = 0
                        ' The char width comes from the default value's length when that is
                        ' non-empty. Otherwise it is the longest text of any value in the column;
                        ' for example, rows "ab" and "abcd" give char(4), and no rows give
                        ' char(0).
                        If SrcColumn.DefaultValue IsNot Nothing Then
                            If SrcColumn.DefaultValue.ToString().Length > 0 Then
                                StrLen = SrcColumn.DefaultValue.ToString().Length
                            End If
                        End If
                        If StrLen = 0 Then
                            For i As Integer = 0 To SrcTable.Rows.Count - 1
                                Dim StrVal As String = SrcTable.Rows(i)(SrcColumn.ColumnName).ToString
                                StrLen = Math.Max(StrVal.Length, StrLen)
                            Next
                        End If
                        QueString += QuoteName(SrcColumn.ColumnName) & " char(" & StrLen.ToString & ")"
                    Else
                        ' Types other than Double, Int32, Int64 and String get no declared type in
                        ' the CREATE statement.
                        QueString += QuoteName(SrcColumn.ColumnName)
                    End If
                    ' ColLst follows the same column order that the insert loop uses for values.
                    ColLst &= IIf(ColLst.Length > 0, ",", "")
                    ColLst += QuoteName(SrcColumn.ColumnName)
                Next
                QueString += ") "

                '-- Create the new table
                Using command As SqliteCommand = New SqliteCommand(QueString, Connection)

                    ' The table is created before the transaction begins, so only the inserts
                    ' belong to the transaction.
                    command.ExecuteNonQuery()

                    '-- Copy rows to New Table
                    Using transaction As SqliteTransaction = Connection.BeginTransaction()

                        For i As Integer = 0 To SrcTable.Rows.Count - 1

                            ' The same command object is reused for every row by replacing its
                            ' CommandText.
                            QueString = "Insert into " & QuoteName(TblNam) & " (" & ColLst & ") values("

                            For j As Integer = 0 To SrcTable.Columns.Count - 1

                                QueString &= IIf(j > 0, ",", "")
                                ' Every value is written as a quoted text literal with its single
                                ' quotes doubled, Double in invariant full-precision form, and DBNull becomes NULL.
                                Dim CelVal As Object = SrcTable.Rows(i)(j)
                                If CelVal Is DBNull.Value Then
                                    QueString += "NULL"
                                ElseIf TypeOf CelVal Is Double Then
                                    ' Invariant G17 formatting keeps full precision and a dot
                                    ' separator in any culture, so 0.1 is written as
                                    ' '0.10000000000000001'.
                                    QueString += "'" & CDbl(CelVal).ToString("G17", CultureInfo.InvariantCulture) & "'"
                                Else
                                    ' Other values use their default ToString, so dates and
                                    ' decimals follow the current culture's format.
                                    QueString += "'" & CelVal.ToString.Replace("'", "''") & "'"
                                End If

                            Next
                            QueString += ")"
                            command.CommandText = QueString
                            command.ExecuteNonQuery()
                        Next

                        '-- Transaction
                        transaction.Commit()
                    End Using
                End Using   '-- Create the new table

            Next
            Connection.Close()
        End Using

    End Sub

End Module
