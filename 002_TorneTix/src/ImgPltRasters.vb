' Exports the paper-space layouts of the active drawing as raster images, each with a world file
' that places the image in model coordinates. On load the form restores saved settings, fills the
' grid with one row per non-Model layout (limits size and pixel size from the chosen PPI) and
' writes the embedded PC3/PMP plotter files into the Plotters folder under ROAMABLEROOTPREFIX.
' Accept then plots each checked row to a file through that plotter and writes the matching world
' file. The row Tag carries the layout ObjectId from load to Accept, and the settings are saved
' again on closing.
Imports DotNetSupp
Imports System.IO
Imports System.Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.PlottingServices

Public Class ImgPltRasters
  ''' <summary>
  ''' Stays True until the grid is filled in Load, so the PPI handler does nothing while the
  ''' restored PPI value is being set.
  ''' </summary>
  Dim IsInit As Boolean = True
  ''' <summary>
  ''' Used both as the registry key for this form's settings and as the help topic key.
  ''' </summary>
  Dim ObjKey As String = "ImgPltRas"

  Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
    If PrcGrd.Rows.Count > 0 Then
      ' ObjectId.GetObject needs an active transaction; this one is open for the whole loop and is
      ' committed once every row is done.
      Using TmpTrn As Transaction = ActDbs.TransactionManager.StartTransaction
        Using CurLyoMng As LayoutManager = LayoutManager.Current
          Dim CurLyo As String = CurLyoMng.CurrentLayout
          For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
            ' Only checked rows are plotted; unchecked rows keep an empty result cell.
            If PrcGrd.Item("ChkCol", RowIdx).Value = True Then
              ' The Tag is used instead of the layout name column, so the link holds even after
              ' the grid is sorted.
              Dim RowId As ObjectId = CType(PrcGrd.Rows(RowIdx).Tag, ObjectId)
              Dim TmpLyo As Layout = RowId.GetObject(OpenMode.ForRead)
              ' The layout is made current before plotting and stays current while its corners are
              ' converted to model space below; DoEvents lets the editor redraw after the switch.
              CurLyoMng.CurrentLayout = TmpLyo.LayoutName
              GenSystem.DoEvents()
              ' OutFol is expected to end with a backslash, which SelFol adds, because the name is
              ' built by plain concatenation.
              Dim RstFleNme As String = OutFol.Text & TmpLyo.LayoutName & "." & OutFmt.Text.ToLower

              ' These are read as display strings because they are placed in the media name and
              ' later turned back into numbers with CDbl.
              Dim RstHgtPix As String = PrcGrd.Item("HgtPix",RowIdx).FormattedValue
              Dim RstWidPix As String = PrcGrd.Item("WidPix",RowIdx).FormattedValue

              ' The plot window is the layout's limits, which are the same extents used for the
              ' grid sizes at load.
              Dim TmpExt As New Extents2d
              TmpExt.AddPoint(TmpLyo.Limits.MinPoint)
              TmpExt.AddPoint(TmpLyo.Limits.MaxPoint)

              Dim PltInf As New PlotInfo
              PltInf.Layout = RowId
              ' The settings are copied from the layout and changed only here as an override, so
              ' the stored layout itself is left as it was.
              Dim PltSet As New PlotSettings(TmpLyo.ModelType)
              PltSet.CopyFrom(TmpLyo)
              Dim PltSetVal As PlotSettingsValidator = PlotSettingsValidator.Current
              PltSetVal.SetPlotWindowArea(PltSet, TmpExt)
              PltSetVal.SetPlotType(PltSet, PlotType.Window)
              ' Scale-to-fit stretches the limits window over the whole media, so each pixel
              ' covers width divided by pixel count.
              PltSetVal.SetStdScaleType(PltSet, StdScaleType.ScaleToFit)
              ' Builds a custom raster size name, for example 2000 x 1400 pixels gives
              ' "UserDefinedRaster (2000.00 x 1400.00Pixels)".
              Dim PrnNme As String = "UserDefinedRaster (" & RstWidPix & ".00 x " & RstHgtPix & ".00Pixels)"

              ' Resolves to the PC3 file written at load. Only "TorneTix PlotToPNG.pc3" is written
              ' there.
              PltSetVal.SetPlotConfigurationName(PltSet, "TorneTix " & "PlotTo" & OutFmt.Text & ".pc3", PrnNme)
              PltSetVal.SetPlotRotation(PltSet, PlotRotation.Degrees000)
              PltInf.OverrideSettings = PltSet
              Dim PltInfVal As New PlotInfoValidator
              ' MatchEnabled lets validation pick a matching media if the named size does not
              ' exactly fit the device.
              PltInfVal.MediaMatchingPolicy = MatchingPolicy.MatchEnabled
              PltInfVal.Validate(PltInf)
              ' A layout is skipped with a message if another plot is running; its result cell
              ' then stays empty.
              If PlotFactory.ProcessPlotState = ProcessPlotState.NotPlotting Then
                Using TmpEng As PlotEngine = PlotFactory.CreatePublishEngine
                  Using PltPrg As New PlotProgressDialog(False, 1, True)
                    With PltPrg
                      .PlotMsgString(PlotMessageIndex.DialogTitle) = "Custom Preview Progress"
                      .PlotMsgString(PlotMessageIndex.CancelJobButtonMessage) = "Cancel Job"
                      .PlotMsgString(PlotMessageIndex.CancelSheetButtonMessage) = "Cancel Sheet"
                      .PlotMsgString(PlotMessageIndex.SheetSetProgressCaption) = "Sheet Set Progress"
                      .PlotMsgString(PlotMessageIndex.SheetProgressCaption) = "Sheet Progress"
                      .LowerPlotProgressRange = 0
                      .UpperPlotProgressRange = 100
                      .PlotProgressPos = 0
                      .OnBeginPlot()
                      .IsVisible = True
                      ' The engine calls must stay nested in this order (plot, document, page,
                      ' graphics), with the progress dialog's begin and end calls around them.
                      TmpEng.BeginPlot(PltPrg, Nothing)
                      ' The True argument together with RstFleNme sends the output to that file
                      ' instead of a device.
                      TmpEng.BeginDocument(PltInf, ActDoc.Name, Nothing, 1, True, RstFleNme)
                      .OnBeginSheet()
                      .LowerSheetProgressRange = 0
                      .UpperSheetProgressRange = 100
                      .SheetProgressPos = 0
                      Dim PltPagInf As New PlotPageInfo
                      TmpEng.BeginPage(PltPagInf, PltInf, True, Nothing)
                      TmpEng.BeginGenerateGraphics(Nothing)
                      TmpEng.EndGenerateGraphics(Nothing)
                      TmpEng.EndPage(Nothing)
                      .SheetProgressPos = 100
                      .OnEndSheet()
                      TmpEng.EndDocument(Nothing)
                      .PlotProgressPos = 100
                      .OnEndPlot()
                      TmpEng.EndPlot(Nothing)
                    End With
                  End Using
                End Using
                PrcGrd.Item("ResCol", RowIdx).Value = "Plot File Complete"
                ' The paper-space corners of the limits are mapped into model space, and the
                ' raster's georeference comes from these two points.
                Dim MinPntMod3d As Point3d = TransPaperToModel(ActEdt, TmpExt.MinPoint.To3D)
                Dim MaxPntMod3d As Point3d = TransPaperToModel(ActEdt, TmpExt.MaxPoint.To3D)

                Dim RstHgtMod As Double = MaxPntMod3d.Y - MinPntMod3d.Y
                Dim RstWidMod As Double = MaxPntMod3d.X - MinPntMod3d.X
                ' Gives model units per pixel, for example a model width of 5000 over 2000 pixels
                ' is 2.5 per pixel, which moves the origin X by 1.25.
                Dim RstSclPix As Double = RstWidMod / CDbl(RstWidPix)
                Dim RstSclLin As Double = RstHgtMod / CDbl(RstHgtPix)

                ' World-file origins refer to the centre of the upper-left pixel, hence the
                ' half-pixel shift.
                Dim RstUlx As Double = MinPntMod3d.X + (RstSclPix * 0.5)
                Dim RstUly As Double = MaxPntMod3d.Y - (RstSclLin * 0.5)
                Dim RstWldExt As String = "." & OutFmt.Text.ToLower
                ' Keeps the dot, the first letter and the third letter of the format, then adds
                ' "w", so ".png" becomes ".pgw" and ".tif" becomes ".tfw"; the format must have at
                ' least three characters.
                Dim RstWldSfx As String = RstWldExt.Substring(0, 2) & RstWldExt.Substring(3,1)
                Dim RstWldFle As String = RstFleNme.Replace(RstWldExt,"") & RstWldSfx.ToLower & "w"
                Using ImgWld As StreamWriter = New StreamWriter(RstWldFle, False, System.Text.Encoding.Default)
                  ' World file order is X pixel size, two zero rotation terms, the negative Y
                  ' pixel size (rows run downward), then the upper-left pixel centre X and Y.
                  ImgWld.WriteLine(RstSclPix.ToString("F16"))
                  ImgWld.WriteLine(0.0.ToString("F16"))
                  ImgWld.WriteLine(0.0.ToString("F16"))
                  ImgWld.WriteLine("-" & RstSclLin.ToString("F16"))
                  ImgWld.WriteLine(RstUlx.ToString("F16"))
                  ImgWld.WriteLine(RstUly.ToString("F16"))
                  ImgWld.Close()
                End Using
              Else
                ActEdt.WriteMessage(vbLf & "Another plot is in progress.")
              End If
            End If
          Next
          ' Puts back the layout that was current before the loop, whether or not any rows were
          ' plotted.
          CurLyoMng.CurrentLayout = CurLyo
        End Using
        TmpTrn.Commit
      End Using
      ' The report shows the grid, including each row's result text, after all plots have run.
      If OutRep.Checked = True Then
        SendToBrowser(PrcGrd)
      End If
      Close()
    Else
      MsgBox("Nothing to Process", MsgBoxStyle.Exclamation, Me.Text)
    End If
  End Sub
  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Close()
  End Sub
  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    ' Saved on any close path, including Accept, Cancel and Escape, so the next Load restores
    ' them.
    GenRegistry.RegPutValue("MapWorks", ObjKey, "OutFmt", OutFmt.Text)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "OutRep", OutRep.Checked)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "PpiLst", PPiLst.Text)
  End Sub
  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then Me.Close()
  End Sub
  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If DarkTheme(ActEdt) = True Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
    If System.Diagnostics.Debugger.IsAttached = False Then
      Me.Text = "MapWorks " & Me.Text
    End If

    ' Defaults are used when nothing has been saved: PNG output, report on, 200 PPI.
    OutFmt.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "OutFmt", "PNG"))
    OutRep.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "OutRep", True))
    PPiLst.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "PpiLst", "200"))
    '----------------------------------------------------------------------------------------------------------
    OutFol.Text = DwgPath(ActEdt)
    '----------------------------------------------------------------------------------------------------------
    PrcGrd.SuspendLayout()
    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      For Each TmpLyo As KeyValuePair(Of String,ObjectId) In LayoutDictionary(ActDbs) 
        Dim TmpPap As Layout = CType(TmpLyo.Value.GetObject(OpenMode.ForRead), Layout)
        ' The Model layout is left out by a case-insensitive name check, so only paper layouts are
        ' listed.
        If TmpPap.LayoutName.ToUpper.Equals("MODEL") = False Then
          Dim TmpExt As New Extents2d
          TmpExt.AddPoint(TmpPap.Limits.MinPoint)
          TmpExt.AddPoint(TmpPap.Limits.MaxPoint)
          Dim RowInx As Integer = PrcGrd.Rows.Add
          PrcGrd.Item("ChkCol", RowInx).Value = True
          PrcGrd.Item("LyoCol", RowInx).Value = TmpLyo.Key
          PrcGrd.Item("HgtCol", RowInx).Value = TmpExt.Height
          PrcGrd.Item("WidCol", RowInx).Value = TmpExt.Width
          ' Pixel size is limits size times the PPI, for example a width of 10 at 200 PPI gives
          ' 2000 pixels.
          PrcGrd.Item("HgtPix", RowInx).Value = TmpExt.Height * GenStrings.ToInteger(PPiLst.Text)
          PrcGrd.Item("WidPix", RowInx).Value = TmpExt.Width * GenStrings.ToInteger(PPiLst.Text)
          PrcGrd.Rows(RowInx).Tag = TmpLyo.Value
        End If
      Next
      ActTrn.Commit()
    End Using
    ' Sorts by the second column in ascending order; Accept relies on the row Tags, not on row
    ' order.
    GenDataGrid.Sort(PrcGrd, 1, "A")
    PrcGrd.ResumeLayout()
    Me.KeyPreview = True
    ' The grid is now filled, so later PPI changes recalculate the pixel columns.
    IsInit = False
    '----------------------------------------------------------------------------------------------------------
    'Write Plotters to RoamableRoot Folder
    '----------------------------------------------------------------------------------------------------------
    Dim TmrSta As DateTime = Now
    EchoString(ActEdt, "DS> Copying PC3/PMP Files to RoamableRootPrefix Folder ... ", False)
    GenSystem.DoEvents()
    Dim RtnRte AS String = CType(Application.GetSystemVariable("ROAMABLEROOTPREFIX"),String)
    Dim Pc3Fnm AS String = RtnRte & "Plotters\TorneTix PlotToPNG.pc3"
    Dim Pc3Dta() As Byte = My.Resources.TorneTix_PlotToPNG_pc3
    ' Both plotter files are written again on every load, replacing any earlier copies.
    File.WriteAllBytes(Pc3Fnm,Pc3Dta)
    Dim PmpFnm As String = RtnRte & "Plotters\PMP Files\TorneTix PlotToPNG.pmp"
    Dim PmpDta() As Byte = My.Resources.TorneTix_PlotToPNG_pmp
    File.WriteAllBytes(PmpFnm,PmpDta)
    EchoString(ActEdt, "DS> Copying PC3/PMP Files to RoamableRootPrefix Folder ... " & Now.Subtract(TmrSta).TotalSeconds.ToString("0.0000 Seconds"), True)
    GenSystem.DoEvents()
    ' Under a debugger the output folder is forced to a fixed temporary folder, replacing the
    ' drawing's path.
    If System.Diagnostics.Debugger.IsAttached = True Then
      OutFol.Text = "D:\TEMP\"
    End If
  End Sub
  Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
    ' Clears the selection so no cell is highlighted when the form first opens.
    PrcGrd.CurrentCell = Nothing
  End Sub
  Private Sub PPiLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PPiLst.SelectedIndexChanged
    ' Recalculates pixel sizes from the stored limits sizes, so changing the PPI never compounds
    ' earlier values.
    If Not IsInit Then
      For RowIdx As Integer = 0 To PrcGrd.RowCount -1
        PrcGrd.Item("HgtPix",RowIdx).Value = PrcGrd.Item("HgtCol", RowIdx).Value * GenStrings.ToInteger(PPiLst.Text)
        PrcGrd.Item("WidPix",RowIdx).Value = PrcGrd.Item("WidCol", RowIdx).Value * GenStrings.ToInteger(PPiLst.Text)
      Next
    End If
  End Sub
  Private Sub PrcGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
    If PrcGrd.IsCurrentCellDirty Then
      ' Checkbox edits are committed at once, so the checked value is already stored when Accept
      ' reads it, even if the focus has not left the cell.
      If PrcGrd.Columns(PrcGrd.CurrentCell.ColumnIndex).CellType.Equals(GetType(DataGridViewCheckBoxCell)) Then
        PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
      End If
    End If
  End Sub
  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)
  End Sub

  Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
    For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
      PrcGrd.Item("ChkCol", RowIdx).Value = True
    Next
  End Sub
  Private Sub SelFol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelFol.Click
    Using FldBrw As New FolderBrowserDialog
      FldBrw.Description = "Select Folder"
      FldBrw.ShowNewFolderButton = False
      FldBrw.SelectedPath = OutFol.Text
      Dim FlwDlg As DialogResult = FldBrw.ShowDialog()
      If FlwDlg = Windows.Forms.DialogResult.OK Then
        OutFol.Text = FldBrw.SelectedPath
        ' The trailing backslash is needed because Accept adds the layout name directly to this
        ' text.
        If Not OutFol.Text.EndsWith("\") Then OutFol.Text &= "\"
      End If
    End Using
  End Sub
  Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
    For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
      PrcGrd.Item("ChkCol", RowIdx).Value = False
    Next
  End Sub

  Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
    GenDataGrid.SendToClipboard(PrcGrd)
  End Sub
  Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
    GenDataGrid.SendToExcel(PrcGrd, True)
  End Sub
  ''' <summary>
  ''' This handler is wired to the TbrBro button despite its name.
  ''' </summary>
  Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
    SupExtDataGrid.SendToBrowser(PrcGrd)
  End Sub
  Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
    GenDataGrid.SendToFile(PrcGrd)
  End Sub
  Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
    SupExtDataGrid.SendToTable(PrcGrd)
  End Sub
  Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
    GenDataGrid.SendToWord(PrcGrd, True)
  End Sub
End Class
