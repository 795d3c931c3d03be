' A form that builds a tabular report of the survey points in a chosen point group and shows it as
' HTML in WebWin. Each row of FldGrd is one report column: a field key in cell 0, an include
' checkbox in cell 1 and the header text in cell 2, and the row order sets the column order. Load
' restores the grid and settings from the registry, Shown loads the first group, and each group
' change reloads PntLst, its extended fields and CnvPts before GenRep_Click rebuilds RepTbl and
' renders it. The formatting controls only re-render the existing table, while closing the form
' saves the settings and the non-extended grid rows.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class PntInqReport
    ''' <summary>
    ''' Stays True until the end of MainForm_Load, so control events raised while the form is filled
    ''' in do not build or render a report.
    ''' </summary>
    Private IsInit As Boolean = True
    Private RepTit As String = ""
    ''' <summary>
    ''' Label and value pairs shown above the table, rebuilt on each GenRep_Click.
    ''' </summary>
    Private RepHdr As Dictionary(Of String, String)
    Private RepTbl As DataTable
    Private RepFtr As Dictionary(Of String, String)
    ''' <summary>
    ''' Points of the current group; the values of the NameIndex dictionary are indexes into this
    ''' list.
    ''' </summary>
    Private PntLst As New List(Of SurveyPoint)
    Private CnvPts As New List(Of Point3d)
    ''' <summary>
    ''' Registry subkey under "MapWorks" for the saved settings, and the topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PntInqRep"
    ''' <summary>
    ''' The four move buttons reorder the selected grid rows and then rebuild the report, because
    ''' row order is column order.
    ''' </summary>
    Private Sub FldBot_Click(sender As System.Object, e As System.EventArgs) Handles FldBot.Click
        GenDataGrid.MoveRowsToBottom(FldGrd)
        GenRep_Click(Nothing, Nothing)
    End Sub
    Private Sub FldDnn_Click(sender As System.Object, e As System.EventArgs) Handles FldDnn.Click
        GenDataGrid.MoveRowsDown(FldGrd)
        GenRep_Click(Nothing, Nothing)
    End Sub
    Private Sub FldTop_Click(sender As System.Object, e As System.EventArgs) Handles FldTop.Click
        GenDataGrid.MoveRowsToTop(FldGrd)
        GenRep_Click(Nothing, Nothing)
    End Sub
    Private Sub FldUpp_Click(sender As System.Object, e As System.EventArgs) Handles FldUpp.Click
        GenDataGrid.MoveRowsUp(FldGrd)
        GenRep_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' A checkbox cell stays dirty until the cell loses focus, so the edit is committed here first;
    ''' without that, GenRep_Click would still read the old checked state.
    ''' </summary>
    Private Sub FldGrd_CurrentCellDirtyStateChanged(sender As System.Object, e As System.EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged
        If FldGrd.IsCurrentCellDirty Then
            FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            GenRep_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds RepHdr and RepTbl from PntLst and the grid, then renders them; an empty group
    ''' blanks the browser and warns instead.
    ''' </summary>
    Private Sub GenRep_Click(sender As System.Object, e As System.EventArgs) Handles GenRep.Click
        Using myT As Transaction = ActDbs.TransactionManager.StartTransaction()
            If PntLst.Count > 0 Then
                Dim myAli As New Alignments.AlignInfo
                Dim myNam As SortedDictionary(Of String, Integer) = Points.NameIndex(PntLst)
                RepHdr = New Dictionary(Of String, String)
                RepHdr.Add("Drawing:", DwgFull(ActEdt))
                RepHdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))
                RepHdr.Add("Group:", GrpLst.Text)
                ' The alignment rows and the station and offset cells are used only while an
                ' alignment is picked; otherwise myAli stays a new, empty AlignInfo.
                If AliLst.SelectedIndex > -1 Then
                    RepHdr.Add("Alignment:", AliLst.Text.Replace("<none> | ", ""))
                    myAli = Alignments.GetInfo(AliLst.Text)
                End If
                RepTbl = New DataTable
                Dim myLst As New List(Of String)(New String() {"AliSta:", "AliNam:", "PntNum:", "PntDes:", "PntRaw:", "PntLat:", "PntLon:", "PntLay:"})
                For I As Integer = 0 To FldGrd.RowCount - 1
                    ' Only checked rows become columns, in grid order.
                    If FldGrd(1, I).Value = True Then
                        Dim myFld As String = FldGrd(0, I).Value
                        ' The column shows the Header cell text. DataTable column names must be
                        ' unique, so a header that an earlier checked row already uses gets the
                        ' column number added to its name, and the rows below fill the cells by
                        ' column position.
                        Dim myHdr As String = FldGrd(2, I).Value
                        ' For example, if a column named "Point" already exists and the table has
                        ' 3 columns, the new one is named "Point (4)", while its Caption keeps
                        ' "Point".
                        If RepTbl.Columns.Contains(myHdr) Then myHdr &= " (" & (RepTbl.Columns.Count + 1) & ")"
                        ' The keys in myLst and every extended "X:" field get string columns; the
                        ' rest (northing, easting, elevation and offset) get Double columns.
                        ' Station is a string because it is stored already formatted.
                        If myLst.Contains(myFld) Or myFld.StartsWith("X:") Then
                            RepTbl.Columns.Add(myHdr, GetType(String)).Caption = FldGrd(2, I).Value
                        Else
                            RepTbl.Columns.Add(myHdr, GetType(Double)).Caption = FldGrd(2, I).Value
                        End If
                    End If
                Next
                ' Rows follow the ascending key order of the sorted name index, and myK.Value
                ' gives the point's index in PntLst and in CnvPts.
                For Each myK As KeyValuePair(Of String, Integer) In myNam
                    Dim myPnt As SurveyPoint = PntLst.Item(myK.Value)
                    Dim myOK As Boolean = False
                    Dim myOfs As Double
                    Dim mySta As Double
                    Dim myRow As DataRow
                    ' AndAlso stops at the first false test, so StationOffset runs only with an
                    ' alignment picked, and the station and offset are used only when it returns
                    ' True and the absolute offset is within TolVal. A point 300 off the alignment
                    ' with TolVal at 250 gets blank alignment cells.
                    If AliLst.SelectedIndex > -1 AndAlso Alignments.StationOffset(myAli.HorOid, myPnt.Northing, myPnt.Easting, mySta, myOfs) AndAlso Math.Abs(myOfs) <= CDbl(TolVal.Value) Then
                        myOK = True
                    End If
                    ' The row is added empty, so any cell not set below stays DBNull.
                    myRow = RepTbl.Rows.Add()
                    ' The columns were added in the order of the checked rows.
                    Dim myCol As Integer = -1
                    For J As Integer = 0 To FldGrd.RowCount - 1
                        If FldGrd(1, J).Value = True Then
                            myCol += 1
                            Dim myFld As String = FldGrd(0, J).Value
                            ' The keys carry the trailing colon added in MainForm_Load.
                            Select Case myFld
                                Case "AliSta:"                  '  Active Alignment Station
                                    If myOK Then
                                        ' "0+00." plus one "0" per decimal from NumDec; with 2
                                        ' decimals the format is "0+00.00", and a station of
                                        ' 1234.567 shows as "12+34.57".
                                        myRow.Item(myCol) = mySta.ToString("0+00." & StrDup(ToInteger(NumDec.Text), "0"))
                                    End If
                                Case "AliOfs:"                  '  Active Alignment Offset
                                    If myOK Then
                                        myRow.Item(myCol) = myOfs
                                    End If
                                Case "AliNam:"                  '  Active Alignment Name
                                    If myOK Then
                                        myRow.Item(myCol) = AliLst.Text.Replace("<none> | ", "")
                                    End If
                                Case "PntNum:"                  '  Point Number
                                    myRow.Item(myCol) = myPnt.Point
                                Case "PntNor:"                  '  Point Northing
                                    myRow.Item(myCol) = myPnt.Northing
                                Case "PntEas:"                  '  Point Easting
                                    myRow.Item(myCol) = myPnt.Easting
                                Case "PntElv:"                  '  Point Elevation
                                    myRow.Item(myCol) = myPnt.Elevation
                                Case "PntRaw:"                  '  Point Raw Description
                                    myRow.Item(myCol) = myPnt.RawDescription
                                Case "PntDes:"                  '  Point Full Description
                                    myRow.Item(myCol) = myPnt.FullDescription
                                Case "PntLat:"                  '  Point Latitude
                                    ' CnvPts is empty when no coordinate system is assigned, so
                                    ' these cells stay blank rather than failing the index.
                                    If CnvPts.Count > 0 Then
                                        ' Y is passed as latitude and X as longitude, both with 2
                                        ' as the second argument.
                                        myRow.Item(myCol) = FmtLatitude(CnvPts(myK.Value).Y, 2)
                                    End If
                                Case "PntLon:"                  '  Point Longitude
                                    If CnvPts.Count > 0 Then
                                        myRow.Item(myCol) = FmtLongitude(CnvPts(myK.Value).X, 2)
                                    End If
                                Case "PntLay:"                  '  Point Layer
                                    myRow.Item(myCol) = myPnt.Layer
                                Case Else
                                    ' Extended values are looked up by the Header cell text, which
                                    ' starts out as the field name from
                                    ' GrpLst_SelectedIndexChanged; a point without that field
                                    ' leaves the cell blank.
                                    If myFld.StartsWith("X:") Then
                                        If myPnt.Extended.Count > 0 Then
                                            Dim myFtr As String = FldGrd(2, J).Value
                                            If myPnt.Extended.ContainsKey(myFtr) Then
                                                myRow.Item(myCol) = myPnt.Extended.Item(myFtr)
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    Next
                Next
                ' RepFtr is passed as it stands; no code here assigns it.
                ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
            Else
                WebWin.Navigate("about:blank")
                MsgBox("Group Contain No Points", MsgBoxStyle.Exclamation, Text)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Skipped while IsInit is set, because MainForm_Load sets GrpLst.Text; MainForm_Shown calls
    ''' this handler directly for the first load.
    ''' </summary>
    Private Sub GrpLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles GrpLst.SelectedIndexChanged
        If Not IsInit Then
            ' The loop walks backward so that RemoveAt does not shift rows it has not reached yet.
            ' Rows tagged "X" hold the previous group's extended fields.
            For R As Integer = FldGrd.Rows.Count - 1 To 0 Step -1
                If FldGrd.Rows(R).Tag = "X" Then
                    FldGrd.Rows.RemoveAt(R)
                End If
            Next
            Using myT As Transaction = ActDbs.TransactionManager.StartTransaction
                ' PntLst is replaced before CnvPts is rebuilt, so the two lists share point
                ' indexes.
                PntLst = Points.GetGroup(GrpLst.Text)
                If PointList.HasExtended(PntLst) Then
                    Dim myLst As List(Of String) = PointList.FieldList(PntLst, True)
                    For I As Integer = 0 To myLst.Count - 1
                        ' Keys take the form "X:" plus a four-digit index plus ":", so the eighth
                        ' field becomes "X:0007:"; each is added unchecked, with the field name as
                        ' its header.
                        Dim myIdx As Integer = FldGrd.Rows.Add("X:" & I.ToString("0000") & ":", False, myLst.Item(I))
                        FldGrd.Rows.Item(myIdx).Tag = "X"
                    Next
                End If
                If Project.SystemAssigned Then
                    ' CnvPts is filled only when Project.SystemAssigned is set; while it is empty,
                    ' the latitude and longitude cells are left blank. It holds one entry for each
                    ' point of PntLst, in the same order, so a row finds its point's entry by the
                    ' point's index.
                    CnvPts = Project.ToLatLon(PntLst.ConvertAll(Function(myP) myP.Location), False)
                End If
                myT.Commit()
            End Using
            ' Rebuilds the report for the new group after the transaction is committed.
            GenRep_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Asks for a new report title; the title is replaced and the report re-rendered only when
    ''' IsValid accepts the trimmed input.
    ''' </summary>
    Private Sub HdrTxt_Click(sender As System.Object, e As System.EventArgs) Handles HdrTxt.Click
        Dim myHdr As String = ""
        myHdr += "Enter the text contents to use for the report title.  To create a new line use the html <br> tag, here is a three line example." & vbCrLf & vbCrLf
        myHdr += "ABC Inc.<br>123 Main<br>Anytown, DC 12345"
        Dim myNew As String = InputBox(myHdr, Text, RepTit).Trim
        If IsValid(myNew) Then
            RepTit = myNew
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub
    ''' <summary>
    ''' Escape closes the form; this needs KeyPreview, which MainForm_Load sets.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Saves the splitter width, tolerance, title and field rows. Extended "X" rows are skipped
    ''' because they depend on the group and are rebuilt when a group loads.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)
        RegPutValue("MapWorks", ObjKey, "TolVal", TolVal.Value)
        RegPutValue("MapWorks", ObjKey, "RepTit", RepTit)
        Dim myIdx As Integer = 0
        For I As Integer = 0 To FldGrd.RowCount - 1
            If FldGrd.Rows(I).Tag <> "X" Then
                Dim myFld As String = "Fld" & Format(myIdx, "000")
                ' Each value is key without colon, flag and header, joined by "¦". CInt(True) is
                ' -1, so Math.Abs turns a checked row into 1; a checked "PntNum:" row headed
                ' "Point" saves as "PntNum¦1¦Point".
                Dim myDat As String = FldGrd(0, I).Value.ToString.Replace(":", "") & "¦" & Math.Abs(CInt(FldGrd(1, I).Value)) & "¦" & FldGrd(2, I).Value
                RegPutValue("MapWorks", ObjKey, myFld, myDat)
                myIdx += 1
            End If
        Next
        ' FldCnt tells MainForm_Load how many Fld entries to read back.
        RegPutValue("MapWorks", ObjKey, "FldCnt", myIdx)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then
            SetDark(Me, AppUseBlu)
        End If
        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If
        For Each myF As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
            HtmFnt.Items.Add(myF.Name)
        Next
        VerSpl.SplitterDistance = RegGetValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)
        TolVal.Value = RegGetValue("MapWorks", ObjKey, "TolVal", 250)
        RepTit = RegGetValue("MapWorks", ObjKey, "RepTit", "Point Report")
        Using myT As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Saved fields go into myFld before the defaults, so a saved entry wins over the
            ' default for the same key, and defaults fill in only keys that were never saved.
            Dim myFld As New Dictionary(Of String, String)
            Dim myCnt As Integer = RegGetValue("MapWorks", ObjKey, "FldCnt", 0)
            For I As Integer = 0 To myCnt - 1
                Dim myDat As String = RegGetValue("MapWorks", ObjKey, "Fld" & Format(I, "000"), "")
                Dim myLst As New List(Of String)(myDat.Split("¦"))
                myFld.Add(myLst(0), myLst(1) & "¦" & myLst(2))
            Next
            Dim myAli As List(Of String) = Alignments.GetList()
            ' With no alignments, the alignment and tolerance controls are disabled, so AliLst
            ' never gets a selection.
            If myAli.Count > 0 Then
                AliLst.Items.AddRange(myAli.ToArray())
            Else
                AliLbl.Enabled = False
                AliLst.Enabled = False
                TolLbl.Enabled = False
                TolVal.Enabled = False
            End If
            Dim myDef As New List(Of String)
            myDef.Add("PntNum¦1¦Point")
            myDef.Add("PntNor¦1¦Northing")
            myDef.Add("PntEas¦1¦Easting")
            myDef.Add("PntElv¦1¦Elevation")
            myDef.Add("PntDes¦1¦Description")
            myDef.Add("PntRaw¦0¦Raw Description")
            myDef.Add("PntLat¦0¦Latitude")
            myDef.Add("PntLon¦0¦Longitude")
            myDef.Add("PntLay¦0¦Layer")
            myDef.Add("AliSta¦0¦Station")
            myDef.Add("AliOfs¦0¦Offset")
            myDef.Add("AliNam¦0¦Alignment")
            For Each myStr As String In myDef
                Dim myLst As New List(Of String)(myStr.Split("¦"))
                If Not myFld.ContainsKey(myLst(0)) Then
                    myFld.Add(myLst(0), myLst(1) & "¦" & myLst(2))
                End If
            Next
            For Each myKvp As KeyValuePair(Of String, String) In myFld
                Dim myVal As New List(Of String)(myKvp.Value.Split("¦"))
                ' The colon is added back to match the Select Case keys in GenRep_Click, and CBool
                ' turns the saved "1" or "0" into the checkbox state.
                FldGrd.Rows.Add(myKvp.Key & ":", CBool(myVal.Item(0)), myVal.Item(1))
            Next
            GrpLst.Items.AddRange(Points.GroupNames().ToArray)
        End Using
        HtmBdr.Checked = ReportBorder(WebWin)
        HtmFnt.Text = ReportFont(WebWin)
        ' Sizes are stored from 1, so a saved size of 3 selects index 2;
        ' HtmSiz_SelectedIndexChanged sends back the first character of the item text.
        HtmSiz.SelectedIndex = ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = ReportPadding(WebWin)
        NumDec.SelectedIndex = ReportDecimals(WebWin)
        UseCom.Checked = ReportCommas(WebWin)
        ' Raises GrpLst_SelectedIndexChanged while IsInit is still True, so nothing loads here.
        GrpLst.Text = "_All Points"
        Me.KeyPreview = True
        IsInit = False
    End Sub
    ''' <summary>
    ''' DoEvents lets pending window messages run so the form paints before the first group loads.
    ''' Clearing CurrentCell afterwards leaves no grid cell selected.
    ''' </summary>
    Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        DoEvents()
        GrpLst_SelectedIndexChanged(Nothing, Nothing)
        FldGrd.CurrentCell = Nothing
    End Sub
    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TbrBro_Click(sender As Object, e As System.EventArgs) Handles TbrBro.Click
        SendToBrowser(WebWin)
    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As System.EventArgs) Handles TbrCpy.Click
        SendToClipboard(WebWin)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As System.EventArgs) Handles TbrExl.Click
        SendToExcel(WebWin)
    End Sub
    Private Sub TbrExp_Click(sender As Object, e As System.EventArgs) Handles TbrExp.Click
        ' Exports the table from the last GenRep_Click, not the rendered HTML.
        Using mySfd As New SaveFileDialog
            mySfd.Filter = "All Supported Formats|*.csv;*.dbf;*.xml" & _
                    "|Comma Separated Values File (*.csv)|*.csv" & _
                    "|dBase III Database (*.dbf)|*.dbf" & _
                    "|Extensible Markup Language (*.xml)|*.xml"
            mySfd.Title = "Specify Output File"
            If mySfd.ShowDialog = DialogResult.OK Then
                ' FilterIndex counts from 1 and entry 1 is "All Supported Formats", which takes the
                ' format from the extension given (CSV for any other).
                Dim myIdx As Integer = mySfd.FilterIndex
                ' IndexOf gives 0 for ".dbf" and 1 for ".xml", and +3 maps them to filter entries
                ' 3 and 4; any other extension gives -1, so 2.
                If myIdx = 1 Then myIdx = Array.IndexOf({".dbf", ".xml"}, IO.Path.GetExtension(mySfd.FileName).ToLower) + 3
                Select Case myIdx
                    Case 2
                        GenDataTable.SaveCSV(RepTbl, mySfd.FileName)
                    Case 3
                        GenDataTable.SaveDBF(RepTbl, mySfd.FileName)
                    Case 4
                        GenDataTable.SaveXML(RepTbl, mySfd.FileName)
                End Select
            End If
        End Using
    End Sub
    Private Sub TbrSav_Click(sender As Object, e As System.EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub
    Private Sub TbrMtx_Click(sender As Object, e As System.EventArgs) Handles TbrMtx.Click
        SendToMtext(WebWin)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As System.EventArgs) Handles TbrWrd.Click
        SendToWord(WebWin)
    End Sub
    ''' <summary>
    ''' The formatting handlers save the setting through the library and re-render the existing
    ''' RepTbl without rebuilding it.
    ''' </summary>
    Private Sub HtmBdr_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles HtmBdr.CheckedChanged
        If Not IsInit Then
            SetReportBorder(WebWin, HtmBdr.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub
    Private Sub HtmFnt_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged
        If Not IsInit Then
            SetReportFont(WebWin, HtmFnt.Text)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub
    Private Sub HtmPad_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles HtmPad.SelectedIndexChanged
        If Not IsInit Then
            SetReportPadding(WebWin, HtmPad.Text)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub
    Private Sub HtmSiz_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged
        If Not IsInit Then
            SetReportSize(WebWin, HtmSiz.Text.Substring(0, 1))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub
    ''' <summary>
    ''' The decimal count also shapes the station strings built in GenRep_Click, so this rebuilds
    ''' the table rather than only re-rendering it.
    ''' </summary>
    Private Sub NumDec_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If Not IsInit Then
            SetReportDecimals(WebWin, NumDec.Text)
            GenRep.PerformClick()
        End If
    End Sub
    Private Sub UseCom_CheckedChanged(sender As Object, e As System.EventArgs) Handles UseCom.CheckedChanged
        If Not IsInit Then
            SetReportCommas(WebWin, UseCom.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub
End Class
