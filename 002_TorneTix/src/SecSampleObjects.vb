' Builds 3D section polylines along an alignment. For each sample line in the chosen sample
' series, it fence-selects the entities crossing that line, collects the crossing points with
' their heights, and orders them from the sample line's start. It then adds one 3D polyline per
' sample to model space, tagged with the alignment and series name. Load restores saved settings
' and fills the lists, then clears IsInit so the alignment handler can fill the series list.
' FormClosing saves the settings again, and Accept does all drawing work inside one transaction.
Imports AcAp = Autodesk.AutoCAD.ApplicationServices
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports AcGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcGe = Autodesk.AutoCAD.Geometry
Imports AcEd = Autodesk.AutoCAD.EditorInput
Imports AcCo = Autodesk.AutoCAD.Colors
Imports AcWnd = Autodesk.AutoCAD.Windows
Imports DotNetSupp
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenForms
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ObjectARX2009.Sup2Ext
Imports ObjectARX2009.Sup3DRegistry
Imports ObjectARX2009.SupExtDraw
Imports ObjectARX2009.SupExtEditor
Imports ObjectARX2009.SupExtEntity
Imports ObjectARX2009.SupExtGeometry
Imports ObjectARX2009.SupExtPoint3d
Imports ObjectARX2009.SupExtPntCollection
Imports ObjectARX2009.SupExtDatabase

