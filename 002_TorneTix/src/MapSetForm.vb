' Edits the application's map settings in a property grid bound to a MapSetClass working copy,
' alongside two editable tables: full description replacements (DrtGrd) and point auto formats
' (AutGrd). Load copies every MapDefault value into SetObj, reads the two check boxes from the
' registry, fills both tables from Points.DesDic and Points.AutDic, and restores which top-level
' property categories are expanded. Accept first validates the auto-format numbers through
' AutFormats, then copies SetObj back into MapDefault, pushes the toggles and both tables into
' Points, and writes default.drt and default.aft in the data folder. Cancel leaves MapDefault and
' Points untouched, and every close saves the category expansion states. Table import and export
' work only between the grids and user-chosen files.
Imports acaps = Autodesk.AutoCAD.ApplicationServices
Imports addb = Autodesk.AutoCAD.DatabaseServices
Imports adgi = Autodesk.AutoCAD.GraphicsInterface
Imports adpn = Autodesk.AutoCAD.PlottingServices
Imports adws = Autodesk.AutoCAD.Windows
Imports aped = Autodesk.AutoCAD.EditorInput
Imports ague = Autodesk.AutoCAD.Geometry
Imports dReg = DotNetSupp.GenRegistry
Imports mPnt = DotNetSupp.GenDataGrid.PrntClpMod
Imports renv = Autodesk.AutoCAD.Runtime.Environment

Public Class MapSetForm

#Region "Declarations"
    ''' <summary>
    ''' Working copy that PrpGrd edits directly; its values reach MapDefault only in Accept_Click,
    ''' so Cancel discards them.
    ''' </summary>
    Private SetObj As New MapSetClass
    ''' <summary>
    ''' Root item of the property grid, found once at load; the index of each of its child items
    ''' names the registry value that holds that category's expanded state.
    ''' </summary>
    Private PrpTop As GridItem = Nothing
    ''' <summary>
    ''' Registry key for the expansion states and the help topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "AppSetDia"
#End Region

