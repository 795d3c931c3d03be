' Fetches terrain elevations from a web service and turns them into drawing content from a modal
' form. The user picks either a rectangular grid of points in the drawing or a tile window. Accept
' converts those locations through Project, asks ComWebElev for elevations or tile points,
' converts the results back to drawing coordinates, and writes at most one output: point entities,
' a cloud file, a mesh or a saved surface. The handlers share state through the private fields.
' PikGrd fills WrkPts and sets MrkExi, the server and method handlers set KeyReq, and Shown reads
' DwgCod, whose absence disables Accept. Settings are restored from the registry on Load and saved
' on closing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class SurWebElev
#Region " Private Data "
    ''' <summary>
    ''' Drawing system code read in MainForm_Shown. Accept stamps it on a saved grid surface.
    ''' </summary>
    Private DwgCod As String
    ''' <summary>
    ''' True only when the grid method is active and server index 1 is selected. Accept then refuses
    ''' to run without an API key.
    ''' </summary>
    Private KeyReq As Boolean
    ''' <summary>
    ''' Set once PikGrd has drawn transient grid markers. Accept, Cancel and a new pick use it to
    ''' clear them with Redraw.
    ''' </summary>
    Private MrkExi As Boolean
    ''' <summary>
    ''' Tile window in drawing coordinates. It must be valid extents before the tile method is
    ''' accepted.
    ''' </summary>
    Private TilExt As Extents3d
    ''' <summary>
    ''' Grid points in drawing coordinates with Z = 0, rebuilt by each completed PikGrd pick.
    ''' </summary>
    Private WrkPts As New System.Collections.Generic.List(Of Point3d)
    ''' <summary>
    ''' Serves both as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SurWebElv"

