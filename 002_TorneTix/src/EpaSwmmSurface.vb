' Builds a TIN surface and survey points from an EPA SWMM model. ReadInputFile fills the grid with
' node names and coordinates from the input file's [COORDINATES] section and maps each node to its
' grid row in KeyDic. ReadReportFile loads a report file into the text box, lists its recognised
' summary sections and records in LinDic where each one starts in StrLst. Once a section is
' picked, CalElv copies a fixed-column value from each node line of that section into the
' elevation column. Accept then turns the grid into a surface and points in the drawing. The
' column start, width and the two output options are kept in the registry between sessions.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Text
Imports DotNetSupp

Public Class EpaSwmmSurface
#Region "Declarations"
    Private DatSet As New DataSet
    Private ObjKey As String = "EpaSwmSur"
    ''' <summary>
    ''' Maps each section heading found by ReadReportFile to the StrLst index of the asterisk line
    ''' just above it; CalElv uses this to find where to start reading.
    ''' </summary>
    Private LinDic As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Maps each node name, as read from the input file before StripSpecial, to its grid row;
    ''' CalElv matches report node names against these keys.
    ''' </summary>
    Private KeyDic As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Report lines as split by ReadReportFile; the indexes in LinDic point into this list.
    ''' </summary>
    Private StrLst As New List(Of String)
    ''' <summary>
    ''' Form title captured on load, so the point count can be appended to it without building up on
    ''' repeated loads.
    ''' </summary>
    Private BasTtl As String = ""
    ''' <summary>
    ''' Only headings in this list are offered in SecLst, and only when they sit between two
    ''' asterisk lines.
    ''' </summary>
    Private ValLst As New List(Of String)(New String() {"Node Summary", _
                                                        "Node Depth Summary", _
                                                        "Node Inflow Summary", _
                                                        "Node Surcharge Summary"})
#End Region
#Region "Control Events"
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' A triangulation needs at least three points, so fewer rows only shows a message and
        ' leaves the form open.
        If PntGrd.RowCount > 2 Then
            Dim PntLst As New List(Of Point3d)
            Dim SurPnt As New List(Of SurveyPoint)
            Dim UseNam As Boolean = MapDefault.PntUseNam
            Dim CooEas As Double
            Dim CooNor As Double
            Dim CooElv As Double
            Dim PntNam As String
            ' Grid columns are 0 name, 1 northing, 2 easting, 3 elevation; Point3d takes easting
            ' as X and northing as Y. An elevation cell CalElv never filled converts through CDbl
            ' to 0.
            For PntRow As Integer = 0 To PntGrd.RowCount - 1
                PntNam = CStr(PntGrd.Item(0, PntRow).Value)
                CooNor = CDbl(PntGrd.Item(1, PntRow).Value)
                CooEas = CDbl(PntGrd.Item(2, PntRow).Value)
                CooElv = CDbl(PntGrd.Item(3, PntRow).Value)
                PntLst.Add(New Point3d(CooEas, CooNor, CooElv))
                Dim SurPt As New SurveyPoint
                ' With point names on, the grid name becomes the point name; otherwise the point
                ' is auto-numbered and the name is kept as its raw description.
                If UseNam = True Then
                    SurPt.Point = PntNam
                    SurPt.RawDescription = ""
                Else
                    SurPt.Point = "<Auto>"
                    SurPt.RawDescription = PntNam
                End If
                SurPt.Northing = CooNor
                SurPt.Easting = CooEas
                SurPt.Elevation = CooElv
                SurPt.ObjectId = ObjectId.Null
                SurPnt.Add(SurPt)
            Next
            ' Both optional steps share one transaction committed once; with neither box checked
            ' the form still commits and closes.
            Using Drawing As Transaction = ActDbs.TransactionManager.StartTransaction
                If GenSur.Checked = True Then
                    EchoString(ActEdt, "DS> Generating TinSurface ... ", False)
                    GenSystem.DoEvents()
                    Surfaces.QuickMakeTin(PntLst, SurNam.Text)
                    EchoString(ActEdt, "DS> Generating TinSurface ... Done.", True)
                    GenSystem.DoEvents()
                End If
                If GenPts.Checked = True Then
                    EchoString(ActEdt, "DS> Posting Points to Drawing ... ", False)
                    GenSystem.DoEvents()
                    Points.Add(SurPnt, False, GenStrings.StripSpecial(PntGrp.Text, ""))
                    EchoString(ActEdt, "DS> Posting Points to Drawing ... Done.", True)
                    GenSystem.DoEvents()
                End If
                Drawing.Commit()
            End Using
            Close()
        Else
            MsgBox("Insuffient Number of Points to Triangulate", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub
    Private Sub CalElv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalElv.Click
        Dim ValStr As String
        Dim ValTyp As String
        Dim ValStt As Integer
        Dim ValTok As String
        Dim ValKey As String
        Dim ValBeg As Integer = GenStrings.ToInteger(BegTxt.Text)
        Dim ValLen As Integer = GenStrings.ToInteger(LenTxt.Text)
        ' LinDic holds the asterisk line above the heading, so +3 skips that line, the heading and
        ' the closing asterisk line; a heading at index 40 is stored as 39 and reading starts at
        ' 42.
        Dim StrNdx As Integer = LinDic.Item(SecLst.Text) + 3
        For SwmNdx As Integer = StrNdx To StrLst.Count - 1
            ValStr = StrLst(SwmNdx)
            If GenStrings.IsValid(ValStr.Trim) Then
                If Not ValStr.Trim.StartsWith("*****") Then
                    If Not ValStr.Trim.StartsWith("-----") Then
                        ' A line whose first ten characters are blank is treated as an indented or
                        ' continuation line and skipped; otherwise its first word is taken as the
                        ' node name.
                        If GenStrings.IsValid(ValStr.Substring(0, 10).Trim) Then
                            ValTyp = ValStr.Trim
                            ValStt = ValTyp.IndexOf(" ")
                            ValKey = ValTyp.Substring(0, ValStt)
                            If KeyDic.ContainsKey(ValKey) Then
                                ' Substring is zero-based, so with the defaults 52 and 7 the value
                                ' is the seven characters starting at position 52 of the line.
                                ValTok = ValStr.Substring(ValBeg, ValLen)
                                PntGrd.Item(3, KeyDic.Item(ValKey)).Value = GenStrings.ToDouble(ValTok).ToString("0.000")
                            End If
                        End If
                    End If
                End If
            Else
                ' Blank lines right after the heading are tolerated; a blank line more than ten
                ' lines past the start is taken as the end of the section.
                If SwmNdx > StrNdx + 10 Then
                    Exit For
                End If
            End If
        Next
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub
    Private Sub InpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InpSel.Click
        Using Browse As New OpenFileDialog
            Browse.Filter = "EPA SWMM Input File (*.inp)|*.inp"
            Browse.Title = "Select Input File"
            If Browse.ShowDialog = Windows.Forms.DialogResult.OK Then
                ReadInputFile(Browse.FileName)
                Text = BasTtl & " (" & CStr(PntGrd.RowCount) & ") Points"
                InpFil.Text = Browse.FileName
            End If
        End Using
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Saved here and read back in MainForm_Load under the same key names.
        RegPutValue("MapWorks", ObjKey, "BegTxt", BegTxt.Text)
        RegPutValue("MapWorks", ObjKey, "LenTxt", LenTxt.Text)
        RegPutValue("MapWorks", ObjKey, "GenPts", GenPts.Checked)
        RegPutValue("MapWorks", ObjKey, "GenSur", GenSur.Checked)
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BasTtl = Text
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        ' Defaults of 52 and 7 apply only when nothing has been saved yet.
        BegTxt.Text = RegGetValue("MapWorks", ObjKey, "BegTxt", "52")
        LenTxt.Text = RegGetValue("MapWorks", ObjKey, "LenTxt", "7")
        GenPts.Checked = RegGetValue("MapWorks", ObjKey, "GenPts", True)
        GenSur.Checked = RegGetValue("MapWorks", ObjKey, "GenSur", True)
        PntGrd.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        SurNam.Text = DateTimeKey()
        PntGrp.Text = SurNam.Text
        ' CalElv looks up LinDic by the selected section text, so it stays disabled until a
        ' section is chosen.
        CalElv.Enabled = False
    End Sub
    Private Sub RepSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepSel.Click
        Using Browse As New OpenFileDialog
            Browse.Filter = "EPA SWMM Report File (*.rpt)|*.rpt"
            Browse.Title = "Select Report File"
            If Browse.ShowDialog = Windows.Forms.DialogResult.OK Then
                ReadReportFile(Browse.FileName)
                RepFil.Text = Browse.FileName
                SurNam.Text = GenStrings.StripSpecial(System.IO.Path.GetFileNameWithoutExtension(RepFil.Text), "")
                PntGrp.Text = GenStrings.StripSpecial(System.IO.Path.GetFileNameWithoutExtension(RepFil.Text), "")
            End If
        End Using
    End Sub
    Private Sub SecLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecLst.SelectedIndexChanged
        ' Selects the first occurrence of the heading in the raw text, then Shift+Home extends the
        ' selection to the start of that line so the section is brought into view.
        RawTxt.SelectionStart = RawTxt.Text.IndexOf(SecLst.Text.Trim)
        RawTxt.SelectionLength = SecLst.Text.Length
        RawTxt.Focus()
        SendKeys.Send("+{HOME}")
        CalElv.Enabled = True
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TbrBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SendToBrowser(PntGrd)
    End Sub
    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SendToClipboard(PntGrd)
    End Sub
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SendToExcel(PntGrd, False)
    End Sub
    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        SendToFile(PntGrd)
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SendToTable(PntGrd)
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SendToWord(PntGrd, False)
    End Sub
#End Region
#Region "Misc Methods"
    Public Sub ReadInputFile(ByVal FilNam As String)
        KeyDic.Clear()
        PntGrd.SuspendLayout()
        PntGrd.Rows.Clear()
        Dim BegDat As Date
        Dim StrVar As String = " "
        BegDat = Now
        Dim CooKey As String
        Dim CooCol As List(Of String)
        Cursor = Cursors.WaitCursor
        EchoString(ActEdt, "DS> Extracting Coordinates from Input File ... ", False)
        GenSystem.DoEvents()
        Using inStrm As New FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using RptRdr As StreamReader = New StreamReader(inStrm)
                While RptRdr.Peek >= 0
                    StrVar = RptRdr.ReadLine.Trim.Replace(vbTab, " ")
                    ' The two lines after the [COORDINATES] tag are read and discarded as its
                    ' column headings.
                    If StrVar.StartsWith("[COORDINATES]") Then
                        StrVar = RptRdr.ReadLine
                        StrVar = RptRdr.ReadLine
                        Exit While
                    End If
                End While
                ' Coordinate rows are read until the first blank line, which ends the section.
                While RptRdr.Peek >= 0
                    StrVar = RptRdr.ReadLine.Trim.Replace(vbTab, " ").Trim
                    If GenStrings.IsValid(StrVar) Then
                        ' The row is passed through StripDouble before splitting on single spaces;
                        ' token 0 is the node, token 1 is X, token 2 is Y, so X goes to the
                        ' easting column and Y to the northing column.
                        CooKey = GenStrings.StripDouble(StrVar)
                        CooCol = New List(Of String)(CooKey.Split(" "c))
                        Dim ColNdx As Integer = PntGrd.Rows.Add()
                        PntGrd.Item(0, ColNdx).Value = GenStrings.StripSpecial(CooCol(0), "")
                        PntGrd.Item(1, ColNdx).Value = GenStrings.ToDouble(CooCol(2)).ToString("0.000")
                        PntGrd.Item(2, ColNdx).Value = GenStrings.ToDouble(CooCol(1)).ToString("0.000")
                        PntGrd.Rows(ColNdx).HeaderCell.Value = GenInteger.Add(ColNdx, 1).ToString
                        ' Dictionary.Add throws on a repeated node name, so each node may appear
                        ' only once in the section.
                        KeyDic.Add(CooCol(0), ColNdx)
                    Else
                        Exit While
                    End If
                End While
                RptRdr.Close()
            End Using
            inStrm.Close()
        End Using
        PntGrd.ResumeLayout()
        EchoString(ActEdt, "DS> Extracting Coordinates from Input File ... " & Now.Subtract(BegDat).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        Cursor = Cursors.Default
        ' Enables Accept once rows exist; elevations can still be empty at this point.
        Accept.Enabled = True
    End Sub
    Public Sub ReadReportFile(ByVal FilNam As String)
        If File.Exists(FilNam) Then
            Dim RptRow As String = ""
            Dim RptStr As New StringBuilder
            Cursor = Cursors.WaitCursor
            GenSystem.DoEvents()
            Using inStrm As New StreamReader(FilNam, Encoding.Default)
                While inStrm.Peek >= 0
                    RptRow = inStrm.ReadLine
                    RptStr.AppendLine(RptRow)
                End While
                inStrm.Close()
            End Using
            RawTxt.SuspendLayout()
            RawTxt.Text = RptStr.ToString
            RawTxt.ResumeLayout()
            LinDic.Clear()
            SecLst.Items.Clear()
            CalElv.Enabled = False
            ' CChar keeps only the first character of Environment.NewLine, a carriage return, so
            ' every piece after the first still begins with the following line feed; Trim removes
            ' it, but the fixed column offsets in CalElv count it.
            StrLst = New List(Of String)(RptStr.ToString.Split(CChar(Environment.NewLine)))
            ' The loop runs from 1 to Count - 2 so that each candidate line has a line before it
            ' and a line after it to test for asterisks.
            For StrNdx As Integer = 1 To StrLst.Count - 2
                If GenStrings.IsValid(StrLst(StrNdx)) AndAlso _
                    StrLst(StrNdx - 1).Trim.Contains("*****") AndAlso _
                    StrLst(StrNdx + 1).Trim.Contains("*****") AndAlso _
                    ValLst.Contains(StrLst(StrNdx).Trim) Then
                    SecLst.Items.Add(StrLst(StrNdx).Trim)
                    ' A heading that occurs twice as a section makes Add throw, so each listed
                    ' heading is expected only once per report.
                    LinDic.Add(StrLst(StrNdx).Trim, StrNdx - 1)
                End If
            Next
            Cursor = Cursors.Default
            GenSystem.DoEvents()
        End If
    End Sub
#End Region

End Class
