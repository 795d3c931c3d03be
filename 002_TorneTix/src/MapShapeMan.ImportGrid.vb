' Scans a folder for shapefiles and lists each one in ImpGrd, keeping a table of its DBF fields in
' ImpDat under the file's name. ImpFil_Click rebuilds ShpLst, the grid rows and ImpDat together.
' Each row's Tag holds the file path, which ImpGrd_RowEnter uses to find that file's table, bind
' it to FldGrd and fill PrpVal. Changing a row's draw-type cell refills the PrpNam choices.
' RowEnter and SelectionChanged both end in ImportMainToGrid.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Security
Imports DotNetSupp

Partial Public Class MapShapeMan
    Inherits System.Windows.Forms.Form

#Region "Designer"
#End Region

#Region "Coding"
#Region "Import"

    Private Sub ImpFil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpFil.Click
        Dim RowIdx As Integer
        Dim FilGEN As String
        Dim DwgNam As String
        Dim FldLst As List(Of DotNetSupp.GenDataTable.DataField)
        Dim DatTab As DataTable
        Dim ShpTyp As String
        Dim FilNam As String
        Dim DatRow As DataRow

        If Not Directory.Exists(ImpFol.Text) Then
            MsgBox("Designated Import Folder Does Not Exist !!!")
            Return
        End If
        ' get the files list
        ShpLst = New List(Of String)(Directory.GetFiles(ImpFol.Text, "*.shp"))
        ' With no shapefiles the grids and ImpDat are cleared before returning, so results from
        ' the previous folder do not stay on screen.
        If ShpLst.Count <= 0 Then
            ImpGrd.Rows.Clear()
            FldGrd.DataSource = Nothing
            ImpDat = New DataSet With {.DataSetName = GenDateTime.DateTimeKey(Nothing)}
            Return
        End If
        Dim DtmBeg As DateTime = Now
        ' The last character of the folder text is dropped before splitting on backslashes, so a
        ' path typed with a trailing separator, such as ...\Roads\, does not end in an empty
        ' segment.
        Dim FolNam As String = GenStrings.SplitLast(ImpFol.Text.Substring(0, ImpFol.Text.Length - 1), "\")
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Loading Folder [" & FolNam & "] ... ", False)
        GenSystem.DoEvents()
        '
        ImpGrd.Rows.Clear()
        ' create a nested dataset with a table of fields for each shapefile
        ImpDat = New DataSet With {.DataSetName = GenDateTime.DateTimeKey(Nothing)}
        For Each Fil In ShpLst
            ' informational
            FilNam = Path.GetFileNameWithoutExtension(Fil)
            Using Shp As New ShapeFile
                ' NOTE: DO NOT ECHO COMMANDS WHILE READING DBF !!!!
                Shp.EchoCmds = False
                Shp.Open(Fil)
                ' geometry
                FilGEN = Shp.FileType.ToString & " (" & Shp.FileCode & ")"
                ShpTyp = ObjectType(Shp.FileType)
                ' add a row for the file
                RowIdx = ImpGrd.Rows.Add
                ' now the import grid
                With ImpGrd.Rows(RowIdx)
                    .Cells(ChkCol.Index).Value = True
                    .Cells(FilCol.Index).Value = FilNam.ToUpper
                    .Cells(CntCol.Index).Value = Shp.Count
                    .Cells(TypCol.Index).Value = FilGEN
                    .Cells(DrwCol.Index).Value = ShpTyp
                    ' The full path kept in Tag is what ImpGrd_RowEnter turns back into a table
                    ' name, so it must match the name used for ImpDat.Tables.Add below.
                    .Tag = Fil
                End With
                ' get the fields
                FldLst = Shp.FieldList
                ' add info table & columns
                DatTab = ImpDat.Tables.Add(FilNam)
                ' The row-filling loop below writes columns by position, so the order of these
                ' five columns must stay fixed.
                DatTab.Columns.Add("*", GetType(Boolean))
                DatTab.Columns.Add("Name", GetType(String))
                DatTab.Columns.Add("Type", GetType(String))
                DatTab.Columns.Add("Len", GetType(String))
                DatTab.Columns.Add("Dec", GetType(String))
                '
                Dim StrTxt As String = ""
                For Each Fld In FldLst
                    DatRow = DatTab.Rows.Add
                    DatRow(0) = True
                    DatRow(1) = Fld.FldNam
                    DatRow(2) = Fld.FldTyp
                    DatRow(3) = Fld.FldLen
                    DatRow(4) = Fld.FldDec
                    '
                    If Fld.FldNam.ToUpper.Contains("POINT") AndAlso ShpTyp = "CogoPoint" Then
                        StrTxt = StrTxt & IIf(GenStrings.IsValid(StrTxt), Environment.NewLine, "")
                        StrTxt = StrTxt & "Number:[" & Fld.FldNam & "]"
                    End If
                    If Fld.FldNam.ToUpper.Contains("DESC") AndAlso ShpTyp = "FeatureLine" Then
                        StrTxt = StrTxt & IIf(GenStrings.IsValid(StrTxt), Environment.NewLine, "")
                        StrTxt = StrTxt & "Description:[" & Fld.FldNam & "]"
                    End If
                    If Fld.fldnam.ToUpper.Contains("ELEV") AndAlso ShpTyp = "Polyline2d" Then
                        StrTxt = StrTxt & IIf(GenStrings.IsValid(StrTxt), Environment.NewLine, "")
                        StrTxt = StrTxt & "Elevation:[" & Fld.FldNam & "]"
                    End If
                    ' Unlike the three tests above, the Layer match applies whatever the draw type
                    ' is.
                    If Fld.fldnam.ToUpper.Contains("LAYER") Then
                        StrTxt = StrTxt & IIf(GenStrings.IsValid(StrTxt), Environment.NewLine, "")
                        StrTxt = StrTxt & "Layer:[" & Fld.FldNam & "]"
                    End If
                Next
                ' now the props
                ImpGrd.Rows(RowIdx).Cells(PrpCol.Index).Value = StrTxt
            End Using
        Next
        ImpGrd.CurrentCell = Nothing
        ImpGrd.AutoResizeColumns()
        ' load settings shuld they exist
        Dim SetFil As String = DwgFol.Text & "Settings.smi"
        ' Settings are loaded only after every row and field table has been built.
        If File.Exists(SetFil) Then ImportLoadSet(SetFil)
        '
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Loading Folder [" & FolNam & "] ... " & Now.Subtract(DtmBeg).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
    End Sub
    Private Sub ImpGrd_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ImpGrd.CellValueChanged
        ' A RowIndex of -1 is the column-header row, which has no draw type to read.
        If e.RowIndex <= -1 Then Return
        '
        If e.ColumnIndex = DrwCol.Index Then
            ' PrpNam is rebuilt from scratch with Layer first. Draw types with an empty case, or
            ' values not listed, offer only Layer. Setting DrwCol during ImpFil_Click also raises
            ' this event.
            PrpNam.Items.Clear()
            PrpNam.Items.Add("Layer")
            Select Case ImpGrd(DrwCol.Index, e.RowIndex).Value
                Case "Catchment"
                    PrpNam.Items.Add("Name")
                    PrpNam.Items.Add("Description")
                Case "CogoPoint"
                    PrpNam.Items.Add("Number")
                Case "FeatureLine"
                    PrpNam.Items.Add("Name")
                    PrpNam.Items.Add("Description")
                Case "MultiLine"

                Case "Parcel"

                Case "Point"

                Case "Polyline2d"
                    PrpNam.Items.Add("Elevation")
                    PrpNam.Items.Add("Width")
                Case "Polyline3d"
                    PrpNam.Items.Add("Elevation")
                    PrpNam.Items.Add("Width")
                Case "Spline"

            End Select
        End If
    End Sub
    Private Sub ImpGrd_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ImpGrd.RowEnter
        ' paranoid
        If ImpGrd.RowCount <> ShpLst.Count Then Return
        ' if there is data put it in the grid
        If ImpDat.Tables.Count > 0 Then
            Dim Fil As String = ImpGrd.Rows(e.RowIndex).Tag
            Dim NamShp As String = Path.GetFileNameWithoutExtension(Fil)
            FldGrd.DataSource = ImpDat.Tables(NamShp)
            ' Column 0 is the Boolean "*" flag, which stays editable. Name, Type, Len and Dec are
            ' made read-only, and Name takes the spare width.
            FldGrd.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            For Col As Integer = 1 To FldGrd.ColumnCount - 1
                FldGrd.Columns(Col).ReadOnly = True
            Next
            '
            PrpVal.Items.Clear()
            ' Each field is offered in brackets, the same "[field]" form used in the Props text
            ' built during loading.
            For Row As Integer = 0 To FldGrd.RowCount - 1
                PrpVal.Items.Add("[" & FldGrd.Item(1, Row).Value & "]")
            Next
        End If
        ' Called even when ImpDat holds no tables.
        ImportMainToGrid()
    End Sub
    Private Sub ImpGrd_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImpGrd.SelectionChanged
        ' Multi-row or empty selections are ignored, so ImportMainToGrid runs only for one row.
        If ImpGrd.SelectedRows.Count <> 1 Then Return
        ImportMainToGrid()
    End Sub
#End Region

#End Region
End Class
