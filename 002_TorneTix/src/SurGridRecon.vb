' Builds an elevation grid file from the vertices of selected 3DFACE and POINT entities.
' ObjSel_Click gathers the points into WrkPts and records their extents in MinPnt and MaxPnt. The
' cell size, typed in, picked on screen or taken from the first 3DFACE, then sets the row and
' column counts through the Validated handlers. Accept_Click fills one value per grid node from a
' point lying on that node, or NulVal where none does, and writes the file to the path and format
' chosen in TarSel_Click.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports TorneTix.AppSupport
Imports TorneTix.ComSurFileIO
Imports TorneTix.GridSupport
Imports TorneTix.SupExtDatabase
Imports TorneTix.SupExtEditor
Imports TorneTix.SupExtEntity
Imports TorneTix.SupExtExtents3d
Imports TorneTix.SupExtPoint3d
Imports System.Windows.Forms

Public Class SurGridRecon
    ''' <summary>
    ''' Output format code taken from the save dialog's filter; it keeps its default of zero until
    ''' TarSel_Click has run.
    ''' </summary>
    Private GrdOpt As Integer
    Private GrdHed As GridHeader
    ''' <summary>
    ''' Elevation per node, indexed row then column, where row 0 lies on NorMin and column 0 on
    ''' EasMin.
    ''' </summary>
    Private GrdDat(,) As Double
    Private MinPnt As Point3d
    Private MaxPnt As Point3d
    ''' <summary>
    ''' Unique points from the last selection; it is replaced on each selection and is sorted in
    ''' place by Accept_Click.
    ''' </summary>
    Private WrkPts As New List(Of Point3d)
    ''' <summary>
    ''' Key under which the IgnZer setting is stored in the registry and help is looked up.
    ''' </summary>
    Private ObjKey As String = "SurGrdRec"
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim CurEas As Double
        Dim CurNor As Double
        Dim BasEas As List(Of Point2d)
        Dim CurPnt As Point3d
        Dim NxtRow As Long
        Dim MtcIdx As Integer
        Dim NxtCol As Long
        ' Both cell sizes must parse and be positive; a negative size picked right-to-left or
        ' top-to-bottom stops here with the message below.
        If (GenStrings.IsValid(CelWid.Text) = True) AndAlso (GenStrings.IsValid(CelHgt.Text) = True) AndAlso (GenStrings.ToDouble(CelWid.Text) > 0) AndAlso (GenStrings.ToDouble(CelHgt.Text) > 0) Then
            If WrkPts.Count > 0 Then
                GrdHed.HdrStr = ""
                GrdHed.HdrVer = 0
                GrdHed.DesStr = GrdDes.Text
                GrdHed.PrjCod = 0
                GrdHed.DatTim = Now()
                GrdHed.EasMin = MinPnt.X
                GrdHed.NorMin = MinPnt.Y
                GrdHed.EasMax = MaxPnt.X
                GrdHed.NorMax = MaxPnt.Y
                GrdHed.ElvMin = MinPnt.Z
                GrdHed.ElvMax = MaxPnt.Z
                ' The counts are read back from the text boxes that the Validated handlers filled
                ' from the extents.
                GrdHed.NumRow = CInt(NumRow.Text)
                GrdHed.NumCol = CInt(NumCol.Text)
                GrdHed.CelWid = CDbl(CelWid.Text)
                GrdHed.CelHgt = CDbl(CelHgt.Text)
                GrdHed.Rotate = 0.0#
                ' Stored in every node that no selected point lands on.
                GrdHed.NulVal = -32767.0#
                EchoString(ActEdt, "DS> Finding Grid Points ... ", False)
                GenSystem.DoEvents()
                ' BasEas is built after the sort and in the same order, so an index found in
                ' BasEas is also that point's index in WrkPts.
                WrkPts.Sort(AddressOf Point3dByYX)
                BasEas = New List(Of Point2d)
                For Each CurPnt In WrkPts
                    BasEas.Add(New Point2d(CurPnt.X, CurPnt.Y))
                Next
                ReDim GrdDat(0 To GrdHed.NumRow - 1, 0 To GrdHed.NumCol - 1)
                CurNor = GrdHed.NorMin
                For NxtRow = 0 To GrdHed.NumRow - 1
                    ' Each column's easting is computed from EasMin, so column 0 lands
                    ' exactly on EasMin. With EasMin 100 and CelWid 2.5, columns fall at 100,
                    ' 102.5, 105 and so on.
                    For NxtCol = 0 To GrdHed.NumCol - 1
                        CurEas = GrdHed.EasMin + NxtCol * GrdHed.CelWid
                        GrdDat(NxtRow, NxtCol) = GrdHed.NulVal
                        ' A node gets a value only when a point's X and Y equal the computed node
                        ' position, as judged by Point2d equality, so points lying off the cell
                        ' lattice are left out.
                        MtcIdx = BasEas.IndexOf(New Point2d(CurEas, CurNor))
                        If MtcIdx > -1 Then
                            GrdDat(NxtRow, NxtCol) = WrkPts.Item(MtcIdx).Z
                        End If
                    Next
                    ' Each northing is computed afresh from NorMin and not added up step by step,
                    ' so rounding error does not grow from row to row.
                    CurNor = GrdHed.NorMin + (NxtRow + 1) * GrdHed.CelHgt
                Next
                EchoString(ActEdt, "DS> Finding Grid Points ... Done.", True)
                GenSystem.DoEvents()
                EchoString(ActEdt, "DS> Writing Grid File ... ", False)
                GenSystem.DoEvents()
                ' GrdOpt selects the output format; if no target was browsed it is still zero.
                WriteGridFile(TarFil.Text, GrdOpt, GrdHed, GrdDat)
                EchoString(ActEdt, "DS> Writing Grid File ... Done.", True)
                GenSystem.DoEvents()
                Me.Close()
            Else
                MsgBox("No Points Specified!", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Specify Cell Width & Height!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Hides the form while the user picks two points, then shows it again whether or not either
    ''' pick was cancelled.
    ''' </summary>
    Private Sub CelPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CelPik.Click
        Dim BgnOpt As PromptPointOptions
        Dim BgnRes As PromptPointResult
        Dim RefOpt As PromptCornerOptions
        Dim RefRes As PromptPointResult
        Call FormHide(ActEdt, Me, False)
        BgnOpt = New PromptPointOptions(vbNewLine & "DS> Pick Begin Point:")
        BgnRes = ActEdt.GetPoint(BgnOpt)
        If BgnRes.Status = PromptStatus.OK Then
            RefOpt = New PromptCornerOptions(vbNewLine & "DS> Pick Reference Point (Up/Right):", BgnRes.Value)
            RefRes = ActEdt.GetCorner(RefOpt)
            If RefRes.Status = PromptStatus.OK Then
                ' Width and height are the signed X and Y offsets, so a reference point below or
                ' to the left of the begin point gives a negative size.
                Me.CelWid.Text = Format(RefRes.Value.X - BgnRes.Value.X, "F8")
                Me.CelHgt.Text = Format(RefRes.Value.Y - BgnRes.Value.Y, "F8")
                ' Called directly so the row and column counts follow the picked size without the
                ' text boxes losing focus.
                Call CelWid_Validated(Nothing, Nothing)
                Call CelHgt_Validated(Nothing, Nothing)
            End If
        End If
        Call FormShow(ActEdt, Me, False)
    End Sub
    Private Sub CelHgt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CelHgt.Validated
        If GenStrings.ToDouble(CelHgt.Text) > 0 Then
            ' Counts nodes, not cells, including both edges. With a Y range of 0 to 10 and CelHgt
            ' 2.5 this gives 10/2.5+1 = 5 rows. CInt rounds a range that is not a whole multiple
            ' of the size.
            NumRow.Text = CStr(CInt(((MaxPnt.Y - MinPnt.Y) / GenStrings.ToDouble(CelHgt.Text)) + 1))
        Else
            NumRow.Text = ""
        End If
    End Sub
    Private Sub CelWid_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CelWid.Validated
        If GenStrings.ToDouble(CelWid.Text) > 0 Then
            NumCol.Text = CStr(CInt(((MaxPnt.X - MinPnt.X) / GenStrings.ToDouble(CelWid.Text)) + 1))
        Else
            NumCol.Text = ""
        End If
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Saves the ignore-zero choice so MainForm_Load restores it next time.
        Call RegPutValue("MapWorks", ObjKey, "IgnZer", IgnZer.Checked)
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) = True Then Call SetDark(Me, AppUseBlu)
        If Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text
        ' Defaults to checked when no setting has been stored.
        IgnZer.Checked = CBool(RegGetValue("MapWorks", ObjKey, "IgnZer", True))
        ' Accept stays disabled until ObjSel_Click has gathered points and extents.
        Me.Accept.Enabled = False
        Me.Cancel.Focus()
    End Sub
    Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click
        Dim SelFlt As SelectionFilter
        Dim SelVal As List(Of TypedValue)
        Dim SelRes As PromptSelectionResult
        Dim BgnTrn As Transaction
        Dim TmpExt As Extents3d
        Dim CurPnt As List(Of Point3d)
        Dim CurObj As Entity
        Dim CurId As ObjectId
        Call FormHide(ActEdt, Me, False)
        SelVal = New List(Of TypedValue)
        ' DXF group code 0 limits the selection to 3D faces and points.
        SelVal.Add(New TypedValue(0, "3DFACE,POINT"))
        SelFlt = New SelectionFilter(SelVal.ToArray)
        SelRes = ActEdt.GetSelection(SelFlt)
        If SelRes.Status = PromptStatus.OK Then
            ObjRes.Text = "(" & SelRes.Value.GetObjectIds.Length & ") Objects"
            BgnTrn = ActDbs.TransactionManager.StartTransaction
            Using BgnTrn
                CurPnt = New List(Of Point3d)
                For Each CurId In SelRes.Value.GetObjectIds
                    CurObj = CType(CurId.GetObject(OpenMode.ForRead), Entity)
                    ' Only the first 3DFACE fills the cell size, and only while both boxes are
                    ' empty; after that, later faces leave the boxes unchanged.
                    If CurId.ObjectClass.DxfName = "3DFACE" AndAlso GenStrings.IsInvalid(CelWid.Text) AndAlso GenStrings.IsInvalid(CelHgt.Text) Then
                        CelHgt.Text = SupExtExtents3d.Height(CurObj.GeometricExtents).ToString("F8")
                        CelWid.Text = SupExtExtents3d.Width(CurObj.GeometricExtents).ToString("F8")
                    End If
                    CurPnt.AddRange(SupExtEntity.Points(CurObj, -1.0#))
                Next CurId
                ' Duplicates are removed before the lookup, since shared face corners would
                ' otherwise appear more than once.
                SupExtPoint3d.PurgeDups(CurPnt, False)
                If IgnZer.Checked = True Then Call PurgeZero(CurPnt)
                WrkPts.Clear()
                WrkPts.AddRange(CurPnt.ToArray)
                ' The extents come from the filtered points, so when IgnZer is checked,
                ' zero-elevation points do not widen the grid.
                TmpExt = SupExtPoint3d.Extents(CurPnt)
                MinPnt = TmpExt.MinPoint
                MaxPnt = TmpExt.MaxPoint
                ' Recomputes the counts against the new extents using whatever cell size is now in
                ' the boxes.
                Call CelWid_Validated(Nothing, Nothing)
                Call CelHgt_Validated(Nothing, Nothing)
                Me.CelWid.Enabled = True
                Me.CelHgt.Enabled = True
                Me.CelPik.Enabled = True
                Me.Accept.Enabled = True
                BgnTrn.Commit()
            End Using
        End If
        Call FormShow(ActEdt, Me, False)
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        Call ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click
        Dim NewDlg As SaveFileDialog
        NewDlg = New SaveFileDialog
        NewDlg.Filter = GenSystem.ExtFilters(GrdExportFilters)
        NewDlg.Title = "Specify Target File"
        NewDlg.OverwritePrompt = False
        NewDlg.DefaultExt = "msg"
        If NewDlg.ShowDialog() = DialogResult.OK Then
            TarFil.Text = NewDlg.FileName
            ' The format follows the filter the user chose in the dialog, not the extension typed
            ' into the file name.
            GrdOpt = GrdOutputOption(FilterString(NewDlg))
        End If
    End Sub
End Class
