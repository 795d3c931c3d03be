' Builds an HTML report for the AutoCAD objects the user selects. Each point is listed in the
' drawing's coordinate system and again after conversion to an alternate system, and the report is
' shown in an embedded browser. SelObj_Click fills the object list and calls GenRep_Click.
' GenRep_Click reads the two system records that MainForm_Shown loads, converts each point with a
' ProjectX, and writes rows through CommonHead and CommonPoint, which both rely on the HTML
' fragments cached at the start of the report. Each formatting control saves its setting through
' SupExtWebBrowser and rebuilds the report, and the title, elevation and DMS choices are saved to
' the registry when the form closes.
Imports System
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.Windows.Forms
Imports Projections.Framework
Imports CADApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' Dialog that creates the alternate coordinate report and exports it in several ways.
''' </summary>
Public Class PrjAltList

#Region "Private Members"
    '
    ' Control initialization/~clearing
    Private IsInit As Boolean = True
    '
    ' Global programatic vars
    Private TitStr As String = ""
    ''' <summary>
    ''' Coordinate system records for the drawing and the alternate system, set in MainForm_Shown;
    ''' GenRep_Click reads their codes, system type and units.
    ''' </summary>
    Private DwgDet As Project.PrjDatRec = Nothing
    Private AltDet As Project.PrjDatRec = Nothing
    ''' <summary>
    ''' Objects from the last selection, kept in selection order between reports so any settings
    ''' change can rebuild the report from the same set.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Registry subkey and help topic for this dialog.
    ''' </summary>
    Private ObjKey As String = "PrjAltLst"
    ' 
    ' Shared HTML strings (to reduce object disposal overhead)
    Private HdrOne, HdrTwo As String
    Private HdrPre, HdrSuf As String
    ''' <summary>
    ''' Column header captions for the two coordinate systems, rebuilt on each report so they follow
    ''' the system type and units.
    ''' </summary>
    Private NorOne, EasOne, ElvOne, NorTwo, EasTwo, ElvTwo As String
    ''' <summary>
    ''' Numeric format for non-geographic values, e.g. "N3" gives 1,234.568 and "F3" gives 1234.568.
    ''' </summary>
    Private FmtStr As String
    Private TxtPre, TxtRgt, TxtSuf As String
#End Region

