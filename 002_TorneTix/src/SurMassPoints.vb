' Drives a mass-points form inside AutoCAD. The user lists source point, grid or TIN files, picks
' filters, class codes and outputs, and PrcTog starts processing once its checks pass. Settings
' and the 256-row class grid are restored from the registry under "MapWorks" and ObjKey on load,
' and written back on close. Each Filter routine streams a temporary binary file of records (a
' class byte, then easting, northing and elevation doubles) into a new temporary file. It deletes
' its input and hands back the new path and kept count by reference, so the filters can be
' chained. The boundary filter reads BndPts and BndExt, which BndSel sets earlier.
#Region "Imports"
Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
#End Region 'Imports

Partial Public Class SurMassPoints

#Region "Class Level Storage"
    ''' <summary>
    ''' Output option code that GridSupport.GrdOutputOption returns for the file chosen in ExtSel;
    ''' it stays zero until a file is picked.
    ''' </summary>
    Private FilOpt As Short
    ''' <summary>
    ''' Last percentage drawn by UpdatePerc; a new value is drawn only when it differs from this
    ''' one.
    ''' </summary>
    Private LstPer As Short

    ''' <summary>
    ''' Drawing code read in MainForm_Load. When it is not valid, the coordinate system column and
    ''' the TbrSys button are turned off.
    ''' </summary>
    Private DwgCod As String
    Private IsInit As Boolean
    ''' <summary>
    ''' True from a Start click that passed PrcTog's checks until the next Stop click; PrcTog reads
    ''' it to choose between starting and stopping.
    ''' </summary>
    Private PrcAct As Boolean

    ''' <summary>
    ''' Extents of the boundary entity picked in BndSel, passed with BndPts to SupExtMath.PntInPoly
    ''' by FilterBoundary.
    ''' </summary>
    Private BndExt As Extents3d
    ''' <summary>
    ''' Boundary outline points, empty until BndSel succeeds; PrcTog refuses to start while the
    ''' boundary option is checked and this list is empty.
    ''' </summary>
    Private BndPts As New List(Of Point3d)

    ''' <summary>
    ''' Registry key and help topic used for every setting this form stores, including the per-class
    ''' Chk, Lay and Col values.
    ''' </summary>
    Private ObjKey As String = "SurMasPts"

    ''' <summary>
    ''' Export type of the chosen output file as returned by ComSupport.ExportType; in ExtSel only
    ''' "GRD" enables the grid size box.
    ''' </summary>
    Private OutFmt As String
    ''' <summary>
    ''' Object ids of the polylines picked in TinBrk; stays Nothing until a selection succeeds.
    ''' </summary>
    Private BrkLst As List(Of ObjectId)
#End Region 'Class Level Storage

#Region "Form Control"
    ''' <summary>
    ''' Enables the boundary label, pick button and segment box only while the boundary option is
    ''' checked; MainForm_Load calls this with Nothing arguments to sync the controls after
    ''' restoring the check.
    ''' </summary>
    Private Sub BndApp_CheckedChanged(sender As Object, e As EventArgs) Handles BndApp.CheckedChanged
        BndLbl.Enabled = BndApp.Checked
        BndSel.Enabled = BndApp.Checked
        IntLb1.Enabled = BndApp.Checked
        BndSeg.Enabled = BndApp.Checked
    End Sub

    Private Sub BndSel_Click(sender As Object, e As EventArgs) Handles BndSel.Click
        ' The form is hidden so the drawing can be reached for the pick, and it is shown again at
        ' the end whatever the result, including a cancelled prompt.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select a closed Circle, Mline, Polyline or Spline object ...", True)

        Dim Nam As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Boundary: ")
        Nam.SetRejectMessage(vbLf & "DS> Selection Error !!!")
        Nam.AddAllowedClass(GetType(Circle), True)
        Nam.AddAllowedClass(GetType(Mline), True)
        Nam.AddAllowedClass(GetType(Polyline), True)
        Nam.AddAllowedClass(GetType(Polyline2d), True)
        Nam.AddAllowedClass(GetType(Polyline3d), True)
        Nam.AddAllowedClass(GetType(Spline), True)

        ' Only entities of the classes added above are accepted; any other pick shows the reject
        ' message and the prompt asks again.
        Dim Res As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Nam)

        If Res.Status = PromptStatus.OK Then
            Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim Ent As Entity = Res.ObjectId.GetObject(OpenMode.ForWrite)

                ' BndSeg's text is converted to a Double and passed with the entity to
                ' SupExtEntity.Points. The resulting points and the entity's extents replace any
                ' earlier boundary.
                BndPts = SupExtEntity.Points(Ent, DotNetSupp.GenStrings.ToDouble(BndSeg.Text))
                BndExt = Ent.GeometricExtents()

                ' An empty list leaves the boundary unusable, and PrcTog then refuses to start
                ' while the boundary option is checked.
                If BndPts.Count = 0 Then
                    MsgBox("Invalid Selection, Boundary Inactive", MsgBoxStyle.Exclamation, Text)
                End If
            End Using
        End If

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    Private Sub ClaAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClaAll.Click
        Dim IntCtr As Integer

        ' Column 0 of ClaGrd holds the check box for each class row.
        For IntCtr = 0 To ClaGrd.RowCount - 1
            ClaGrd(0, IntCtr).Value = True
        Next IntCtr
    End Sub

    ''' <summary>
    ''' A DataGridView check box commits its value only when the cell loses focus. Committing on the
    ''' dirty event makes each click visible at once to ClassGridSave and the other readers of
    ''' column 0.
    ''' </summary>
    Private Sub ClaGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClaGrd.CurrentCellDirtyStateChanged
        If ClaGrd.IsCurrentCellDirty Then
            If ClaGrd.Columns(ClaGrd.CurrentCell.ColumnIndex).CellType.Equals(GetType(DataGridViewCheckBoxCell)) Then
                ClaGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End If
    End Sub

    Private Sub ClaInv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClaInv.Click
        Dim IntCtr As Integer

        For IntCtr = 0 To ClaGrd.RowCount - 1
            ' Inverts every row, including rows the user never touched.
            ClaGrd(0, IntCtr).Value = Not ClaGrd(0, IntCtr).Value
        Next IntCtr
    End Sub

    Private Sub ClaNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClaNon.Click
        Dim IntCtr As Integer

        For IntCtr = 0 To ClaGrd.RowCount - 1
            ClaGrd(0, IntCtr).Value = False
        Next IntCtr
    End Sub

    ''' <summary>
    ''' Rebuilds the class grid from the built-in defaults and ignores stored registry values; the
    ''' registry itself changes only when the form closes and ClassGridSave runs.
    ''' </summary>
    Private Sub ClaRes_Click(sender As System.Object, e As System.EventArgs) Handles ClaRes.Click
        ClaGrd.Rows.Clear()

        Dim Chk As Boolean

        Dim Nam As String
        Dim Lay As String
        Dim Col As String

        For IntCtr As Integer = 0 To 255
            Nam = ClassGridName(IntCtr)
            ' Only class 2 is checked by default, the same fallback ClassGridInit uses.
            Chk = IIf(IntCtr = 2, True, False)

            Lay = ClassGridLayer(IntCtr)
            Col = ClassGridColor(IntCtr).ToString

            ' Row order equals class index, so row N is class N; ClassGridSave relies on this when
            ' it reads rows 0 to 255.
            ClaGrd.Rows.Add(Chk, IntCtr.ToString & " " & Nam, Lay, Col)
        Next IntCtr

        ClaGrd.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Enables the distance filter's tolerance, relation and mode controls only while its option is
    ''' checked.
    ''' </summary>
    Private Sub DisApp_CheckedChanged(sender As Object, e As EventArgs) Handles DisApp.CheckedChanged
        DisLb1.Enabled = DisApp.Checked
        DisTol.Enabled = DisApp.Checked
        DisLb2.Enabled = DisApp.Checked
        DisRel.Enabled = DisApp.Checked
        DisMod.Enabled = DisApp.Checked
    End Sub

    ''' <summary>
    ''' Enables the minimum and maximum elevation boxes only while the elevation filter is checked.
    ''' </summary>
    Private Sub ElvApp_CheckedChanged(sender As Object, e As EventArgs) Handles ElvApp.CheckedChanged
        MinLbl.Enabled = ElvApp.Checked
        ElvMin.Enabled = ElvApp.Checked
        MaxLbl.Enabled = ElvApp.Checked
        ElvMax.Enabled = ElvApp.Checked
    End Sub

    Private Sub ExtSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtSel.Click
        Dim Fil As String
        Dim Pth As String

        Dim OvrFil As Boolean

        Dim Lst As List(Of String)

        Dim InxCtr As Integer

        Lst = New List(Of String)
        ' Export filters from the cloud, grid and TIN lists are merged and sorted alphabetically
        ' before the dialog filter string is built.
        Lst.AddRange(CloudSupport.CldExportFilters.ToArray)
        Lst.AddRange(GridSupport.GrdExportFilters.ToArray)
        Lst.AddRange(TinSupport.TinExportFilters.ToArray)
        Lst.Sort()

        Using Dlg As SaveFileDialog = New SaveFileDialog
            Dlg.Filter = DotNetSupp.GenSystem.ExtFilters(Lst)
            Dlg.Title = "Specify Output File"

            If Dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                OvrFil = False

                ' The chosen file is compared in upper case with each source row's path, a
                ' backslash and the file name, so a difference only in letter case still counts as
                ' the same file.
                For InxCtr = 0 To PrcGrd.RowCount - 1
                    Pth = PrcGrd("PthNam", InxCtr).Value.ToString.ToUpper
                    Fil = PrcGrd("FilNam", InxCtr).Value.ToString.ToUpper

                    If Pth & "\" & Fil = Dlg.FileName.ToUpper Then
                        OvrFil = True
                        Exit For
                    End If
                Next InxCtr

                If Not OvrFil Then
                    ExtFil.Text = Dlg.FileName
                    FilOpt = GridSupport.GrdOutputOption(Dlg.FileName)

                    OutFmt = ComSupport.ExportType(ExtFil.Text)
                    ' GrdSiz is enabled here only for "GRD" output, but OutMth_CheckedChanged also
                    ' sets it from the OutGrd check, so whichever runs last decides its state.
                    GrdSiz.Enabled = IIf(OutFmt = "GRD", True, False)
                Else
                    MsgBox("The designated File is one of the source files in the list at top!" & vbCrLf &
                        "This file selection was ignored, please try again.", MsgBoxStyle.Critical)

                    ' Clearing the text makes PrcTog reject a start while file output is checked.
                    ExtFil.Text = ""
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Enables the factor operation and value controls only while the factor option is checked.
    ''' </summary>
    Private Sub FacApp_CheckedChanged(sender As Object, e As EventArgs) Handles FacApp.CheckedChanged
        AppLbl.Enabled = FacApp.Checked
        FacOpt.Enabled = FacApp.Checked
        ValLbl.Enabled = FacApp.Checked
        FacVal.Enabled = FacApp.Checked
    End Sub

    ''' <summary>
    ''' Enables the interval and tolerance boxes used by FilterThrowout only while that option is
    ''' checked.
    ''' </summary>
    Private Sub IntApp_CheckedChanged(sender As Object, e As EventArgs) Handles IntApp.CheckedChanged
        IntLb2.Enabled = IntApp.Checked
        IntVal.Enabled = IntApp.Checked
        TolLbl.Enabled = IntApp.Checked
        IntTol.Enabled = IntApp.Checked
    End Sub

    ''' <summary>
    ''' Every control written here is read back under the same key name in MainForm_Load, so a new
    ''' setting needs an entry in both places.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "BndApp", BndApp.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "BndSeg", BndSeg.Value)

        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DisApp", DisApp.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DisTol", DisTol.Value)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DisRel", DisRel.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DisMod", DisMod.Text)

        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "ElvApp", ElvApp.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "ElvMin", ElvMin.Value)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "ElvMax", ElvMax.Value)

        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "GrdSiz", GrdSiz.Value)

        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "IntApp", IntApp.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "IntVal", IntVal.Value)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "IntTol", IntTol.Value)

        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "FacApp", FacApp.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "FacOpt", FacOpt.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "FacVal", FacVal.Value)

        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OutFil", OutFil.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OutGrd", OutGrd.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OutPts", OutPts.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OutTin", OutTin.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "PntLay", PntLay.Text)

        ' Class rows are saved last, each writing up to three registry values by the rules in
        ' ClassGridSave.
        ClassGridSave()
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Also catches Escape pressed over child controls, because MainForm_Load sets KeyPreview.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)

        ' The product prefix is added to the title only when no debugger is attached.
        If Not System.Diagnostics.Debugger.IsAttached Then Text = "MapWorks " & Text

        ' Each RegGetValue call falls back to the given default when nothing is stored; for
        ' example, BndSeg defaults to -1 and the elevation range to -32767 through 32767.
        BndApp.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "BndApp", False)
        BndSeg.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "BndSeg", -1)

        DisApp.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DisApp", False)
        DisTol.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DisTol", 2)
        DisRel.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DisRel", "Last")
        DisMod.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DisMod", "2D")

        ElvApp.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "ElvApp", False)
        ElvMin.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "ElvMin", -32767)
        ElvMax.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "ElvMax", 32767)

        GrdSiz.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "GrdSiz", 10)

        IntApp.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "IntApp", False)
        IntVal.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "IntVal", 0.25)
        IntTol.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "IntTol", 0.015)

        FacApp.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "FacApp", False)
        FacOpt.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "FacOpt", "None")
        FacVal.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "FacVal", 1)

        OutFil.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OutFil", False)
        OutGrd.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OutGrd", False)
        OutPts.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OutPts", False)
        OutTin.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OutTin", True)

        PntLay.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "PntLay", "POINTS")

        ' Setting Checked raises CheckedChanged only when the value changes, so the handlers are
        ' called directly to sync the dependent controls whatever state the check boxes started
        ' in.
        BndApp_CheckedChanged(Nothing, Nothing)
        DisApp_CheckedChanged(Nothing, Nothing)
        ElvApp_CheckedChanged(Nothing, Nothing)
        FacApp_CheckedChanged(Nothing, Nothing)
        IntApp_CheckedChanged(Nothing, Nothing)

        ' The drawing code and project details are read inside a transaction on the active
        ' database, which is committed once they are read.
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            DwgCod = Project.DwgCodeGet

            If DotNetSupp.GenStrings.IsValid(DwgCod) Then
                Dim Prj As Project.PrjDatRec = Project.SystemDetails(DwgCod)
                Text = Text & " - " & Project.DisplayDescription(Prj)
            Else
                ' Without a valid drawing code, no projection column is shown and no coordinate
                ' system can be assigned.
                PrcGrd.Columns("CrdSys").Visible = False
                TbrSys.Enabled = False
            End If

            Trn.Commit()
        End Using

        ' Called directly for the same reason as the check handlers above, so the output name,
        ' size, layer and file controls match the restored checks.
        OutMth_CheckedChanged(Nothing, Nothing)

        ' The TIN and grid names both start as the same date-time key, so each session proposes a
        ' fresh name.
        TinNam.Text = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
        GrdNam.Text = TinNam.Text
        StaLab.Text = "Ready"

        ' The class grid is filled after the other settings; its rows come from the registry, with
        ' per-class defaults.
        ClassGridInit()

        KeyPreview = True
        IsInit = False
    End Sub

    ''' <summary>
    ''' One handler serves all four output checks. Each output's controls are enabled only while its
    ''' box is checked, and the external-file box governs both the file text and its browse button.
    ''' </summary>
    Private Sub OutMth_CheckedChanged(sender As Object, e As EventArgs) Handles OutPts.CheckedChanged, OutTin.CheckedChanged, OutFil.CheckedChanged, OutGrd.CheckedChanged
        TinNam.Enabled = OutTin.Checked
        GrdNam.Enabled = OutGrd.Checked
        GrdSiz.Enabled = OutGrd.Checked
        PntLay.Enabled = OutPts.Checked
        ExtFil.Enabled = OutFil.Checked
        ExtSel.Enabled = OutFil.Checked
    End Sub

    Private Sub PrcTog_Click(sender As Object, e As EventArgs) Handles PrcTog.Click
        ' The checks run in order and stop at the first failure: no source rows, then a checked
        ' boundary with no points, then a missing TIN name or output file name. Only one message
        ' is shown.
        If Not PrcAct Then
            Dim Bln As Boolean = True
            Dim Str As String = ""

            If PrcGrd.Rows.Count = 0 Then
                Str = "No Source Files Selected"
                Bln = False
            End If

            If Bln Then
                If BndApp.Checked And BndPts.Count = 0 Then
                    Str = "No Boundary Points Assigned"
                    Bln = False
                End If
            End If

            If Bln Then
                ' With both TIN and file output checked, the file name is tested only when the TIN
                ' name is valid, because of the ElseIf.
                If OutTin.Checked And Not DotNetSupp.GenStrings.IsValid(TinNam.Text) Then
                    Str = "No Surface Name Designated"
                    Bln = False
                ElseIf OutFil.Checked And Not DotNetSupp.GenStrings.IsValid(ExtFil.Text) Then
                    Str = "No Output File Name Specified"
                    Bln = False
                End If
            End If

            If Bln Then
                ' All three progress bars are reset to zero before the run starts.
                DotNetSupp.GenForms.SetValue(CurPro, 0)
                DotNetSupp.GenForms.SetValue(OvrPro, 0)
                DotNetSupp.GenForms.SetValue(OutPro, 0)

                PrcTog.Text = "Stop"
                PrcAct = True

                ' PrcAct is set before DoProcess is called. A click that arrives while DoProcess
                ' runs, when messages are pumped as in UpdatePerc, takes the stop branch below.
                DoProcess()
            Else
                MsgBox(Str, MsgBoxStyle.Exclamation, "Mass Points Processor")
            End If
        Else
            ' Stop only resets the caption and the flag, then pumps pending window messages.
            PrcTog.Text = "Start"
            PrcAct = False

            DotNetSupp.GenSystem.DoEvents()
        End If
    End Sub

    Private Sub TbrOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrOpn.Click
        Dim Ext As String
        Dim Fil As String

        Dim InxCtr As Integer
        Dim InxLoc As Integer

        Dim IsLaz As Boolean

        Using Dlg As OpenFileDialog = New OpenFileDialog
            Dim Lst As List(Of String) = New List(Of String)
            Lst.AddRange(CloudSupport.CldImportFilters.ToArray)
            Lst.AddRange(GridSupport.GrdImportFilters.ToArray)
            Lst.AddRange(TinSupport.TinImportFilters.ToArray)
            Lst.Sort()

            Dlg.Filter = DotNetSupp.GenSystem.ExtFilters(Lst)

            Dlg.Title = "Select Data Files"
            Dlg.Multiselect = True

            If Dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Cursor = System.Windows.Forms.Cursors.WaitCursor

                ' Each chosen file becomes a new row appended after any rows already listed. The
                ' coordinate system is looked up per file, and the point total is left blank.
                For Each Str As String In Dlg.FileNames
                    InxLoc = PrcGrd.Rows.Add()

                    PrcGrd("FilNam", InxLoc).Value = IO.Path.GetFileName(Str)
                    PrcGrd("PthNam", InxLoc).Value = IO.Path.GetDirectoryName(Str)
                    PrcGrd("CrdSys", InxLoc).Value = Project.FindProjection(Str)
                    PrcGrd("TotPts", InxLoc).Value = ""
                Next Str

                Cursor = System.Windows.Forms.Cursors.Default
            End If
        End Using

        ' The class grid is enabled only when some listed file, old or new, has an extension in
        ' the cloud import filters; this check also runs when the dialog was cancelled.
        IsLaz = False

        ' Adjust Classification Grid
        For InxLoc = 0 To PrcGrd.RowCount - 1
            Fil = PrcGrd("FilNam", InxLoc).Value.ToString.ToUpper
            Ext = IO.Path.GetExtension(Fil)

            If DotNetSupp.GenSystem.ExtContains(CloudSupport.CldImportFilters, Ext) Then
                IsLaz = True
                Exit For
            End If
        Next InxLoc

        ' All rows end up selected, so TbrSys applies a chosen coordinate system to every listed
        ' file unless the user changes the selection.
        For InxCtr = 0 To PrcGrd.RowCount - 1
            PrcGrd.Rows(InxCtr).Selected = True
        Next InxCtr

        ClaGrd.Enabled = IsLaz
        ClaBar.Enabled = IsLaz
    End Sub

    Private Sub TbrHlp_Click(sender As Object, e As EventArgs) Handles TbrHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        ' Clears the source list only; the class grid keeps its enabled state until the next
        ' TbrOpn.
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub TbrSys_Click(sender As Object, e As EventArgs) Handles TbrSys.Click
        Dim IntCtr As Integer

        If PrcGrd.SelectedRows.Count > 0 Then
            ' An empty string from SelectSystem leaves the rows as they are; otherwise only the
            ' selected rows get the new system.
            Dim CrdSys As String = Project.SelectSystem("")

            If CrdSys.Length > 0 Then
                For IntCtr = 0 To PrcGrd.RowCount - 1
                    If PrcGrd.Rows(IntCtr).Selected Then PrcGrd("CrdSys", IntCtr).Value = CrdSys
                Next IntCtr
            End If
        Else
            MsgBox("No Records Selected", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub TinBrk_Click(sender As Object, e As EventArgs) Handles TinBrk.Click
        Dim Fil As List(Of TypedValue) = New List(Of TypedValue)
        ' The DXF start name "POLYLINE" matches old-style 2D and 3D polylines; lightweight
        ' polylines use "LWPOLYLINE" and are not selected.
        Fil.Add(New TypedValue(DxfCode.Start, "POLYLINE"))
        Dim Flt As SelectionFilter = New SelectionFilter(Fil.ToArray)

        Dim Res As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Flt)

        If Res.Status = PromptStatus.OK Then
            ' A cancelled selection keeps the previous list.
            BrkLst = New List(Of ObjectId)(Res.Value.GetObjectIds)
        End If
    End Sub