#Region "MapSetForm - Forms - Handles"
    ''' <summary>
    ''' AutFormats runs before anything is assigned, so a non-numeric scale or rotation in any
    ''' auto-format row aborts the whole Accept: MapDefault, the registry, Points and both files
    ''' stay as they were and the form stays open.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim NewAut As Dictionary(Of String, Points.PointFormat) = AutFormats()
        If NewAut Is Nothing Then
            MsgBox("Scale and rotation must be numbers", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        'assign values from user
        MapDefault.AliStaFmt = SetObj.AliStaFmtValue
        MapDefault.AliLeaFmt = SetObj.AliLeaFmtValue
        MapDefault.DisDwgWrn = SetObj.DisDwgWrnValue
        MapDefault.DisGlyTog = SetObj.DisGlyTogValue
        MapDefault.DisFldOff = SetObj.DisFldOffValue
        MapDefault.DisPlnLtp = SetObj.DisPlnLtpValue
        MapDefault.GenBrgSpc = SetObj.GenBrgSpcValue
        MapDefault.GenDatFol = SetObj.GenDatFolValue
        MapDefault.GenDynUpd = SetObj.GenDynUpdValue
        MapDefault.GenMidOrd = SetObj.GenMidOrdValue
        MapDefault.GenPntFol = SetObj.GenPntFolValue
        MapDefault.GenSymFol = SetObj.GenSymFolValue
        MapDefault.GenUseAzi = SetObj.GenUseAziValue
        MapDefault.GenWebFol = SetObj.GenWebFolValue
        MapDefault.GeoBorBlk = SetObj.GeoBorBlkValue
        MapDefault.GeoBorLay = SetObj.GeoBorLayValue
        MapDefault.GeoBorScl = SetObj.GeoBorSclValue
        MapDefault.GeoBorTag = SetObj.GeoBorTagValue
        MapDefault.GeoCstFil = SetObj.GeoCstFilValue
        MapDefault.HtmBakCol = SetObj.HtmBakColValue
        MapDefault.HtmBdrCol = SetObj.HtmBdrColValue
        MapDefault.HtmForCol = SetObj.HtmForColValue
        MapDefault.HtmFntNam = SetObj.HtmFntNamValue
        MapDefault.HtmFntSiz = SetObj.HtmFntSizValue
        MapDefault.LblAreTpl = SetObj.LblAreTplValue
        MapDefault.LblCrvTop = SetObj.LblCrvTopValue
        MapDefault.LblCrvBot = SetObj.LblCrvBotValue
        MapDefault.LblCrvSpc = SetObj.LblCrvSpcValue
        MapDefault.LblCrvMin = SetObj.LblCrvMinValue
        MapDefault.LblLinBlk = SetObj.LblLinBlkValue
        MapDefault.LblLinVis = SetObj.LblLinVisValue
        MapDefault.LblLinTop = SetObj.LblLinTopValue
        MapDefault.LblLinBot = SetObj.LblLinBotValue
        MapDefault.LblLinMin = SetObj.LblLinMinValue
        MapDefault.LblLeaCrd = SetObj.LblLeaCrdValue
        MapDefault.LblLeaCrv = SetObj.LblLeaCrvValue
        MapDefault.LblLeaLin = SetObj.LblLeaLinValue
        MapDefault.LblSlpTpl = SetObj.LblSlpTplValue
        MapDefault.LblSizUpd = SetObj.LblSizUpdValue
        MapDefault.LblTxtOri = SetObj.LblTxtOriValue
        MapDefault.ParIncExt = SetObj.ParIncExtValue
        MapDefault.PntAttNam = SetObj.PntAttNamValue
        MapDefault.PntAttDes = SetObj.PntAttDesValue
        MapDefault.PntAttElv = SetObj.PntAttElvValue
        MapDefault.PntDecTol = SetObj.PntDecTolValue
        MapDefault.PntPmtDes = SetObj.PntPmtDesValue
        MapDefault.PntPmtElv = SetObj.PntPmtElvValue
        MapDefault.PntSymNam = SetObj.PntSymNamValue
        MapDefault.PntSizUpd = SetObj.PntSizUpdValue
        MapDefault.PntTxtFmt = SetObj.PntTxtFmtValue
        MapDefault.SurColMaj = SetObj.SurColMajValue
        MapDefault.SurColMin = SetObj.SurColMinValue
        MapDefault.SurDrwCon = SetObj.SurDrwConValue
        MapDefault.SurDrwInt = SetObj.SurDrwIntValue
        MapDefault.SurDrwMax = SetObj.SurDrwMaxValue
        MapDefault.SurDrwBnd = SetObj.SurDrwBndValue
        MapDefault.SurDrwTin = SetObj.SurDrwTinValue
        MapDefault.SurSptFmt = SetObj.SurSptFmtValue
        MapDefault.SurTinMth = SetObj.SurTinMthValue

        ' The toggles are saved under the AppPntSet key for the next load and are also set on
        ' Points at once, so they apply without reopening the form.
        dReg.RegPutValue("MapWorks", "AppPntSet", "DesReg", DesReg.Checked)
        dReg.RegPutValue("MapWorks", "AppPntSet", "PntFmt", AutTog.Checked)
        Points.DesReg = DesReg.Checked
        Points.PntFmt = AutTog.Checked

        'write output files
        Dim desKey As String
        Dim desVal As String
        Dim i As Integer
        'full descriptions
        If DrtGrd.RowCount > 1 Then
            ' RowCount includes the grid's trailing new-row entry, so RowCount > 1 means at least
            ' one real row; if the user deleted every row, DesDic and default.drt are left
            ' unchanged rather than emptied.
            Points.DesDic.Clear()
            ' Stops at RowCount - 2 to skip the new-row entry; with 3 data rows RowCount is 4 and
            ' i runs 0 to 2.
            For i = 0 To DrtGrd.RowCount - 2
                ' Convert.ToString turns an empty cell (Nothing) into an empty string, so blank
                ' keys and values are kept as "" rather than throwing; when two rows share a key,
                ' the first row wins.
                desKey = System.Convert.ToString(DrtGrd.Item(0, i).Value).Trim
                desVal = System.Convert.ToString(DrtGrd.Item(1, i).Value).Trim
                If Not Points.DesDic.ContainsKey(desKey) Then Points.DesDic.Add(desKey, desVal)
            Next
            ' The default table lives in the data folder held in MapDefault, which was updated a
            ' few lines earlier from SetObj, so a folder changed in this dialog is written to
            ' immediately.
            Points.FullDescWrite(Points.DesDic, MapDefault.GenDatFol + "\default.drt")
        End If
        'auto formats
        If AutGrd.RowCount > 1 Then
            ' NewAut was already built and validated at the top of Accept, so this only swaps its
            ' entries into the shared dictionary under the same one-real-row guard used for
            ' descriptions.
            Points.AutDic.Clear()
            For Each AutEly As KeyValuePair(Of String, Points.PointFormat) In NewAut
                Points.AutDic.Add(AutEly.Key, AutEly.Value)
            Next
            Points.AutoFormatWrite(Points.AutDic, MapDefault.GenDatFol + "\default.aft")
        End If

        ' These two application-wide values mirror MapDefault settings and are refreshed here so
        ' they take effect without reading MapDefault again.
        AppMidOrd = SetObj.GenMidOrdValue
        AppDynUpd = SetObj.GenDynUpdValue
        Me.Close()
    End Sub

    ''' <summary>
    ''' The auto formats of the grid's rows, as Accept and export write them. Nothing when a scale or
    ''' rotation is not a number, so that neither writes anything.
    ''' </summary>
    Private Function AutFormats() As Dictionary(Of String, Points.PointFormat)
        ' Keyed by the trimmed AutFnd text; with only the new-row entry present the loop does not
        ' run and an empty dictionary is returned.
        Dim AutDic As New Dictionary(Of String, Points.PointFormat)
        For i As Integer = 0 To AutGrd.RowCount - 2
            Dim autKey As String = System.Convert.ToString(AutGrd("AutFnd", i).Value).Trim
            ' When a key repeats, the later row is skipped entirely, so its scale and rotation are
            ' never parsed and a bad number there does not cause a failure.
            If Not AutDic.ContainsKey(autKey) Then
                Dim autVal As New Points.PointFormat
                autVal.VisSta = System.Convert.ToString(AutGrd("AutVis", i).Value).Trim
                autVal.InsLay = System.Convert.ToString(AutGrd("AutIns", i).Value).Trim
                autVal.InsCol = System.Convert.ToString(AutGrd("AutCol", i).Value).Trim
                autVal.PntLay = System.Convert.ToString(AutGrd("AutPnt", i).Value).Trim
                autVal.ElvLay = System.Convert.ToString(AutGrd("AutElv", i).Value).Trim
                autVal.DesLay = System.Convert.ToString(AutGrd("AutDes", i).Value).Trim
                ' CDbl parses with the current culture.
                Try
                    ' An empty or non-numeric cell such as "abc" makes CDbl throw
                    ' InvalidCastException, and an out-of-range value makes it throw
                    ' OverflowException; either one discards the whole table. Other exception
                    ' types are not caught here.
                    autVal.SclFac = CDbl(System.Convert.ToString(AutGrd("AutScl", i).Value).Trim)
                    autVal.RotAng = CDbl(System.Convert.ToString(AutGrd("AutRot", i).Value).Trim)
                Catch ex As InvalidCastException
                    Return Nothing
                Catch ex As OverflowException
                    Return Nothing
                End Try
                AutDic.Add(autKey, autVal)
            End If
        Next
        Return AutDic
    End Function

    ''' <summary>
    ''' FormClosing still runs afterwards, so expansion states are saved on Cancel as well.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs for Accept, Cancel and the title-bar close alike. States are stored by position, so
    ''' reordering the categories in MapSetClass would apply saved states to different categories.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim PrpInd As Integer
        'save node states
        For PrpInd = 0 To PrpTop.GridItems.Count - 1
            ' The index is zero-padded to three digits; the eighth category, index 7, is stored as
            ' "Exp007".
            dReg.RegPutValue("MapWorks", ObjKey, "Exp" & PrpInd.ToString("000"), PrpTop.GridItems(PrpInd).Expanded)
        Next
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppUseBlu)
        ' The product prefix is left off the caption while a debugger is attached.
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " + Me.Text
        ' The units description from InsUniDes is appended to the caption.
        Me.Text += "  (Units: " + InsUniDes() + ")"

        'start up
        SetObj.AliStaFmtValue = MapDefault.AliStaFmt
        SetObj.AliLeaFmtValue = MapDefault.AliLeaFmt
        SetObj.DisDwgWrnValue = MapDefault.DisDwgWrn
        SetObj.DisFldOffValue = MapDefault.DisFldOff
        SetObj.DisGlyTogValue = MapDefault.DisGlyTog
        SetObj.DisPlnLtpValue = MapDefault.DisPlnLtp
        SetObj.GenBrgSpcValue = MapDefault.GenBrgSpc
        SetObj.GenDatFolValue = MapDefault.GenDatFol
        SetObj.GenDynUpdValue = MapDefault.GenDynUpd
        SetObj.GenMidOrdValue = MapDefault.GenMidOrd
        SetObj.GenPntFolValue = MapDefault.GenPntFol
        SetObj.GenSymFolValue = MapDefault.GenSymFol
        SetObj.GenUseAziValue = MapDefault.GenUseAzi
        SetObj.GenWebFolValue = MapDefault.GenWebFol
        SetObj.GeoBorBlkValue = MapDefault.GeoBorBlk
        SetObj.GeoBorLayValue = MapDefault.GeoBorLay
        SetObj.GeoBorSclValue = MapDefault.GeoBorScl
        SetObj.GeoBorTagValue = MapDefault.GeoBorTag
        SetObj.GeoCstFilValue = MapDefault.GeoCstFil
        SetObj.HtmBakColValue = MapDefault.HtmBakCol
        SetObj.HtmBdrColValue = MapDefault.HtmBdrCol
        SetObj.HtmForColValue = MapDefault.HtmForCol
        SetObj.HtmFntNamValue = MapDefault.HtmFntNam
        SetObj.HtmFntSizValue = MapDefault.HtmFntSiz
        SetObj.LblAreTplValue = MapDefault.LblAreTpl
        SetObj.LblCrvTopValue = MapDefault.LblCrvTop
        SetObj.LblCrvBotValue = MapDefault.LblCrvBot
        SetObj.LblCrvSpcValue = MapDefault.LblCrvSpc
        SetObj.LblCrvMinValue = MapDefault.LblCrvMin
        SetObj.LblLinBlkValue = MapDefault.LblLinBlk
        SetObj.LblLinVisValue = MapDefault.LblLinVis
        SetObj.LblLinTopValue = MapDefault.LblLinTop
        SetObj.LblLinBotValue = MapDefault.LblLinBot
        SetObj.LblLinMinValue = MapDefault.LblLinMin
        SetObj.LblLeaCrdValue = MapDefault.LblLeaCrd
        SetObj.LblLeaCrvValue = MapDefault.LblLeaCrv
        SetObj.LblLeaLinValue = MapDefault.LblLeaLin
        SetObj.LblSlpTplValue = MapDefault.LblSlpTpl
        SetObj.LblSizUpdValue = MapDefault.LblSizUpd
        SetObj.LblTxtOriValue = MapDefault.LblTxtOri
        SetObj.ParIncExtValue = MapDefault.ParIncExt
        SetObj.PntAttNamValue = MapDefault.PntAttNam
        SetObj.PntAttDesValue = MapDefault.PntAttDes
        SetObj.PntAttElvValue = MapDefault.PntAttElv
        SetObj.PntDecTolValue = MapDefault.PntDecTol
        SetObj.PntPmtDesValue = MapDefault.PntPmtDes
        SetObj.PntPmtElvValue = MapDefault.PntPmtElv
        SetObj.PntSymNamValue = MapDefault.PntSymNam
        SetObj.PntSizUpdValue = MapDefault.PntSizUpd
        SetObj.PntTxtFmtValue = MapDefault.PntTxtFmt
        SetObj.SurColMajValue = MapDefault.SurColMaj
        SetObj.SurColMinValue = MapDefault.SurColMin
        SetObj.SurDrwConValue = MapDefault.SurDrwCon
        SetObj.SurDrwIntValue = MapDefault.SurDrwInt
        SetObj.SurDrwMaxValue = MapDefault.SurDrwMax
        SetObj.SurDrwBndValue = MapDefault.SurDrwBnd
        SetObj.SurDrwTinValue = MapDefault.SurDrwTin
        SetObj.SurSptFmtValue = MapDefault.SurSptFmt
        SetObj.SurTinMthValue = MapDefault.SurTinMth

        ' Bound only after every value has been copied in, so the grid shows the loaded settings
        ' when it first reads SetObj.
        PrpGrd.SelectedObject = SetObj
        ' Both toggles default to unchecked when the registry has no saved value.
        DesReg.Checked = dReg.RegGetValue("MapWorks", "AppPntSet", "DesReg", False)
        AutTog.Checked = dReg.RegGetValue("MapWorks", "AppPntSet", "PntFmt", False)

        ' Rows appear in the dictionary's enumeration order; the Sort buttons reorder them by the
        ' first column.
        If Points.DesDic.Count > 0 Then
            For Each DesEly As KeyValuePair(Of String, String) In Points.DesDic
                DrtGrd.Rows.Add(New Object() {DesEly.Key, DesEly.Value})
            Next
        End If

        If Points.AutDic.Count > 0 Then
            For Each AutEry As KeyValuePair(Of String, Points.PointFormat) In Points.AutDic
                ' The values are added by position, so this array must follow AutGrd's column
                ' order, AutFnd through AutRot, which AutFormats and AutImp_Click address by
                ' column name.
                AutGrd.Rows.Add(New Object() {AutEry.Key, AutEry.Value.VisSta, AutEry.Value.InsLay, AutEry.Value.InsCol, AutEry.Value.PntLay, AutEry.Value.ElvLay, AutEry.Value.DesLay, AutEry.Value.SclFac, AutEry.Value.RotAng})
            Next
        End If

        'locate property node
        PrpTop = PrpGrd.SelectedGridItem
        ' Walks up from the selected item to the root, whose child items are the top-level
        ' categories whose states are saved on close.
        While PrpTop.Parent IsNot Nothing
            PrpTop = PrpTop.Parent
        End While
        'retrieve child node values
        If PrpTop IsNot Nothing Then
            For PrpInd As Integer = 0 To PrpTop.GridItems.Count - 1
                ' Missing values default to True, so every category starts expanded the first time
                ' the dialog opens.
                PrpTop.GridItems(PrpInd).Expanded = CBool(dReg.RegGetValue("MapWorks", ObjKey, "Exp" & PrpInd.ToString("000"), True))
            Next
            ' Sets the property grid's splitter to 175.
            DotNetSupp.GenForms.MoveSplitter(PrpGrd, 175)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the form's position only when its whole rectangle fits in one screen's working area; a
    ''' form straddling two monitors or lying partly off-screen is centered on its parent.
    ''' </summary>
    Private Sub MainForm_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible = True Then
            Dim bInside As Boolean = False
            For Each singleScreen As Screen In Screen.AllScreens
                If (singleScreen.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height))) Then
                    bInside = True
                    Exit For
                End If
            Next
            If bInside = False Then
                CenterToParent()
            End If
        End If
    End Sub

    ''' <summary>
    ''' ObjKey serves as the help topic.
    ''' </summary>
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
#End Region

#Region "Auto Format - DataGrid - Handles"
    ''' <summary>
    ''' The auto-format buttons below hand AutGrd to DotNetSupp.GenDataGrid or SendToBrowser; each
    ''' one sends the grid's current contents, including unsaved edits.
    ''' </summary>
    Private Sub AutCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutCpy.Click
        DotNetSupp.GenDataGrid.SendToClipboard(AutGrd)
    End Sub

    Private Sub AutExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutExl.Click
        DotNetSupp.GenDataGrid.SendToExcel(AutGrd, False)
    End Sub

    ''' <summary>
    ''' Needs at least one real row besides the new-row entry; otherwise it shows a message and no
    ''' dialog opens.
    ''' </summary>
    Private Sub AutExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutExp.Click
        If AutGrd.RowCount > 1 Then
            Using DiaReg As New SaveFileDialog
                DiaReg.Filter = "Auto Format Tables (*.aft)|*.aft"
                DiaReg.Title = "Export File"
                If DiaReg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    'write new autoformat file
                    ' Exported rows are built the same way as in Accept, but into a separate
                    ' dictionary, so Points.AutDic and the default file are untouched.
                    Dim AutDic As Dictionary(Of String, Points.PointFormat) = AutFormats()
                    ' The file has already been chosen at this point, but nothing is written when
                    ' a number fails to parse.
                    If AutDic Is Nothing Then
                        MsgBox("Scale and rotation must be numbers", MsgBoxStyle.Exclamation, Me.Text)
                        Exit Sub
                    End If
                    ' Writes only to the chosen file; Points.AutDic and default.aft change only
                    ' through Accept.
                    Points.AutoFormatWrite(AutDic, DiaReg.FileName)
                End If
            End Using
        Else
            MsgBox("Nothing to Write", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Grid rows are replaced only when the read dictionary has entries, so a file that yields
    ''' nothing leaves the current table in place. The imported rows reach Points.AutDic and
    ''' default.aft only when Accept is pressed.
    ''' </summary>
    Private Sub AutImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutImp.Click
        Using DiaReg As New OpenFileDialog
            DiaReg.Filter = "Auto Format Tables (*.aft)|*.aft"
            DiaReg.Title = "Import File"
            If DiaReg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim AutDic As New Dictionary(Of String, Points.PointFormat)
                Points.AutoFormatRead(AutDic, DiaReg.FileName)
                If AutDic.Count > 0 Then
                    Dim RowInd As Integer
                    AutGrd.Rows.Clear()
                    For Each AutEly As KeyValuePair(Of String, Points.PointFormat) In AutDic
                        ' Rows.Add() returns the new row's index, and the cells are then filled by
                        ' column name, so this does not depend on column order.
                        RowInd = AutGrd.Rows.Add()
                        AutGrd.Rows(RowInd).Cells("AutFnd").Value = AutEly.Key
                        AutGrd.Rows(RowInd).Cells("AutVis").Value = AutEly.Value.VisSta
                        AutGrd.Rows(RowInd).Cells("AutIns").Value = AutEly.Value.InsLay
                        AutGrd.Rows(RowInd).Cells("AutCol").Value = AutEly.Value.InsCol
                        AutGrd.Rows(RowInd).Cells("AutPnt").Value = AutEly.Value.PntLay
                        AutGrd.Rows(RowInd).Cells("AutElv").Value = AutEly.Value.ElvLay
                        AutGrd.Rows(RowInd).Cells("AutDes").Value = AutEly.Value.DesLay
                        AutGrd.Rows(RowInd).Cells("AutScl").Value = AutEly.Value.SclFac
                        AutGrd.Rows(RowInd).Cells("AutRot").Value = AutEly.Value.RotAng
                    Next
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Commits each edit as soon as the cell becomes dirty, so a cell's Value already holds the
    ''' edit while the user is still in that cell.
    ''' </summary>
    Private Sub AutGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutGrd.CurrentCellDirtyStateChanged
        If AutGrd.IsCurrentCellDirty Then
            AutGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub AutPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutPrt.Click
        SendToBrowser(AutGrd)
    End Sub

    Private Sub AutSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutSrt.Click
        ' Sorts on column 0, the lookup key, with the "A" argument passed to
        ' DotNetSupp.GenDataGrid.Sort.
        DotNetSupp.GenDataGrid.Sort(AutGrd, 0, "A")
    End Sub

    Private Sub AutWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutWrd.Click
        DotNetSupp.GenDataGrid.SendToWord(AutGrd, False)
    End Sub
#End Region

#Region "Full Description - DataGrid - Handles"

    ''' <summary>
    ''' The description buttons mirror the auto-format ones and send DrtGrd's current contents,
    ''' including unsaved edits.
    ''' </summary>
    Private Sub DrtCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrtCpy.Click
        DotNetSupp.GenDataGrid.SendToClipboard(DrtGrd)
    End Sub

    Private Sub DrtExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrtExl.Click
        DotNetSupp.GenDataGrid.SendToExcel(DrtGrd, False)
    End Sub

    ''' <summary>
    ''' Builds a separate dictionary with the same first-key-wins rule as Accept and writes it only
    ''' to the chosen file; Points.DesDic and default.drt are untouched.
    ''' </summary>
    Private Sub DrtExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrtExp.Click
        If DrtGrd.RowCount > 1 Then
            Using DiaReg As New SaveFileDialog
                DiaReg.Filter = "Description Replacement Tables (*.drt)|*.drt"
                DiaReg.Title = "Export File"
                If DiaReg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    'write new full description file
                    Dim DrtDic As New Dictionary(Of String, String)
                    Dim drtKey As String
                    Dim drtVal As String
                    Dim i As Integer
                    For i = 0 To DrtGrd.RowCount - 2
                        drtKey = DrtGrd.Item(0, i).Value.ToString.Trim
                        drtVal = DrtGrd.Item(1, i).Value.ToString.Trim
                        If Not DrtDic.ContainsKey(drtKey) Then DrtDic.Add(drtKey, drtVal)
                    Next
                    Points.FullDescWrite(DrtDic, DiaReg.FileName)
                End If
            End Using
        Else
            MsgBox("Nothing to Write", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' As with auto formats, the table is replaced only when the file yields entries, and it
    ''' reaches Points.DesDic only through Accept.
    ''' </summary>
    Private Sub DrtImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrtImp.Click
        Using DiaReg As New OpenFileDialog
            DiaReg.Filter = "Description Replacement Tables (*.drt)|*.drt"
            DiaReg.Title = "Import File"
            If DiaReg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim DrtDic As New Dictionary(Of String, String)
                Points.FullDescRead(DrtDic, DiaReg.FileName)
                If DrtDic.Count > 0 Then
                    DrtGrd.Rows.Clear()
                    For Each DrtEly As KeyValuePair(Of String, String) In DrtDic
                        DrtGrd.Rows.Add(New Object() {DrtEly.Key, DrtEly.Value})
                    Next
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same immediate commit as AutGrd, so edited description cells hold their new Value while
    ''' still in edit.
    ''' </summary>
    Private Sub DrtGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrtGrd.CurrentCellDirtyStateChanged
        If DrtGrd.IsCurrentCellDirty Then
            DrtGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub DrtPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrtPrt.Click
        SendToBrowser(DrtGrd)
    End Sub

    Private Sub DrtSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrtSrt.Click
        ' Sorts on the key column 0, using the same arguments as the auto-format sort.
        DotNetSupp.GenDataGrid.Sort(DrtGrd, 0, "A")
    End Sub

    Private Sub DrtWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrtWrd.Click
        DotNetSupp.GenDataGrid.SendToWord(DrtGrd, False)
    End Sub
#End Region

End Class