#Region "Object Processing"
    '
    ' Define a holding structure for processing selection data sets
    Private Structure NodeRecord
        ''' <summary>
        ''' One row in the single node table: the source object, its label, its drawing point and
        ''' its converted point.
        ''' </summary>
        Public ObjOid As ObjectId
        Public LabStr As String
        Public CrdPnt As Point3d
        Public AltPnt As Point3d
        Public TypStr As String
    End Structure
    '
    ' Generate the report
    Private Sub GenRep_Click(sender As System.Object, e As System.EventArgs) Handles GenRep.Click
        ' Nothing is generated until something has been selected, so the handlers that fire while
        ' the form is loading build no report.
        If OidLst.Count > 0 Then
            ' Cache any display settings
            HdrOne = DwgDet.AutCod & " (" & DwgDet.EpsCod & ")"
            HdrTwo = AltDet.AutCod & " (" & AltDet.EpsCod & ")"
            NorOne = IIf(DwgDet.SysTyp = "P", "Northing", "Latitude")
            EasOne = IIf(DwgDet.SysTyp = "P", "Easting", "Longitude")
            ' Only the first letter of the unit name goes in the caption, e.g. a unit named Feet
            ' gives "Elev(F)".
            ElvOne = "Elev(" & SupExtUnits.UnitName(DwgDet.UniVal).Substring(0, 1) & ")"
            NorTwo = IIf(AltDet.SysTyp = "P", "Northing", "Latitude")
            EasTwo = IIf(AltDet.SysTyp = "P", "Easting", "Longitude")
            ElvTwo = "Elev(" & SupExtUnits.UnitName(AltDet.UniVal).Substring(0, 1) & ")"
            Dim NumOne As Integer = IIf(ElvTog.Checked, 3, 2)
            Dim NumTwo As Integer = IIf(ElvTog.Checked, 3, 2)
            ' Column count of a vertex table: one label column plus two or three columns per
            ' system, e.g. 1+3+3=7 with elevation shown.
            Dim NumFul As Integer = IIf(ElvTog.Checked, 7, 5)
            ' NumDec holds the decimal count, so with commas on and NumDec "2" the format is "N2".
            FmtStr = IIf(UseCom.Checked, "N", "F") & NumDec.Text
            '
            ' Start the transaction
            Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' 
                ' Get the file name
                Dim WebPth As String, WebNam As String
                ' Fixed temp file name, so each new report overwrites the previous one before it
                ' is loaded into the browser.
                WebNam = Path.GetTempPath() & "tempfile.htm"
                WebPth = CADApp.GetSystemVariable("DWGPREFIX") & CADApp.GetSystemVariable("DWGNAME")
                ' 
                ' Cache html that applies to all cells
                Dim HmlPre As String = "<font face='" & HtmFnt.Text & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>"
                Dim HmlSuf As String = "</font>"
                HdrPre = "<th bgcolor='F0F0F0'>" & HmlPre & "&nbsp;"
                HdrSuf = "&nbsp;" & HmlSuf & "</th>"
                TxtPre = "<td>" & HmlPre & "&nbsp;"
                TxtRgt = "<td align='right'>" & HmlPre & "&nbsp;"
                TxtSuf = "&nbsp;" & HmlSuf & "</td>"
                '
                ' Start the table
                Dim StrBld As New StringBuilder(100000)
                StrBld.Append("<html><body>")
                StrBld.Append("<title>" & System.Security.SecurityElement.Escape(WebPth) & "</title>")
                StrBld.Append("<div align='center'>")
                ' TitStr is not escaped, so the <br> tags that HdrTxt_Click suggests are kept as
                ' line breaks.
                StrBld.Append(HmlPre & "<h3>" & TitStr & "</h3>" & HmlSuf)
                StrBld.Append(HmlPre & "<b>" & System.Security.SecurityElement.Escape(WebPth) & "</b>" & HmlSuf & "<br>")
                StrBld.Append(HmlPre & Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & HmlSuf & "<br>")
                StrBld.Append("<br>")
                ' 
                ' Create a projection
                OidLst.Reverse()
                Using Prj As New ProjectX(DwgDet.AutCod, AltDet.AutCod)
                    '
                    ' Generate a node list
                    Dim NodLst As New List(Of NodeRecord)
                    ' Copy of the reversed list, used later to restore OidLst after single node
                    ' objects are removed from it below.
                    Dim TmpLst As New List(Of ObjectId)(OidLst)
                    For Each TmpOid As ObjectId In OidLst
                        Dim TmpEnt As Entity = TmpOid.GetObject(OpenMode.ForRead)
                        Dim TmpPnt As List(Of Point3d) = SupExtEntity.Points(TmpEnt, 0)
                        ' Only objects with exactly one point go into the single node table; all
                        ' others are left for the vertex tables.
                        If TmpPnt.Count = 1 Then
                            Dim WldPnt As Point3d = TmpPnt(0)
                            Dim TmpStr As String = ""
                            If TypeOf TmpEnt Is BlockReference Then
                                Dim TmpBlk As BlockReference = TmpEnt
                                Dim TmpAtt As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(TmpBlk)
                                ' A block label is read only when the block has exactly one
                                ' attribute; otherwise it stays empty.
                                If TmpAtt.Count = 1 Then
                                    TmpStr = TmpAtt.Item(SupExtDictionary.KeyList(TmpAtt)(0))
                                End If
                            Else
                                TmpStr = SupExtEntity.GetText(TmpEnt, False)
                            End If
                            Dim TmpRec As New NodeRecord
                            TmpRec.LabStr = TmpStr
                            TmpRec.CrdPnt = WldPnt
                            ' The converted point is read back from WldPnt, so the drawing point
                            ' must be stored before this call.
                            Prj.TransformPoint(WldPnt)
                            TmpRec.AltPnt = WldPnt
                            TmpRec.ObjOid = TmpOid
                            TmpRec.TypStr = TmpEnt.GetType.ToString
                            NodLst.Add(TmpRec)
                        End If
                    Next
                    '
                    ' Output node entity items
                    If NodLst.Count > 0 Then
                        ' CInt(True) is -1 in VB, so Math.Abs gives border 1 or 0. Characters
                        ' three and four of HtmSiz's text, trimmed, give the point size, so that
                        ' text must be at least five characters long.
                        StrBld.Append("<table cellpadding='" & HtmPad.Text & "' style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBdr.Checked)) & "' bordercolor='#000000' style='font-family: " & HtmFnt.Text & "; font-size: " & HtmSiz.Text.Substring(3, 2).Trim & "pt'>")
                        ' One extra column beyond NumFul for the ObjectId column in this table.
                        StrBld.Append("<tr><td bgcolor='#A0A0A0' colspan='" & NumFul + 1 & "'><b>&nbsp;Single Node Objects</b></td></tr>")
                        ' The trailing blank cell sits above the ObjectId column and keeps the
                        ' header row aligned.
                        StrBld.Append("<tr><td bgcolor='#C8C8C8'>&nbsp;</td><td bgcolor='#C8C8C8' align='center' colspan='" & NumOne & "'><b>" & HdrOne & "</b></td><td bgcolor='#C8C8C8' align='center' colspan='" & NumTwo & "'><b>" & HdrTwo & "</b></td><td bgcolor='#C8C8C8'>&nbsp;</td></tr>")
                        StrBld.Append("<tr>")
                        StrBld.Append(HdrPre & "Label" & HdrSuf)
                        CommonHead(StrBld)
                        StrBld.Append(HdrPre & "ObjectId" & HdrSuf)
                        StrBld.Append("</tr>")
                        For Each TmpNod As NodeRecord In NodLst
                            StrBld.Append("<tr>")
                            StrBld.Append(TxtRgt & System.Security.SecurityElement.Escape(TmpNod.LabStr) & TxtSuf)
                            CommonPoint(StrBld, TmpNod.CrdPnt, TmpNod.AltPnt)
                            ' The handle is shown in decimal and then in hex, e.g. 255(FF).
                            StrBld.Append(TxtPre & TmpNod.ObjOid.Handle.Value & "(" & TmpNod.ObjOid.Handle.Value.ToString("X") & ")" & TxtSuf)
                            StrBld.Append("</tr>")
                            ' Removing listed objects leaves only the multi-point objects for the
                            ' section below.
                            OidLst.Remove(TmpNod.ObjOid)
                        Next
                        StrBld.Append("</table>")
                        StrBld.Append("<br>")
                    End If
                    '
                    ' Output any remaining entities
                    If OidLst.Count > 0 Then
                        Dim IdxInt As Integer = 0
                        For Each TmpOid As ObjectId In OidLst
                            Dim TmpEnt As Entity = TmpOid.GetObject(OpenMode.ForRead)
                            ' SupExtPoint3d.Closed gives the vertex list. Objects with no points
                            ' get no table but are still counted in IdxInt.
                            Dim TmpPnt As List(Of Point3d) = SupExtPoint3d.Closed(SupExtEntity.Points(TmpEnt, 0), False, 0.00000001)
                            Dim TmpTxt As String = SupExtEntity.GetText(TmpEnt, False)
                            If TmpPnt.Count > 0 Then
                                ' Converted copy; TmpPnt keeps the drawing coordinates, and the
                                ' two lists are paired by index when rows are written.
                                Dim WldPnt As New List(Of Point3d)(TmpPnt)
                                Prj.TransformList(WldPnt)
                                StrBld.Append("<table cellpadding='" & HtmPad.Text & "' style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBdr.Checked)) & "' bordercolor='#000000' style='font-family: " & HtmFnt.Text & "; font-size: " & HtmSiz.Text.Substring(3, 2).Trim & "pt'>")
                                StrBld.Append("<tr><td bgcolor='#A0A0A0' colspan='" & NumFul & "'><b>&nbsp;" & GenStrings.SplitLast(TmpEnt.GetType.ToString, "") & "  " & TmpOid.Handle.Value & "(" & TmpOid.Handle.Value.ToString("X") & ")</b></td></tr>")
                                StrBld.Append("<tr><td bgcolor='#C8C8C8'>&nbsp;</td><td bgcolor='#C8C8C8' align='center' colspan='" & NumOne & "'><b>" & HdrOne & "</b></td><td bgcolor='#C8C8C8' align='center' colspan='" & NumTwo & "'><b>" & HdrTwo & "</b></td></tr>")
                                StrBld.Append("<tr>")
                                StrBld.Append(HdrPre & "Vertex" & HdrSuf)
                                CommonHead(StrBld)
                                StrBld.Append("</tr>")
                                Dim PntNum As Integer = 1
                                For Each VtxPnt As Point3d In TmpPnt
                                    StrBld.Append("<tr>")
                                    StrBld.Append(TxtRgt & PntNum.ToString & TxtSuf)
                                    CommonPoint(StrBld, VtxPnt, WldPnt(PntNum - 1))
                                    StrBld.Append("</tr>")
                                    PntNum += 1
                                Next
                                StrBld.Append("</table>")
                            End If
                            IdxInt += 1
                            ' A <br> goes only between objects, not after the last one.
                            If IdxInt < OidLst.Count Then StrBld.Append("<br>")
                        Next
                    End If
                    '
                    ' Reset data backing store
                    OidLst.Clear()
                    OidLst.AddRange(TmpLst)
                    OidLst.Reverse()
                End Using
                '
                ' Export the file
                StrBld.Append("</div></body></html>")
                ' Encoding.Default writes the file in the system ANSI code page, and False
                ' overwrites any existing file.
                Using HtmStr As New System.IO.StreamWriter(WebNam, False, System.Text.Encoding.Default)
                    HtmStr.Write(StrBld.ToString)
                    HtmStr.Close()
                End Using
                ' Navigate returns before the page has loaded, so messages are pumped until IsBusy
                ' clears. A browser with no document (Mono's, which has no engine) never finishes;
                ' .NET's is not busy then. The copy and send buttons read the report kept here.
                SupExtWebBrowser.ReportKeep(WebWin, StrBld.ToString)
                WebWin.SuspendLayout()
                WebWin.Navigate(WebNam)
                While WebWin.IsBusy AndAlso WebWin.Document IsNot Nothing
                    GenSystem.DoEvents()
                End While
                WebWin.ResumeLayout()
                ' 
                ' Terminate the transaction
                Trn.Commit()
            End Using
        End If
    End Sub

    '
    ' Select Objects
    Private Sub SelObj_Click(sender As System.Object, e As System.EventArgs) Handles SelObj.Click
        ' The form is hidden so the user can pick objects in the drawing, and FormShow below runs
        ' whether or not the selection succeeds.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim PmtRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
        If PmtRes.Status = PromptStatus.OK Then
            ' A new selection replaces the old one; a cancelled prompt leaves the old list and
            ' report unchanged.
            OidLst = New List(Of ObjectId)(PmtRes.Value.GetObjectIds)
            StaLab.Text = "(" & OidLst.Count.ToString & ") Objects Selected"
            GenRep_Click(Nothing, Nothing)
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
#End Region

#Region "Common Functions"
    ''' <summary>
    ''' Writes the coordinate header cells in the same order as CommonPoint writes values:
    ''' north/latitude, east/longitude, then elevation if shown, first for the drawing and then for
    ''' the alternate system.
    ''' </summary>
    Private Sub CommonHead(ByVal StrBld As System.Text.StringBuilder)
        StrBld.Append(HdrPre & NorOne & HdrSuf)
        StrBld.Append(HdrPre & EasOne & HdrSuf)
        If ElvTog.Checked Then StrBld.Append(HdrPre & ElvOne & HdrSuf)
        StrBld.Append(HdrPre & NorTwo & HdrSuf)
        StrBld.Append(HdrPre & EasTwo & HdrSuf)
        If ElvTog.Checked Then StrBld.Append(HdrPre & ElvTwo & HdrSuf)
    End Sub
    ''' <summary>
    ''' Writes one row of coordinate cells. Y is written before X, so northing or latitude comes
    ''' first. The drawing values always use FmtStr; the alternate values depend on its system type.
    ''' </summary>
    Private Sub CommonPoint(ByVal StrBld As System.Text.StringBuilder, ByVal WldPnt As Point3d, ByVal GeoPnt As Point3d)
        StrBld.Append(TxtRgt & WldPnt.Y.ToString(FmtStr) & TxtSuf)
        StrBld.Append(TxtRgt & WldPnt.X.ToString(FmtStr) & TxtSuf)
        If ElvTog.Checked Then StrBld.Append(TxtRgt & WldPnt.Z.ToString(FmtStr) & TxtSuf)
        ' A geographic alternate system ignores FmtStr: decimal degrees use fixed 8 places, and
        ' DMS uses the decimal count from NumDec.
        If AltDet.SysTyp = "G" And DegDms.Checked = False Then
            StrBld.Append(TxtRgt & GeoPnt.Y.ToString("0.00000000") & TxtSuf)
            StrBld.Append(TxtRgt & GeoPnt.X.ToString("0.00000000") & TxtSuf)
        ElseIf AltDet.SysTyp = "G" And DegDms.Checked = True Then
            StrBld.Append(TxtPre & GenFormat.FmtLatitude(GeoPnt.Y, GenStrings.ToInteger(NumDec.Text)) & TxtSuf)
            StrBld.Append(TxtPre & GenFormat.FmtLongitude(GeoPnt.X, GenStrings.ToInteger(NumDec.Text)) & TxtSuf)
        Else
            StrBld.Append(TxtRgt & GeoPnt.Y.ToString(FmtStr) & TxtSuf)
            StrBld.Append(TxtRgt & GeoPnt.X.ToString(FmtStr) & TxtSuf)
        End If
        If ElvTog.Checked Then
            StrBld.Append(TxtRgt & GeoPnt.Z.ToString(FmtStr) & TxtSuf)
        End If
    End Sub
#End Region

#Region "Form Control"
    '
    Private Sub MainForm_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    '
    ' Finish processing
    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only these three settings are saved on close; the font, size, padding, decimal and comma
        ' settings are saved by their handlers as soon as they change.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "RepTit", TitStr)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ElvTog", ElvTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DegDms", DegDms.Checked)
    End Sub
    '
    ' Initialize control
    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' 
        ' Setup the look & feel
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text
        For Each FntFam As FontFamily In FontFamily.Families
            HtmFnt.Items.Add(FntFam.Name)
        Next FntFam
        ' Setting these boxes during Load can fire their change handlers; DegDms then triggers
        ' GenRep, which does nothing because no objects are selected yet.
        ElvTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ElvTog", False)
        DegDms.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DegDms", False)
        TitStr = GenRegistry.RegGetValue("MapWorks", ObjKey, "RepTit", "Alternate Coordinate Report")
        HtmBdr.Checked = SupExtWebBrowser.ReportBorder(WebWin)
        HtmFnt.Text = SupExtWebBrowser.ReportFont(WebWin)
        ' The stored size and padding values start at 1 while the list index starts at 0, so one
        ' is subtracted.
        HtmSiz.SelectedIndex = SupExtWebBrowser.ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = SupExtWebBrowser.ReportPadding(WebWin) - 1
        ' The stored decimal count is used directly as the index, so list item n must hold n
        ' decimals.
        NumDec.SelectedIndex = SupExtWebBrowser.ReportDecimals(WebWin)
        UseCom.Checked = SupExtWebBrowser.ReportCommas(WebWin)
        TopBar.Focus()
        ' From here on the formatting handlers save their settings and rebuild the report.
        IsInit = False
    End Sub
    '
    ' Initialize defaults
    Private Sub MainForm_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim DwgCod As String = Project.DwgCodeGet
            ' The alternate system code is read from the "PrjAltCrd" key, not from this dialog's
            ' own key, and defaults to AppSupport.AppAltSys.
            Dim AltCod As String = GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "AltSys", AppSupport.AppAltSys)
            DwgDet = Project.SystemDetails(DwgCod)
            AltDet = Project.SystemDetails(AltCod)
            Trn.Commit()
        End Using
        Me.KeyPreview = True
        GenSystem.DoEvents()
    End Sub

    Private Sub DegDms_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles DegDms.CheckedChanged
        ' PerformClick runs GenRep_Click without checking IsInit, which is harmless before a
        ' selection because OidLst is still empty.
        GenRep.PerformClick()
    End Sub
    '
    ' Toggle elevation
    Private Sub ElvTog_Click(ByVal sender As System.Object, e As System.EventArgs) Handles ElvTog.Click
        GenRep.PerformClick()
    End Sub
    '
    ' Get help on the current topic
    Private Sub ShoHlp_Click(ByVal sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    '
    ' Redirect to browser
    Private Sub TbrBro_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrBro.Click
        SupExtWebBrowser.SendToBrowser(WebWin)
    End Sub
    '
    ' Copy to clipboard
    Private Sub TbrCpy_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub
    '
    ' Export spreadsheet
    Private Sub TbrExl_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub
    '
    ' Export file
    Private Sub TbrSav_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub
    '
    ' Export to model space
    Private Sub TbrMtx_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrMtx.Click
        SupExtWebBrowser.SendToMtext(WebWin)
    End Sub
    '
    ' Export word document
    Private Sub TbrWrd_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub
    '
    ' Table formatting
    Private Sub HtmBdr_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles HtmBdr.CheckedChanged
        If IsInit = False Then
            SupExtWebBrowser.SetReportBorder(WebWin, HtmBdr.Checked)
            ' Every table setting saves its value before rebuilding, so the next report and the
            ' next time the form opens both use it.
            GenRep_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub HdrTxt_Click(sender As Object, e As System.EventArgs) Handles HdrTxt.Click
        Dim RtnStr As String
        Dim PmtStr As String = ""
        PmtStr += "Enter the text contents to use for the report title.  To create a new line use the html <br> tag, here is a three line example." + vbCrLf + vbCrLf
        PmtStr += "ABC Inc.<br>123 Main<br>Anytown, DC 12345"
        ' The current title is offered as the default, and the reply is trimmed.
        RtnStr = InputBox(PmtStr, Text, TitStr).Trim
        ' An empty or cancelled reply keeps the existing title, and the report is only rebuilt
        ' when the title changes.
        If GenStrings.IsValid(RtnStr) Then
            TitStr = RtnStr
            GenRep_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub NumDec_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If IsInit = False Then
            SupExtWebBrowser.SetReportDecimals(WebWin, NumDec.Text)
            GenRep_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub UseCom_CheckedChanged(sender As Object, e As System.EventArgs) Handles UseCom.CheckedChanged
        If IsInit = False Then
            SupExtWebBrowser.SetReportCommas(WebWin, UseCom.Checked)
            GenRep_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub HtmFnt_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged
        If IsInit = False Then
            SupExtWebBrowser.SetReportFont(WebWin, HtmFnt.Text)
            GenRep_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub HtmSiz_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged
        If IsInit = False Then
            ' Only the first character of the size text is saved, which matches the HTML size that
            ' GenRep_Click reads.
            SupExtWebBrowser.SetReportSize(WebWin, HtmSiz.Text.Substring(0, 1))
            GenRep_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub HtmPad_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles HtmPad.SelectedIndexChanged
        If IsInit = False Then
            SupExtWebBrowser.SetReportPadding(WebWin, HtmPad.Text)
            GenRep_Click(Nothing, Nothing)
        End If
    End Sub
#End Region

End Class
