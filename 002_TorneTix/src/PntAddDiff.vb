' Compares the elevations of the points in a point group with a chosen surface, and lets the user
' either write the results onto the existing points or create new points whose elevation is the
' difference. CalGrd_Click samples the surface once for every point location and fills WrkGrd. It
' also tags each row with the source point's ObjectId and stores each point name's surface
' elevation in RefDic. Accept_Click then reads only the grid and RefDic, so a calculation must run
' before accepting. An optional alignment adds station and offset columns, and the dialog's
' options are saved to and restored from the registry under ObjKey.
Imports System.IO
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports DotNetSupp

Public Class PntAddDiff

    ''' <summary>
    ''' True until MainForm_Load finishes, so the SelectedIndexChanged raised while Load fills
    ''' AliLst is ignored; Load then calls the handler once itself.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Replaced whenever an alignment is chosen from the list or picked; CalGrd_Click computes
    ''' station and offset only when its HorOid is valid.
    ''' </summary>
    Private AliInf As Alignments.AlignInfo = Nothing
    ''' <summary>
    ''' Registry key for the saved options, also passed as the help topic key.
    ''' </summary>
    Private ObjKey As String = "PntAddDif"
    Private WrkPts As New List(Of SurveyPoint)
    ''' <summary>
    ''' Maps point name to sampled surface elevation; filled by CalGrd_Click and read by
    ''' Accept_Click. Only the first point with a given name is stored.
    ''' </summary>
    Private RefDic As New Dictionary(Of String, Double)

    ''' <summary>
    ''' Applies the grid to the drawing in one of two modes: properties on the existing points, or
    ''' new points. The form closes afterwards whether or not anything was processed.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        'Make changes to drawing ... based on output options ...

        If WrkGrd.Rows.Count > 0 Then

            ' Property mode writes the surface name, difference and surface elevation onto each
            ' source point, found through the row's Tag.
            If OutPrp.Checked = True Then

                Using DBTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                    'Count to rows in the work grid ...

                    Dim WrkRwc As Integer
                    Dim PntOid As ObjectId

                    For WrkRwc = 0 To WrkGrd.Rows.Count - 1

                        ' Tag holds the ObjectId set in CalGrd_Click, so each row stays tied to
                        ' its point even after the grid is sorted.
                        PntOid = WrkGrd.Rows(WrkRwc).Tag

                        Dim PntNam As String = WrkGrd.Item("ColPnt", WrkRwc).Value
                        Dim PntDif As Double = WrkGrd.Item("ColDif", WrkRwc).Value
                        ' Every row's name was added to RefDic by CalGrd_Click. Points that share
                        ' a name all receive the first one's surface elevation.
                        Dim PntElv As Double = RefDic(PntNam)

                        Dim PntDat As New Dictionary(Of String, String)

                        PntDat.Add("Surface", SurNam.Text)
                        ' Field names come from the user-editable DifFld and ElvFld text. Values
                        ' are rounded to four decimals, so 1.23456 is stored as "1.2346".
                        PntDat.Add(DifFld.Text, PntDif.ToString("F4"))
                        PntDat.Add(ElvFld.Text, PntElv.ToString("F4"))

                        Dim PntEnt As Entity = PntOid.GetObject(OpenMode.ForWrite)

                        ' All three entries are attached under the same application name in a
                        ' single call.
                        Call SupExtEntity.SetExtended(PntEnt, PntDat, "DSMW_XDATA")

                    Next

                    ' Without the commit, the transaction is aborted when disposed and the
                    ' extended data would be discarded.
                    Call DBTrans.Commit()

                End Using

            ElseIf OutPts.Checked = True Then

                'Extract the stuff for ...

                Dim WrkPts As New List(Of SurveyPoint)

                Dim WrkRwc As Integer

                ' Point mode builds one new point per row at the same northing and easting, with
                ' the difference as its elevation.
                For WrkRwc = 0 To WrkGrd.Rows.Count - 1

                    Dim TmpPnt As New SurveyPoint

                    TmpPnt.Point = "<Auto>"
                    TmpPnt.Northing = WrkGrd.Item("ColNor", WrkRwc).Value
                    TmpPnt.Easting = WrkGrd.Item("ColEas", WrkRwc).Value
                    TmpPnt.Elevation = WrkGrd.Item("ColDif", WrkRwc).Value

                    ' "<PntDes>" is the value MainForm_Load puts in DesFld; left unchanged, each
                    ' new point copies its source description, otherwise every point gets the
                    ' typed text.
                    If DesFld.Text = "<PntDes>" Then
                        TmpPnt.RawDescription = WrkGrd.Item("ColDes", WrkRwc).Value
                    Else
                        TmpPnt.RawDescription = DesFld.Text
                    End If

                    ' New points go on whatever layer is current in the drawing.
                    TmpPnt.Layer = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("CLAYER")

                    WrkPts.Add(TmpPnt)

                Next

                'Complete the process ... and ALL should be good with the world !!!

                Using DBTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                    ' A shorter result list than requested only raises a warning; the transaction
                    ' is committed either way.
                    If Points.Add(WrkPts, True, GrpFld.Text).Count < WrkPts.Count Then
                        MsgBox("Error Creating One or More Points", MsgBoxStyle.Exclamation, Me.Text)
                    End If

                    Call DBTrans.Commit()

                End Using

            End If

        Else
            MsgBox("Nothing to Process", MsgBoxStyle.Exclamation, Me.Text)
        End If

        'Call it a wrap, as they say ...

        Me.Close()

    End Sub

    ''' <summary>
    ''' Station and offset columns are shown only when a real alignment name is selected, and the
    ''' station column takes that alignment's station format.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged

        'Process each time a new alignment is selected ...

        If IsInit = True Then Exit Sub

        ' "(none)" is the entry MainForm_Load appends to the list.
        If GenStrings.IsValid(AliLst.Text) = True And AliLst.Text <> "(none)" Then

            Using DBTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                'Get alignment info ...

                AliInf = Alignments.GetInfo(AliLst.Text)

                'Adjust the station field format ...

                WrkGrd.Columns("ColSta").DefaultCellStyle.Format = Alignments.StationFormat(AliInf.HorOid)

            End Using

            ColSta.Visible = True
            ColOfs.Visible = True

        Else

            ' Hiding the columns leaves AliInf unchanged, so a later calculation can still fill
            ' station and offset into the hidden columns.
            ColSta.Visible = False
            ColOfs.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick the alignment on screen instead of from the list, echoing its name and
    ''' station range.
    ''' </summary>
    Private Sub AliPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliPik.Click

        'Allow the user to pick an alignment in the drawing to be used to relate the stations ...

        Dim PiOpt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")

        PiOpt.SetRejectMessage(vbLf & "DS> Selection Error !")

        Dim PiRes As PromptEntityResult = ActEdt.GetEntity(PiOpt)

        If PiRes.Status = PromptStatus.OK Then

            Dim PntOid As ObjectId = PiRes.ObjectId

            Using DBTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                AliInf = Alignments.GetInfo(PntOid)

                ' AliInf is overwritten even when the picked entity yields no valid alignment, and
                ' CalGrd_Click then skips station and offset.
                If AliInf.HorOid.IsValid = True Then

                    AliLst.Text = AliInf.AliNam

                    Call EchoString(ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)

                End If

            End Using

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the grid and RefDic from the selected group and surface. Surface elevations are
    ''' kept here per point name so that Accept_Click does not depend on row order.
    ''' </summary>
    Private Sub CalGrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalGrd.Click

        'Fix the problems with sorting , etc. by obtaining the elevations on this end ...

        'First lets empty the dictionary ...

        RefDic.Clear()

        Using DBTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            'Toss everything in the grid ...

            WrkGrd.Rows.Clear()
            ' Paired with ResumeLayout below to avoid repeated layout while rows are added.
            WrkGrd.SuspendLayout()

            'Obtain the source points ... from the db ...

            Dim ErrOut As Boolean = False

            Me.Cursor = Cursors.WaitCursor

            ' WrkLoc is built index-aligned with WrkPts, so entry i of one belongs to entry i of
            ' the other.
            Dim WrkPts As List(Of SurveyPoint) = Points.GetGroup(GrpLst.Text)
            Dim WrkLoc As New List(Of Point3d)(WrkPts.Count)

            For Each WrkPnt As SurveyPoint In WrkPts
                WrkLoc.Add(WrkPnt.Location)
            Next

            ' Both branches make the same elevation call; under a debugger the elapsed time is
            ' also echoed.
            If Debugger.IsAttached = True Then

                Dim FooBeg As Date = Now

                Call EchoString(ActEdt, "DS> Obtaining Elevations ... ", False)

                Call DoEvents()

                ' The loop below reads each WrkLoc entry's Z, so the sampled elevations come back
                ' through this list in the same order.
                Call Surfaces.ElevatePoints(WrkLoc, SurNam.Text)

                Call EchoString(ActEdt, "DS> Obtaining Elevations ... " & Now.Subtract(FooBeg).TotalSeconds.ToString("0.0000 Seconds"), True)

                Call DoEvents()

            Else

                'Load the whole dang kittin ... outta there ...

                Call Surfaces.ElevatePoints(WrkLoc, SurNam.Text)

            End If

            Dim WrkPtc As Integer

            For WrkPtc = 0 To WrkPts.Count - 1

                Dim DltVal As Double = 0
                Dim NewElv As Double = WrkLoc(WrkPtc).Z
                Dim RawPnt As SurveyPoint = WrkPts(WrkPtc)

                ' Elevations at or below -32767 are treated as off the surface: the point is
                ' reported and gets no row.
                If NewElv > -32767 Then

                    'Do the thing that we do and all should be good with the world ...

                    If OptSmp.Checked = True Then
                        ' With OptSmp, surface minus point: surface 101.50 and point 100.00 give
                        ' +1.50; the other option gives -1.50.
                        DltVal = NewElv - RawPnt.Elevation
                    Else
                        DltVal = RawPnt.Elevation - NewElv
                    End If

                    'Add the point ...

                    Dim RwoInd As Integer = WrkGrd.Rows.Add

                    WrkGrd("ColPnt", RwoInd).Value = RawPnt.Point
                    WrkGrd("ColNor", RwoInd).Value = RawPnt.Northing
                    WrkGrd("ColEas", RwoInd).Value = RawPnt.Easting
                    WrkGrd("ColDif", RwoInd).Value = DltVal

                    ' Point and surface elevations are always stored, while PntTog and SurTog only
                    ' control whether their columns show.
                    WrkGrd("ColPel", RwoInd).Value = RawPnt.Elevation
                    WrkGrd("ColSel", RwoInd).Value = NewElv

                    WrkGrd("ColDes", RwoInd).Value = RawPnt.RawDescription

                    'Adjust the station and offset if the alignment is set ...

                    If AliInf.HorOid.IsValid = True Then

                        Dim StaVal As Double
                        Dim OffVal As Double

                        ' If no station and offset are found, those cells stay empty.
                        If Alignments.StationOffset(AliInf.HorOid, RawPnt.Northing, RawPnt.Easting, StaVal, OffVal) = True Then
                            WrkGrd("ColSta", RwoInd).Value = StaVal
                            WrkGrd("ColOfs", RwoInd).Value = OffVal
                        End If

                    End If

                    'Add this to the dang tag !!!

                    WrkGrd.Rows(RwoInd).Tag = RawPnt.ObjectId

                    'Add to dictionary ...

                    If Not RefDic.ContainsKey(RawPnt.Point) Then
                        ' Keyed by point name, so a duplicate name keeps the elevation of its
                        ' first occurrence.
                        Call RefDic.Add(RawPnt.Point, NewElv)
                    End If

                Else
                    Call EchoString(ActEdt, "DS> Error: " & RawPnt.Point & " Point Outside Surface !!!", True)
                    ErrOut = True
                End If

            Next

            ' One message after the loop covers all off-surface points; the individual names were
            ' echoed to the command line.
            If ErrOut = True Then
                MsgBox("One or more points outside surface.", MsgBoxStyle.Exclamation, Me.Text)
            End If

            'Add the group name(s) to the output target ...

            GrpFld.Text = GrpLst.Text + " (DIFF)"

            'Show the box !!!

            WrkGrd.CurrentCell = Nothing
            ' Columns are sized after all rows are in, and CurrentCell was cleared so no row
            ' appears selected.
            WrkGrd.AutoResizeColumns()
            WrkGrd.ResumeLayout()

            ' The calculation only reads the drawing; the commit simply closes the transaction
            ' normally.
            Call DBTrans.Commit()

            Call DoEvents()

            Me.Cursor = Cursors.Default

        End Using

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hides the dialog so the user can build a temporary group in the drawing, then selects
    ''' "TempPointGroup" if one was made.
    ''' </summary>
    Private Sub GrpTmp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpTmp.Click

        'Obtain a temporary point group from the drawing ...

        Call FormHide(ActEdt, Me, False)

        Using DBTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            If Points.GroupMakeTemp() = True Then
                Call CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If

            ' Committed even when no group was created.
            Call DBTrans.Commit()

        End Using

        Call FormShow(ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' Saves the six options that MainForm_Load restores, so the dialog reopens as it was left.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Call RegPutValue("MapWorks", ObjKey, "OutPrp", OutPrp.Checked)
        Call RegPutValue("MapWorks", ObjKey, "OutPts", OutPts.Checked)

        Call RegPutValue("MapWorks", ObjKey, "PntTog", PntTog.Checked)
        Call RegPutValue("MapWorks", ObjKey, "SurTog", SurTog.Checked)

        Call RegPutValue("MapWorks", ObjKey, "DifFld", DifFld.Text)
        Call RegPutValue("MapWorks", ObjKey, "ElvFld", ElvFld.Text)

    End Sub

    ''' <summary>
    ''' Restores options, fills the alignment, surface and group lists, then clears IsInit and runs
    ''' the alignment handler once.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Apply color theme ...

        If DarkTheme(ActEdt) = True Then
            Call SetDark(Me, AppUseBlu)
        End If

        'Add the preliminary identifier to the dialog box caption ...

        If Debugger.IsAttached = False Then
            ' Outside the debugger the caption gets a "MapWorks" prefix.
            Me.Text = "MapWorks " & Me.Text
        End If

        'Set options ...

        OutPrp.Checked = RegGetValue("MapWorks", ObjKey, "OutPrp", False)
        OutPts.Checked = RegGetValue("MapWorks", ObjKey, "OutPts", True)

        PntTog.Checked = RegGetValue("MapWorks", ObjKey, "PntTog", False)
        SurTog.Checked = RegGetValue("MapWorks", ObjKey, "SurTog", False)

        ' Default extended-data field names when none are saved.
        DifFld.Text = RegGetValue("MapWorks", ObjKey, "DifFld", "VertDiff")
        ElvFld.Text = RegGetValue("MapWorks", ObjKey, "ElvFld", "SurfElev")

        'Set the default cell formats ...

        ColSta.DefaultCellStyle.Format = AliStaFmt

        'Do a once-over and then load the work-grids !!!

        Using DBTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            ' "(none)" is appended after the real alignments; selecting index 0 picks the first
            ' real alignment when one exists.
            Dim AliLis As List(Of String) = Alignments.GetList()

            AliLis.Add("(none)")

            If AliLis.Count > 0 Then

                'Continue with loading the boxes ...

                AliLst.Items.AddRange(AliLis.ToArray)
                AliLst.SelectedIndex = 0

            Else
                Accept.Enabled = False
            End If

            ' Surface names are the keys of the name dictionary, and the first one is preselected.
            SurNam.Items.AddRange(KeyArray(Surfaces.GetNameDict))

            If SurNam.Items.Count > 0 Then
                SurNam.Text = SurNam.Items.Item(0)
            End If

            Dim GrpNam As List(Of String) = Points.GroupNames()

            If GrpNam.Count > 0 Then

                GrpLst.Items.AddRange(GrpNam.ToArray)
                GrpFld.Items.AddRange(GrpNam.ToArray)

                ' The last group name is preselected; GrpFld gets the same names as targets for
                ' new points.
                GrpLst.Text = GrpNam(GrpNam.Count - 1)

            End If

            ' Called directly to sync the enabled fields with the restored output option.
            Call OutOpt_CheckedChanged(Nothing, Nothing)

            ' Sets the sentinel that Accept_Click checks to keep each point's own description.
            DesFld.Text = "<PntDes>"

            Call DBTrans.Commit()

        End Using

        'Disable the init check ...

        IsInit = False

        'Call the alignment change code ...

        Call AliLst_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Without surfaces nothing can be calculated, so Accept is disabled.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'Just make sure something is here ...

        If SurNam.Items.Count = 0 Then
            MsgBox("No Surfaces Defined", MsgBoxStyle.Exclamation, Me.Text)
            Accept.Enabled = False
        End If

    End Sub

    Private Sub PntTog_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PntTog.CheckedChanged
        WrkGrd.Columns("ColPel").Visible = PntTog.Checked
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        'Show help for this dialog ...

        Call ShowHelp(ActEdt, Me.ObjKey)

    End Sub

    Private Sub SurTog_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SurTog.CheckedChanged
        WrkGrd.Columns("ColSel").Visible = SurTog.Checked
    End Sub

    Private Sub TbrBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrBro.Click

        'Send to the browser ...

        Call SendToBrowser(WrkGrd)

    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click

        'Send table to the clipboard ...

        Call SendToClipboard(WrkGrd)

    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        'Send the table to an instance of Excel

        Call SendToExcel(WrkGrd, False)

    End Sub

    ''' <summary>
    ''' Writes the grid as a coordinate file with the difference in place of the elevation, and the
    ''' raw description also used as the full description.
    ''' </summary>
    Private Sub TbrExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExp.Click

        'Throw the coordinates to a file to be sent to the penguins ...

        If WrkGrd.Rows.Count > 0 Then

            Dim FilDlg As New SaveFileDialog

            FilDlg.Filter = ExtFilters(PntExportFilters)
            FilDlg.Title = "Save Coordinate File"

            If FilDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                'Make the file ... build a new list of points ... from the data grid ...

                Call ProgressInit(ActEdt, "Processing: ", WrkGrd.Rows.Count)

                Dim SrvPts As New List(Of SurveyPoint)

                Dim WrkRwc As Integer

                For WrkRwc = 0 To WrkGrd.Rows.Count - 1

                    Dim TmpPnt As New SurveyPoint

                    TmpPnt.Point = WrkGrd.Item("ColPnt", WrkRwc).Value
                    TmpPnt.Northing = WrkGrd.Item("ColNor", WrkRwc).Value
                    TmpPnt.Easting = WrkGrd.Item("ColEas", WrkRwc).Value
                    TmpPnt.Elevation = WrkGrd.Item("ColDif", WrkRwc).Value
                    TmpPnt.RawDescription = WrkGrd.Item("ColDes", WrkRwc).Value
                    TmpPnt.FullDescription = TmpPnt.RawDescription

                    SrvPts.Add(TmpPnt)

                    Call ProgressBump(ActEdt)

                Next

                Call ProgressStop(ActEdt)

                ' A failed write is only reported; the dialog stays open.
                If PntFileWrite(FilDlg.FileName, SrvPts) = False Then
                    MsgBox("Error Creating File:" & vbCrLf & FilDlg.FileName, MsgBoxStyle.Exclamation, Me.Text)
                End If

            End If

        Else
            MsgBox("Nothing in Grid to Save", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click

        'Save the grid to a text file ...

        Call DotNetSupp.SendToFile(WrkGrd)

    End Sub

    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click

        'Send to Table to the drawing ...

        Call SendToTable(WrkGrd)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        'Send to the table to Microsoft Word ...

        Call SendToWord(WrkGrd, False)

    End Sub

    ''' <summary>
    ''' Enables the property-field inputs for OutPrp and the description and group inputs for
    ''' OutPts.
    ''' </summary>
    Private Sub OutOpt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutPrp.CheckedChanged, OutPrp.CheckedChanged

        DifLbl.Enabled = OutPrp.Checked
        DifFld.Enabled = OutPrp.Checked

        ElvLbl.Enabled = OutPrp.Checked
        ElvFld.Enabled = OutPrp.Checked

        DesLbl.Enabled = OutPts.Checked
        DesFld.Enabled = OutPts.Checked

        GrpLbl.Enabled = OutPts.Checked
        GrpFld.Enabled = OutPts.Checked

    End Sub
End Class
