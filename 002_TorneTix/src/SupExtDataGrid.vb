Imports System.Windows.Forms

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

''' <summary>
''' Sends the contents of a data grid out: to the web browser, into a drawing table, or (by a
''' command line choice) to any of the outputs. Called as SupExtDataGrid.Member; the forms called
''' unqualified or as extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtDataGrid

    Private Sub New()
    End Sub

    ''' <summary>Shows the grid as a page (a table of its visible columns, titled by its form) in the web browser.</summary>
    Public Shared Sub SendToBrowser(ByVal DatGrd As DataGridView)
        Dim ColLst As List(Of DataGridViewColumn) = DatGrd.Columns.Cast(Of DataGridViewColumn).Where(Function(C) C.Visible).OrderBy(Function(C) C.DisplayIndex).ToList
        Dim TitStr As String = If(DatGrd.FindForm Is Nothing, "", DatGrd.FindForm.Text)
        Dim HtmStr As New System.Text.StringBuilder
        HtmStr.AppendLine("<html><head><meta charset=""utf-8""><title>" & System.Net.WebUtility.HtmlEncode(TitStr) & "</title></head><body>")
        If TitStr.Length > 0 Then HtmStr.AppendLine("<h3>" & System.Net.WebUtility.HtmlEncode(TitStr) & "</h3>")
        HtmStr.AppendLine("<table border=""1"" cellspacing=""0"" cellpadding=""3"">")
        HtmStr.AppendLine("<tr>" & String.Concat(ColLst.Select(Function(C) "<th>" & System.Net.WebUtility.HtmlEncode(C.HeaderText) & "</th>")) & "</tr>")
        For Each DatRow As DataGridViewRow In DatGrd.Rows
            If DatRow.IsNewRow Then Continue For
            HtmStr.AppendLine("<tr>" & String.Concat(ColLst.Select(Function(C) "<td>" & System.Net.WebUtility.HtmlEncode(CStr(If(DatRow.Cells(C.Index).FormattedValue, ""))) & "</td>")) & "</tr>")
        Next
        HtmStr.AppendLine("</table></body></html>")
        GenDataGrid.ShowHtml(HtmStr.ToString)
    End Sub

    ''' <summary>
    ''' Draws the grid as a table in model space at a point the user gives: a title row (the
    ''' grid's Tag, when it holds a text), the column headers, then the rows.
    ''' </summary>
    Public Shared Sub SendToTable(ByVal DatGrd As DataGridView)
        Dim ColLst As List(Of DataGridViewColumn) = DatGrd.Columns.Cast(Of DataGridViewColumn).Where(Function(C) C.Visible).OrderBy(Function(C) C.DisplayIndex).ToList
        Dim RowLst As List(Of DataGridViewRow) = DatGrd.Rows.Cast(Of DataGridViewRow).Where(Function(R) Not R.IsNewRow).ToList
        If ColLst.Count = 0 Then Exit Sub
        Dim Edt As Editor = SupExtEditor.ActEdt()
        Dim PntRes As PromptPointResult = Edt.GetPoint(New PromptPointOptions(vbLf & "DS> Table Insertion Point:"))
        If PntRes.Status <> PromptStatus.OK Then Exit Sub
        Dim TitStr As String = TryCast(DatGrd.Tag, String)
        Dim HasTit As Boolean = Not String.IsNullOrEmpty(TitStr)
        Dim TopRow As Integer = IIf(HasTit, 1, 0)
        Dim UseDbs As Database = SupExtDatabase.ActDbs()
        Using Trn As Transaction = UseDbs.TransactionManager.StartTransaction()
            Dim NewTbl As New Table
            NewTbl.SetDatabaseDefaults(UseDbs)
            NewTbl.TableStyle = UseDbs.Tablestyle
            NewTbl.Position = PntRes.Value
            NewTbl.SetSize(RowLst.Count + TopRow + 1, ColLst.Count)
            If HasTit Then NewTbl.Cells(0, 0).TextString = TitStr
            For ColIdx As Integer = 0 To ColLst.Count - 1
                NewTbl.Cells(TopRow, ColIdx).TextString = ColLst(ColIdx).HeaderText
                For RowIdx As Integer = 0 To RowLst.Count - 1
                    Dim CelVal As Object = RowLst(RowIdx).Cells(ColLst(ColIdx).Index).FormattedValue
                    NewTbl.Cells(TopRow + 1 + RowIdx, ColIdx).TextString = IIf(CelVal Is Nothing, "", CStr(CelVal))
                Next
            Next
            SupExtDatabase.ModelSpace(UseDbs, OpenMode.ForWrite).AppendEntity(NewTbl)
            Trn.AddNewlyCreatedDBObject(NewTbl, True)
            NewTbl.GenerateLayout()
            Trn.Commit()
        End Using
    End Sub

    ''' <summary>Writes the grid as an mtext at a point the user gives: its column headers, then its rows (columns at tab stops).</summary>
    Public Shared Sub SendToMtext(ByVal DatGrd As DataGridView)
        Dim ColLst As List(Of DataGridViewColumn) = DatGrd.Columns.Cast(Of DataGridViewColumn).Where(Function(C) C.Visible).OrderBy(Function(C) C.DisplayIndex).ToList
        If ColLst.Count = 0 Then Exit Sub
        Dim RepLin As New List(Of String) From {String.Join(ControlChars.Tab, ColLst.Select(Function(C) C.HeaderText))}
        For Each DatRow As DataGridViewRow In DatGrd.Rows
            If Not DatRow.IsNewRow Then RepLin.Add(String.Join(ControlChars.Tab, ColLst.Select(Function(C) CStr(If(DatRow.Cells(C.Index).FormattedValue, "")))))
        Next
        SupExtWebBrowser.LinesToMtext(RepLin)
    End Sub

    ''' <summary>
    ''' Asks on the command line where the grid goes (Browser, Clipboard, Excel, Table or Word)
    ''' and sends it there; Enter or Escape sends it nowhere.
    ''' </summary>
    Public Shared Sub PromptOutput(ByVal DatGrd As DataGridView)
        Dim KeyOpt As New PromptKeywordOptions(vbLf & "DS> Send Results To [Browser/Clipboard/Excel/Table/Word]: ")
        For Each KeyStr As String In New String() {"Browser", "Clipboard", "Excel", "Table", "Word"}
            KeyOpt.Keywords.Add(KeyStr)
        Next
        KeyOpt.AllowNone = True
        Dim KeyRes As PromptResult = SupExtEditor.ActEdt().GetKeywords(KeyOpt)
        If KeyRes.Status <> PromptStatus.OK Then Exit Sub
        Select Case KeyRes.StringResult
            Case "Browser" : SendToBrowser(DatGrd)
            Case "Clipboard" : GenDataGrid.SendToClipboard(DatGrd)
            Case "Excel" : GenDataGrid.SendToExcel(DatGrd)
            Case "Table" : SendToTable(DatGrd)
            Case "Word" : GenDataGrid.SendToWord(DatGrd)
        End Select
    End Sub

End Class
