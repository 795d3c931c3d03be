Imports System.Globalization
Imports System.Net
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports DotNetSupp

''' <summary>
''' The report pages shown in the report dialogs' web browser: building them from a title,
''' header fields, a table and footer fields, their display settings (kept for the user in the
''' registry), and sending a report out. Called as SupExtWebBrowser.Member; the forms called
''' unqualified are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtWebBrowser

    Private Sub New()
    End Sub

    Private Const RegSec As String = "WebReport"

    '   the parts of the report each browser shows, for sending it out
    Private Class ReportParts
        Public Title As String = ""
        Public Header As IDictionary(Of String, String)
        Public Table As DataTable
        Public Footer As IDictionary(Of String, String)
        Public Html As String = ""
        '   a page the dialog built itself: its rows as lines, in the page's order
        Public Lines As List(Of String)
    End Class

    Private Shared ReadOnly ShnRep As New ConditionalWeakTable(Of WebBrowser, ReportParts)

#Region "Settings"

    ''' <summary>True when the report's tables are drawn with borders.</summary>
    Public Shared Function ReportBorder(ByVal WebWin As WebBrowser) As Boolean
        Return CBool(GenRegistry.RegGetValue("MapWorks", RegSec, "Border", True))
    End Function

    ''' <summary>True when the report's numbers show thousands separators.</summary>
    Public Shared Function ReportCommas(ByVal WebWin As WebBrowser) As Boolean
        Return CBool(GenRegistry.RegGetValue("MapWorks", RegSec, "Commas", False))
    End Function

    ''' <summary>The decimals the report's numbers show.</summary>
    Public Shared Function ReportDecimals(ByVal WebWin As WebBrowser) As Integer
        Return CInt(GenRegistry.RegGetValue("MapWorks", RegSec, "Decimals", 2))
    End Function

    ''' <summary>The report's font face.</summary>
    Public Shared Function ReportFont(ByVal WebWin As WebBrowser) As String
        Return CStr(GenRegistry.RegGetValue("MapWorks", RegSec, "Font", "Arial"))
    End Function

    ''' <summary>The padding of the report's table cells, in pixels.</summary>
    Public Shared Function ReportPadding(ByVal WebWin As WebBrowser) As Integer
        Return CInt(GenRegistry.RegGetValue("MapWorks", RegSec, "Padding", 2))
    End Function

    ''' <summary>The report's HTML font size (1 to 7).</summary>
    Public Shared Function ReportSize(ByVal WebWin As WebBrowser) As Integer
        Return CInt(GenRegistry.RegGetValue("MapWorks", RegSec, "Size", 2))
    End Function

    Public Shared Sub SetReportBorder(ByVal WebWin As WebBrowser, ByVal NewVal As Boolean)
        GenRegistry.RegPutValue("MapWorks", RegSec, "Border", NewVal)
    End Sub

    Public Shared Sub SetReportCommas(ByVal WebWin As WebBrowser, ByVal NewVal As Boolean)
        GenRegistry.RegPutValue("MapWorks", RegSec, "Commas", NewVal)
    End Sub

    Public Shared Sub SetReportDecimals(ByVal WebWin As WebBrowser, ByVal NewVal As Integer)
        GenRegistry.RegPutValue("MapWorks", RegSec, "Decimals", NewVal)
    End Sub

    Public Shared Sub SetReportFont(ByVal WebWin As WebBrowser, ByVal NewVal As String)
        GenRegistry.RegPutValue("MapWorks", RegSec, "Font", NewVal)
    End Sub

    Public Shared Sub SetReportPadding(ByVal WebWin As WebBrowser, ByVal NewVal As Integer)
        GenRegistry.RegPutValue("MapWorks", RegSec, "Padding", NewVal)
    End Sub

    Public Shared Sub SetReportSize(ByVal WebWin As WebBrowser, ByVal NewVal As Integer)
        GenRegistry.RegPutValue("MapWorks", RegSec, "Size", Math.Max(1, Math.Min(7, NewVal)))
    End Sub

#End Region

#Region "Building"

    '   a cell's value as the report shows it: numbers with the report's decimals (and separators)
    Private Shared Function CellText(ByVal CelVal As Object, ByVal NumDec As Integer, ByVal UseCom As Boolean) As String
        If CelVal Is Nothing OrElse TypeOf CelVal Is DBNull Then Return ""
        If TypeOf CelVal Is Double OrElse TypeOf CelVal Is Single OrElse TypeOf CelVal Is Decimal Then
            Return CDbl(CelVal).ToString(IIf(UseCom, "N", "F") & NumDec.ToString, CultureInfo.CurrentCulture)
        End If
        If UseCom AndAlso (TypeOf CelVal Is Integer OrElse TypeOf CelVal Is Long OrElse TypeOf CelVal Is Short) Then
            Return CLng(CelVal).ToString("N0", CultureInfo.CurrentCulture)
        End If
        Return System.Convert.ToString(CelVal, CultureInfo.CurrentCulture)
    End Function

    '   a two-column table of names and values
    Private Shared Sub FieldTable(ByVal HtmStr As StringBuilder, ByVal FldDic As IDictionary(Of String, String), ByVal TblAtt As String)
        If FldDic Is Nothing OrElse FldDic.Count = 0 Then Exit Sub
        HtmStr.AppendLine("<table " & TblAtt & ">")
        For Each FldPar As KeyValuePair(Of String, String) In FldDic
            HtmStr.AppendLine("<tr><td><b>" & WebUtility.HtmlEncode(FldPar.Key) & "</b></td><td>" & WebUtility.HtmlEncode(FldPar.Value) & "</td></tr>")
        Next
        HtmStr.AppendLine("</table><br>")
    End Sub

    ''' <summary>
    ''' Builds the report page (title, header fields, the table, footer fields) with the report
    ''' settings and shows it in the browser; the parts are kept for sending the report out.
    ''' </summary>
    Public Shared Sub ReportGenerate(ByVal WebWin As WebBrowser, ByVal RepTit As String, ByVal RepHdr As IDictionary(Of String, String),
                                     ByVal RepTbl As DataTable, ByVal RepFtr As IDictionary(Of String, String))
        Dim NumDec As Integer = ReportDecimals(WebWin)
        Dim UseCom As Boolean = ReportCommas(WebWin)
        Dim TblAtt As String = "border=""" & IIf(ReportBorder(WebWin), "1", "0") & """ cellspacing=""0"" cellpadding=""" & ReportPadding(WebWin).ToString & """"
        Dim HtmStr As New StringBuilder
        HtmStr.AppendLine("<html><head><meta charset=""utf-8""><title>" & WebUtility.HtmlEncode(RepTit) & "</title></head><body>")
        HtmStr.AppendLine("<font face=""" & WebUtility.HtmlEncode(ReportFont(WebWin)) & """ size=""" & ReportSize(WebWin).ToString & """>")
        HtmStr.AppendLine("<h3>" & WebUtility.HtmlEncode(RepTit) & "</h3>")
        FieldTable(HtmStr, RepHdr, TblAtt)
        If RepTbl IsNot Nothing Then
            HtmStr.AppendLine("<table " & TblAtt & ">")
            HtmStr.Append("<tr>")
            For Each DatCol As DataColumn In RepTbl.Columns
                HtmStr.Append("<th>" & WebUtility.HtmlEncode(IIf(String.IsNullOrEmpty(DatCol.Caption), DatCol.ColumnName, DatCol.Caption)) & "</th>")
            Next
            HtmStr.AppendLine("</tr>")
            For Each DatRow As DataRow In RepTbl.Rows
                If DatRow.RowState = DataRowState.Deleted Then Continue For
                HtmStr.Append("<tr>")
                For Each DatCol As DataColumn In RepTbl.Columns
                    Dim IsNum As Boolean = Not (TypeOf DatRow(DatCol) Is String)
                    HtmStr.Append("<td" & IIf(IsNum, " align=""right""", "") & ">" & WebUtility.HtmlEncode(CellText(DatRow(DatCol), NumDec, UseCom)) & "</td>")
                Next
                HtmStr.AppendLine("</tr>")
            Next
            HtmStr.AppendLine("</table><br>")
        End If
        FieldTable(HtmStr, RepFtr, TblAtt)
        HtmStr.AppendLine("</font></body></html>")
        ShnRep.Remove(WebWin)
        ShnRep.Add(WebWin, New ReportParts With {.Title = RepTit, .Header = RepHdr, .Table = RepTbl, .Footer = RepFtr, .Html = HtmStr.ToString})
        WebWin.DocumentText = HtmStr.ToString
    End Sub

    ''' <summary>
    ''' Keeps a report page that the dialog built itself, for sending it out: its title, and its
    ''' rows (each table row, its cells separated by tabs, and each line of text between the
    ''' tables, headings and paragraphs); the first row of header cells names the columns of its
    ''' table.
    ''' </summary>
    Public Shared Sub ReportKeep(ByVal WebWin As WebBrowser, ByVal HtmStr As String)
        Dim RegOpt As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Dim RepPrt As New ReportParts With {.Html = HtmStr, .Lines = New List(Of String), .Table = New DataTable}
        RepPrt.Title = WebUtility.HtmlDecode(Regex.Match(HtmStr, "<title>(.*?)</title>", RegOpt).Groups(1).Value).Trim
        Dim BdyStr As String = Regex.Replace(HtmStr, "<title>.*?</title>|[\r\n]", " ", RegOpt)
        BdyStr = Regex.Replace(BdyStr, "<th\b", ControlChars.VerticalTab & "$0", RegOpt)
        BdyStr = Regex.Replace(BdyStr, "</t[dh]\s*>", ControlChars.Tab, RegOpt)
        BdyStr = Regex.Replace(BdyStr, "</?(tr|table)\b[^>]*>|<(br|hr)\b[^>]*>|</(h\d|p|div)>", ControlChars.Lf, RegOpt)
        BdyStr = WebUtility.HtmlDecode(Regex.Replace(BdyStr, "<[^>]*>", "")).Replace(ChrW(160), " ")
        Dim HasHdr As Boolean = False
        For Each RowStr As String In BdyStr.Split(ControlChars.Lf)
            Dim IsHdr As Boolean = RowStr.Contains(ControlChars.VerticalTab)
            Dim CelLst As String() = RowStr.Replace(ControlChars.VerticalTab, "").TrimEnd().Split(ControlChars.Tab).Select(Function(C) C.Trim).ToArray
            If CelLst.All(Function(C) C.Length = 0) Then Continue For
            RepPrt.Lines.Add(String.Join(ControlChars.Tab, CelLst))
            Do While RepPrt.Table.Columns.Count < CelLst.Length
                RepPrt.Table.Columns.Add("C" & RepPrt.Table.Columns.Count.ToString).Caption = " "
            Loop
            If IsHdr AndAlso Not HasHdr Then
                For ColInd As Integer = 0 To CelLst.Length - 1
                    RepPrt.Table.Columns(ColInd).Caption = CelLst(ColInd)
                Next
                HasHdr = True
            Else
                RepPrt.Table.Rows.Add(CelLst)
            End If
        Next
        ShnRep.Remove(WebWin)
        ShnRep.Add(WebWin, RepPrt)
    End Sub

    '   the report shown in the browser as lines of text, table cells separated by tabs
    Private Shared Function ReportLines(ByVal WebWin As WebBrowser) As List(Of String)
        Dim RetLst As New List(Of String)
        Dim RepPrt As ReportParts = Nothing
        If Not ShnRep.TryGetValue(WebWin, RepPrt) Then Return RetLst
        If RepPrt.Lines IsNot Nothing Then Return New List(Of String)({RepPrt.Title}.Concat(RepPrt.Lines))
        Dim NumDec As Integer = ReportDecimals(WebWin)
        Dim UseCom As Boolean = ReportCommas(WebWin)
        RetLst.Add(RepPrt.Title)
        If RepPrt.Header IsNot Nothing Then RetLst.AddRange(RepPrt.Header.Select(Function(P) P.Key & ControlChars.Tab & P.Value))
        If RepPrt.Table IsNot Nothing Then
            RetLst.Add(String.Join(ControlChars.Tab, RepPrt.Table.Columns.Cast(Of DataColumn).Select(Function(C) IIf(String.IsNullOrEmpty(C.Caption), C.ColumnName, C.Caption))))
            For Each DatRow As DataRow In RepPrt.Table.Rows
                If DatRow.RowState = DataRowState.Deleted Then Continue For
                RetLst.Add(String.Join(ControlChars.Tab, DatRow.ItemArray.Select(Function(V) CellText(V, NumDec, UseCom))))
            Next
        End If
        If RepPrt.Footer IsNot Nothing Then RetLst.AddRange(RepPrt.Footer.Select(Function(P) P.Key & ControlChars.Tab & P.Value))
        Return RetLst
    End Function

    '   the report's table in a grid (not shown), for the grid outputs
    Private Shared Function ReportGrid(ByVal WebWin As WebBrowser) As DataGridView
        Dim RepPrt As ReportParts = Nothing
        Dim RetGrd As New DataGridView With {.AllowUserToAddRows = False}
        If ShnRep.TryGetValue(WebWin, RepPrt) Then GenDataGrid.FillFromData(RetGrd, RepPrt.Table)
        Return RetGrd
    End Function

#End Region

#Region "Sending out"

    ''' <summary>Shows the report page in the web browser program.</summary>
    Public Shared Sub SendToBrowser(ByVal WebWin As WebBrowser)
        GenDataGrid.ShowHtml(WebWin.DocumentText)
    End Sub

    ''' <summary>Writes the report page shown in the browser to the file (an .htm page).</summary>
    Public Shared Sub SaveAsFile(ByVal WebWin As WebBrowser, ByVal FilNam As String)
        Dim RepPrt As ReportParts = Nothing
        Dim HtmStr As String = If(ShnRep.TryGetValue(WebWin, RepPrt), RepPrt.Html, WebWin.DocumentText)
        System.IO.File.WriteAllText(FilNam, HtmStr, New UTF8Encoding(False))
    End Sub

    ''' <summary>Puts the report on the clipboard as text (table cells separated by tabs).</summary>
    Public Shared Sub SendToClipboard(ByVal WebWin As WebBrowser)
        Dim RepLin As List(Of String) = ReportLines(WebWin)
        If RepLin.Count = 0 Then Exit Sub
        Clipboard.SetText(String.Join(vbCrLf, RepLin))
    End Sub

    ''' <summary>Puts the report's table into a new workbook of the spreadsheet program.</summary>
    Public Shared Sub SendToExcel(ByVal WebWin As WebBrowser)
        Using RepGrd As DataGridView = ReportGrid(WebWin)
            GenDataGrid.SendToExcel(RepGrd)
        End Using
    End Sub

    ''' <summary>Puts the report's table into a new document of the word processor.</summary>
    Public Shared Sub SendToWord(ByVal WebWin As WebBrowser)
        Using RepGrd As DataGridView = ReportGrid(WebWin)
            GenDataGrid.SendToWord(RepGrd)
        End Using
    End Sub

    ''' <summary>Writes the report as an mtext in model space, at a point the user gives (columns at tab stops).</summary>
    Public Shared Sub SendToMtext(ByVal WebWin As WebBrowser)
        Dim RepLin As List(Of String) = ReportLines(WebWin)
        If RepLin.Count = 0 Then Exit Sub
        LinesToMtext(RepLin)
    End Sub

    ''' <summary>Writes the lines as an mtext in model space, at a point the user gives (tabs at tab stops).</summary>
    Friend Shared Sub LinesToMtext(ByVal RepLin As List(Of String))
        Dim Edt As Editor = SupExtEditor.ActEdt()
        Dim PntRes As PromptPointResult = Edt.GetPoint(New PromptPointOptions(vbLf & "DS> Report Insertion Point:"))
        If PntRes.Status <> PromptStatus.OK Then Exit Sub
        Dim UseDbs As Database = SupExtDatabase.ActDbs()
        Using Trn As Transaction = UseDbs.TransactionManager.StartTransaction()
            Dim MtxStr As String = String.Join("\P", RepLin.Select(Function(L) L.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}").Replace(ControlChars.Tab, "^I")))
            SupExtBlockRec.AddMtext(SupExtDatabase.ModelSpace(UseDbs, OpenMode.ForWrite), PntRes.Value, 0.0, AttachmentPoint.TopLeft, MtxStr)
            Trn.Commit()
        End Using
    End Sub

#End Region

End Class