#End Region 'Form Control

#Region "DataGridView Control"
    ''' <summary>
    ''' Fills 256 rows, one per class code, reading each row's check, layer and colour from keys
    ''' such as "Chk002", "Lay002" and "Col002" and falling back to the class defaults. Layout is
    ''' suspended during the adds so the grid does not redraw for every row.
    ''' </summary>
    Private Sub ClassGridInit()
        Dim Chk As Boolean

        Dim Nam As String
        Dim Lay As String
        Dim Idx As String
        Dim Col As String

        ClaGrd.SuspendLayout()

        For IntCtr As Integer = 0 To 255
            Nam = ClassGridName(IntCtr)
            Idx = IntCtr.ToString("000")

            Chk = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "Chk" & Idx, IIf(IntCtr = 2, True, False))
            Lay = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "Lay" & Idx, ClassGridLayer(IntCtr))
            Col = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "Col" & Idx, ClassGridColor(IntCtr).ToString)

            ClaGrd.Rows.Add(Chk, IntCtr.ToString & " " & Nam, Lay, Col)
        Next IntCtr

        ClaGrd.ResumeLayout()
        ClaGrd.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Writes values that differ from the defaults, or that differ from a stored value. Check state
    ''' is written for classes below 19, when checked, or when a checked state is stored. Layer is
    ''' written when it is neither DefPoints nor the class default, ignoring case, or when a
    ''' different layer is stored. Colour is written when it is not "253", or when a different
    ''' colour is stored.
    ''' </summary>
    Private Sub ClassGridSave()
        Dim Chk As Boolean

        Dim Idx As String
        Dim Lay As String

        Dim Col As String

        For IntCtr As Integer = 0 To 255
            Idx = IntCtr.ToString("000")
            ' Column 0 is the check, column 2 the layer and column 3 the colour text, the same
            ' order ClaRes_Click and ClassGridInit use in Rows.Add.
            Chk = ClaGrd(0, IntCtr).Value

            If IntCtr < 19 OrElse Chk OrElse CBool(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "Chk" & Idx, False)) Then DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "Chk" & Idx, Chk)
            Lay = ClaGrd(2, IntCtr).Value

            ' The stored value is read with the current layer as its default, so a missing key
            ' never counts as a difference. Example: class 2 renamed to "Ground" differs from "LAS
            ' Ground" and is written; class 30 left as "defpoints" matches DefPoints ignoring case
            ' and is written only if another layer is stored.
            If (Lay.ToUpper <> "DEFPOINTS" AndAlso Lay.ToUpper <> ClassGridLayer(IntCtr).ToUpper) OrElse
                CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "Lay" & Idx, Lay)) <> Lay Then _
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "Lay" & Idx, Lay)

            Col = ClaGrd(3, IntCtr).Value
            ' Colours are compared as text, so any value other than "253" is written at every
            ' close, including a class default such as "44" for class 2.
            If Col <> "253" OrElse CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "Col" & Idx, Col)) <> Col Then DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "Col" & Idx, Col)
        Next IntCtr
    End Sub

    ''' <summary>
    ''' 253 is the colour for every class without its own value, and ClassGridSave stores it only
    ''' to replace a different stored colour.
    ''' </summary>
    Private Function ClassGridColor(ClaInd As Integer) As Integer
        Select Case ClaInd
            Case 2
                Return 44
            Case 3
                Return 62
            Case 4
                Return 72
            Case 5
                Return 82
            Case 6
                Return 8
            Case 9
                Return 140
            Case 12
                Return 12
            Case Else
                Return 253
        End Select
    End Function

    ''' <summary>
    ''' Classes 0 and 19 to 255 fall back to DefPoints, which ClassGridSave stores only to replace a
    ''' different stored layer.
    ''' </summary>
    Private Function ClassGridLayer(ClaInd As Integer) As String
        Select Case ClaInd
            Case 1
                Return "LAS Unclassified"
            Case 2
                Return "LAS Ground"
            Case 3
                Return "LAS Low vegetation"
            Case 4
                Return "LAS Medium vegetation"
            Case 5
                Return "LAS High vegetation"
            Case 6
                Return "LAS Buildings"
            Case 7
                Return "LAS Low point"
            Case 8
                Return "LAS Model key point"
            Case 9
                Return "LAS Water"
            Case 10
                Return "LAS Rail"
            Case 11
                Return "LAS Road Surface"
            Case 12
                Return "LAS Reserved"
            Case 13
                Return "LAS Wire - Guard (Shield)"
            Case 14
                Return "LAS Wire - Conductor (Phase)"
            Case 15
                Return "LAS Transmission Tower"
            Case 16
                Return "LAS Wire-Structure Connector (Insulator)"
            Case 17
                Return "LAS Bridge Deck"
            Case 18
                Return "LAS High Noise"
            Case Else
                Return "DefPoints"
        End Select
    End Function

    ''' <summary>
    ''' Returns the label shown after the class number in column 1; codes 12 and 23 through 255
    ''' share the label "Reserved".
    ''' </summary>
    Private Function ClassGridName(ClaInd As Integer) As String
        Select Case ClaInd
            Case 0
                Return "Created, never classified"
            Case 1
                Return "Unclassified"
            Case 2
                Return "Ground"
            Case 3
                Return "Low vegetation"
            Case 4
                Return "Medium vegetation"
            Case 5
                Return "High vegetation"
            Case 6
                Return "Buildings"
            Case 7
                Return "Low point"
            Case 8
                Return "Model key point"
            Case 9
                Return "Water"
            Case 10
                Return "Rail"
            Case 11
                Return "Road Surface"
            Case 12
                Return "Reserved"
            Case 13
                Return "Wire - Guard (Shield)"
            Case 14
                Return "Wire - Conductor (Phase)"
            Case 15
                Return "Transmission Tower"
            Case 16
                Return "Wire-Structure Connector (Insulator)"
            Case 17
                Return "Bridge Deck"
            Case 18
                Return "High Noise"
            Case 19
                Return "Overhead Structure"
            Case 20
                Return "Ignored Ground"
            Case 21
                Return "Snow"
            Case 22
                Return "Temporal Exclusion"
            Case Else
                Return "Reserved"
        End Select
    End Function
