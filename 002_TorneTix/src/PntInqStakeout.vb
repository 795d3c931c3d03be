' Builds a stakeout report: each point in a chosen point group is measured from an occupied point,
' with the angle taken from a backsight point, and an alignment station and offset can be added.
' GenRep_Click reads the occupy and backsight points and the group inside one transaction. It
' makes a header dictionary and a DataTable whose columns, in order, come from the enabled rows of
' FldGrd. It then fills one row per point and passes the result to
' SupExtWebBrowser.ReportGenerate, which renders it into WebWin. Field order, toggles and headers,
' the splitter and the tolerance are saved to the registry on close and restored on load. The
' formatting handlers re-render the cached report fields without computing them again.
Imports DotNetSupp

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System.Math

Public Class PntInqStakeout
    ''' <summary>
    ''' Starts True so that handlers fired while MainForm_Load fills GrpLst, HtmFnt, HtmSiz, HtmPad,
    ''' NumDec and the check boxes don't build or re-render a report. Load sets it False as its last
    ''' step.
    ''' </summary>
    Private IsInit As Boolean = True
    'Reports
    Private RepTit As String = "" 'Report Title
    ''' <summary>
    ''' The title, header, table and footer are kept as fields so the Htm*, NumDec and UseCom
    ''' handlers can call ReportGenerate again with new formatting without recomputing anything.
    ''' </summary>
    Private RepHdr As Dictionary(Of String, String) 'Key = Header, Value = Value
    Private RepTbl As DataTable 'Report Data
    Private RepFtr As Dictionary(Of String, String) 'Key = Footer, Value = Value
    ''' <summary>
    ''' Used both as the registry subkey under "MapWorks" for every saved setting and as the help
    ''' topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PntInqStk"

    ''' <summary>
    ''' Hides the form so the user can pick in the drawing. BakNam changes only when a valid point
    ''' object was picked, and the report is not rebuilt here.
    ''' </summary>
    Private Sub BakPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BakPik.Click
        FormHide(ActEdt(), Me, False)
        Dim PntBas As Points.PickPoint
        Dim PntPik As Point3d
        ' The transaction is committed whether or not a point was picked.
        Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
            PntBas = Points.SelectPoint("DS> Point:", PntPik)
            'Display Result
            If PntBas.PntOid.IsValid Then
                BakNam.Text = PntBas.PntNam
            End If
            TrnAct.Commit()
        End Using
        FormShow(ActEdt(), Me, False)
    End Sub

    ''' <summary>
    ''' The grid row order sets the report column order, so each move button rebuilds the report
    ''' right after reordering. GenRep_Click ignores its sender and event arguments, so Nothing is
    ''' passed.
    ''' </summary>
    Private Sub FldBot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldBot.Click
        GenDataGrid.MoveRowsToBottom(FldGrd)
        GenRep_Click(Nothing, Nothing)
    End Sub

    Private Sub FldDnn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldDnn.Click
        GenDataGrid.MoveRowsDown(FldGrd)
        GenRep_Click(Nothing, Nothing)
    End Sub

    Private Sub FldTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldTop.Click
        GenDataGrid.MoveRowsToTop(FldGrd)
        GenRep_Click(Nothing, Nothing)
    End Sub

    Private Sub FldUpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldUpp.Click
        GenDataGrid.MoveRowsUp(FldGrd)
        GenRep_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' A DataGridView check box edit stays uncommitted until the cell loses focus. Committing it
    ''' here makes a toggle or header edit change the report straight away.
    ''' </summary>
    Private Sub FldGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged
        If FldGrd.IsCurrentCellDirty Then
            FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            GenRep_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Runs only when both point names are non-empty. The occupy and backsight points and the group
    ''' points are all read in one transaction, and nothing is written to the drawing.
    ''' </summary>
    Private Sub GenRep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GenRep.Click
        If GenStrings.IsValid(OccNam.Text) And GenStrings.IsValid(BakNam.Text) Then
            Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
                '======================================================
                Dim PntOcc As SurveyPoint = Points.GetPoint(OccNam.Text)
                Dim PntBak As SurveyPoint = Points.GetPoint(BakNam.Text)
                ' If either name doesn't resolve to a valid point, only a message is shown and
                ' WebWin keeps its previous content.
                If PntOcc.IsValid AndAlso PntBak.IsValid Then
                    ' An empty group clears WebWin to a blank page before warning, so no stale
                    ' report stays visible.
                    Dim ColPnt As List(Of SurveyPoint) = Points.GetGroup(GrpLst.Text)
                    If ColPnt.Count > 0 Then
                        Dim ColStk As New Alignments.AlignInfo
                        Dim RadBas As Double = Azimuth(PntOcc.Location, PntBak.Location)
                        Dim DicOrd As SortedDictionary(Of String, Integer) 'Key=PntNam, Val=Ind
                        ' DicOrd maps each point name to its index in ColPnt. Enumerating the
                        ' sorted dictionary puts rows in string order by name, so "10" comes
                        ' before "9".
                        DicOrd = Points.NameIndex(ColPnt)
                        '======================================================
                        RepHdr = New Dictionary(Of String, String)
                        RepHdr.Add("Drawing:", SupExtEditor.DwgFull(ActEdt))
                        RepHdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))
                        RepHdr.Add("Group:", GrpLst.Text)
                        RepHdr.Add("Occupy:", String.Format("P:{0} N:{1} E:{2}", OccNam.Text, _
                                                            PntOcc.Northing.ToString("0.0000"), PntOcc.Easting.ToString("0.0000")))
                        RepHdr.Add("Backsight:", String.Format("P:{0} N:{1} E:{2}", BakNam.Text, _
                                                               PntBak.Northing.ToString("0.0000"), PntBak.Easting.ToString("0.0000")))
                        If AliLst.SelectedIndex > -1 Then
                            RepHdr.Add("Alignment:", AliLst.Text.Replace("<none> | ", ""))
                            ColStk = Alignments.GetInfo(AliLst.Text)
                        End If
                        '======================================================
                        RepTbl = New DataTable 'Column Definitions
                        ' Enabled keys listed here get String columns, and every other enabled key
                        ' gets a Double column. The column name is the header text in grid column
                        ' 2, so two enabled rows with the same header make Columns.Add throw.
                        Dim FldLst() As String = {"AliSta:", "AliNam:", "AngRgt:", "AngAzi:", "AngBrg:", _
                                                  "PntNum:", "PntDes:", "PntRaw:", "PntLat:", "PntLon:"}
                        Dim FldAli As New List(Of String)(FldLst)
                        ' Grid columns are 0 = key with a trailing colon, 1 = enabled toggle, 2 =
                        ' header. Each enabled row, in grid order, becomes one report column.
                        For I As Integer = 0 To FldGrd.RowCount - 1
                            If FldGrd(1, I).Value = True Then
                                If FldAli.Contains(FldGrd(0, I).Value) Then
                                    RepTbl.Columns.Add(FldGrd(2, I).Value, GetType(String))
                                Else
                                    RepTbl.Columns.Add(FldGrd(2, I).Value, GetType(Double))
                                End If
                            End If
                        Next
                        '======================================================
                        Dim PntALI As Boolean
                        Dim RadSta As Double, RadOfs As Double
                        ' The occupy and backsight points are matched by name and left out of the
                        ' report.
                        For Each PntKvp As KeyValuePair(Of String, Integer) In DicOrd
                            Dim PntTmp As SurveyPoint = ColPnt(PntKvp.Value)
                            If PntTmp.Point <> OccNam.Text And PntTmp.Point <> BakNam.Text Then
                                'Calculate Offset and Station
                                PntALI = False
                                If AliLst.SelectedIndex > -1 Then
                                    If Alignments.StationOffset(ColStk.HorOid, PntTmp.Northing, _
                                                                PntTmp.Easting, RadSta, RadOfs) Then
                                        ' The offset is compared as an absolute value. With AliTol
                                        ' 250, an offset of -120 fills the alignment cells, while
                                        ' an offset of 300 leaves them DBNull.
                                        If Abs(RadOfs) <= AliTol.Value Then PntALI = True
                                    End If
                                End If
                                'Create Row in Table and Populate
                                Dim DatRow As DataRow = RepTbl.Rows.Add
                                ' This loop walks the same enabled grid rows as the column loop
                                ' and uses the same header as the column name, so each assignment
                                ' finds its column.
                                For K As Integer = 0 To FldGrd.RowCount - 1
                                    If FldGrd(1, K).Value = True Then
                                        Select Case FldGrd(0, K).Value
                                            Case "AliSta:" : If PntALI Then DatRow.Item(FldGrd(2, K).Value) = RadSta.ToString(MapDefault.AliStaFmt)
                                            Case "AliOfs:" : If PntALI Then DatRow.Item(FldGrd(2, K).Value) = RadOfs
                                            Case "AliNam:" : If PntALI Then DatRow.Item(FldGrd(2, K).Value) = AliLst.Text.Replace("<none> | ", "")
                                                '======================================================
                                            Case "AngRgt:" : DatRow.Item(FldGrd(2, K).Value) = FmtDmsAng(Angle3P(PntOcc.Location, PntBak.Location, PntTmp.Location, True), 0)
                                            ' AngAzi and AngBrg use the same azimuth. One stores
                                            ' the raw number, which is converted to text for its
                                            ' String column, and the other stores it formatted as
                                            ' a bearing.
                                            Case "AngAzi:" : DatRow.Item(FldGrd(2, K).Value) = Azimuth(PntOcc.Location, PntTmp.Location)
                                            Case "AngBrg:" : DatRow.Item(FldGrd(2, K).Value) = FmtBearing(Azimuth(PntOcc.Location, PntTmp.Location), 0, 0)
                                                '======================================================
                                            Case "HorDis:" : DatRow.Item(FldGrd(2, K).Value) = Distance(PntOcc.Location, PntTmp.Location, False)
                                            Case "SlpDis:" : DatRow.Item(FldGrd(2, K).Value) = Distance(PntOcc.Location, PntTmp.Location, True)
                                                '======================================================
                                            Case "PntNum:" : DatRow.Item(FldGrd(2, K).Value) = PntTmp.Point
                                            Case "PntNor:" : DatRow.Item(FldGrd(2, K).Value) = PntTmp.Northing
                                            Case "PntEas:" : DatRow.Item(FldGrd(2, K).Value) = PntTmp.Easting
                                            Case "PntElv:" : DatRow.Item(FldGrd(2, K).Value) = PntTmp.Elevation
                                            Case "PntRaw:" : DatRow.Item(FldGrd(2, K).Value) = PntTmp.RawDescription
                                            Case "PntDes:" : DatRow.Item(FldGrd(2, K).Value) = PntTmp.FullDescription
                                            Case "PntLat:"
                                            Case "PntLon:"
                                            Case Else
                                        End Select
                                    End If
                                Next
                                '======================================================
                            End If
                        Next
                        '======================================================
                        RepTit = "Point Stakeout"
                        ' An empty group or failed point lookup never reaches here, so the cached
                        ' Rep* fields always hold the last successful build.
                        SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
                    Else
                        WebWin.Navigate("about:blank")
                        MsgBox("Group Contain No Points", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                Else
                    MsgBox("Error Obtaining Occupy/Backsight Points", MsgBoxStyle.Exclamation, Me.Text)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Changing the group rebuilds the report only after loading has finished and when both point
    ''' names are filled in.
    ''' </summary>
    Private Sub GrpLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpLst.SelectedIndexChanged
        If Not IsInit Then
            If GenStrings.IsValid(OccNam.Text) And GenStrings.IsValid(BakNam.Text) Then
                GenRep_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the form while GroupMakeTemp runs. On success "TempPointGroup" is placed in GrpLst and
    ''' selected, which can trigger the group-change rebuild.
    ''' </summary>
    Private Sub GrpTmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpTmp.Click
        FormHide(ActEdt(), Me, False)
        Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            If Points.GroupMakeTemp() Then
                GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            TrnAct.Commit()
        End Using
        FormShow(ActEdt(), Me, False)
    End Sub

    ''' <summary>
    ''' Closing on Escape works from any focused control because Load sets KeyPreview to True.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each grid row is saved as "Fld000", "Fld001", … in the form Key¦Toggle¦Header, with the
    ''' colon removed from the key. CInt(True) is -1 in VB, so Abs stores 1. A checked Point row is
    ''' saved as "PntNum¦1¦Point".
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "MaxDis", MaxDis.Value)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TolVal", AliTol.Value)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FldCnt", FldGrd.RowCount)
        For I As Integer = 0 To FldGrd.RowCount - 1
            Dim RegKey As String = "Fld" & Format(I, "000")
            Dim RegVal As String = FldGrd(0, I).Value.ToString.Replace(":", "") & "¦" & Math.Abs(CInt(FldGrd(1, I).Value)) & "¦" & FldGrd(2, I).Value
            GenRegistry.RegPutValue("MapWorks", ObjKey, RegKey, RegVal)
        Next
        ' The temporary group is deleted on close only if it appears in GrpLst.
        If GrpLst.Items.Contains("TempPointGroup") Then
            Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
                Points.GroupDelete("TempPointGroup")
                TrnAct.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Settings are restored first. Saved field rows go into DicVal before the defaults, so saved
    ''' order, toggles and headers win, and fields missing from the registry are added after them.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(ActEdt()) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        If Not System.Diagnostics.Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If
        '------------------------------------------------------------------------------------------
        For Each FntFam As FontFamily In FontFamily.Families
            HtmFnt.Items.Add(FntFam.Name)
        Next
        '------------------------------------------------------------------------------------------
        VerSpl.SplitterDistance = GenRegistry.RegGetValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)
        MaxDis.Value = GenRegistry.RegGetValue("MapWorks", ObjKey, "MaxDis", 1000.0)
        AliTol.Value = GenRegistry.RegGetValue("MapWorks", ObjKey, "TolVal", 250.0)
        ' FldCnt 0 skips the saved-field loop, so the grid then shows only the defaults below.
        Dim FldCnt As Integer = GenRegistry.RegGetValue("MapWorks", ObjKey, "FldCnt", 0)
        '------------------------------------------------------------------------------------------
        Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim DicVal As New Dictionary(Of String, String) 'Key = Field, Value = Toggle & Header
            For I As Integer = 0 To FldCnt - 1
                Dim KeyVal As String = GenRegistry.RegGetValue("MapWorks", ObjKey, "Fld" & Format(I, "000"), "")
                ' Each stored value must hold three ¦-separated parts in the order written by
                ' FormClosing: key, toggle, header.
                Dim LstVal As List(Of String) = New List(Of String)(KeyVal.Split(CChar("¦")))
                DicVal.Add(LstVal(0), LstVal(1) & "¦" & LstVal(2))
            Next
            '--------------------------------------------------------------------------------------
            Dim LstAli As List(Of String) = Alignments.GetList()
            ' With no alignments in the drawing, the alignment controls are disabled. AliLst then
            ' never has a selection, so the alignment fields stay empty.
            If LstAli.Count > 0 Then
                AliLst.Items.AddRange(LstAli.ToArray())
            Else
                AliPri.Enabled = False : AliLst.Enabled = False
                AliSec.Enabled = False : AliTol.Enabled = False
            End If
            '--------------------------------------------------------------------------------------
            Dim LstPln As New List(Of String)
            ' Defaults use the same Key¦Toggle¦Header format as the registry. The toggle "1" or
            ' "0" becomes True or False through CBool when the grid is filled.
            LstPln.Add("PntNum¦1¦Point")
            LstPln.Add("AngRgt¦1¦AngleRight")
            LstPln.Add("AngAzi¦0¦Azimuth")
            LstPln.Add("AngBrg¦0¦Bearing")
            LstPln.Add("HorDis¦1¦HorzDist")
            LstPln.Add("SlpDis¦0¦SlopeDist")
            LstPln.Add("PntNor¦1¦Northing")
            LstPln.Add("PntEas¦1¦Easting")
            LstPln.Add("PntElv¦1¦Elevation")
            LstPln.Add("PntDes¦1¦Description")
            LstPln.Add("PntLat¦0¦Latitude")
            LstPln.Add("PntLon¦0¦Longitude")
            LstPln.Add("AliSta¦0¦Station")
            LstPln.Add("AliOfs¦0¦Offset")
            LstPln.Add("AliNam¦0¦Alignment")
            '======================================================================================
            For Each LnItm As String In LstPln
                Dim LnFld As List(Of String) = New List(Of String)(LnItm.Split(CChar("¦")))
                If Not DicVal.ContainsKey(LnFld(0)) Then
                    DicVal.Add(LnFld(0), LnFld(1) & "¦" & LnFld(2))
                End If
            Next
            '======================================================================================
            For Each DicItm As KeyValuePair(Of String, String) In DicVal
                Dim DicFld As List(Of String) = New List(Of String)(DicItm.Value.Split(CChar("¦")))
                ' The colon is added back to the key so it matches the Case labels and FldLst in
                ' GenRep_Click.
                FldGrd.Rows.Add(DicItm.Key & ":", CBool(DicFld(0)), DicFld(1))
            Next
            '--------------------------------------------------------------------------------------
            GrpLst.Items.AddRange(Points.GroupNames.ToArray())
        End Using
        '------------------------------------------------------------------------------------------
        HtmBdr.Checked = SupExtWebBrowser.ReportBorder(WebWin)
        HtmFnt.Text = SupExtWebBrowser.ReportFont(WebWin)
        ' HtmSiz indexes are one less than the stored size. Its handler reads the first character
        ' of the item text back as the size, so size 3 selects index 2.
        HtmSiz.SelectedIndex = SupExtWebBrowser.ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = SupExtWebBrowser.ReportPadding(WebWin)
        NumDec.SelectedIndex = SupExtWebBrowser.ReportDecimals(WebWin)
        UseCom.Checked = SupExtWebBrowser.ReportCommas(WebWin)
        '------------------------------------------------------------------------------------------
        FldGrd.CurrentCell = Nothing
        ' Selecting the default group here doesn't rebuild the report because IsInit is still
        ' True. The first report is built in MainForm_Shown.
        GrpLst.Text = "_All Points"
        Me.KeyPreview = True
        IsInit = False
    End Sub

    ''' <summary>
    ''' DoEvents lets the form finish painting before the first report is built.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        GenSystem.DoEvents()
        GenRep_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Works like BakPik_Click, but the picked name goes into OccNam.
    ''' </summary>
    Private Sub OccPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OccPik.Click
        FormHide(ActEdt(), Me, False)
        Dim PntBas As Points.PickPoint
        Dim PntPik As Point3d
        Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
            PntBas = Points.SelectPoint("DS> Point:", PntPik)
            'Display Result
            If PntBas.PntOid.IsValid Then
                OccNam.Text = PntBas.PntNam
            End If
            TrnAct.Commit()
        End Using

        FormShow(ActEdt(), Me, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The export buttons each pass the current WebWin content to a DotNetSupp helper.
    ''' </summary>
    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SendToBrowser(WebWin)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SendToClipboard(WebWin)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SendToExcel(WebWin)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub

    Private Sub TbrMtx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMtx.Click
        SendToMtext(WebWin)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SendToWord(WebWin)
    End Sub

    ''' <summary>
    ''' Each formatting handler stores its setting on WebWin and re-renders the cached report. The
    ''' IsInit guard skips this while Load sets the controls.
    ''' </summary>
    Private Sub HtmBdr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmBdr.CheckedChanged
        If Not IsInit Then
            SetReportBorder(WebWin, HtmBdr.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

    Private Sub HtmFnt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged
        If Not IsInit Then
            SetReportFont(WebWin, HtmFnt.Text)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

    Private Sub HtmPad_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmPad.SelectedIndexChanged
        If Not IsInit Then
            ' HtmPad items are plain numbers, so the text converts directly to the padding value.
            SetReportPadding(WebWin, CInt(HtmPad.Text))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

    Private Sub HtmSiz_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged
        If Not IsInit Then
            ' Only the first character of the HtmSiz item is read as the size, so items must start
            ' with a single digit.
            SetReportSize(WebWin, CInt(HtmSiz.Text.Substring(0, 1)))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

    Private Sub NumDec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If Not IsInit Then
            SetReportDecimals(WebWin, CInt(NumDec.Text))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

    Private Sub UseCom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCom.CheckedChanged
        If Not IsInit Then
            SetReportCommas(WebWin, UseCom.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub
End Class