Public Class SecSampleObjects
    ''' <summary>
    ''' Stays True while Load fills AliLst, because setting SelectedIndex there raises
    ''' SelectedIndexChanged before the lists and settings are ready.
    ''' </summary>
    Dim IsInit As Boolean = True
    Dim AliInf As New Alignments.AlignInfo
    ''' <summary>
    ''' Used both as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "SecIntObj"
    Dim StaFmt As String = MapDefault.AliStaFmt

    Private Sub Accept_Click(ByVal sender As Object, _
 ByVal e As System.EventArgs) Handles Accept.Click

        ' Both checks must pass before any drawing work starts; otherwise a message box explains
        ' which input is missing and the form stays open.
        If SecLay.CheckedItems.Count > 0 Then
            If SerNam.Text.Length > 0 Then
                Using Trn As AcDb.Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim Msp As AcDb.BlockTableRecord = ModelSpace(ActDbs, AcDb.OpenMode.ForWrite)
                    Dim Ali As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
                    If Ali.HorOid.IsValid Then
                        Dim Sam As Dictionary(Of Double, AcDb.ObjectId) = _
            ComSections.GetSampleIds(Ali.HorOid, SmpLst.Text, False)
                        If Sam.Count > 0 Then
                            ' The application name must be registered in the database before
                            ' entities can carry xdata under it or be filtered by it.
                            RegAppAdd(ActDbs, "DSMW_SECSRC")
                            Dim NewLay As AcDb.ObjectId = LayerAdd(ActDbs, DrwLay.Text, -1)
                            If DelOld.Checked Then
                                Dim AppFlt As New List(Of AcDb.TypedValue)
                                AppFlt.Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataRegAppName, _
                           "DSMW_SECSRC"))
                                Dim SelFlt As New AcEd.SelectionFilter(AppFlt.ToArray)
                                ' Selects every entity in the drawing that carries this
                                ' application's xdata; Value is Nothing when there are none, which
                                ' the next check guards against.
                                Dim Slr As AcEd.PromptSelectionResult = ActEdt.SelectAll(SelFlt)
                                If Slr.Value IsNot Nothing Then
                                    For Each Oid As AcDb.ObjectId In Slr.Value.GetObjectIds
                                        Dim Ent As AcDb.Entity = Oid.GetObject(AcDb.OpenMode.ForRead)
                                        Dim AppDat As Array = _
                             Ent.GetXDataForApplication("DSMW_SECSRC").AsArray
                                        ' Xdata item 0 is the application name. Items 2 and 3 are
                                        ' compared case-insensitively with the alignment handle and
                                        ' series name, so only that alignment's series is erased.
                                        If Ali.HorOid.Handle.ToString.ToUpper = _
                         CType(AppDat(2), AcDb.TypedValue).Value.ToString.ToUpper Then
                                            If SerNam.Text.ToUpper = _
                             CType(AppDat(3), AcDb.TypedValue).Value.ToString.ToUpper Then
                                                ObjectErase(ActDbs, Oid)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                            ' The progress meter counts samples, so it advances once per sample
                            ' line whether or not a polyline is built for it.
                            ProgressInit(ActEdt, "Building: ", Sam.Count)
                            For Each Smp As KeyValuePair(Of Double, AcDb.ObjectId) In Sam
                                Dim SamPts As List(Of AcGe.Point3d) = _
                     ComSections.GetSamplePoints(Smp.Value, False)
                                Dim AppFlt As New List(Of AcDb.TypedValue)
                                Dim SelFlt As New AcEd.SelectionFilter(AppFlt.ToArray)
                                ' The fence follows the sample line's own points, so each entity
                                ' crossing any segment of the sample line is returned with its
                                ' crossing points.
                                Dim Slr As AcEd.PromptSelectionResult = _
                     ActEdt.SelectFence(SupExtPntCollection.ToCollection(SamPts), SelFlt)
                                If Slr.Status = AcEd.PromptStatus.OK Then
                                    Dim NewPts As New List(Of AcGe.Point3d)
                                    For Each SO As AcEd.SelectedObject In Slr.Value
                                        ' The alignment also crosses every sample line, so it is
                                        ' skipped to keep its crossing out of the section.
                                        If Not SO.ObjectId.Equals(Ali.HorOid) Then
                                            Dim SoEnt As AcDb.Entity = _
                             SO.ObjectId.GetObject(AcDb.OpenMode.ForRead)
                                            ' The cast holds because a fence selection returns
                                            ' FenceSelectedObject items, which carry the
                                            ' intersection points.
                                            Dim FncSO As AcEd.FenceSelectedObject = SO
                                            Dim IntPts() As AcEd.PickPointDescriptor = _
                                 FncSO.GetIntersectionPoints
                                            For Each IntPt As AcEd.PickPointDescriptor In IntPts
                                                Dim NewPt As AcGe.Point3d = IntPt.PointOnLine
                                                ' Duplicates are tested on the raw fence point,
                                                ' before its height is set, so two entities crossing
                                                ' at the same plan point give only the first one's
                                                ' height.
                                                If Not NewPts.Contains(NewPt) Then
                                                    If TypeOf SoEnt Is AcDb.Polyline Then
                                                        ' A lightweight polyline has a single Elevation,
                                                        ' which is applied to the crossing point through
                                                        ' SetElevAbsolute.
                                                        SupExtPoint3d.SetElevAbsolute(NewPt, CType(SoEnt, AcDb.Polyline).Elevation)
                                                    Else
                                                        Try
                                                            ' For other curves, mapping the point to a parameter
                                                            ' and back gives the matching point on the curve
                                                            ' itself, with its real Z. A non-curve leaves Crv as
                                                            ' Nothing and throws, which falls to the catch.
                                                            Dim Crv As AcDb.Curve = _
                                 TryCast(SoEnt, AcDb.Curve)
                                                            Dim ParAtPnt As Double = _
                                 Crv.GetParameterAtPoint(NewPt)
                                                            NewPt = Crv.GetPointAtParameter(ParAtPnt)
                                                        Catch ex As System.Exception
                                                            ' As a fallback, the nearest object snap is taken.
                                                            ' An Origin result is treated as no snap found, and
                                                            ' the fence point is kept.
                                                            Dim OsnPt As AcGe.Point3d = SupExtEditor.GetOsnap(ActEdt, NewPt, "_nea", True)
                                                            If Not OsnPt.Equals(AcGe.Point3d.Origin) Then
                                                                NewPt = OsnPt
                                                            End If
                                                        End Try
                                                    End If
                                                    ' With IgnZer checked, points at Z = 0 are dropped.
                                                    ' For example, Z = 0 gives Not True Or False = False
                                                    ' and the point is skipped, while Z = 12.5 is kept.
                                                    ' With IgnZer cleared, every point is kept.
                                                    If Not IgnZer.Checked Or NewPt.Z <> 0 Then
                                                        NewPts.Add(NewPt)
                                                    End If

                                                End If
                                            Next
                                        End If
                                    Next
                                    ' A polyline needs at least two vertices, so a sample with
                                    ' zero or one usable crossing produces nothing.
                                    If NewPts.Count > 1 Then
                                        ' The sort is given the sample line's first point, so the
                                        ' vertices run in order along the sample line from its
                                        ' start rather than in selection order.
                                        SortByDist(NewPts, SamPts(0))
                                        Dim Pln As New AcDb.Polyline3d(AcDb.Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(NewPts), False)
                                        Pln.SetDatabaseDefaults()
                                        Pln.LayerId = NewLay
                                        ' Color index 256 is ByLayer, so the section takes the
                                        ' color of the output layer.
                                        Pln.ColorIndex = 256
                                        Dim Inf As New ComSections.SectionInfo
                                        Inf.AliOid = Ali.HorOid
                                        Inf.SerNam = SerNam.Text
                                        ' The alignment and series name recorded here are the
                                        ' values the DelOld erase pass compares against, so a
                                        ' later rebuild of the same series can replace these
                                        ' polylines.
                                        ComSections.SetSectionInfo(Pln, Inf)
                                        Msp.AppendEntity(Pln)
                                        Trn.AddNewlyCreatedDBObject(Pln, True)
                                    End If
                                End If
                                ProgressBump(ActEdt)
                            Next
                            ProgressStop(ActEdt)
                        End If
                    End If
                    ' The commit runs even when the alignment is invalid or has no samples; in
                    ' those cases nothing was changed.
                    Trn.Commit()
                End Using
                ' The form closes after a build. The validation failures below leave it open.
                Close()
            Else
                MsgBox("Series Name is Blank", MsgBoxStyle.Exclamation, Text)
            End If
        Else
            MsgBox("No Layers Selected", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, _
 ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        If Not IsInit Then
            Using Trn As AcDb.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Ali As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
                ' Proposes a series name from the alignment name, e.g. "Main" becomes
                ' "Main-Sections", overwriting whatever the user typed.
                SerNam.Text = AliLst.Text & "-Sections"
                SmpLst.Items.Clear()
                SmpLst.Items.AddRange(ComSections.GetSeriesNames(Ali.HorOid).ToArray)
                ' The first series is preselected when any exist; otherwise SmpLst stays empty and
                ' Accept will find no samples.
                If SmpLst.Items.Count > 0 Then SmpLst.SelectedIndex = 0
                Trn.Commit()
            End Using
            ' Accept becomes usable only after an alignment has been processed here, which Load
            ' forces by calling this handler once initialisation ends.
            Accept.Enabled = True
        End If
    End Sub

    Private Sub AliPik_Click(ByVal sender As Object, _
 ByVal e As System.EventArgs) Handles AliPik.Click
        ' The form is hidden so the user can pick in the drawing, and it is shown again afterwards
        ' whether or not the pick succeeded.
        FormHide(ActEdt, Me, False)
        Dim PntEntOpt As New AcEd.PromptEntityOptions( _
 vbLf & "DS> Select Alignment: ")
        PntEntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim PntEntRes As AcEd.PromptEntityResult = ActEdt.GetEntity(PntEntOpt)
        If PntEntRes.Status = AcEd.PromptStatus.OK Then
            Dim Oid As AcDb.ObjectId = PntEntRes.ObjectId
            Using Trn As AcDb.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Ali As Alignments.AlignInfo = Alignments.GetInfo(Oid)
                ' A picked entity that is not a recognised alignment leaves AliLst unchanged.
                If Ali.HorOid.IsValid Then
                    AliLst.Text = Ali.AliNam
                    EchoString(ActEdt, "DS> Alignment: " & Ali.AliNam &
     " (" & Ali.BegSta.ToString("0.00") &
     " > " & Ali.EndSta.ToString("0.00") & ")", True)
                End If
            End Using
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, _
 ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, _
 ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens the help topic keyed by ObjKey.
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Checks every entry in the section layer list; SurAll below does the same.
    ''' </summary>
    Private Sub SelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelAll.Click
        For Ndx As Integer = 0 To SecLay.Items.Count - 1
            SecLay.SetItemChecked(Ndx, True)
        Next
    End Sub

    Private Sub SelNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelNon.Click
        For Ndx As Integer = 0 To SecLay.Items.Count - 1
            SecLay.SetItemChecked(Ndx, False)
        Next
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, _
 ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Saves the output layer and both options under the same keys that Load reads, so they
        ' persist between sessions.
        RegPutValue("MapWorks", ObjKey, "DrwLay", DrwLay.Text)
        RegPutValue("MapWorks", ObjKey, "IgnZer", IgnZer.Checked)
        RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, _
 ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' This works only because Load sets KeyPreview, which lets the form see keys before the
        ' focused control does.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)

        If Not Diagnostics.Debugger.IsAttached Then
            Text = "MapWorks " & Text
        End If

        ' Defaults apply on first use: the "Sections" layer, with zero-height points ignored and
        ' old sections deleted.
        DrwLay.Text = CStr(RegGetValue("MapWorks", ObjKey, "DrwLay", "Sections"))
        IgnZer.Checked = CBool(RegGetValue("MapWorks", ObjKey, "IgnZer", True))
        DelOld.Checked = CBool(RegGetValue("MapWorks", ObjKey, "DelOld", True))

        ' The transaction is disposed in Finally, with the same effect as a Using block, so it
        ' ends even if reading the lists throws.
        Dim Trn As AcDb.Transaction = ActDbs.TransactionManager.StartTransaction
        Try
            Dim Als As List(Of String) = Alignments.GetList
            If Als.Count > 0 Then
                AliLst.Items.AddRange(Als.ToArray)
                ' Selecting index 0 raises SelectedIndexChanged, but IsInit is still True, so that
                ' handler does nothing yet.
                AliLst.SelectedIndex = 0
            End If
            ' The same layer names feed both the output layer combo and the checked section-layer
            ' list.
            Dim Lyrs As List(Of String) = LayerList(ActDbs, False)
            DrwLay.Items.AddRange(Lyrs.ToArray)
            SecLay.Items.AddRange(Lyrs.ToArray)
            Trn.Commit()
        Finally
            If Trn IsNot Nothing Then Trn.Dispose()
        End Try
        KeyPreview = True
        IsInit = False
        ' Called directly once IsInit is False, so the series list and default series name match
        ' the alignment preselected above.
        AliLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub SerPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
 Handles SmpPik.Click
        ' Reads the series name from an already-built section: xdata item 3 of this application
        ' holds it. Entities without that xdata leave SmpLst unchanged.
        Dim PntEntOpt As New AcEd.PromptEntityOptions( _
 vbLf & "DS> Select Alignment: ")
        PntEntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim PntEntRes As AcEd.PromptEntityResult = ActEdt.GetEntity(PntEntOpt)
        If PntEntRes.Status = AcEd.PromptStatus.OK Then
            Dim Oid As AcDb.ObjectId = PntEntRes.ObjectId
            Using Trn As AcDb.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Ent As AcDb.Entity = Oid.GetObject(AcDb.OpenMode.ForRead)
                If SupExtEntity.XdataNames(Ent).Contains("DSMW_SECSRC") Then
                    Dim AppVals As Array = _
         Ent.GetXDataForApplication("DSMW_SECSRC").AsArray
                    SmpLst.Text = CType(AppVals(3), AcDb.TypedValue).Value.ToString
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Checks every entry in SecLay, exactly as SelAll does.
    ''' </summary>
    Private Sub SurAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurAll.Click
        For Ndx As Integer = 0 To SecLay.Items.Count - 1
            SecLay.SetItemChecked(Ndx, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears every entry in SecLay, exactly as SelNon does.
    ''' </summary>
    Private Sub SurNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurNon.Click
        For Ndx As Integer = 0 To SecLay.Items.Count - 1
            SecLay.SetItemChecked(Ndx, False)
        Next
    End Sub

End Class