#End Region

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim TxtRes As String

        TxtRes = ""
        ' Each failing check overwrites TxtRes, so only the last failure in this order is
        ' reported. For example, a missing key together with a missing output file shows only the
        ' output-file message.
        If KeyReq And GenStrings.IsValid(GrdApi.Text) = False Then TxtRes = "Selected Server Requires Api Key"
        If GrdMth.Checked = True AndAlso WrkPts.Count = 0 Then TxtRes = "No Grid Points Designated"
        If TilMth.Checked = True AndAlso SupExtExtents3d.IsValid(TilExt) = False Then TxtRes = "No Tile Window Designated"
        If OutFil.Checked = True AndAlso GenStrings.IsValid(ExtFil.Text) = False Then TxtRes = "No Output File Designated"

        If TxtRes = "" Then 'no errors found so far
            Dim WebSet As ComWebElev
            Dim ComPts As New System.Collections.Generic.List(Of Point3d)
            WebSet = New ComWebElev(GrdSrv.SelectedIndex)
            If GenStrings.IsValid(GrdApi.Text) Then WebSet.ApiKey = GrdApi.Text
            ' Index is requested only for tile method with mesh output, the one case that later
            ' reads WebSet.MeshData.
            If TilMth.Checked = True AndAlso OutMes.Checked Then WebSet.Index = True
            Using ThisTrans As Transaction = ActDbs.TransactionManager.StartTransaction 'starts the transaction
                ' Model space is opened for write because the points and mesh outputs append
                ' entities to it.
                Dim AcCurSpcObjId As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                If TilMth.Checked = True Then
                    Dim oDteObj As Date
                    Dim StrCod As String
                    Dim ExtAbs As Extents3d
                    Dim TilPts As System.Collections.Generic.List(Of Point3d)
                    oDteObj = Now
                    EchoString(ActEdt, "DS> Obtaining Web Elevations ... ", False)
                    GenSystem.DoEvents()
                    StrCod = Project.DwgCodeGet
                    ' The tile window is transformed from the drawing system into "LL84" before
                    ' requesting tile points at the zoom typed in TilZom. The returned points are
                    ' then mapped back to drawing coordinates.
                    ExtAbs = Project.TransformExtents(StrCod, "LL84", TilExt)
                    TilPts = WebSet.TilePoints(ExtAbs, GenStrings.ToInteger(TilZom.Text))
                    ComPts = Project.FromLatLon(TilPts, 2)
                    EchoString(ActEdt, "DS> Obtaining Web Elevations ... " & Now.Subtract(oDteObj).TotalSeconds.ToString("0.0000 Seconds"), True)
                    GenSystem.DoEvents()
                ElseIf GrdMth.Checked Then
                    Dim oDteObj As Date
                    Dim LstAlt As List(Of Double)
                    oDteObj = Now
                    EchoString(ActEdt, "DS> Obtaining Web Elevations ... ", False)
                    GenSystem.DoEvents()
                    ' Grid points are converted with ToLatLon, and only their X and Y are kept.
                    ' Their Z is replaced below by the elevation at the same index.
                    Dim oPntLst As List(Of Point3d) = Project.ToLatLon(WrkPts, False)
                    LstAlt = WebSet.ElevAtPoints(oPntLst)
                    ' Points are paired with elevations only on a one-to-one count. Otherwise
                    ' ComPts stays empty and nothing is created; the user is told, and the form
                    ' still closes.
                    If LstAlt.Count = oPntLst.Count Then
                        Dim LclCom As New List(Of Point3d)
                        For Xi As Integer = 0 To oPntLst.Count - 1
                            ' Pairing is positional: the elevation at index Xi becomes the Z of
                            ' the point at index Xi.
                            LclCom.Add(New Point3d(oPntLst(Xi).X, oPntLst(Xi).Y, LstAlt(Xi)))
                        Next
                        ComPts = Project.FromLatLon(LclCom, 2)
                    Else
                        ' Markers are cleared here because the success path below is skipped when
                        ' ComPts is empty.
                        If MrkExi Then Redraw(ActEdt, Nothing, 1)
                        MsgBox("Web Elevations Not Returned For All Grid Points", vbExclamation, Text)
                    End If
                    EchoString(ActEdt, "DS> Obtaining Web Elevations ... " & Now.Subtract(oDteObj).TotalSeconds.ToString("0.0000 Seconds"), True)
                    GenSystem.DoEvents()
                End If

                ' An empty result creates nothing, yet the transaction is still committed and the
                ' form still closes.
                If ComPts.Count > 0 Then
                    ' The output branches are tested in the order points, file, mesh, surface, and
                    ' only the first checked one runs.
                    If OutPts.Checked Then
                        ' create points in model space
                        Dim olayer As ObjectId
                        Dim oDteObj2 As Date
                        oDteObj2 = Now
                        ' LayerAdd returns the layer's ObjectId, which is assigned to every new
                        ' point.
                        olayer = LayerAdd(ActDbs, PntLay.Text, -1)
                        EchoString(ActEdt, "DS> Creating Point Objects ... ", False)
                        GenSystem.DoEvents()
                        For Each oPoint As Point3d In ComPts
                            ' Each DBPoint is appended and registered with the transaction before
                            ' the Using block ends, so the transaction commits it along with the
                            ' rest.
                            Using Pointobj As New DBPoint(oPoint)
                                With Pointobj
                                    .LayerId = olayer
                                    AcCurSpcObjId.AppendEntity(Pointobj)
                                    ThisTrans.AddNewlyCreatedDBObject(Pointobj, True)
                                End With
                            End Using
                        Next
                        EchoString(ActEdt, "DS> Creating Point Objects ... " & Now.Subtract(oDteObj2).TotalSeconds.ToString("0.000 Seconds"), True)
                        GenSystem.DoEvents()
                    ElseIf OutFil.Checked Then
                        Using olasFil As New CloudFile
                            ' The cloud file is written to the path chosen through ExtSel. It is
                            ' not added to the drawing.
                            olasFil.AddList(ComPts)
                            olasFil.Export(ExtFil.Text)
                        End Using
                    ElseIf OutMes.Checked Then
                        Dim oDteObj2 As Date
                        Dim olayer As ObjectId
                        oDteObj2 = Now
                        olayer = LayerAdd(ActDbs, MesLay.Text, -1)
                        EchoString(ActEdt, "DS> Creating Mesh ... ", False)
                        GenSystem.DoEvents()
                        ' The mesh is built in memory first. It joins model space only if its
                        ' construction succeeds, as tracked by MshOk.
                        Dim ACsmMsh As New SubDMesh
                        Dim MshOk As Boolean = True
                        With ACsmMsh
                            .SetDatabaseDefaults()
                            .LayerId = olayer
                            If GrdMth.Checked Then
                                ApplyOrtho(ACsmMsh, ComPts)
                            ElseIf TilMth.Checked Then
                                ' For tiles, the face index list comes from WebSet.MeshData. Fewer
                                ' than six entries is treated as a failed index, and the mesh is
                                ' not added.
                                Dim IdxAry As New Int32Collection(WebSet.MeshData.ToArray)
                                If IdxAry.Count > 5 Then
                                    ' Vertices are taken from ComPts in order, so the tile indices
                                    ' must refer to the same order that FromLatLon returned.
                                    .SetSubDMesh(SupExtPntCollection.ToCollection(ComPts), IdxAry, 0)
                                Else
                                    MsgBox("Error Building Mesh Index", vbExclamation)
                                    MshOk = False
                                End If
                            End If
                        End With
                        If MshOk Then
                            AcCurSpcObjId.AppendEntity(ACsmMsh)
                            ThisTrans.AddNewlyCreatedDBObject(ACsmMsh, True)
                        Else
                            ' A mesh that failed is never added to the database, so it is disposed
                            ' here instead of being left to the transaction.
                            ACsmMsh.Dispose()
                        End If
                        EchoString(ActEdt, "DS> Creating Mesh ... " & Now.Subtract(oDteObj2).TotalSeconds.ToString("0.000 Seconds"), True)
                        GenSystem.DoEvents()
                    ElseIf OutSur.Checked Then
                        If GrdMth.Checked Then
                            ' The grid surface spans the extents of the returned points, with cell
                            ' spacing taken from GrdInt. Each point is then written into the grid
                            ' with SetValue.
                            Dim OutExt As Extents3d = SupExtPoint3d.Extents(ComPts)
                            Dim ACGrdSur As GridSurface = New GridSurface(SurNam.Text, OutExt, GrdInt.Value)
                            ACGrdSur.Description = "Generated by AlreMex Web Elevations"
                            For Each ComPnt As Point3d In ComPts
                                ACGrdSur.SetValue(ComPnt)
                            Next
                            ' The drawing system code from MainForm_Shown is stored with the grid
                            ' before it is saved under the name in SurNam.
                            ACGrdSur.PrjCod = DwgCod
                            ACGrdSur.IsValid = True
                            ACGrdSur.SaveGrid(SurNam.Text)
                            ACGrdSur = Nothing
                        ElseIf TilMth.Checked Then
                            Dim ACTinSur As TinSurface = New TinSurface
                            ' For tiles, a TIN is built from the points, saved under SurNam and
                            ' then given its drawables.
                            ACTinSur.SetPoints(ComPts)
                            ACTinSur.Build(True)
                            ACTinSur.SaveTin(SurNam.Text)
                            ACTinSur.DoDrawables()
                            ACTinSur = Nothing
                        End If
                    End If
                    ' Markers from PikGrd are cleared after any output, whether or not the branch
                    ' created something.
                    If MrkExi Then Redraw(ActEdt, Nothing, 1)
                End If
                ThisTrans.Commit() 'commits the transaction
            End Using
            WebSet = Nothing
            Me.Close()
        Else
            MsgBox(TxtRes, vbExclamation, Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Transient grid markers are not part of the drawing, so they are cleared before the form
        ' goes away.
        If MrkExi Then Redraw(ActEdt, Nothing, 1)
        Me.Close()
    End Sub

    Private Sub ExtSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExtSel.Click
        Using OpenDialog As New SaveFileDialog
            ' The filter list comes from CloudSupport's export filters. FilterIndex is 1-based, so
            ' the third filter is preselected.
            OpenDialog.Filter = GenSystem.ExtFilters(CloudSupport.CldExportFilters)
            OpenDialog.Title = "Specify Output File"
            OpenDialog.FilterIndex = 3
            If OpenDialog.ShowDialog() = DialogResult.OK Then
                ExtFil.Text = OpenDialog.FileName
            End If
        End Using
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Every control that MainForm_Load restores is saved here under the same keys, so the next
        ' session starts from the last settings.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GrdSrv", GrdSrv.SelectedIndex)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GrdApi", GrdApi.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GrdMth", GrdMth.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TilMth", TilMth.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GrdInt", GrdInt.Value)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TilZom", TilZom.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutFil", OutFil.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutMes", OutMes.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutPts", OutPts.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutSur", OutSur.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "MesLay", MesLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PntLay", PntLay.Text)

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(ActEdt) Then
            ' Dark styling is applied only when the editor reports a dark theme.
            GenForms.SetDark(Me, AppUseBlu)
        End If
        ' The title prefix is added only outside the debugger.
        If System.Diagnostics.Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text

        ' Saved parameters
        GrdSrv.SelectedIndex = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "GrdSrv", 0), Integer)
        ' GrdSrv is set just before this line, which fires WebSrv_SelectedIndexChanged.
        ' MethodChanged below then reapplies the enable rules once both method flags are loaded.
        GrdApi.Text = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "GrdApi", ""), String)
        GrdMth.Checked = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "GrdMth", False), Boolean)
        TilMth.Checked = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "TilMth", True), Boolean)
        GrdInt.Value = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "GrdInt", 30.0), Decimal)
        TilZom.Text = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "TilZom", "14"), String)

        ' The output radios are restored after the method radios, and their CheckedChanged events
        ' drive OutMth_CheckedChanged.
        OutSur.Checked = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "OutSur", False), Boolean)
        OutMes.Checked = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "OutMes", False), Boolean)
        OutPts.Checked = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "OutPts", True), Boolean)
        OutFil.Checked = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "OutFil", False), Boolean)

        MesLay.Text = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "MesLay", "MESH"), String)
        PntLay.Text = CType(GenRegistry.RegGetValue("MapWorks", ObjKey, "PntLay", "POINTS"), String)

        ' This is called directly because restored values that equal the designer defaults raise
        ' no CheckedChanged event.
        MethodChanged(Nothing, Nothing)

        ' The default surface name is a date-time key, so successive runs get distinct names
        ' unless the user edits it.
        SurNam.Text = GenDateTime.DateTimeKey(Nothing)
    End Sub

    Private Sub MainForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        System.Windows.Forms.Application.DoEvents()
        Using ThisTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The drawing system code is read inside a transaction that is then committed. Without
            ' a code, Accept stays disabled for the life of the form.
            DwgCod = Project.DwgCodeGet
            If GenStrings.IsValid(DwgCod) Then
                Dim CurPrj As Project.PrjDatRec = Project.SystemDetails(DwgCod)
                Text = Text & " - " & Project.DisplayDescription(CurPrj)
            Else
                MsgBox("Current Drawing System Not Assigned!", vbExclamation, Text)
                Accept.Enabled = False
            End If
            ThisTrans.Commit() 'commits the transaction
        End Using
    End Sub

    Private Sub PikGrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdPik.Click
        ' The form is hidden so the user can pick in the drawing. It is shown again at the end,
        ' whatever the outcome of the prompts.
        FormHide(ActEdt, Me, False)
        Dim ThsSiz As Double = GenStrings.ToDouble(GrdInt.Text)
        ' The current snap settings are saved here and restored after the picks, in reverse order,
        ' whether or not the prompts succeed.
        Dim Opt1 As Short = Application.GetSystemVariable("OSMODE")
        Dim Opt3 As Short = Application.GetSystemVariable("SNAPMODE")
        Dim Opt7 As Object = Application.GetSystemVariable("SNAPUNIT")
        Application.SetSystemVariable("OSMODE", 0S)
        Application.SetSystemVariable("SNAPMODE", 1S)
        ' Object snaps are turned off and snap is set to the grid interval, so the picked corners
        ' land on multiples of the spacing.
        Application.SetSystemVariable("SNAPUNIT", New Point2d(ThsSiz, ThsSiz))
        If Opt3 = 0 Then EchoString(ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
        If MrkExi Then
            ' Markers from an earlier pick are cleared before the new prompts.
            Redraw(ActEdt, Nothing, 1)
            GenSystem.DoEvents()
        End If
        Dim ptOpt As New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim ptRes As PromptPointResult
        ptRes = ActEdt.GetPoint(ptOpt)
        If ptRes.Status = PromptStatus.OK Then
            Dim PrvExt As New Extents3d
            Dim ptOp2 As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", ptRes.Value)
            Dim ptRe2 As PromptPointResult
            ptRe2 = ActEdt.GetCorner(ptOp2)
            If ptRe2.Status = PromptStatus.OK Then
                PrvExt = New Extents3d
                PrvExt.AddPoint(ptRes.Value)
                PrvExt.AddPoint(ptRe2.Value)
                ' WrkPts is cleared only after both corners are picked. Cancelling either prompt
                ' keeps the previous grid and its count.
                WrkPts.Clear()
                ' MinPoint and MaxPoint hold the smaller and larger coordinates, whichever order
                ' the corners were picked in.
                Dim LftUpr As Point3d = PrvExt.MinPoint
                Dim RgtLwr As Point3d = PrvExt.MaxPoint
                ' The loops are inclusive and start at the minimum corner. For example, corners
                ' (0,0) and (95,65) with interval 30 give X = 0, 30, 60, 90 and Y = 0, 30, 60,
                ' which is 12 points.
                For Ynd As Double = LftUpr.Y To RgtLwr.Y Step ThsSiz
                    For Xnd As Double = LftUpr.X To RgtLwr.X Step ThsSiz
                        Dim ThsPnt As New Point3d(Xnd, Ynd, 0.0)
                        WrkPts.Add(ThsPnt)
                        ' Each point gets a transient marker only. MrkExi records that these
                        ' markers need clearing later.
                        SupExtEditor.GrMarker(ThsPnt, 1)
                    Next
                Next
                MrkExi = True
            End If
        End If
        Application.SetSystemVariable("SNAPUNIT", Opt7)
        Application.SetSystemVariable("SNAPMODE", Opt3)
        Application.SetSystemVariable("OSMODE", Opt1)
        ' The count reported is whatever WrkPts holds, including an older grid if the pick was
        ' cancelled.
        EchoString(ActEdt, "DS> Total of (" & WrkPts.Count.ToString & ") Ortho Grid Points", True)
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub WebSrv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdSrv.SelectedIndexChanged
        ' Index 1 alone requires a key. Indices 1 and 2 accept one, and indices 0 and 3 disable
        ' the key box.
        If GrdSrv.SelectedIndex = 0 Then 'Disabled
            KeyReq = False
            GrdApi.Enabled = False
        ElseIf GrdSrv.SelectedIndex = 1 Then 'Bing
            KeyReq = True
            GrdApi.Enabled = True
        ElseIf GrdSrv.SelectedIndex = 2 Then 'Google
            KeyReq = False
            GrdApi.Enabled = True
        ElseIf GrdSrv.SelectedIndex = 3 Then 'USGS
            KeyReq = False
            GrdApi.Enabled = False
        End If
    End Sub

    Private Sub MethodChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdMth.CheckedChanged,
            TilMth.CheckedChanged
        ' Each control group is enabled to match its method radio.
        GrdLbs.Enabled = GrdMth.Checked
        GrdSrv.Enabled = GrdMth.Checked
        GrdLba.Enabled = GrdMth.Checked
        GrdApi.Enabled = GrdMth.Checked
        GrdLbi.Enabled = GrdMth.Checked
        GrdLbr.Enabled = GrdMth.Checked
        GrdInt.Enabled = GrdMth.Checked
        GrdPik.Enabled = GrdMth.Checked
        TilLbz.Enabled = TilMth.Checked
        TilZom.Enabled = TilMth.Checked
        TilLbr.Enabled = TilMth.Checked
        TilPik.Enabled = TilMth.Checked
        ' The tile method needs no key, so it overrides the GrdApi enable from above. The grid
        ' method re-runs the server rules, because the line above enabled GrdApi unconditionally.
        If TilMth.Checked Then
            KeyReq = False
            GrdApi.Enabled = False
        ElseIf GrdMth.Checked Then
            WebSrv_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

#Region "Output Method Changed"
    Private Sub OutMth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles OutPts.CheckedChanged, OutMes.CheckedChanged, OutSur.CheckedChanged, OutFil.CheckedChanged
        ' Only the inputs belonging to the checked output are enabled. All four output radios
        ' share this handler.
        ExtFil.Enabled = OutFil.Checked
        ExtSel.Enabled = OutFil.Checked
        MesLay.Enabled = OutMes.Checked
        PntLay.Enabled = OutPts.Checked
        SurNam.Enabled = OutSur.Checked
    End Sub
#End Region

End Class
