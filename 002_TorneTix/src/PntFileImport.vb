' Imports points from one or more survey files into the drawing through a form, filtering them and
' assigning them to point groups. The file grid is filled by the open dialog and reordered by the
' toolbar buttons. Accept reads the files in grid order, filters and adjusts each point, and posts
' each file's points inside one transaction. It can then zoom to them. Checkbox states are saved
' to the registry when the form closes and restored on load. The IsInit flag keeps the
' group-checkbox handler from reading the combo list before Load has filled it.
#Region "Imports"

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Math

Imports DotNetSupp

Imports AcadSupp

#End Region

Public Class PntFileImport
    ''' <summary>
    ''' Registry subkey for the saved checkbox states, and the topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PntFilImp"
    ''' <summary>
    ''' Stays True until MainForm_Load has filled the group list, so GrpFil_CheckedChanged does not
    ''' read PntGrp.Items(0) while the list may still be empty.
    ''' </summary>
    Private IsInit As Boolean = True

    Private Sub Accept_Click(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles Accept.Click

        ' Files are read in grid row order, so the move buttons decide the posting order.
        If (Me.PrcGrd.RowCount > 0) Then
            Dim NumPts As Integer = 0
            Dim NumExt As Extents3d = New Extents3d
            Dim MatExt As Extents3d = New Extents3d
            Dim PntGrpNam As String = Me.PntGrp.Text
            Dim PntDat As List(Of SurveyPoint)

            PntDat = New List(Of SurveyPoint)
            ' Only filled boxes set a bound on the match window; northing maps to Y, easting to X
            ' and elevation to Z.
            If (Me.NorMin.Text.Length > 0) Then MatExt.SetMinY(GenStrings.ToDouble(Me.NorMin.Text))
            If (Me.NorMax.Text.Length > 0) Then MatExt.SetMaxY(GenStrings.ToDouble(Me.NorMax.Text))
            If (Me.EasMin.Text.Length > 0) Then MatExt.SetMinX(GenStrings.ToDouble(Me.EasMin.Text))
            If (Me.EasMax.Text.Length > 0) Then MatExt.SetMaxX(GenStrings.ToDouble(Me.EasMax.Text))
            If (Me.ElvMin.Text.Length > 0) Then MatExt.SetMinZ(GenStrings.ToDouble(Me.ElvMin.Text))
            If (Me.ElvMax.Text.Length > 0) Then MatExt.SetMaxZ(GenStrings.ToDouble(Me.ElvMax.Text))
            ' Only the four plan boxes decide whether the window test runs, so elevation bounds
            ' typed with empty plan boxes are never tested.
            Dim MatWin As Boolean = (Me.NorMin.Text & Me.NorMax.Text & Me.EasMin.Text & Me.EasMax.Text).Length > 0

            EchoString(ActEdt, "DS> Posting Points to Drawing ... ", False)
            Call GenSystem.DoEvents()
            ' One transaction covers every file, and it is committed only after the last one is
            ' posted.
            Using Transact As Transaction = ActDbs.TransactionManager.StartTransaction
                For FilNum As Integer = 0 To (Me.PrcGrd.Rows.Count - 1)
                    Dim FilNam As String
                    Dim FilHdr As String
                    Dim FilDat As List(Of SurveyPoint)

                    ' Column 0 holds the file name and column 1 the folder with its trailing
                    ' backslash, so joining them gives the full path.
                    FilNam = PrcGrd.Item(0, FilNum).Value
                    Call SetStatus(ActEdt, FilNam)
                    Call GenSystem.DoEvents()
                    FilHdr = PrcGrd.Item(1, FilNum).Value & PrcGrd.Item(0, FilNum).Value
                    FilDat = PntFileRead(FilHdr)
                    ' With per-file grouping, each file's points go to a group named after that
                    ' file, e.g. "C:\Jobs\Site1.txt" gives group "Site1".
                    If (Me.GrpFil.Checked = True) Then PntGrpNam = System.IO.Path.GetFileNameWithoutExtension(FilHdr)
                    If (FilDat.Count > 0) Then
                        For Each Pnt As SurveyPoint In FilDat
                            Dim FilOkay As Boolean = True

                            ' Filters apply only while MatApp is checked. Each test ANDs into
                            ' FilOkay, so a point must pass every filter that has input.
                            If (Me.MatApp.Checked = True) Then
                                ' With every plan box empty there is no window to test.
                                If (MatWin = True) Then FilOkay = MatExt.Encloses(Pnt.Location, False)
                                If (Me.NumRng.Text.Length > 0) Then
                                    Dim VetLst As List(Of String)
                                    Dim MatFnd As Boolean
                                    Dim MatChk As String

                                    ' The range text is expanded again for every point. A point
                                    ' passes only if its number equals one of the entries,
                                    ' ignoring case.
                                    VetLst = Points.RangeList(Me.NumRng.Text)
                                    MatFnd = False
                                    For NumIdx As Integer = 0 To (VetLst.Count - 1)
                                        MatChk = VetLst.Item(NumIdx)
                                        If (MatChk.ToUpper = Pnt.Point.ToUpper) Then
                                            MatFnd = True
                                            Exit For
                                        End If
                                    Next
                                    FilOkay = (FilOkay AndAlso MatFnd)
                                End If
                                ' Points with an empty description skip the pattern test and still
                                ' pass. Otherwise VB Like matching is used, e.g. "TREE*" matches
                                ' "TREE OAK".
                                If (Me.DesLik.Text.Length > 0 AndAlso Pnt.RawDescription.Length > 0) Then _
                                    FilOkay = (FilOkay AndAlso (Pnt.RawDescription Like Me.DesLik.Text))
                            End If
                            If (FilOkay = True) Then
                                ' Only numeric point numbers are offset, e.g. point "105" with
                                ' 1000 entered becomes 1105; alphanumeric numbers such as "A12"
                                ' keep their value.
                                If (Me.AddNum.Text.Length > 0) Then
                                    If (IsNumeric(Pnt.Point) = True) Then _
                                        Pnt.Point = GenStrings.ToInteger(Pnt.Point) + GenStrings.ToInteger(Me.AddNum.Text)
                                End If
                                ' A numeric entry here overrides the elevation of every point that
                                ' passes, whatever the file held.
                                If (IsNumeric(Me.FltElv.Text) = True) Then Pnt.Elevation = GenStrings.ToDouble(Me.FltElv.Text)
                                PntDat.Add(Pnt)
                            End If
                        Next
                    Else : EchoString(ActEdt, "DS> Error Reading [" & FilHdr & "]", True)
                    End If
                    ' Points are posted file by file because the group name can change with each
                    ' file. The list is then reset so the next file starts empty. The extents grow
                    ' with every posted point for the optional zoom.
                    If (PntDat.Count > 0) Then
                        Points.Add(PntDat, Me.ExiIgn.Checked, PntGrpNam)
                        For Each Pnt As SurveyPoint In PntDat
                            Call NumExt.AddPoint(Pnt.Location)
                        Next
                        NumPts += PntDat.Count
                        PntDat = New List(Of SurveyPoint)
                    End If
                Next
                Call SetStatus(ActEdt, "")
                Call GenSystem.DoEvents()
                Call Transact.Commit()
                ' The zoom uses the extents of the posted points with a 0.05 margin factor. It
                ' runs after the commit, still inside the Using block.
                If (Me.ZomRes.Checked = True) Then Call ZoomWindow(ActEdt, NumExt.MinPoint, NumExt.MaxPoint, 0.05F)
            End Using
            If (NumPts > 0) Then
                EchoString(ActEdt, "DS> Posting Points to Drawing ... Done.", True)
                Call GenSystem.DoEvents()
            Else : EchoString(ActEdt, "DS> Posting ... No Qualifying Points Found !!!", True)
                Call GenSystem.DoEvents()
            End If

            ' The form closes after posting whether or not any point qualified.
            Me.Close()
        Else : MsgBox("No Files To Process", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles Cancel.Click

        ' Closing raises FormClosing, so the checkbox states are saved on cancel as well.
        Me.Close()
    End Sub

    Private Sub GrpFil_CheckedChanged(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles GrpFil.CheckedChanged

        ' When groups come from file names, the group combo is greyed out and cleared. Unchecking
        ' selects the first existing group again.
        Me.PntGrp.Enabled = Not Me.GrpFil.Checked
        Me.PntGrp.BackColor = IIf(Me.GrpFil.Checked = True, SystemColors.Control, SystemColors.Window)
        Me.PntGrp.SelectedIndex = IIf(Me.GrpFil.Checked = True, -1, 0)
        ' Skipped during Load because Items may still be empty there. Load itself sets the text
        ' once the list is filled.
        If (Me.IsInit = False) Then Me.PntGrp.Text = IIf(Me.GrpFil.Checked = True, "", Me.PntGrp.Items(0))
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing

        ' Each checkbox is stored under MapWorks and ObjKey, and MainForm_Load reads these same
        ' value names.
        Call GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "MatApp", Me.MatApp.Checked)
        Call GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "GrpFil", Me.GrpFil.Checked)
        Call GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "ExiUpd", Me.ExiUpd.Checked)
        Call GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "ExiIgn", Me.ExiIgn.Checked)
        Call GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "ZomRes", Me.ZomRes.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles Me.Load

        If (SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True) Then Call GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If (Debugger.IsAttached = False) Then Me.Text = "MapWorks " & Me.Text

        ' The third argument is the default used when no value has been saved yet.
        Me.MatApp.Checked = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "MatApp", False)
        Me.GrpFil.Checked = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "GrpFil", False)
        Me.ExiUpd.Checked = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "ExiUpd", True)
        Me.ExiIgn.Checked = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "ExiIgn", False)
        Me.ZomRes.Checked = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "ZomRes", True)

        ' Called directly because assigning Checked its current value raises no event, and the
        ' filter controls must match the loaded state.
        Call Me.MatApp_CheckedChanged(Nothing, Nothing)
        Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Existing group names are read inside a transaction; the first one becomes the
            ' default target unless per-file grouping is on.
            Dim GrpExs As List(Of String) = Points.GroupNames
            If (GrpExs.Count > 0) Then
                Me.PntGrp.Items.AddRange(GrpExs.ToArray)
                If (Me.GrpFil.Checked = False) Then Me.PntGrp.Text = Me.PntGrp.Items(0)
            End If
        End Using
        Me.IsInit = False
        Call Me.Cancel.Focus()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles ShoHlp.Click

        Call ShowHelp(ActEdt, Me.ObjKey)
    End Sub

    Private Sub TbrOpn_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrOpn.Click

        Dim DatDlg As OpenFileDialog = New System.Windows.Forms.OpenFileDialog

        ' Multiple files can be picked, and each becomes one grid row holding its name and its
        ' folder.
        DatDlg.Filter = GenSystem.ExtFilters(PointSupport.PntImportFilters)
        DatDlg.Title = "Select Data Files"
        DatDlg.Multiselect = True
        If (DatDlg.ShowDialog = Windows.Forms.DialogResult.OK) Then
            Dim FilDir As String
            Dim FilNam As String

            For Each SelFil As String In DatDlg.FileNames
                ' The trailing backslash lets Accept_Click build the full path by joining the
                ' folder and name columns.
                FilDir = IO.Path.GetDirectoryName(SelFil) & "\"
                FilNam = IO.Path.GetFileName(SelFil)
                Me.PrcGrd.Rows.Add(FilNam, FilDir)
            Next
            Me.Accept.Enabled = True
        End If
        DatDlg.Dispose()
    End Sub

    Private Sub TbrNew_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrNew.Click

        Me.PrcGrd.Rows.Clear()
        ' With the grid empty, Accept is disabled until files are added again.
        Me.Accept.Enabled = False
    End Sub

    Private Sub TbrMdn_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrMdn.Click

        Call GenDataGrid.MoveRowsDown(Me.PrcGrd)
    End Sub

    Private Sub TbrMup_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrMup.Click

        Call GenDataGrid.MoveRowsUp(Me.PrcGrd)
    End Sub

    Private Sub TbrTop_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrTop.Click

        Call GenDataGrid.MoveRowsToTop(Me.PrcGrd)
    End Sub

    Private Sub TbrBot_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrBot.Click

        Call GenDataGrid.MoveRowsToBottom(Me.PrcGrd)
    End Sub

    Private Sub WinPik_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles WinPik.Click

        ' The form is hidden so the user can pick in the drawing, and it is shown again whatever
        ' the pick result.
        Call FormHide(ActEdt, Me, False)
        Dim GetOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Lower Left Corner:")
        Dim PtResL As PromptPointResult
        PtResL = ActEdt.GetPoint(GetOpt)
        If (PtResL.Status = PromptStatus.OK) Then
            ' The corner prompt rubber-bands a rectangle from the first point, which is set as the
            ' base point.
            Dim CorOpt As PromptCornerOptions = New PromptCornerOptions(vbCrLf & "DS> Upper Right Corner:", PtResL.Value)
            Dim PtResU As PromptPointResult
            CorOpt.BasePoint = PtResL.Value
            PtResU = ActEdt.GetCorner(CorOpt)
            ' The boxes change only when both picks succeed, so a cancel at either prompt leaves
            ' earlier values. Y fills northing and X easting to four decimals. The elevation boxes
            ' are not touched.
            If (PtResU.Status = PromptStatus.OK) Then
                Me.NorMin.Text = Format(PtResL.Value.Y, "0.0000")
                Me.EasMin.Text = Format(PtResL.Value.X, "0.0000")
                Me.NorMax.Text = Format(PtResU.Value.Y, "0.0000")
                Me.EasMax.Text = Format(PtResU.Value.X, "0.0000")
            End If
        End If
        Call FormShow(ActEdt, Me, False)
    End Sub

    Private Sub MatApp_CheckedChanged(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles _
        MatApp.CheckedChanged

        ' The filter inputs are enabled only while MatApp is checked, matching Accept_Click, which
        ' ignores them when it is unchecked.
        Me.LblNum.Enabled = Me.MatApp.Checked
        Me.NumRng.Enabled = Me.MatApp.Checked
        Me.LblNmi.Enabled = Me.MatApp.Checked
        Me.NorMin.Enabled = Me.MatApp.Checked
        Me.LblNma.Enabled = Me.MatApp.Checked
        Me.NorMax.Enabled = Me.MatApp.Checked
        Me.LblEmi.Enabled = Me.MatApp.Checked
        Me.EasMin.Enabled = Me.MatApp.Checked
        Me.LblEma.Enabled = Me.MatApp.Checked
        Me.EasMax.Enabled = Me.MatApp.Checked
        Me.LblZmi.Enabled = Me.MatApp.Checked
        Me.ElvMin.Enabled = Me.MatApp.Checked
        Me.LblZma.Enabled = Me.MatApp.Checked
        Me.ElvMax.Enabled = Me.MatApp.Checked
        Me.LblDes.Enabled = Me.MatApp.Checked
        Me.DesLik.Enabled = Me.MatApp.Checked
        Me.WinPik.Enabled = Me.MatApp.Checked
    End Sub
End Class
