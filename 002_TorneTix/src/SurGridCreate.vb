' Builds raster grid surfaces and saves them to the drawing or to an external file. On the single
' tab the source is either the points of picked drawing objects or a TIN file. On the multiple tab
' every checked layer gets its own grid. Elevations come from a triangulation or from inverse
' distance weighting, and tagged boundaries can optionally be applied. SrcSel_Click fills PntLst,
' OidLst, MinPnt and MaxPnt, which Accept_Click and CelSiz_Validated later read, and ExtSel_Click
' sets GrdOpt for single-file saves. Form settings are restored from the registry on load and
' written back on close under ObjKey.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports GridSupport
Imports TinSupport

Imports DotNetSupp

Public Class SurGridCreate
    ''' <summary>
    ''' Output option derived from the filter picked in ExtSel_Click. It is used only for single-tab
    ''' external saves, and it stays 0 until a file is picked. Multiple-tab saves always pass 0.
    ''' </summary>
    Private GrdOpt As Integer

    Private TinHed As OldHeader
    Private TinEdg() As TinEdge
    Private TinLnk() As TinTriangle
    Private TinPts() As Point3d

    Private GrdHed As GridHeader
    Private GrdDat(,) As Double

    ''' <summary>
    ''' Object ids of the source entities. They are replaced by each successful pick and cleared per
    ''' layer on the multiple tab, and are passed on for break lines and boundary tags.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Deduplicated source points. The loops below declare local lists with the same name, which
    ''' shadow this field.
    ''' </summary>
    Private PntLst As New List(Of Point3d)

    ''' <summary>
    ''' Extents of the last object pick. They hold their default values until a pick is made, which
    ''' is why CelSiz_Validated tests them with IsValid.
    ''' </summary>
    Private MinPnt, MaxPnt As Point3d

    ''' <summary>
    ''' Key for the stored settings and for the help topic.
    ''' </summary>
    Private ObjKey As String = "SurGrdMak"

    ''' <summary>
    ''' Builds and saves the grid or grids and records any failed save or skipped layer in Err. The
    ''' form closes only when nothing failed; otherwise it stays open after the warning.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim Err As Boolean = False

        If TabCon.SelectedTab.Name = "SngPag" Then
            Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim SurNam As String = DateTimeKey(Nothing)

                ' The bounds are the extents from the last object pick (a TIN file source gets its
                ' own extents below), and the cell size is parsed from CelSiz.
                Dim AcGrd As New GridSurface(SurNam, New Extents3d(MinPnt, MaxPnt), ToDouble(CelSiz.Text))

                ' Uses the points and ids from the last SrcSel_Click pick. If no pick was made,
                ' PntLst is empty.
                If SngObj.Checked = True Then
                    If MthTri.Checked = True Then
                        Dim AcTin As New TinSurface

                        AcTin.SetPoints(PntLst)
                        ' Break lines are applied after the build and before the grid samples the
                        ' TIN, so the sampled heights include them.
                        AcTin.Build(True)

                        If AppBrk.Checked = True Then
                            AcTin.ApplyBreakLines(OidLst, "")
                        End If

                        AcGrd.ApplyTriangulation(AcTin)

                        AcGrd.IsValid = True

                    ElseIf MthInv.Checked = True Then

                        Dim DblPow As Double = ToDouble(InvVal.Text)
                        ' An empty radius box leaves Double.MaxValue, which no finite point
                        ' distance can exceed.
                        Dim DblRad As Double = Double.MaxValue

                        If InvRad.Text.Length > 0 Then DblRad = ToDouble(InvRad.Text)

                        AcGrd.ApplyInvDist(PntLst, DblRad, DblPow)

                    End If

                    If AppBnd.Checked = True Then
                        ' Boundaries are applied only when the DSMW_BOUNDTAG application id is
                        ' registered in the database; otherwise this step is skipped without a
                        ' message.
                        If HasAppId(ActDbs, "DSMW_BOUNDTAG") = True Then
                            EchoString(ActEdt, "DS> Applying Boundaries ... ", False)
                            ' DoEvents lets the editor message appear before the boundary work
                            ' starts.
                            DoEvents()

                            ' Each entry pairs a boundary index with that boundary's point list.
                            Dim AcTag As List(Of KeyValuePair(Of Integer, List(Of Point3d))) = Surfaces.GetTaggedData(OidLst, "DSMW_BOUNDTAG", "")

                            Dim Ind As Integer

                            For Each AcLst As KeyValuePair(Of Integer, List(Of Point3d)) In AcTag
                                Ind = AcLst.Key
                                Dim PntLst As List(Of Point3d) = AcLst.Value

                                For Pnt As Integer = 0 To PntLst.Count - 2
                                    AcGrd.ApplyBoundary(PntLst, Ind)
                                Next
                            Next

                            EchoString(ActEdt, "DS> Applying Boundaries, Done.", True)
                            DoEvents()
                        End If
                    End If

                ElseIf SngTin.Checked = True Then
                    ' SrcInf holds the file name chosen in SrcSel_Click. The grid is rebuilt with
                    ' the TIN's own extents, so the one created above from the pick extents is
                    ' discarded.
                    Dim AcTin As New TinSurface

                    AcTin.LoadFile(SrcInf.Text)
                    AcGrd = New GridSurface(SurNam, AcTin.Extents, ToDouble(CelSiz.Text))

                    AcGrd.ApplyTriangulation(AcTin)

                End If

                AcGrd.Description = GrdDes.Text
                Dim StoTyp As Boolean = False

                ' SaveFile and SaveGrid both report success as a Boolean, and a False result sets
                ' Err.
                If SngExt.Checked = True Then
                    StoTyp = AcGrd.SaveFile(ExtFil.Text, GrdOpt)
                Else
                    StoTyp = AcGrd.SaveGrid(SngNam.Text)
                End If

                If StoTyp = False Then Err = True

                AcGrd = Nothing

                ' The transaction is committed even when a save reported failure.
                AcTrn.Commit()
            End Using
        Else
            Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim SelObj As PromptSelectionResult
                Dim LayBeg As String
                Dim SelLst As List(Of TypedValue)
                Dim AcFlt As SelectionFilter

                ' Each checked layer is processed on its own, reusing the field lists as scratch
                ' space.
                For Each LayBeg In LayLst.CheckedItems
                    EchoString(ActEdt, "DS> Processing [" & LayBeg & "] ... ", True)

                    ' The lists are cleared so each layer's grid sees only that layer's objects.
                    OidLst.Clear()
                    PntLst.Clear()

                    SelLst = New List(Of TypedValue)
                    ' DXF group 8 is the layer name, so SelectAll takes every entity on this layer
                    ' without prompting.
                    SelLst.Add(New TypedValue(8, LayBeg))

                    AcFlt = New SelectionFilter(SelLst.ToArray)
                    SelObj = ActEdt.SelectAll(AcFlt)

                    ' Value is Nothing when the layer has no entities. The point list then stays
                    ' empty and the count test below marks an error.
                    If SelObj.Value IsNot Nothing Then
                        Dim AcObjIds() As ObjectId = SelObj.Value.GetObjectIds()

                        For Each AcObjId As ObjectId In AcObjIds
                            Dim AcEnt As Entity = AcObjId.GetObject(OpenMode.ForRead)
                            Dim PntArr As List(Of Point3d) = SupExtEntity.Points(AcEnt, -1)

                            PntLst.AddRange(PntArr.ToArray)

                            OidLst.Add(AcObjId)
                        Next
                    End If

                    ' Duplicates and, when IgnZer is checked, zero-elevation points are removed
                    ' before counting.
                    SupExtPoint3d.PurgeDups(PntLst, False)

                    If IgnZer.Checked = True Then PurgeZero(PntLst)

                    ' At least three points are required. For example, a layer with only two
                    ' points sets Err and is skipped, and the remaining layers are still
                    ' processed.
                    If PntLst.Count > 2 Then
                        ' The extents come from this layer's points, not from the single-tab pick.
                        Dim AcGrd As New GridSurface(DateTimeKey(Nothing), SupExtPoint3d.Extents(PntLst), ToDouble(CelSiz.Text))

                        If MthTri.Checked = True Then
                            Dim AcTin As New TinSurface

                            AcTin.SetPoints(PntLst)
                            AcTin.Build(True)

                            If AppBrk.Checked = True Then
                                AcTin.ApplyBreakLines(OidLst, "")
                            End If

                            AcGrd.ApplyTriangulation(AcTin)

                        Else
                            Dim DblPow As Double = InvVal.Text
                            Dim DblRad As Double = Double.MaxValue

                            If InvRad.Text.Length > 0 Then DblRad = ToDouble(InvRad.Text)

                            AcGrd.ApplyInvDist(PntLst, DblRad, DblPow)

                        End If

                        ' Here the tags are read without first checking HasAppId.
                        If AppBnd.Checked = True Then
                            EchoString(ActEdt, "DS> Applying Boundaries ... ", False)
                            DoEvents()

                            Dim AcTag As List(Of KeyValuePair(Of Integer, List(Of Point3d))) = Surfaces.GetTaggedData(OidLst, "DSMW_BOUNDTAG", "")

                            Dim Ind As Integer

                            For Each AcLst As KeyValuePair(Of Integer, List(Of Point3d)) In AcTag
                                Ind = AcLst.Key
                                Dim PntLst As List(Of Point3d) = AcLst.Value

                                For Pnt As Integer = 0 To PntLst.Count - 2
                                    AcGrd.ApplyBoundary(PntLst, Ind)
                                Next
                            Next

                            EchoString(ActEdt, "DS> Applying Boundaries, Done.", True)
                            DoEvents()
                        End If

                        ' The layer name prefixes the description, for example "[Roads] " followed
                        ' by the GrdDes text.
                        AcGrd.Description = "[" & LayBeg & "] " & GrdDes.Text

                        Dim StoTyp As Boolean = False

                        ' Files go to MulFol as LayerName.msg. Drawing grids replace the [LayNam]
                        ' token, so "Grid_[LayNam]" on layer Roads becomes "Grid_Roads". A name
                        ' without the token gives each layer the same name.
                        If MulExt.Checked = True Then
                            StoTyp = AcGrd.SaveFile(MulFol.Text & "\" & LayBeg & ".msg", 0)
                        Else
                            StoTyp = AcGrd.SaveGrid(MulNam.Text.Replace("[LayNam]", LayBeg))
                        End If

                        If StoTyp = False Then Err = True

                        AcGrd = Nothing
                    Else
                        Err = True
                    End If
                Next

                AcTrn.Commit()
            End Using
        End If

        If Err = True Then
            MsgBox("Error processing one or more grids.", MsgBoxStyle.Exclamation, Me.Text)
        Else
            Me.Close()

            ' USERS4 is set to "Surfaces" only after a run with no errors.
            Application.SetSystemVariable("USERS4", "Surfaces")
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the estimated cell count and storage size for the picked extents. For example, 1000 by
    ''' 500 units with a cell size of 10 gives 50 rows by 100 columns, 5000 cells, and 5000·8/1024 ≈
    ''' 39KB. Nothing changes when there is no pick or the size is not positive.
    ''' </summary>
    Private Sub CelSiz_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CelSiz.Validated
        If IsValid(MinPnt) = True AndAlso IsValid(MaxPnt) = True Then
            Dim DblSiz As Double = ToDouble(CelSiz.Text)

            If DblSiz > 0.0 Then
                Dim RowCnt As Double = Math.Round((MaxPnt.Y - MinPnt.Y) / DblSiz)
                Dim ColCnt As Double = Math.Round((MaxPnt.X - MinPnt.X) / DblSiz)

                CelDat.Text = Format(RowCnt * ColCnt, "0") & " Cells," & Format((RowCnt * ColCnt * 8) / 1024, "0") & "KB"
            End If
        End If
    End Sub

    Private Sub FolSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolSel.Click
        Using AcDlg As New FolderBrowserDialog
            Dim DlgKey As DialogResult

            AcDlg.Description = "Select Folder"
            AcDlg.ShowNewFolderButton = False

            If MulFol.Text.Length > 0 Then
                AcDlg.SelectedPath = MulFol.Text
            End If

            DlgKey = AcDlg.ShowDialog()

            If DlgKey = Windows.Forms.DialogResult.OK Then
                MulFol.Text = AcDlg.SelectedPath
            End If
        End Using
    End Sub

    Private Sub SurAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayAll.Click
        For Ctr As Integer = 0 To LayLst.Items.Count - 1
            LayLst.SetItemChecked(Ctr, True)
        Next
    End Sub

    Private Sub SurNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayNon.Click
        For Ctr As Integer = 0 To LayLst.Items.Count - 1
            LayLst.SetItemChecked(Ctr, False)
        Next
    End Sub

    ''' <summary>
    ''' Each value is written under MapWorks and ObjKey, and MainForm_Load reads it back with a
    ''' default.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("MapWorks", ObjKey, "TabCon", TabCon.SelectedTab.Name)
        RegPutValue("MapWorks", ObjKey, "IgnZer", IgnZer.Checked)
        RegPutValue("MapWorks", ObjKey, "MthTri", MthTri.Checked)
        RegPutValue("MapWorks", ObjKey, "MthInv", MthInv.Checked)
        RegPutValue("MapWorks", ObjKey, "InvVal", InvVal.Text)
        RegPutValue("MapWorks", ObjKey, "InvRad", InvRad.Text)
        RegPutValue("MapWorks", ObjKey, "CelSiz", CelSiz.Text)
        RegPutValue("MapWorks", ObjKey, "AppBnd", AppBnd.Checked)
        RegPutValue("MapWorks", ObjKey, "AppBrk", AppBrk.Checked)
        RegPutValue("MapWorks", ObjKey, "SngDwg", SngDwg.Checked)
        RegPutValue("MapWorks", ObjKey, "SngExt", SngExt.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) = True Then
            DotNetSupp.SetDark(Me, AppSupport.AppUseBlu)
        End If

        If Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If


        ' Restores the last selected tab by page name, defaulting to the single page.
        TabCon.SelectedTab = TabCon.TabPages(RegGetValue("MapWorks", ObjKey, "TabCon", "SngPag"))

        IgnZer.Checked = RegGetValue("MapWorks", ObjKey, "IgnZer", True)

        CelSiz.Text = RegGetValue("MapWorks", ObjKey, "CelSiz", "10.0")

        MthTri.Checked = RegGetValue("MapWorks", ObjKey, "MthTri", True)
        MthInv.Checked = RegGetValue("MapWorks", ObjKey, "MthInv", False)

        InvVal.Text = RegGetValue("MapWorks", ObjKey, "InvVal", "5")
        InvRad.Text = RegGetValue("MapWorks", ObjKey, "InvRad", "")

        AppBnd.Checked = RegGetValue("MapWorks", ObjKey, "AppBnd", True)
        AppBrk.Checked = RegGetValue("MapWorks", ObjKey, "AppBrk", True)

        SngDwg.Checked = RegGetValue("MapWorks", ObjKey, "SngDwg", True)
        SngExt.Checked = RegGetValue("MapWorks", ObjKey, "SngExt", False)

        Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AcMod As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForRead)


            ' Layer "0" is removed after the list is filled, so it is never offered for
            ' multi-layer processing.
            LayLst.Items.AddRange(LayerList(ActDbs, False).ToArray)

            ' The handlers are called directly because restoring a value that equals the designer
            ' default raises no CheckedChanged event, which would leave the enabled states out of
            ' sync.
            ModInv_CheckedChanged(Nothing, Nothing)
            StoExt_CheckedChanged(Nothing, Nothing)

            LayLst.Items.Remove("0")

            ' The folder is reset to the drawing's path on every load.
            MulFol.Text = DwgPath(ActEdt)

            AcTrn.Commit()
        End Using

        Cancel.Focus()
    End Sub

    ''' <summary>
    ''' The power and radius inputs are enabled only for inverse distance weighting.
    ''' </summary>
    Private Sub ModInv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MthInv.CheckedChanged
        PowLbl.Enabled = MthInv.Checked
        InvVal.Enabled = MthInv.Checked

        RadLbl.Enabled = MthInv.Checked
        InvRad.Enabled = MthInv.Checked
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The button caption shows whether the source is picked in the drawing or browsed from a file.
    ''' </summary>
    Private Sub SrcDwg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SngObj.CheckedChanged
        SrcSel.Text = "<"
    End Sub

    Private Sub SrcTin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SngTin.CheckedChanged
        SrcSel.Text = "..."
    End Sub

    ''' <summary>
    ''' Either picks drawing objects, filling the point list, id list and extents, or browses for a
    ''' TIN file, which sets only SrcInf. Both paths then refresh the cell estimate.
    ''' </summary>
    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click
        If SngObj.Checked = True Then
            FormHide(ActEdt, Me, False)

            Dim SelLst As New List(Of TypedValue)

            ' The entity type "*" matches every entity type, so the selection is not limited by
            ' type.
            SelLst.Add(New TypedValue(DxfCode.Start, "*"))

            EchoString(ActEdt, "DS> Select Surface Objects ...", True)

            Dim AcFlt As New SelectionFilter(SelLst.ToArray)
            Dim SelObj As PromptSelectionResult = ActEdt.GetSelection(AcFlt)

            If SelObj.Status = PromptStatus.OK Then
                Dim PntLst As New List(Of Point3d)

                ' The fields change only on a successful selection, so a cancelled pick keeps the
                ' previous source.
                OidLst = New List(Of ObjectId)(SelObj.Value.GetObjectIds)

                Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                    For Each AcObjId As ObjectId In SelObj.Value.GetObjectIds
                        Dim AcEnt As Entity = AcObjId.GetObject(OpenMode.ForRead)

                        PntLst.AddRange(SupExtEntity.Points(AcEnt, -1))
                    Next

                    AcTrn.Commit()
                End Using

                SupExtPoint3d.PurgeDups(PntLst, False)

                If IgnZer.Checked = True Then PurgeZero(PntLst)

                ' The purged local list is copied into the field that Accept_Click reads.
                Me.PntLst.Clear()
                Me.PntLst.AddRange(PntLst.ToArray)

                Dim Box As Extents3d = SupExtPoint3d.Extents(PntLst)

                MinPnt = Box.MinPoint
                MaxPnt = Box.MaxPoint

                SrcInf.Text = "(" & Me.PntLst.Count & ") Points Extracted"
            End If

            ' The form is shown again whether or not the selection succeeded.
            FormShow(ActEdt, Me, False)

        ElseIf SngTin.Checked = True Then
            Using FolDlg As New Windows.Forms.OpenFileDialog
                Dim DlgSts As DialogResult

                FolDlg.Filter = ExtFilters(TinImportFilters)
                FolDlg.Title = "Select Source TIN"

                DlgSts = FolDlg.ShowDialog()

                If DlgSts = Windows.Forms.DialogResult.OK Then
                    SrcInf.Text = FolDlg.FileName
                End If
            End Using
        End If

        ' For a TIN file source MinPnt and MaxPnt are unchanged, so the estimate still reflects
        ' any earlier object pick.
        CelSiz_Validated(Nothing, Nothing)
    End Sub

    Private Sub StoExt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SngExt.CheckedChanged, SngDwg.CheckedChanged
        SngNam.Enabled = SngDwg.Checked
        ExtFil.Enabled = SngExt.Checked
        ExtSel.Enabled = SngExt.Checked
    End Sub

    ''' <summary>
    ''' Picks the external target file and derives GrdOpt from the filter the user chose.
    ''' </summary>
    Private Sub ExtSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtSel.Click
        Using AcFlt As New SaveFileDialog
            Dim DlgSts As DialogResult

            AcFlt.Filter = ExtFilters(GrdExportFilters)
            AcFlt.Title = "Specify Target File"

            ' Overwrite confirmation is turned off, so an existing file can be chosen without a
            ' prompt.
            AcFlt.OverwritePrompt = False

            AcFlt.DefaultExt = "msg"

            DlgSts = AcFlt.ShowDialog()

            If DlgSts = DialogResult.OK Then
                ExtFil.Text = AcFlt.FileName

                GrdOpt = GrdOutputOption(FilterString(AcFlt))
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Sets the cell size from a distance picked in the drawing. The prompt itself refuses zero and
    ''' negative distances.
    ''' </summary>
    Private Sub TarPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarPik.Click
        FormHide(ActEdt, Me, False)

        Dim DstOpt As New PromptDistanceOptions(vbCrLf & "DS> Cell Distance:")
        DstOpt.AllowZero = False
        DstOpt.AllowNegative = False
        Dim DstRes As PromptDoubleResult = ActEdt.GetDistance(DstOpt)

        If DstRes.Status = PromptStatus.OK Then
            ' The picked distance is rounded to a whole unit, for example 12.6 becomes "13". A
            ' distance that would round to zero is kept as picked.
            CelSiz.Text = If(DstRes.Value < 0.5, DstRes.Value.ToString(), DstRes.Value.ToString("0"))
        End If

        FormShow(ActEdt, Me, False)

    End Sub


End Class
