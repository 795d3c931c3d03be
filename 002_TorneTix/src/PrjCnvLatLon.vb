' Converts latitude/longitude text into survey points shown in a grid, optionally reprojects them,
' and writes them to the drawing or to a point file. Text comes in through FilSel_Click or by
' typing into RawTxt. PrcDat_Click parses each line by the chosen angle format and fills ResGrd,
' and when the source and target systems differ it replaces the northing and easting columns with
' transformed values. Accept_Click reads ResGrd back into SurveyPoint objects, so the grid is the
' only hand-off between parsing and output. System and option choices are saved to the registry on
' closing and restored on load.
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Public Class PrjCnvLatLon
    ''' <summary>
    ''' Key passed to ShowHelp by ShoHlp_Click.
    ''' </summary>
    Dim ObjKey As String = "PrjCnvLlc"

    ''' <summary>
    ''' Points are rebuilt from the grid cells, not from the parsed data, so what gets written is
    ''' whatever ResGrd holds at that moment; columns are read as name, northing, easting,
    ''' elevation, description. The form stays open when a write sets an error message and closes
    ''' only when Msg stays empty.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        If ResGrd.Rows.Count > 0 Then

            Dim Msg As String
            Dim SelLst As New List(Of SurveyPoint)
            Dim Trn As Autodesk.AutoCAD.DatabaseServices.Transaction
            For I = 0 To ResGrd.Rows.Count - 1
                Dim Nxt As New SurveyPoint
                Nxt.Point = CStr(ResGrd(0, I).Value)
                Nxt.Northing = CDbl(ResGrd(1, I).Value)
                Nxt.Easting = CDbl(ResGrd(2, I).Value)
                Nxt.Elevation = CDbl(ResGrd(3, I).Value)
                Nxt.RawDescription = CStr(ResGrd(4, I).Value)
                ' The full description copies the raw text unchanged.
                Nxt.FullDescription = Nxt.RawDescription
                SelLst.Add(Nxt)
            Next

            'Write the Points
            Msg = ""
            ' The wait cursor plus DoEvents lets the cursor repaint before the write starts.
            Me.Cursor = Cursors.WaitCursor
            GenSystem.DoEvents()
            If OutDwg.Checked = True Then 'Draw Points
                ' Point creation runs inside a transaction that is committed even when some points
                ' fail; a returned count below the input count is what flags a partial failure.
                Trn = ActDbs.TransactionManager.StartTransaction
                Try
                    If Points.Add(SelLst, True, PntGrp.Text).Count < SelLst.Count Then
                        Msg = "Error Creating One or More Points"
                    End If
                    Trn.Commit()
                Finally
                    If Not Trn Is Nothing Then Trn.Dispose()
                End Try
            ElseIf OutFil.Checked = True Then 'Output File
                If Not PointSupport.PntFileWrite(PntFil.Text, SelLst) Then
                    Msg = "Error Creating File:" & vbCrLf & PntFil.Text
                End If
            End If
            Me.Cursor = Cursors.Default
            GenSystem.DoEvents()

            If GenStrings.IsValid(Msg) Then
                MsgBox(Msg, MsgBoxStyle.Exclamation, Me.Text)
            Else
                Me.Close()
            End If
        Else
            MsgBox("Nothing in Grid to Save", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the whole chosen file into RawTxt using Encoding.Default; nothing is parsed until
    ''' PrcDat_Click runs.
    ''' </summary>
    Private Sub FilSel_Click(sender As System.Object, e As System.EventArgs) Handles DatSel.Click
        Dim Dlg As New OpenFileDialog
        Dlg.Filter = "All Supported Formats|*.csv;*.txt|Comma Separated Values File (*.csv)|*.csv|Ascii Text Files (*.txt)|*.txt"
        Dlg.Title = "Select Input File"
        If Dlg.ShowDialog = DialogResult.OK Then
            DatFil.Text = Dlg.FileName
            RawTxt.Text = My.Computer.FileSystem.ReadAllText(DatFil.Text, System.Text.Encoding.Default)
        End If
    End Sub

    ''' <summary>
    ''' Persists both coordinate systems and the format and output choices so MainForm_Load can
    ''' restore them next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        RegPutValue("MapWorks", "PrjGenCfg", "LstSrc", SrcTxt.Text)
        RegPutValue("MapWorks", "PrjGenCfg", "LstTar", TarTxt.Text)
        RegPutValue("MapWorks", "PrjGenCfg", "UseDpd", UseDPD.Checked)
        RegPutValue("MapWorks", "PrjGenCfg", "UseDmx", UseDMX.Checked)
        RegPutValue("MapWorks", "PrjGenCfg", "UseDms", UseDMS.Checked)
        RegPutValue("MapWorks", "PrjGenCfg", "OutDwg", OutDwg.Checked)
        RegPutValue("MapWorks", "PrjGenCfg", "OutFil", OutFil.Checked)
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then
            SetDark(Me, AppUseBlu)
        End If

        If Not Debugger.IsAttached Then Text = "MapWorks " & Text

        ' Saved systems are restored only when both are non-empty; calling each Validated handler
        ' directly refreshes its description label and converts a stored numeric code to an alias.
        Dim TmpSrc As String = CStr(RegGetValue("MapWorks", "PrjGenCfg", "LstSrc", ""))
        Dim TmpTar As String = CStr(RegGetValue("MapWorks", "PrjGenCfg", "LstTar", ""))

        ' When nothing is saved, the defaults are file output and the UseDPD format.
        OutDwg.Checked = CBool(RegGetValue("MapWorks", "PrjGenCfg", "OutDwg", False))
        OutFil.Checked = CBool(RegGetValue("MapWorks", "PrjGenCfg", "OutFil", True))

        UseDPD.Checked = CBool(RegGetValue("MapWorks", "PrjGenCfg", "UseDpd", True))
        UseDMX.Checked = CBool(RegGetValue("MapWorks", "PrjGenCfg", "UseDmx", False))
        UseDMS.Checked = CBool(RegGetValue("MapWorks", "PrjGenCfg", "UseDms", False))

        If IsValid(TmpSrc) And IsValid(TmpTar) Then
            SrcTxt.Text = TmpSrc
            SrcTxt_Validated(Nothing, Nothing)

            TarTxt.Text = TmpTar
            TarTxt_Validated(Nothing, Nothing)
        End If

        ' Group names are read inside a transaction that is disposed without a commit, and the
        ' first group is selected.
        Dim Trn As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
        Try
            PntGrp.Items.AddRange(Points.GroupNames().ToArray)
            PntGrp.SelectedIndex = 0
        Finally
            If Not Trn Is Nothing Then Trn.Dispose()
        End Try

        ' The first export filter is the starting format; PntFil_TextChanged later switches it to
        ' match the file extension.
        ExpFmt.Items.AddRange(PntExportFilters.ToArray)
        ExpFmt.Text = CStr(ExpFmt.Items(0))

        ' When running from a path containing .bundle, the system text boxes become read-only, so
        ' systems can only be changed through the SrcSel and TarSel pickers.
        If My.Application.Info.DirectoryPath.Contains(".bundle") Then
            SrcTxt.ReadOnly = True
            TarTxt.ReadOnly = True
        End If

        Cancel.Focus()
    End Sub
    ''' <summary>
    ''' Enables only the controls for the chosen output mode: the point group for drawing output,
    ''' and the file name and format for file output.
    ''' </summary>
    Private Sub OutOpt_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OutDwg.CheckedChanged, OutFil.CheckedChanged
        PntLbl.Enabled = OutDwg.Checked
        PntGrp.Enabled = OutDwg.Checked
        NamLbl.Enabled = OutFil.Checked
        FmtLbl.Enabled = OutFil.Checked
        PntFil.Enabled = OutFil.Checked
        PntSel.Enabled = OutFil.Checked
        ExpFmt.Enabled = OutFil.Checked
    End Sub

    ''' <summary>
    ''' Selects the first export filter whose text contains the file's extension, ignoring case; for
    ''' pts.csv, .CSV matches the first filter listing *.csv. A name with no extension gives an
    ''' empty string, which every item contains, so index 0 is chosen.
    ''' </summary>
    Private Sub PntFil_TextChanged(sender As System.Object, e As System.EventArgs) Handles PntFil.TextChanged
        Dim Ext As String = IO.Path.GetExtension(PntFil.Text).ToUpper()
        For I = 0 To ExpFmt.Items.Count - 1
            If ExpFmt.Items(I).ToString.ToUpper.Contains(Ext) Then
                ExpFmt.SelectedIndex = I
                Exit Sub
            End If
        Next
    End Sub

    Private Sub PntSel_Click(sender As System.Object, e As System.EventArgs) Handles PntSel.Click
        Dim Dlg As New SaveFileDialog
        Dlg.Filter = ExtFilters(PntExportFilters)
        Dlg.Title = "Select Output File"
        ' With OverwritePrompt off, picking an existing file asks for no confirmation here.
        Dlg.OverwritePrompt = False
        If Dlg.ShowDialog = DialogResult.OK Then
            PntFil.Text = Dlg.FileName
        End If
    End Sub

    Private Sub PrcDat_Click(sender As System.Object, e As System.EventArgs) Handles PrcDat.Click
        ' Text of 40 characters or fewer is ignored, and the grid is left untouched.
        If RawTxt.Text.Length > 40 Then
            ResGrd.Rows.Clear()
            ResGrd.SuspendLayout()

            Dim Ndx As Integer = 0
            Dim InpTxt As String = RawTxt.Text
            ' Dropping one trailing CRLF avoids an empty last line.
            If InpTxt.EndsWith(vbCrLf) Then
                InpTxt = InpTxt.Substring(0, InpTxt.Length - 2)
            End If
            Dim LstPts As New List(Of Point3d)
            ' Projection runs only when the source and target system texts differ; equal texts
            ' keep the parsed values as they are.
            Dim RunPrj As Boolean = SrcTxt.Text <> TarTxt.Text
            ' Splitting on CR alone leaves the LF at the start of later lines, which Trim removes.
            ' Rows are pre-added for every line and filled in order through Ndx.
            Dim LstLin As New List(Of String)(InpTxt.Split(CChar(vbCr)))
            ResGrd.Rows.Add(LstLin.Count)
            For Each Lin In LstLin
                Lin = Lin.Trim
                Dim LatLon As String = ""
                Dim BufLng, BufLat, BufEle As Double
                ' Fields are name, latitude, longitude, then an optional elevation and
                ' description. Lines with fewer than three fields are skipped without advancing
                ' Ndx, so the filled rows stay contiguous.
                Dim LinFld As New List(Of String)(Lin.Split(","c))
                If LinFld.Count < 3 Then Continue For
                ' With four fields in the UseDMS or UseDMX formats, the fourth is elevation if it
                ' is numeric and description otherwise: 12.5 becomes the elevation, while Corner
                ' becomes the description.
                If UseDMS.Checked Then
                    BufLng = Dms2DD(LinFld(2))
                    BufLat = Dms2DD(LinFld(1))
                    If LinFld.Count = 4 Then
                        If IsNumeric(LinFld(3)) Then
                            BufEle = GenStrings.ToDouble(LinFld(3))
                        Else
                            LatLon = LinFld(3)
                        End If
                    ElseIf LinFld.Count = 5 Then
                        BufEle = GenStrings.ToDouble(LinFld(3))
                        LatLon = LinFld(4)
                    End If
                ElseIf UseDPD.Checked Then
                    If LinFld.Count = 3 Then
                        BufLng = GenStrings.ToDouble(LinFld(2))
                        BufLat = GenStrings.ToDouble(LinFld(1))
                        BufEle = 0.0
                    Else
                        BufLng = GenStrings.ToDouble(LinFld(2))
                        BufLat = GenStrings.ToDouble(LinFld(1))
                        BufEle = GenStrings.ToDouble(LinFld(3))
                    End If
                    If LinFld.Count = 5 Then
                        LatLon = LinFld(4)
                    End If
                ElseIf UseDMX.Checked Then
                    BufLng = Dm2DD(LinFld(2))
                    BufLat = Dm2DD(LinFld(1))
                    If LinFld.Count = 4 Then
                        If IsNumeric(LinFld(3)) Then
                            BufEle = GenStrings.ToDouble(LinFld(3))
                        Else
                            LatLon = LinFld(3)
                        End If
                    ElseIf LinFld.Count = 5 Then
                        BufEle = GenStrings.ToDouble(LinFld(3))
                        LatLon = LinFld(4)
                    End If
                End If
                LatLon = GenStrings.StripTerminator(LatLon)
                ResGrd(0, Ndx).Value = LinFld(0)
                ' Latitude goes to the northing column and longitude to easting; Point3d takes
                ' longitude as X and latitude as Y to match.
                ResGrd(1, Ndx).Value = BufLat
                ResGrd(2, Ndx).Value = BufLng
                ResGrd(3, Ndx).Value = BufEle
                ResGrd(4, Ndx).Value = LatLon
                If RunPrj Then
                    LstPts.Add(New Point3d(BufLng, BufLat, BufEle))
                End If

                Ndx += 1
            Next
            ' Removes pre-added rows left empty by skipped lines, stopping at the grid's new-row
            ' placeholder.
            Do While Ndx < ResGrd.Rows.Count AndAlso Not ResGrd.Rows(Ndx).IsNewRow
                ResGrd.Rows.RemoveAt(Ndx)
            Loop

            If RunPrj Then
                LstPts = Project.TransformPoints(SrcTxt.Text, TarTxt.Text, LstPts)
                ProgressInit(ActEdt, "Populating: ", LstPts.Count)
                For I = 0 To ResGrd.RowCount - 1
                    Dim NxtPnt As Point3d = LstPts(I)
                    ResGrd(1, I).Value = NxtPnt.Y
                    ResGrd(2, I).Value = NxtPnt.X
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
            End If

            ' Clearing the current cell leaves no cell selected after the refill.
            ResGrd.CurrentCell = Nothing
            ResGrd.AutoResizeColumns()
            ResGrd.ResumeLayout()
        End If
    End Sub

    Private Sub SrcSel_Click(sender As System.Object, e As System.EventArgs) Handles SrcSel.Click
        Dim TmpSrc As String = Project.SelectSystem(SrcTxt.Text)
        ' An empty result from SelectSystem leaves the current source system unchanged.
        If TmpSrc.Length > 0 Then
            SrcTxt.Text = TmpSrc
            SrcTxt_Validated(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A purely numeric entry is treated as an EPSG code and replaced by its alias before the
    ''' description is looked up; an invalid entry leaves the description label as it was.
    ''' </summary>
    Private Sub SrcTxt_Validated(sender As Object, e As System.EventArgs) Handles SrcTxt.Validated
        If IsValid(SrcTxt.Text) Then
            If IsNumeric(SrcTxt.Text) Then
                SrcTxt.Text = Project.FindAliasFromEpsg(CInt(SrcTxt.Text))
            End If
            Dim MyPrj As Project.PrjDatRec = Project.SystemDetails(SrcTxt.Text)
            SrcDes.Text = Project.DisplayDescription(MyPrj)
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TarSel_Click(sender As System.Object, e As System.EventArgs) Handles TarSel.Click
        Dim TmpTar As String = Project.SelectSystem(TarTxt.Text)
        ' An empty result from SelectSystem leaves the current target system unchanged.
        If TmpTar.Length > 0 Then
            TarTxt.Text = TmpTar
            TarTxt_Validated(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Same handling as SrcTxt_Validated, applied to the target system and TarDes.
    ''' </summary>
    Private Sub TarTxt_Validated(sender As Object, e As System.EventArgs) Handles TarTxt.Validated
        If IsValid(TarTxt.Text) Then
            If IsNumeric(TarTxt.Text) Then
                TarTxt.Text = Project.FindAliasFromEpsg(CInt(TarTxt.Text))
            End If
            Dim MyPrj As Project.PrjDatRec = Project.SystemDetails(TarTxt.Text)
            TarDes.Text = Project.DisplayDescription(MyPrj)
        End If
    End Sub

    ''' <summary>
    ''' Each toolbar handler passes the whole ResGrd to a shared grid export helper.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click
        GenDataGrid.SendToClipboard(ResGrd)
    End Sub

    Private Sub TbrExl_Click(sender As System.Object, e As System.EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(ResGrd, False)
    End Sub

    Private Sub TbrPrt_Click(sender As System.Object, e As System.EventArgs) Handles TbrPrt.Click
        SendToBrowser(ResGrd)
    End Sub

    Private Sub TbrSav_Click(sender As System.Object, e As System.EventArgs) Handles TbrSav.Click
        GenDataGrid.SendToFile(ResGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As System.Object, e As System.EventArgs) Handles TbrTbl.Click
        SendToTable(ResGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(ResGrd, False)
    End Sub
End Class