#End Region 'DataGridView Control

#Region "Filter Process"
    ''' <summary>
    ''' Keeps only the records whose easting and northing fall inside the boundary set by BndSel. Z
    ''' is set to zero for the test, and kept records are written back unchanged, elevation
    ''' included.
    ''' </summary>
    Private Sub FilterBoundary(ByRef WrkFil As String, ByRef WrkCnt As UInteger)
        Dim Cls As Byte = 0
        Dim IntOut As UInteger = 0
        Dim DblElv As Double
        Dim DblEst As Double
        Dim DblNth As Double

        ' GetTempFileName creates an empty file, which FileMode.Create then truncates and reuses
        ' for the kept records.
        Dim WrkNam As String = IO.Path.GetTempFileName

        Using Rdr As BinaryReader = New BinaryReader(File.Open(WrkFil, FileMode.Open, FileAccess.Read))
            Using Wrt As BinaryWriter = New BinaryWriter(File.Open(WrkNam, FileMode.Create))
                ' WrkCnt must match the number of records in WrkFil, since the loop reads exactly
                ' that many records of 1 + 3 × 8 = 25 bytes each.
                For IntCtr As Integer = 0 To WrkCnt - 1
                    Cls = Rdr.ReadByte
                    DblEst = Rdr.ReadDouble
                    DblNth = Rdr.ReadDouble
                    DblElv = Rdr.ReadDouble

                    Dim PntLoc As Point3d = New Point3d(DblEst, DblNth, 0)

                    If SupExtMath.PntInPoly(PntLoc, BndExt, BndPts, False) Then
                        DotNetSupp.GenBinary.WriteByte(Wrt, Cls, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, DblEst, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, DblNth, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, DblElv, 1)

                        IntOut = IntOut + 1
                    End If
                Next IntCtr

                Wrt.Close()
            End Using

            Rdr.Close()
        End Using

        ' The input is deleted only after both streams close. The caller's path and count then
        ' refer to the new file, so the next filter reads this output.
        File.Delete(WrkFil)

        WrkFil = WrkNam
        WrkCnt = IntOut
    End Sub

    ''' <summary>
    ''' Thins the points so that no two kept points lie closer than DisTol. With DisRel index 0,
    ''' each point is compared with every kept point in nearby cells; with index 1, only with the
    ''' last kept point. Any other index writes no records, giving an empty file and a count of
    ''' zero.
    ''' </summary>
    Private Sub FilterDistance(ByRef WrkFil As String, ByRef WrkCnt As UInteger)
        Dim Cls As Byte = 0
        Dim IntOut As UInteger = 0

        Dim DblElv As Double
        Dim DblEst As Double
        Dim DblNth As Double

        Dim Tol As Double
        Dim T2d As Double
        Dim T3d As Double

        Dim X1d As Double
        Dim Y1d As Double
        Dim Z1d As Double
        Dim RngX As Double
        Dim RngY As Double
        Dim Col As Integer
        Dim Row As Integer

        Tol = DisTol.Value
        ' Both thresholds are the tolerance squared, so the tests below need no square roots.
        ' Example: tolerance 2 gives 4, so a kept point 1.5 east and 1.2 north away (2.25 + 1.44 =
        ' 3.69) is too close.
        T2d = Tol * Tol
        T3d = Tol * Tol

        Dim WrkNam As String = IO.Path.GetTempFileName()

        ' The flag is True when the mode text is "2D", and then only the plan distance is tested;
        ' any other mode text adds the elevation difference.
        Dim Bln3D As Boolean = IIf(DisMod.Text = "2D", True, False)

        If DisRel.SelectedIndex = 0 Then
            Dim MinX As Double = Double.MaxValue
            Dim MinY As Double = Double.MaxValue

            Dim MaxX As Double = Double.MinValue
            Dim MaxY As Double = Double.MinValue

            ' The first pass finds the plan extents needed to place points in cells; only easting
            ' and northing are read, and the class and elevation are skipped.
            Using Rdr As BinaryReader = New BinaryReader(File.Open(WrkFil, FileMode.Open, FileAccess.Read))
                For IntCtr As Integer = 0 To WrkCnt - 1
                    Rdr.ReadByte()
                    DblEst = Rdr.ReadDouble
                    DblNth = Rdr.ReadDouble
                    Rdr.ReadDouble()

                    MinY = Math.Min(MinY, DblNth)
                    MinX = Math.Min(MinX, DblEst)

                    MaxY = Math.Max(MaxY, DblNth)
                    MaxX = Math.Max(MaxX, DblEst)
                Next IntCtr
            End Using

            ' X1d and Y1d here hold the northing and easting spans; the loop below reuses them as
            ' coordinate differences.
            X1d = MaxY - MinY
            Y1d = MaxX - MinX

            ' Cell size starts at twice the tolerance and is widened so that a span has at most
            ' 990 cells, keeping indices within the three digits used in the keys. Example:
            ' tolerance 2 and a span of 5000 would give 1250 cells, so the size becomes 5000 / 990
            ' ≈ 5.05.
            RngX = Tol * 2
            If RngX < X1d AndAlso (X1d / RngX) > 990 Then RngX = X1d / 990

            RngY = Tol * 2
            If RngY < Y1d AndAlso (Y1d / RngY) > 990 Then RngY = Y1d / 990

            Dim HldKey As String

            Dim IsOK As Boolean = True

            Dim Lst As List(Of DotNetSupp.GenDouble.DoubleTrio)
            Dim Dic As Dictionary(Of String, List(Of DotNetSupp.GenDouble.DoubleTrio)) = New Dictionary(Of String, List(Of DotNetSupp.GenDouble.DoubleTrio))

            Using Rdr As BinaryReader = New BinaryReader(File.Open(WrkFil, FileMode.Open, FileAccess.Read))
                Using Wrt As BinaryWriter = New BinaryWriter(File.Open(WrkNam, FileMode.Create))
                    For IntCtr As Integer = 0 To WrkCnt - 1
                        IsOK = True

                        Cls = Rdr.ReadByte
                        DblEst = Rdr.ReadDouble
                        DblNth = Rdr.ReadDouble
                        DblElv = Rdr.ReadDouble

                        ' CInt rounds to the nearest cell, so a point sits within half a cell of
                        ' its cell's centre. Because a cell is at least twice the tolerance wide,
                        ' any kept point within tolerance lies in the same or an adjacent cell,
                        ' which the 3 by 3 search covers. Column comes from northing with RngX,
                        ' and row from easting with RngY.
                        Col = CInt((DblNth - MinY) / RngX)
                        Row = CInt((DblEst - MinX) / RngY)

                        Dim ColBeg As Integer = Col - 1
                        Dim RowBeg As Integer = Row - 1

                        Dim ColEnd As Integer = Col + 1
                        Dim RowEnd As Integer = Row + 1

                        ' The first record is always kept, since there is nothing yet to compare
                        ' it with.
                        If Dic.Count > 0 Then
                            For ColCtr As Integer = ColBeg To ColEnd
                                For RowCtr As Integer = RowBeg To RowEnd
                                    ' Keys join column and row as three-digit texts, so column 4
                                    ' and row 12 give "004012"; a neighbour index of -1 formats as
                                    ' "-001" and finds no entry.
                                    HldKey = ColCtr.ToString("000") & RowCtr.ToString("000")

                                    If Dic.ContainsKey(HldKey) Then
                                        For Each Trp As DotNetSupp.GenDouble.DoubleTrio In Dic(HldKey)
                                            X1d = Trp.Item1 - DblNth
                                            Y1d = Trp.Item2 - DblEst

                                            If Bln3D Then
                                                If (X1d * X1d) + (Y1d * Y1d) >= T2d Then Continue For
                                            Else
                                                Z1d = Trp.Item3 - DblElv
                                                If (X1d * X1d) + (Y1d * Y1d) + (Z1d * Z1d) >= T3d Then Continue For
                                            End If

                                            ' Reached only when a stored point lies within
                                            ' tolerance: the current record is rejected and all
                                            ' three loops stop early.
                                            IsOK = False
                                            Exit For
                                        Next Trp
                                    End If

                                    If Not IsOK Then Exit For
                                Next RowCtr

                                If Not IsOK Then Exit For
                            Next ColCtr
                        End If

                        If IsOK Then
                            DotNetSupp.GenBinary.WriteByte(Wrt, Cls, 1)

                            DotNetSupp.GenBinary.WriteDouble(Wrt, DblEst, 1)
                            DotNetSupp.GenBinary.WriteDouble(Wrt, DblNth, 1)
                            DotNetSupp.GenBinary.WriteDouble(Wrt, DblElv, 1)

                            ' Only kept points enter the cell dictionary, so distances are always
                            ' measured against the thinned output, not the raw input.
                            HldKey = Col.ToString("000") & Row.ToString("000")

                            If Not Dic.ContainsKey(HldKey) Then
                                Lst = New List(Of DotNetSupp.GenDouble.DoubleTrio)
                                Lst.Add(New DotNetSupp.GenDouble.DoubleTrio(DblNth, DblEst, DblElv))

                                Dic.Add(HldKey, Lst)
                            Else
                                Dic(HldKey).Add(New DotNetSupp.GenDouble.DoubleTrio(DblNth, DblEst, DblElv))
                            End If

                            IntOut = IntOut + 1
                        End If
                    Next IntCtr

                    Wrt.Close()
                End Using

                Rdr.Close()
            End Using

            Dic.Clear()
        ElseIf DisRel.SelectedIndex = 1 Then
            ' OldEst and OldNth start at zero, so the first record is compared with the origin.
            ' This branch keeps a point when its plan distance from the last kept point is at
            ' least the tolerance, whatever DisMod says.
            Dim OldEst As Double
            Dim OldNth As Double

            Using Rdr As BinaryReader = New BinaryReader(File.Open(WrkFil, FileMode.Open, FileAccess.Read))
                Using Wrt As BinaryWriter = New BinaryWriter(File.Open(WrkNam, FileMode.Create))
                    For IntCtr As Integer = 0 To WrkCnt - 1
                        Cls = Rdr.ReadByte
                        DblEst = Rdr.ReadDouble
                        DblNth = Rdr.ReadDouble
                        DblElv = Rdr.ReadDouble

                        Y1d = DblEst - OldEst
                        X1d = DblNth - OldNth

                        If Math.Sqrt((X1d * X1d) + (Y1d * Y1d)) >= Tol Then
                            DotNetSupp.GenBinary.WriteByte(Wrt, Cls, 1)

                            DotNetSupp.GenBinary.WriteDouble(Wrt, DblEst, 1)
                            DotNetSupp.GenBinary.WriteDouble(Wrt, DblNth, 1)
                            DotNetSupp.GenBinary.WriteDouble(Wrt, DblElv, 1)

                            OldEst = DblEst
                            OldNth = DblNth

                            IntOut = IntOut + 1
                        End If
                    Next IntCtr

                    Wrt.Close()
                End Using

                Rdr.Close()
            End Using
        End If

        File.Delete(WrkFil)

        WrkFil = WrkNam
        WrkCnt = IntOut
    End Sub

    ''' <summary>
    ''' Keeps the records whose elevation lies between ElvMin and ElvMax as judged by
    ''' GenDouble.Between; class, easting and northing pass through unchanged.
    ''' </summary>
    Private Sub FilterElevations(ByRef WrkFil As String, ByRef WrkCnt As UInteger)
        Dim Cls As Byte = 0
        Dim IntOut As UInteger = 0

        Dim DblElv As Double
        Dim DblEst As Double
        Dim DblNth As Double

        Dim WrkNam As String = IO.Path.GetTempFileName

        Using Rdr As BinaryReader = New BinaryReader(File.Open(WrkFil, FileMode.Open, FileAccess.Read))
            Using Wrt As BinaryWriter = New BinaryWriter(File.Open(WrkNam, FileMode.Create))
                For IntCtr As Integer = 0 To WrkCnt - 1
                    Cls = Rdr.ReadByte
                    DblEst = Rdr.ReadDouble
                    DblNth = Rdr.ReadDouble
                    DblElv = Rdr.ReadDouble

                    If DotNetSupp.GenDouble.Between(DblElv, CDbl(ElvMin.Value), CDbl(ElvMax.Value)) Then
                        DotNetSupp.GenBinary.WriteByte(Wrt, Cls, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, DblEst, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, DblNth, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, DblElv, 1)

                        IntOut = IntOut + 1
                    End If
                Next IntCtr

                Wrt.Close()
            End Using

            Rdr.Close()
        End Using

        File.Delete(WrkFil)

        WrkFil = WrkNam
        WrkCnt = IntOut
    End Sub

    ''' <summary>
    ''' Rewrites every record, changing only the elevation according to FacOpt: index 1 adds FacVal,
    ''' 2 subtracts it, 3 multiplies, 4 divides, and 5 applies GenDouble.Inverted. Index 0 or any
    ''' other leaves the value as read, for example 100 stays 100, and the output count always
    ''' equals the input count.
    ''' </summary>
    Private Sub FilterFactor(ByRef WrkFil As String, ByRef WrkCnt As UInteger)
        Dim Cls As Byte = 0
        Dim IntOut As UInteger = 0

        Dim DblElv As Double
        Dim DblEst As Double
        Dim DblNth As Double

        Dim WrkNam As String = IO.Path.GetTempFileName

        Using Rdr As BinaryReader = New BinaryReader(File.Open(WrkFil, FileMode.Open, FileAccess.Read))
            Using Wrt As BinaryWriter = New BinaryWriter(File.Open(WrkNam, FileMode.Create))
                For IntCtr As Integer = 0 To WrkCnt - 1
                    Cls = Rdr.ReadByte
                    DblEst = Rdr.ReadDouble
                    DblNth = Rdr.ReadDouble
                    DblElv = Rdr.ReadDouble

                    Select Case FacOpt.SelectedIndex
                        Case 1
                            DblElv = DblElv + CDbl(FacVal.Value)
                        Case 2
                            DblElv = DblElv - CDbl(FacVal.Value)
                        Case 3
                            DblElv = DblElv * CDbl(FacVal.Value)
                        Case 4
                            ' Double division does not throw, so a factor of zero gives an
                            ' infinite or NaN elevation.
                            DblElv = DblElv / CDbl(FacVal.Value)
                        Case 5
                            DblElv = DotNetSupp.GenDouble.Inverted(DblElv)
                    End Select

                    DotNetSupp.GenBinary.WriteByte(Wrt, Cls, 1)
                    DotNetSupp.GenBinary.WriteDouble(Wrt, DblEst, 1)
                    DotNetSupp.GenBinary.WriteDouble(Wrt, DblNth, 1)
                    DotNetSupp.GenBinary.WriteDouble(Wrt, DblElv, 1)

                    IntOut = IntOut + 1
                Next IntCtr

                Wrt.Close()
            End Using

            Rdr.Close()
        End Using

        File.Delete(WrkFil)

        WrkFil = WrkNam
        WrkCnt = IntOut
    End Sub

    ''' <summary>
    ''' Keeps only the records whose elevation lies within IntTol of a whole multiple of IntVal.
    ''' </summary>
    Private Sub FilterThrowout(ByRef WrkFil As String, ByRef WrkCnt As UInteger)
        Dim Cls As Byte = 0
        Dim IntOut As UInteger = 0

        Dim DblElv As Double
        Dim DblEst As Double
        Dim DblNth As Double

        Dim DblMod As Double
        Dim WrkNam As String = IO.Path.GetTempFileName

        Using Rdr As BinaryReader = New BinaryReader(File.Open(WrkFil, FileMode.Open, FileAccess.Read))
            Using Wrt As BinaryWriter = New BinaryWriter(File.Open(WrkNam, FileMode.Create))
                For IntCtr As Integer = 0 To WrkCnt - 1
                    Cls = Rdr.ReadByte
                    DblEst = Rdr.ReadDouble
                    DblNth = Rdr.ReadDouble
                    DblElv = Rdr.ReadDouble

                    ' Rounding picks the nearest multiple, so the remainder is measured from it
                    ' above or below. Example: interval 0.25, tolerance 0.015, elevation
                    ' 100.26 gives 401 * 0.25 = 100.25, a remainder of 0.01, and the point is
                    ' kept.
                    DblMod = DblElv - (Math.Round(DblElv / CDbl(IntVal.Value)) * CDbl(IntVal.Value))

                    ' Math.Abs lets points below the multiple pass too. Example: interval 0.25 and
                    ' tolerance 0.015; 100.24 rounds to 100.25, a remainder of -0.01, and is kept,
                    ' while 100.13 also rounds to 100.25, a remainder of -0.12, and is dropped.
                    If Math.Abs(DblMod) < CDbl(IntTol.Value) Then
                        DotNetSupp.GenBinary.WriteByte(Wrt, Cls, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, DblEst, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, DblNth, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, DblElv, 1)

                        IntOut = IntOut + 1
                    End If
                Next IntCtr

                Wrt.Close()
            End Using

            Rdr.Close()
        End Using

        File.Delete(WrkFil)

        WrkFil = WrkNam
        WrkCnt = IntOut
    End Sub

    ''' <summary>
    ''' Redraws the current progress bar only when the percentage changes, and pumps window messages
    ''' when a new value is a multiple of 5, for example at 40 but not at 38. The pumping is when a
    ''' Stop click on PrcTog can be handled. LstPer starts at zero, so a first call with 0 does
    ''' nothing.
    ''' </summary>
    Private Sub UpdatePerc(ByVal CurPer As Short)
        If CurPer <> LstPer Then
            DotNetSupp.GenForms.SetValue(CurPro, CurPer)
            LstPer = CurPer

            If CurPer Mod 5 = 0 Then DotNetSupp.GenSystem.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' The copy, browser, Excel and Word toolbar buttons all export the source-file grid PrcGrd,
    ''' not the class grid.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        DotNetSupp.GenDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub TbrBro_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        DotNetSupp.GenDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        DotNetSupp.GenDataGrid.SendToWord(PrcGrd, False)
    End Sub
#End Region 'Filter Process
End Class
