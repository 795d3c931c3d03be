' Computes stage-volume tables from lightweight polylines drawn at different elevations, shows
' them in an exportable grid, and can draw a stage-volume graph into the drawing. Polylines come
' either from a named group picked in GrpLst or from an on-screen selection wrapped in a temporary
' group, and both paths pass the group's ObjectId to ProcessSet. ProcessSet chooses the
' calculation from TbrMth, fills WrkGrd and records elevation and cumulative-volume pairs in
' GraLst. GraphGenerate reads GraLst, so a set must be processed before the graph button does
' anything. The method, graph spacing and scale settings are saved to the registry on close and
' read back on load.
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class PlcVolumes
    ''' <summary>
    ''' Registry subkey for this form's saved settings, also passed to ShowHelp as the help topic.
    ''' </summary>
    Private ObjKey As String = "PlcVolCal"
    ''' <summary>
    ''' GraLst holds one pair per contour level, elevation in Item1 and cumulative volume in Item2,
    ''' in ascending elevation order; each ProcessSet run rebuilds it, and GraRec is the record
    ''' filled before each Add.
    ''' </summary>
    Private GraRec As New GenDouble.DoublePair
    Private GraLst As New List(Of GenDouble.DoublePair)
    ''' <summary>
    ''' Group name without the DSCG_ prefix; when set before the form loads, it is written into
    ''' GrpLst.Text.
    ''' </summary>
    Public UseGrp As String = ""

    ''' <summary>
    ''' Row values for the TrueVolume method: thickness from the previous level, depth above the
    ''' lowest level, slice volume and running total.
    ''' </summary>
    Private Structure ContVolume
        Dim CmpThk As Double
        Dim StaDep As Double
        Dim RecVol As Double
        Dim TotVol As Double
    End Structure

    ''' <summary>
    ''' Row values for the ContourArea method: net area at the level, mean area with the level
    ''' below, thickness, depth above the lowest level, slice volume and cumulative volume. For the
    ''' lowest level only RecAre and StaDep are set.
    ''' </summary>
    Private Structure AverageArea
        Dim RecAre As Double
        Dim AvgAre As Double
        Dim CmpThk As Double
        Dim StaDep As Double
        Dim RecVol As Double
        Dim TotVol As Double
    End Structure

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    ''' <summary>
    ''' The list hides the DSCG_ prefix that stored group names carry, so it is added back before
    ''' the lookup. The transaction is needed because ProcessSet and its helpers open the group and
    ''' its polylines with GetObject.
    ''' </summary>
    Private Sub GrpLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GrpLst.SelectedIndexChanged
        If GenStrings.IsValid(GrpLst.Text) Then
            Dim GrpOid As ObjectId
            Dim GroNam As String = "DSCG_" & GrpLst.Text
            Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim DsGrp As Group = SupExtGroup.GroupByName(GroNam)
                GrpOid = DsGrp.ObjectId
                ProcessSet(GrpOid)
                Tr.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Persists the current settings so the next load restores them.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TbrMth", TbrMth.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "HorDiv", HorDiv.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ElvInc", ElvInc.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SclFac", SclFac.Text)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim GrpLst As List(Of String)
        Dim DsGrp As String
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If

        ' Defaults on first use: ContourArea method, 1000 volume units per horizontal graph unit,
        ' elevation step 1.0 and graph scale 10.
        Me.TbrMth.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "TbrMth", "ContourArea")
        Me.HorDiv.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "HorDiv", "1000")
        Me.ElvInc.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "ElvInc", "1.0")
        Me.SclFac.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "SclFac", "10.0")

        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            GrpLst = SupExtGroup.GroupList
            For Each DsGrp In GrpLst
                ' Drops the first five characters, the length of the DSCG_ prefix that
                ' GrpLst_SelectedIndexChanged adds back.
                Me.GrpLst.Items.Add(DsGrp.Substring(5))
            Next
            ' With no groups in the drawing the list stays disabled and only on-screen selection
            ' is available.
            Me.GrpLst.Enabled = (Me.GrpLst.Items.Count > 0)
            Tr.Commit()
        End Using

        ' The graph control stays disabled until ProcessSet has filled GraLst.
        Me.GraStr.Enabled = False
        ' KeyPreview lets the form see Escape whichever control has focus, so MainForm_KeyDown can
        ' close it.
        Me.KeyPreview = True
        If GenStrings.IsValid(UseGrp) Then
            Me.GrpLst.Text = UseGrp
        End If
    End Sub

    ''' <summary>
    ''' The form is hidden and disabled while the user picks in the drawing, and restored at the end
    ''' whether or not the prompt succeeded.
    ''' </summary>
    Private Sub SelPol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelPol.Click
        Me.Hide()
        Me.Enabled = False
        Dim Prs As PromptSelectionResult
        Dim SelFlt As SelectionFilter
        Dim Rsl As ObjectId
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Polylines ...")
        Dim FltLst As New List(Of TypedValue)
        ' Only lightweight polylines pass the filter, which matches the Polyline casts in the data
        ' functions.
        FltLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        SelFlt = New SelectionFilter(FltLst.ToArray)
        Prs = SupExtEditor.ActEdt.GetSelection(SelFlt)
        If Prs.Status = PromptStatus.OK Then
            ' Clears the group list so the results are not shown against a previously chosen
            ' group.
            GrpLst.SelectedIndex = -1
            Rsl = ObjectId.Null
            Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' The selection is wrapped in a temporary group with a date-time key name so
                ' ProcessSet can treat it like a named group. The group is erased in the same
                ' transaction once the grid has been filled.
                Dim GrpNam As String = GenDateTime.DateTimeKey(Nothing)
                Dim GrpObj As Group = SupExtGroup.GroupAdd(GrpNam, "")
                SupExtGroup.AddObjectIds(GrpObj, Prs.Value.GetObjectIds)
                ProcessSet(GrpObj.ObjectId)
                GrpObj.Erase()
                GrpObj.Dispose()
                Tr.Commit()
            End Using
        End If
        Me.Enabled = True
        Me.Show()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        GenDataGrid.SendToClipboard(WrkGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    Private Sub TbrGra_Click_1(sender As Object, e As EventArgs) Handles TbrGra.Click
        If Me.GraLst.Count > 0 Then GraphGenerate()
    End Sub

    Private Sub TbrMth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrMth.SelectedIndexChanged
        If GenStrings.IsValid(GrpLst.Text) Then GrpLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        GenDataGrid.SendToFile(WrkGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(WrkGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(WrkGrd, False)
    End Sub

    ''' <summary>
    ''' Clears the grid and GraLst, builds the columns for the chosen method, then adds one row per
    ''' elevation in the order the data dictionary returns them. The first row has no level below
    ''' it, so only its elevation (and area) are shown and the remaining cells are greyed. Every
    ''' row, including the first, appends its elevation and cumulative volume to GraLst for the
    ''' graph.
    ''' </summary>
    Private Sub ProcessSet(ByVal PrcOid As ObjectId)
        WrkGrd.SuspendLayout()
        WrkGrd.Rows.Clear()
        WrkGrd.Columns.Clear()
        GraLst.Clear()

        If TbrMth.Text = "ContourArea" Then
            GenDataGrid.ColumnAdd(WrkGrd, "Contour", GetType(System.Double), 6, "0.00")
            GenDataGrid.ColumnAdd(WrkGrd, "Area", GetType(System.Double), 6, "0.00")
            GenDataGrid.ColumnAdd(WrkGrd, "AvgArea", GetType(System.Double), 6, "0.00")
            GenDataGrid.ColumnAdd(WrkGrd, "Thick", GetType(System.Double), 6, "0.00")
            GenDataGrid.ColumnAdd(WrkGrd, "Depth", GetType(System.Double), 6, "0.00")
            GenDataGrid.ColumnAdd(WrkGrd, "Volume", GetType(System.Double), 6, "0.00")
            GenDataGrid.ColumnAdd(WrkGrd, "Cumulative", GetType(System.Double), 6, "0.00")
            ' Keys are elevations; each value carries the net area at that level and the slice
            ' from the previous level up to it.
            Dim AreDic As Dictionary(Of Double, AverageArea) = ElevAreaData(PrcOid, New Point3d)
            For Each KvpCur As KeyValuePair(Of Double, AverageArea) In AreDic
                Dim IntRow As Integer = WrkGrd.Rows.Add
                WrkGrd(0, IntRow).Value = KvpCur.Key
                WrkGrd(1, IntRow).Value = KvpCur.Value.RecAre
                If IntRow > 0 Then
                    WrkGrd(2, IntRow).Value = KvpCur.Value.AvgAre
                    WrkGrd(3, IntRow).Value = KvpCur.Value.CmpThk
                    WrkGrd(4, IntRow).Value = KvpCur.Value.StaDep
                    WrkGrd(5, IntRow).Value = KvpCur.Value.RecVol
                    WrkGrd(6, IntRow).Value = KvpCur.Value.TotVol
                Else
                    For intCol As Integer = 2 To WrkGrd.ColumnCount - 1
                        WrkGrd(intCol, WrkGrd.Rows.Count - 1).Style.BackColor = Color.LightGray
                    Next
                End If
                GraRec.Item1 = KvpCur.Key
                GraRec.Item2 = KvpCur.Value.TotVol
                GraLst.Add(GraRec)
            Next
        ElseIf TbrMth.Text = "TrueVolume" Then
            GenDataGrid.ColumnAdd(WrkGrd, "Elevation", GetType(System.Double), 6, "0.00")
            GenDataGrid.ColumnAdd(WrkGrd, "Thick", GetType(System.Double), 6, "0.00")
            GenDataGrid.ColumnAdd(WrkGrd, "Depth", GetType(System.Double), 6, "0.00")
            GenDataGrid.ColumnAdd(WrkGrd, "Volume", GetType(System.Double), 6, "0.00")
            GenDataGrid.ColumnAdd(WrkGrd, "Cumulative", GetType(System.Double), 6, "0.00")
            Dim VolDic As Dictionary(Of Double, ContVolume) = ContVolData(PrcOid)
            For Each KvpCur As KeyValuePair(Of Double, ContVolume) In VolDic
                Dim IntRow As Integer = WrkGrd.Rows.Add
                WrkGrd(0, IntRow).Value = KvpCur.Key
                If IntRow > 0 Then
                    WrkGrd(1, IntRow).Value = KvpCur.Value.CmpThk
                    WrkGrd(2, IntRow).Value = KvpCur.Value.StaDep
                    WrkGrd(3, IntRow).Value = KvpCur.Value.RecVol
                    WrkGrd(4, IntRow).Value = KvpCur.Value.TotVol
                Else
                    For intCol As Integer = 1 To WrkGrd.ColumnCount - 1
                        WrkGrd(intCol, WrkGrd.Rows.Count - 1).Style.BackColor = Color.LightGray
                    Next
                End If
                GraRec.Item1 = KvpCur.Key
                GraRec.Item2 = KvpCur.Value.TotVol
                GraLst.Add(GraRec)
            Next
        End If
        WrkGrd.CurrentCell = Nothing
        WrkGrd.AutoResizeColumns()
        WrkGrd.ResumeLayout()

        Me.GraStr.Enabled = True
    End Sub

    ''' <summary>
    ''' Finds a net area for each distinct elevation, then sums volumes between consecutive
    ''' elevations using the mean of the two areas times the height between them. If the object is
    ''' not a Group, or the group has no members, the result is an empty dictionary.
    ''' </summary>
    Private Function ElevAreaData(ByVal PrcOid As ObjectId, ByVal PikPnt As Point3d) As Dictionary(Of Double, AverageArea)
        Dim PlcLst As New List(Of Polyline)
        Dim PrcObj As DBObject = PrcOid.GetObject(OpenMode.ForRead)
        Dim RecDic As Dictionary(Of Double, AverageArea)

        ' Only a Group is read, and every member id is opened as a Polyline.
        If GenStrings.SplitLast(PrcObj.GetType.ToString, "") = "Group" Then
            Dim DsGrp As Group = PrcOid.GetObject(OpenMode.ForRead)
            For Each PolOid As ObjectId In SupExtGroup.ObjectIds(DsGrp)
                Dim PlcObj As Polyline = PolOid.GetObject(OpenMode.ForRead)
                PlcLst.Add(PlcObj)
            Next
        End If

        RecDic = New Dictionary(Of Double, AverageArea)
        If PlcLst.Count > 0 Then
            Dim LstAre As New Dictionary(Of Double, Double)
            Dim PlvLst As New List(Of Double)
            For Each PlcObj As Polyline In PlcLst
                ' Elevations are gathered through CheckAdd and then sorted, so PlvLst(0) is the
                ' lowest level, which depths are measured from.
                GenDouble.CheckAdd(PlvLst, PlcObj.Elevation)
            Next
            PlvLst.Sort()

            For Each PlvCur As Double In PlvLst
                Dim PlvCnt As Integer = 0
                Dim PlvTar As Double = 0
                For Each PlcObj As Polyline In PlcLst
                    ' Levels match only by exact Double equality, so elevations that differ by
                    ' rounding are treated as separate contours.
                    If PlcObj.Elevation.Equals(PlvCur) Then
                        PlvTar = PlcObj.Area
                        PlvCnt += 1
                    End If
                Next
                If PlvCnt = 1 Then
                    LstAre.Add(PlvCur, PlvTar)
                Else
                    ' With several polylines at one level, a curve that encloses at least one
                    ' other is added and a curve that encloses none is subtracted. Example: an
                    ' outer 100 around a 20 island gives 100 - 20 = 80. Two separate shapes of 30
                    ' and 40 give -70, which Math.Abs below turns into 70.
                    Dim AllCrv As New List(Of Curve)
                    For Each PlcObj As Polyline In PlcLst
                        If PlcObj.Elevation.Equals(PlvCur) Then
                            AllCrv.Add(PlcObj)
                        End If
                    Next
                    Dim AreSum As Double = 0
                    For inxCrv As Integer = 0 To AllCrv.Count - 1
                        Dim TstCrv As New List(Of Boolean)
                        Dim EncCrv As Curve = AllCrv(inxCrv)
                        For inxTst As Integer = 0 To AllCrv.Count - 1
                            If Not inxTst.Equals(inxCrv) Then
                                Dim UseCrv As Curve = AllCrv(inxTst)
                                TstCrv.Add(SupExtCurve.Encloses(EncCrv, UseCrv))
                            End If
                        Next
                        If GenBoolean.AllFalse(TstCrv) Then
                            AreSum = AreSum - EncCrv.Area
                        Else
                            AreSum = AreSum + EncCrv.Area
                        End If
                    Next
                    LstAre.Add(PlvCur, AreSum)
                End If
            Next

            Dim IntIdx As Integer = 0
            Dim DblPrv As Double = 0, PlvPrv As Double = 0, VolLst As Double = 0, VolCum As Double = 0
            Dim DicAbs As New Dictionary(Of Double, Double)
            ' Absolute values stop a level made only of non-enclosing curves from producing a
            ' negative area.
            For Each KvpAbs As KeyValuePair(Of Double, Double) In LstAre
                DicAbs.Add(KvpAbs.Key, Math.Abs(KvpAbs.Value))
            Next
            ' Relies on the dictionary returning entries in the order they were added, which is
            ' ascending elevation. Example: levels 100, 101 and 103 with areas 50, 70 and 90 give
            ' a first row with depth 0, then rows with thickness 1, average area 60, volume 60,
            ' cumulative 60, and thickness 2, average area 80, volume 160, cumulative 220.
            For Each KvpCur As KeyValuePair(Of Double, Double) In DicAbs
                Dim RecCur As New AverageArea
                RecCur.RecAre = KvpCur.Value
                RecCur.StaDep = KvpCur.Key - PlvLst(0)
                ' On the first pass VolLst is still 0, so VolCum also starts at zero.
                If IntIdx > 0 Then
                    RecCur.CmpThk = KvpCur.Key - PlvPrv
                    RecCur.AvgAre = (DblPrv + KvpCur.Value) / 2
                    VolLst = (KvpCur.Value + DblPrv) / 2 * (KvpCur.Key - PlvPrv)
                    RecCur.RecVol = VolLst
                    RecCur.TotVol = VolCum + VolLst
                End If
                RecDic.Add(KvpCur.Key, RecCur)
                ' Running totals are updated after the record is stored, and TotVol already
                ' includes the current slice.
                VolCum = VolCum + VolLst
                DblPrv = KvpCur.Value
                PlvPrv = KvpCur.Key
                IntIdx = IntIdx + 1
            Next
        End If

        Return RecDic
    End Function

    ''' <summary>
    ''' Opens the group, collects each member polyline and its elevation, sorts the elevations in
    ''' RecLst, and returns RecDic keyed by elevation for the TrueVolume rows.
    ''' </summary>
    Private Function ContVolData(ByVal GrpOid As ObjectId) As Dictionary(Of Double, ContVolume)
        Dim RecLst As New List(Of Double)
        Dim PlcLst As New List(Of Polyline)
        Dim GrpObj As DBObject = GrpOid.GetObject(OpenMode.ForRead)
        Dim RecDic As New Dictionary(Of Double, ContVolume)

        If GenStrings.SplitLast(GrpObj.GetType.ToString, "") = "Group" Then
            Dim DsGrp As Group = GrpOid.GetObject(OpenMode.ForRead)
            For Each PolOid As ObjectId In SupExtGroup.ObjectIds(DsGrp)
                Dim PlcObj As Polyline = PolOid.GetObject(OpenMode.ForRead)
                GenDouble.CheckAdd(RecLst, PlcObj.Elevation)
                PlcLst.Add(PlcObj)
            Next
        End If
        RecLst.Sort()

        If PlcLst.Count > 0 Then
            Dim BegTtd As Date = Now
        End If
        Return RecDic
    End Function

    ''' <summary>
    ''' Draws the graph inside a new block definition whose units put cumulative volume divided by
    ''' HorDiv on x and elevation on y, then inserts one reference at the picked point scaled by
    ''' SclFac. The form is hidden for the point prompt and shown again whatever the result.
    ''' </summary>
    Public Sub GraphGenerate()
        Call SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim PtgOpt As New PromptPointOptions(vbCrLf & "DS> Graph Lower Left:")
        Dim PtgRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PtgOpt)

        If PtgRes.Status = PromptStatus.OK Then
            Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim BtrObj As BlockTableRecord
                Dim ModSpc As BlockTableRecord
                Dim BtrOid As ObjectId
                Dim BtrNam As String
                Dim BrfObj As BlockReference
                Dim VirPtm As Double
                Dim VertTik As Integer
                Dim VirMin As Double, VirMax As Double, VolSum As Double, HorVal As Double
                Dim HorPts As List(Of Point3d), HorSpl As Spline, DlbVal As Double, DlbMtx As Double
                Dim HorInc As Double, ElvOff As Double, TitHgt As Double
                Dim LnoOff As Double, LnoInc As Double
                Dim UnitNam As String

                ModSpc = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                ' The date-time key gives each graph its own block definition name.
                BtrNam = GenDateTime.DateTimeKey(Nothing)
                BtrOid = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, BtrNam)
                BtrObj = BtrOid.GetObject(OpenMode.ForWrite)

                UnitNam = SupExtUnits.UnitName(SupExtUnits.UnitEnum.Undefined)
                VirMin = Double.MaxValue : VirMax = Double.MinValue : VolSum = 0
                For Each EntCur As GenDouble.DoublePair In GraLst
                    VirMin = Math.Min(VirMin, EntCur.Item1)
                    VirMax = Math.Max(VirMax, EntCur.Item1)
                    ' GraLst is in ascending elevation, so after the loop VolSum holds the last
                    ' cumulative volume, which sets the horizontal extent.
                    VolSum = EntCur.Item2
                Next

                VertTik = 8
                ElvOff = 0.1
                ' RoundBy is given the elevation step negated for the minimum and positive for the
                ' maximum, giving the lowest and highest gridline elevations VirPtm and DlbVal.
                VirPtm = GenDouble.RoundBy(VirMin, -GenStrings.ToDouble(Me.ElvInc.Text))
                DlbVal = GenDouble.RoundBy(VirMax, +GenStrings.ToDouble(Me.ElvInc.Text))
                HorInc = GenStrings.ToDouble(Me.HorDiv.Text)
                ' DlbMtx is the volume extent rounded by HorDiv, and LnoInc is that extent in
                ' block units, the length of each horizontal gridline.
                DlbMtx = GenDouble.RoundBy(VolSum, GenStrings.ToDouble(Me.HorDiv.Text))
                HorVal = Double.MaxValue : TitHgt = 0.5
                ' Origin at (0, VirPtm) makes the picked point the zero-volume corner at the
                ' lowest gridline elevation.
                BtrObj.Origin = New Point3d(0, VirPtm, 0)
                LnoOff = GenDouble.Negative(ElvOff)
                LnoInc = GenDouble.DivideBy(DlbMtx, GenStrings.ToDouble(Me.HorDiv.Text))

                ' One horizontal gridline per elevation step, running from just left of the axis
                ' at LnoOff to the volume extent. Its label is right-aligned a further ElvOff to
                ' the left. Example: elevations 100 to 103 with step 1.0 give four lines.
                For LnoCnt As Double = VirPtm To DlbVal Step GenStrings.ToDouble(Me.ElvInc.Text)
                    BtrOid = SupExtBlockRec.AddLine(BtrObj, LnoOff, LnoCnt, LnoInc, LnoCnt)
                    Dim LinObj As Line = BtrOid.GetObject(OpenMode.ForWrite)
                    LinObj.LayerId = SupExtDatabase.ActDbs.LayerZero
                    LinObj.ColorIndex = VertTik

                    BtrOid = SupExtBlockRec.AddMtext(BtrObj, New Point3d(LnoOff - ElvOff, LnoCnt, 0), 0, AttachmentPoint.MiddleRight, LnoCnt.ToString("0.0"))
                    Dim MtxVtv As MText = BtrOid.GetObject(OpenMode.ForWrite)
                    HorVal = Math.Min(HorVal, MtxVtv.GeometricExtents.MinPoint.X)
                    MtxVtv.LayerId = SupExtDatabase.ActDbs.LayerZero
                    MtxVtv.ColorIndex = VertTik
                    MtxVtv.TextHeight = TitHgt
                Next

                ' Vertical gridlines every HorDiv of volume, which is every block unit, running
                ' from just below the lowest gridline to the top one.
                For LnoCnt As Double = 0 To DlbMtx Step GenStrings.ToDouble(Me.HorDiv.Text)
                    Dim LinPos As Double = GenDouble.DivideBy(LnoCnt, GenStrings.ToDouble(Me.HorDiv.Text))
                    BtrOid = SupExtBlockRec.AddLine(BtrObj, LinPos, VirPtm - ElvOff, LinPos, DlbVal)
                    Dim LinObj As Line = BtrOid.GetObject(OpenMode.ForWrite)
                    LinObj.LayerId = SupExtDatabase.ActDbs.LayerZero
                    LinObj.ColorIndex = VertTik
                Next

                ' Volume labels go only on every fifth vertical gridline, below the axis at twice
                ' ElvOff. Example: with HorDiv 1000 the labels read 0.0, 5000.0, 10000.0 and so
                ' on, up to DlbMtx.
                For LnoCnt As Double = 0 To DlbMtx Step GenDouble.MultiplyBy(GenStrings.ToDouble(Me.HorDiv.Text), 5)
                    Dim TxtPos As Double = GenDouble.DivideBy(LnoCnt, GenStrings.ToDouble(Me.HorDiv.Text))
                    BtrOid = SupExtBlockRec.AddMtext(BtrObj, New Point3d(TxtPos, VirPtm - GenDouble.MultiplyBy(ElvOff, 2), 0), 0, AttachmentPoint.TopCenter, LnoCnt.ToString("0.0"))
                    Dim MtxHor As MText = BtrOid.GetObject(OpenMode.ForWrite)
                    MtxHor.LayerId = SupExtDatabase.ActDbs.LayerZero
                    MtxHor.ColorIndex = VertTik
                    MtxHor.TextHeight = TitHgt
                Next

                ' The curve passes through each volume / HorDiv, elevation point; for example,
                ' 4500 at elevation 102 with HorDiv 1000 plots at (4.5, 102).
                HorPts = New List(Of Point3d)
                For Each VolCur As GenDouble.DoublePair In GraLst
                    HorPts.Add(New Point3d(GenDouble.DivideBy(VolCur.Item2, GenStrings.ToDouble(Me.HorDiv.Text)), VolCur.Item1, 0))
                Next
                HorSpl = SupExtBlockRec.AddSpline(BtrObj, HorPts)
                HorSpl.LineWeight = LineWeight.LineWeight030
                HorSpl.LayerId = SupExtDatabase.ActDbs.LayerZero

                ' Axis title centred under the midpoint of the volume extent, one unit below the
                ' lowest gridline; the heading below sits half a unit above the top gridline.
                BtrOid = SupExtBlockRec.AddMtext(BtrObj, New Point3d(GenDouble.DivideBy(GenDouble.MultiplyBy(DlbMtx, 0.5), GenStrings.ToDouble(Me.HorDiv.Text)), GenDouble.Subtract(VirPtm, 1), 0), 0, AttachmentPoint.TopCenter, "Storage in Cubic " & UnitNam)
                Dim MtxLyt As MText = BtrOid.GetObject(OpenMode.ForWrite)
                MtxLyt.TextHeight = TitHgt * 1.5

                BtrOid = SupExtBlockRec.AddMtext(BtrObj, New Point3d(GenDouble.DivideBy(GenDouble.MultiplyBy(DlbMtx, 0.5), GenStrings.ToDouble(Me.HorDiv.Text)), GenDouble.Add(DlbVal, 0.5), 0), 0, AttachmentPoint.BottomCenter, "Stage Volume Graph")
                Dim MtxHed As MText = BtrOid.GetObject(OpenMode.ForWrite)
                MtxHed.TextHeight = TitHgt * 1.5

                ' The block origin lands on the picked point, and SclFac scales all three axes
                ' uniformly.
                BrfObj = New BlockReference(PtgRes.Value, BtrObj.ObjectId)
                BrfObj.ScaleFactors = New Scale3d(GenStrings.ToDouble(Me.SclFac.Text))
                ModSpc.AppendEntity(BrfObj)
                Tr.AddNewlyCreatedDBObject(BrfObj, True)
                Tr.Commit()
            End Using
        End If

        Call SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
        ' Regenerates the display so the newly inserted graph appears.
        SupExtEditor.ActEdt.Regen()
    End Sub
End Class
