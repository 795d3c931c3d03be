' Computes cut and fill volumes between a base surface and a comparison surface, each built from
' whichever tab is selected: an imported file, points from checked drawing layers, a flat
' rectangle at one elevation, or a stored surface picked from a grid. CalVol_Click builds both as
' TinSurfaces, optionally applies breaklines, offers to swap them when the base covers less area,
' and writes areas, volumes, net volume and weight into ResGrd. The object pick buttons fill
' BasLst and CmpLst, which later narrow the layer points and feed the breaklines, so a pick must
' come before Calculate to take effect. Load restores options and selected tabs from the registry
' under ObjKey and FormClosing writes them back, while the toolbar handlers export ResGrd.
Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp.GenDataGrid
Imports DotNetSupp.GenEnums
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem

Public Class SurVolumes
    ''' <summary>
    ''' Object ids picked with BasBop; when non-empty, SurPtsLayers keeps only layer entities that
    ''' are also in this list, and the list is passed to the base breaklines. A cancelled pick keeps
    ''' the previous list.
    ''' </summary>
    Dim BasLst As New List(Of ObjectId)
    Dim CmpLst As New List(Of ObjectId)
    ''' <summary>
    ''' Registry subkey for the saved form settings, also passed to ShowHelp as the help topic.
    ''' </summary>
    Dim ObjKey As String = "SurVolCal"

    Private Sub CalVol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalVol.Click
        'Populate the results grid
        ResGrd.Rows.Clear() 'Clears the results grid
        ' The transaction lets SurPtsLayers open entities with GetObject; it is aborted at the
        ' end, so the calculation writes nothing to the drawing.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction  'Start a transaction

            'Create the bounding block from each layer selected for volume calculation
            Dim BasLayStr As String = ""
            Dim BasPts As New List(Of Point3d)
            Dim CmpLayStr As String = ""
            Dim CmpPts As New List(Of Point3d)

            'Place the layer points into surfaces
            Dim ModSpa As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim Ext3d As New Extents3d
            Dim BasSur As New TinSurface
            Dim CmpSur As New TinSurface

            ' Find out if we're working with a file or a layer list in the base
            Select Case BasCon.SelectedTab.Name
                Case "BasPg1"
                    If ComSupport.ImportType(BasFil.Text) = "TIN" Then
                        BasSur.LoadFile(BasFil.Text)
                    ElseIf ComSupport.ImportType(BasFil.Text) = "GRD" Then
                        ' Grid data is converted to a TIN so that both operands of Volume are
                        ' TinSurfaces.
                        Dim GrdSur As New GridSurface
                        GrdSur.LoadFile(BasFil.Text)
                        BasSur.ConvertGrid(GrdSur)
                        GrdSur = Nothing
                    End If
                Case "BasPg2"
                    ' The checked layers arrive comma-joined, a form the DXF layer-name filter in
                    ' SurPtsLayers accepts as a list of names.
                    BasLayStr = ListBoxChecked(BasLay) 'The layer list checked
                    BasPts = SurPtsLayers(BasLayStr, IgnZer.Checked, BasLst)
                    Ext3d.AddExtents(SupExtPoint3d.Extents(BasPts))
                    SupExtPoint3d.PurgeDups(BasPts, False)
                    BasSur.SetPoints(BasPts)
                    BasSur.Build(True)
                Case "BasPg3"
                    ' Four corners of the rectangle at one elevation, with the text converted
                    ' implicitly to Double; for example Llx 0, Lly 0, Urx 100, Ury 50, elevation
                    ' 10 gives (0,0,10), (0,50,10), (100,50,10), (100,0,10).
                    BasPts.Add(New Point3d(BasLlx.Text, BasLly.Text, BasElv.Text))
                    BasPts.Add(New Point3d(BasLlx.Text, BasUry.Text, BasElv.Text))
                    BasPts.Add(New Point3d(BasUrx.Text, BasUry.Text, BasElv.Text))
                    BasPts.Add(New Point3d(BasUrx.Text, BasLly.Text, BasElv.Text))
                    BasSur.SetPoints(BasPts)
                    BasSur.Build(True)
                Case "BasPg4"
                    ' Needs a selected row in BasGrd, whose first column holds the surface key and
                    ' whose second holds its type, matching how Load fills the grid.
                    Dim SurKey As String = CType(BasGrd.SelectedCells(0).Value, String) 'Get the value of the first column
                    Dim SurTyp As String = CType(BasGrd.SelectedCells(1).Value, String) 'Get the value of the second column
                    ' The displayed key is mapped through Surfaces.KeyName to the name the loaders
                    ' expect.
                    Dim NamKey As String = Surfaces.KeyName(SurKey)
                    If SurTyp = "TIN" Then
                        BasSur.LoadTin(NamKey, False)
                    ElseIf SurTyp = "GRD" Then
                        Dim GrdSur As New GridSurface
                        GrdSur.LoadGrid(NamKey)
                        BasSur.ConvertGrid(GrdSur)
                        GrdSur = Nothing
                    End If
            End Select

            ' Same four source choices as the base, applied to the comparison surface.
            Select Case CmpCon.SelectedTab.Name
                Case "CmpPg1"
                    If ComSupport.ImportType(CmpFil.Text) = "TIN" Then
                        CmpSur.LoadFile(CmpFil.Text)
                    ElseIf ComSupport.ImportType(CmpFil.Text) = "GRD" Then
                        Dim GrdSur As New GridSurface
                        GrdSur.LoadFile(CmpFil.Text)
                        CmpSur.ConvertGrid(GrdSur)
                        GrdSur = Nothing
                    End If
                Case "CmpPg2"
                    CmpLayStr = ListBoxChecked(CmpLay)
                    CmpPts = SurPtsLayers(CmpLayStr, IgnZer.Checked, CmpLst)
                    Ext3d.AddExtents(SupExtPoint3d.Extents(CmpPts))
                    SupExtPoint3d.PurgeDups(CmpPts, False)
                    CmpSur.SetPoints(CmpPts)
                    CmpSur.Build(True)
                Case "CmpPg3"
                    ' Rectangle corners built in the same order as the base plane, from the
                    ' comparison extents and elevation.
                    CmpPts.Add(New Point3d(CmpLlx.Text, CmpLly.Text, CmpElv.Text))
                    CmpPts.Add(New Point3d(CmpLlx.Text, CmpUry.Text, CmpElv.Text))
                    CmpPts.Add(New Point3d(CmpUrx.Text, CmpUry.Text, CmpElv.Text))
                    CmpPts.Add(New Point3d(CmpUrx.Text, CmpLly.Text, CmpElv.Text))
                    CmpSur.SetPoints(CmpPts)
                    CmpSur.Build(True)
                Case "CmpPg4"
                    Dim SurKey As String = CType(CmpGrd.SelectedCells(0).Value, String) 'Get the value of the first column
                    Dim SurTyp As String = CType(CmpGrd.SelectedCells(1).Value, String) 'Get the value of the second column
                    Dim NamKey As String = Surfaces.KeyName(SurKey)
                    If SurTyp = "TIN" Then
                        CmpSur.LoadTin(NamKey, False)
                    ElseIf SurTyp = "GRD" Then
                        Dim GrdSur As New GridSurface
                        GrdSur.LoadGrid(NamKey)
                        CmpSur.ConvertGrid(GrdSur)
                        GrdSur = Nothing
                    End If
            End Select

            'Apply breaklines to the surfaces
            If AppBrk.Checked = True Then
                ' Breaklines use the picked object lists and the layer strings; for file, plane or
                ' stored sources the layer string stays empty.
                BasSur.ApplyBreakLines(BasLst, BasLayStr)
                CmpSur.ApplyBreakLines(CmpLst, CmpLayStr)
            End If

            'Calculate volume...
            If BasSur.IsValid = True AndAlso CmpSur.IsValid = True Then
                ' Areas are rounded to 5 places before comparing, so floating-point noise between
                ' equal footprints does not raise the prompt.
                If RoundTo(BasSur.Area2D, 5) < RoundTo(CmpSur.Area2D, 5) Then
                    Dim TinRes As MsgBoxResult = MsgBox("Base area is less than comparison area." & vbNewLine _
                             & "Swap data sets currently in memory?", vbYesNo, "MapWorks Volumes")
                    If TinRes = vbYes Then
                        ' Only the in-memory surfaces are exchanged; the result labels below are
                        ' still taken from the tab selections.
                        SwapWith(BasSur, CmpSur)
                    End If
                End If

                ' When ValRes is false, no result rows are written and no message is shown.
                Dim VolRes As Triangulation.VolResults = BasSur.Volume(CmpSur)
                If VolRes.ValRes = True Then
                    Dim CutFacVal As Double = ToDouble(CutFac.Text)
                    Dim FilFacVal As Double = ToDouble(FilFac.Text)
                    ' Net equals fill times the fill factor minus cut times the cut factor; for
                    ' example fill 1000, cut 400, factors 1.0 and 1.1 give 1000 − 440 = 560.
                    Dim NetVolVal As Double = Subtract(MultiplyBy(VolRes.FilVol, FilFacVal), MultiplyBy(VolRes.CutVol, CutFacVal))
                    ' Weight is net volume times the unit weight; for example 560 × 120 = 67200.
                    Dim TotWgtVal As Double = MultiplyBy(NetVolVal, ToDouble(WgtFac.Text))

                    'Display our results
                    Select Case BasCon.SelectedTab.Name
                        Case "BasPg1"
                            ResGrd.Rows.Add("Base File:", Path.GetFileName(BasFil.Text))
                        Case "BasPg2"
                            ResGrd.Rows.Add("Base Layers:", BasLayStr)
                        Case "BasPg3"
                            ResGrd.Rows.Add("Base Plane:", BasElv.Text)
                        Case "BasPg4"
                            ResGrd.Rows.Add("Base Surface:", BasGrd.SelectedCells(0).Value)
                    End Select

                    'Display our results
                    Select Case CmpCon.SelectedTab.Name
                        Case "CmpPg1"
                            ResGrd.Rows.Add("Compare File:", Path.GetFileName(CmpFil.Text))
                        Case "CmpPg2"
                            ResGrd.Rows.Add("Compare Layers:", CmpLayStr)
                        Case "CmpPg3"
                            ResGrd.Rows.Add("Compare Plane:", CmpElv.Text)
                        Case "CmpPg4"
                            ResGrd.Rows.Add("Compare Surface:", CmpGrd.SelectedCells(0).Value)
                    End Select

                    If LinUni.Text = "Feet" Then
                        ' Square feet are divided by 43560 per acre and cubic feet by 27 per cubic
                        ' yard; for example 87120 SqFt shows as 2 Acres and 540 CuFt as 20 CuYd.
                        ResGrd.Rows.Add("Cut Area:", VolRes.CutAre, "SqFt", DivideBy(VolRes.CutAre, 43560), "Acres")
                        ResGrd.Rows.Add("Fill Area:", VolRes.FilAre, "SqFt", DivideBy(VolRes.FilAre, 43560), "Acres")
                        ResGrd.Rows.Add("Total Area:", VolRes.TotAre, "SqFt", DivideBy(VolRes.TotAre, 43560), "Acres")
                        ResGrd.Rows.Add("Cut Volume:", VolRes.CutVol, "CuFt", DivideBy(VolRes.CutVol, 27), "CuYd")
                        ResGrd.Rows.Add("Fill Volume:", VolRes.FilVol, "CuFt", DivideBy(VolRes.FilVol, 27), "CuYd")
                        ResGrd.Rows.Add("Net Volume:", NetVolVal, "CuFt", DivideBy(NetVolVal, 27), "CuYd")
                    ElseIf LinUni.Text = "Meters" Then

                    End If

                    If LinUni.Text = "Feet" Then
                        ResGrd.Rows.Add("Unit Weight:", WgtFac.Text, "CuFt")
                        ' Pounds are divided by 2000 per ton; for example 67200 Pounds shows as
                        ' 33.6 Tons. For units other than Feet, only the bare weight is listed.
                        ResGrd.Rows.Add("Total Weight:", TotWgtVal, "Pounds", DivideBy(TotWgtVal, 2000), "Tons")
                    Else
                        ResGrd.Rows.Add("Total Weight:", TotWgtVal)
                    End If

                    ' Clearing the current cell leaves no cell highlighted in the finished grid.
                    ResGrd.CurrentCell = Nothing
                End If
            Else
                MsgBox("Problem defining one or more surfaces", vbExclamation)
            End If

            'Dispose the surfaces
            BasSur = Nothing
            CmpSur = Nothing

            'Abort the transaction
            Trans.Abort()
        End Using
    End Sub

    ''' <summary>
    ''' Options and selected tab names are saved so that MainForm_Load can restore the same state
    ''' next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Set the registry values here...
        RegPutValue("MapWorks", ObjKey, "AppBrk", AppBrk.Checked)
        RegPutValue("MapWorks", ObjKey, "IgnZer", IgnZer.Checked)
        RegPutValue("MapWorks", ObjKey, "CutFac", CutFac.Text)
        RegPutValue("MapWorks", ObjKey, "FilFac", FilFac.Text)
        RegPutValue("MapWorks", ObjKey, "LinUni", LinUni.Text)
        RegPutValue("MapWorks", ObjKey, "WgtFac", WgtFac.Text)
        RegPutValue("MapWorks", ObjKey, "BasCon", BasCon.SelectedTab.Name)
        RegPutValue("MapWorks", ObjKey, "CmpCon", CmpCon.SelectedTab.Name)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape reaches the form only because KeyPreview is set at the end of MainForm_Load.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The dark styling follows the editor's theme.
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)

        ' The title is prefixed with "MapWorks" only when no debugger is attached.
        If Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text

        'Pick up the active tab last used
        Dim BasTab As String = RegGetValue("MapWorks", ObjKey, "BasCon", "BasPg1")
        ' The saved tab name is looked up in TabPages, with BasPg1 and CmpPg1 as defaults.
        BasCon.SelectedTab = BasCon.TabPages.Item(BasTab)
        Dim CmpTab As String = RegGetValue("MapWorks", ObjKey, "CmpCon", "CmpPg1")
        CmpCon.SelectedTab = CmpCon.TabPages.Item(CmpTab)

        'Retrieve and set the registry values here...
        AppBrk.Checked = RegGetValue("MapWorks", ObjKey, "AppBrk", False)
        IgnZer.Checked = RegGetValue("MapWorks", ObjKey, "IgnZer", True)
        CutFac.Text = RegGetValue("MapWorks", ObjKey, "CutFac", "1.00")
        FilFac.Text = RegGetValue("MapWorks", ObjKey, "FilFac", "1.00")
        ' The saved unit can be replaced below by the drawing's insertion units.
        LinUni.Text = RegGetValue("MapWorks", ObjKey, "LinUni", "Unitless")
        WgtFac.Text = RegGetValue("MapWorks", ObjKey, "VolUni", "")
        WgtFac.Text = RegGetValue("MapWorks", ObjKey, "WgtUni", "")
        ' Of the three assignments to WgtFac.Text, only this last one stays in the box.
        WgtFac.Text = RegGetValue("MapWorks", ObjKey, "WgtFac", "1.00")

        'Set our available layers and lisp files
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            'Populate our layer and code files
            Dim SetLay As List(Of String) = LayerList(ActDbs, False)
            BasLay.Items.AddRange(SetLay.ToArray)
            CmpLay.Items.AddRange(SetLay.ToArray)
            For Each SurDef As KeyValuePair(Of String, String) In Surfaces.GetNameDict
                BasGrd.Rows.Add(SurDef.Key, SurDef.Value)
                CmpGrd.Rows.Add(SurDef.Key, SurDef.Value)
            Next
            ' Nothing is changed here, so committing only ends the read.
            Trans.Commit()
        End Using

        'Set the crosshair text to accommodate our linear units
        If InsUnits(ActEdt) = UnitsValue.Feet Or InsUnits(ActEdt) = UnitsValue.USSurveyFeet Then
            LinUni.Text = "Feet"
        ElseIf InsUnits(ActEdt) = UnitsValue.Meters Then
            LinUni.Text = "Meters"
        End If

        KeyPreview = True
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The form is hidden so that the user can select in the drawing; the start filter "*" accepts
    ''' every entity type.
    ''' </summary>
    Private Sub BasBop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasBop.Click
        'Select objects to work with
        FormHide(ActEdt, Me, False)
        'Prompt the user to select objects
        Dim SftList As New List(Of TypedValue)
        SftList.Add(New TypedValue(DxfCode.Start, "*"))
        Dim Sft As New SelectionFilter(SftList.ToArray)
        Dim Psr As PromptSelectionResult = ActEdt.GetSelection(Sft)
        If Psr.Status = PromptStatus.OK Then BasLst = New List(Of ObjectId)(Psr.Value.GetObjectIds())
        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' The two picks go through an Extents3d so that min and max come out right in either pick
    ''' order; for example picks (100,50) then (0,0) give Llx 0, Lly 0, Urx 100, Ury 50. The plane
    ''' elevation takes the larger Z, and every value is rounded to 3 places.
    ''' </summary>
    Private Sub BasPhp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasPhp.Click
        FormHide(ActEdt, Me, False)
        Dim Ppo As New PromptPointOptions(vbCrLf & "DS> First Corner")
        Dim Ppr As PromptPointResult = ActEdt.GetPoint(Ppo)
        If Ppr.Status = PromptStatus.OK Then
            Dim Pco As New PromptCornerOptions(vbCrLf & "DS> Other Corner", Ppr.Value)
            Dim Pcr As PromptPointResult = ActEdt.GetCorner(Pco)
            If Pcr.Status = PromptStatus.OK Then
                Dim Plx As New Extents3d
                Plx.AddPoint(Ppr.Value)
                Plx.AddPoint(Pcr.Value)
                BasLlx.Text = RoundTo(Plx.MinPoint.X, 3)
                BasLly.Text = RoundTo(Plx.MinPoint.Y, 3)
                BasUrx.Text = RoundTo(Plx.MaxPoint.X, 3)
                BasUry.Text = RoundTo(Plx.MaxPoint.Y, 3)
                BasElv.Value = CDec(RoundTo(Plx.MaxPoint.Z, 3))
            End If
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub BasSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasSel.Click
        ' SelectShared returns Nothing on cancel, which leaves the file box empty.
        BasFil.Text = SelectShared(BasFil.Text)
    End Sub

    ''' <summary>
    ''' Same selection flow as BasBop, storing the ids for the comparison surface.
    ''' </summary>
    Private Sub CmpBop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmpBop.Click
        'Select objects to work with
        FormHide(ActEdt, Me, False)
        'Prompt the user to select objects
        Dim SftList As New List(Of TypedValue)
        SftList.Add(New TypedValue(DxfCode.Start, "*"))
        Dim Sft As New SelectionFilter(SftList.ToArray)
        Dim Psr As PromptSelectionResult = ActEdt.GetSelection(Sft)
        If Psr.Status = PromptStatus.OK Then CmpLst = New List(Of ObjectId)(Psr.Value.GetObjectIds())
        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Same corner flow as BasPhp, filling the comparison plane fields.
    ''' </summary>
    Private Sub CmpPhp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmpPhp.Click
        FormHide(ActEdt, Me, False)
        Dim Ppo As New PromptPointOptions(vbCrLf & "DS> First Corner")
        Dim Ppr As PromptPointResult = ActEdt.GetPoint(Ppo)
        If Ppr.Status = PromptStatus.OK Then
            Dim Pco As New PromptCornerOptions(vbCrLf & "DS> Other Corner", Ppr.Value)
            Dim Pcr As PromptPointResult = ActEdt.GetCorner(Pco)
            If Pcr.Status = PromptStatus.OK Then
                Dim Plx As New Extents3d
                Plx.AddPoint(Ppr.Value)
                Plx.AddPoint(Pcr.Value)
                CmpLlx.Text = RoundTo(Plx.MinPoint.X, 3)
                CmpLly.Text = RoundTo(Plx.MinPoint.Y, 3)
                CmpUrx.Text = RoundTo(Plx.MaxPoint.X, 3)
                CmpUry.Text = RoundTo(Plx.MaxPoint.Y, 3)
                CmpElv.Value = CDec(RoundTo(Plx.MaxPoint.Z, 3))
            End If
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub CmpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmpSel.Click
        CmpFil.Text = SelectShared(CmpFil.Text)
    End Sub

#Region "Core Function"
    ''' <summary>
    ''' Every import filter description must contain its pattern in parentheses, such as "Name
    ''' (*.ext)", from which "*.ext" is cut as the filter pattern. A combined entry comes first,
    ''' then one entry per format, and no "|" follows the last one because the dialog rejects a
    ''' filter with an uneven count of parts.
    ''' </summary>
    Private Function SelectShared(Optional ByVal CurFil As String = "") As String
        'Create the filter
        Dim FilLst As New List(Of String)
        FilLst.AddRange(GridSupport.GrdImportFilters)
        FilLst.AddRange(TinSupport.TinImportFilters)
        FilLst.Sort()

        'Create the filter
        Dim DlgFil As String = "All Supported Formats" & "|" & ExtString(FilLst) & "|"
        For X As Integer = 0 To FilLst.Count - 1
            Dim LenOne As Integer = FilLst(X).IndexOf("(")
            Dim LenTwo As Integer = FilLst(X).IndexOf(")")
            Dim ExtStr As String = FilLst(X).Substring(LenOne + 1, LenTwo - LenOne - 1)
            DlgFil &= FilLst(X) & "|" & ExtStr
            DlgFil &= IIf(X < FilLst.Count - 1, "|", "")
        Next
        Dim FilDlg As New OpenFileDialog
        FilDlg.Filter = DlgFil
        FilDlg.Title = "Select Data Source"
        ' A valid current path preselects that file and opens its folder.
        If IsValid(CurFil) Then
            FilDlg.FileName = CurFil
            FilDlg.InitialDirectory = Path.GetDirectoryName(CurFil)
        End If
        ' A cancelled dialog returns Nothing instead of the previous path.
        If FilDlg.ShowDialog = DialogResult.OK Then
            Return FilDlg.FileName
        Else : Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Checked items are joined with commas, giving for example "Ground,Spots", or an empty string
    ''' when nothing is checked; CheckedItems is reached late-bound because the parameter is typed
    ''' Object.
    ''' </summary>
    Private Function ListBoxChecked(ByVal LstBox As Object) As String
        Dim ResStr As String = ""
        For Each LayNam As String In LstBox.CheckedItems
            ResStr &= IIf(IsValid(ResStr), ",", "")
            ResStr &= LayNam
        Next
        Return ResStr
    End Function

    ''' <summary>
    ''' SurPtsLayers collects every entity on the given layers, keeps only those in UseLst when that
    ''' list is non-empty, gathers their points, and applies PurgeZero when IgnZer is set.
    ''' Duplicates are then removed. An empty list comes back when the selection fails, for example
    ''' when no entity lies on those layers.
    ''' </summary>
    Private Function SurPtsLayers(ByVal LayStr As String, ByVal IgnZer As Boolean, ByVal UseLst As List(Of ObjectId)) As List(Of Point3d)
        'Collect the points of the objects on the given layers
        Dim ResLst As New List(Of Point3d)
        Dim SftList As New List(Of TypedValue)
        SftList.Add(New TypedValue(DxfCode.Start, "*"))
        SftList.Add(New TypedValue(DxfCode.LayerName, LayStr))
        Dim Sft As New SelectionFilter(SftList.ToArray)
        Dim Psr As PromptSelectionResult = ActEdt.SelectAll(Sft)
        If Psr.Status = PromptStatus.OK Then
            Dim SelPts As New List(Of Point3d)
            If UseLst.Count > 0 Then
                For Each Obi As ObjectId In Psr.Value.GetObjectIds
                    ' List.Contains scans linearly, so the cost grows with the selection size
                    ' times the picked count.
                    If UseLst.Contains(Obi) Then
                        Dim ObjEnt As Entity = CType(Obi.GetObject(OpenMode.ForRead), Entity)
                        ' SupExtEntity.Points is called with -1 for every entity, in both
                        ' branches.
                        SelPts.AddRange(SupExtEntity.Points(ObjEnt, -1))
                    End If
                Next
            Else
                For Each Obi As ObjectId In Psr.Value.GetObjectIds
                    Dim ObjEnt As Entity = CType(Obi.GetObject(OpenMode.ForRead), Entity)
                    SelPts.AddRange(SupExtEntity.Points(ObjEnt, -1))
                Next
            End If
            If IgnZer = True Then PurgeZero(SelPts)
            SupExtPoint3d.PurgeDups(SelPts, False)
            ResLst.AddRange(SelPts.ToArray())
        End If
        Return ResLst
    End Function
#End Region

    ''' <summary>
    ''' The toolbar handlers pass ResGrd to the shared export helpers: clipboard copy, drawing
    ''' table, Excel, Word, file and browser.
    ''' </summary>
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        DotNetSupp.GenDataGrid.Copy(ResGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(ResGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SendToExcel(ResGrd, False)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SendToWord(ResGrd, False)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        SendToFile(ResGrd)
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(ResGrd)
    End Sub

End Class
