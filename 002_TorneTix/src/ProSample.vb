Imports DotNetSupp
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class ProSample

    ''' <summary>
    ''' One plan-view sample. PntLoc carries the sampled elevation, and LayNam is the surface name,
    ''' used as the point's layer.
    ''' </summary>
    Private Structure ProPntType

        Public PntLoc As Point3d
        Public LayNam As String

    End Structure
    ' ****
    ' **** Variables
    ' ****
    Dim OrgOfs As Double = 0
    ''' <summary>
    ''' These limits span all checked surfaces together and are reset by every call to
    ''' PolyPathSample.
    ''' </summary>
    Dim MinSta As Double
    Dim MaxSta As Double
    Dim MinElv As Double
    Dim MaxElv As Double

    Dim DrwLst As New List(Of ProPntType)
    ''' <summary>
    ''' Holds one list per checked surface, in CheckedItems order. Each point is (station,
    ''' elevation). A list may be empty if every sample on that surface was skipped.
    ''' </summary>
    Dim WrkCol As New List(Of List(Of Point2d))
    ''' <summary>
    ''' This key is both the help topic and the registry section for this dialog's own settings.
    ''' </summary>
    Dim ObjKey As String = "ProSmpSur"

    ''' <summary>
    ''' The plan points, the grid, the profile lines and the block insertion all go through this one
    ''' transaction.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' **** Add New Items to Drawing
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' **** Define ModelSpace Block
            Dim ModelSpace As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
            ' **** Check if Show Points
            If DrwPts.Checked = True Then
                ' **** Loop through All Points in Surface List
                For Each CurPnt As ProPntType In DrwLst
                    ' **** Create Point Object
                    Dim NewPnt As New DBPoint
                    ' **** Set Database Defaults
                    NewPnt.SetDatabaseDefaults()
                    ' **** Apply Point Locations
                    NewPnt.Position = CurPnt.PntLoc
                    ' **** Apply Layer
                    NewPnt.LayerId = LayerAdd(ActDbs, CurPnt.LayNam, -1)
                    ' **** Add to End of Database
                    ModelSpace.AppendEntity(NewPnt)
                    ' **** Notify Transaction of New Entity
                    Trans.AddNewlyCreatedDBObject(NewPnt, True)
                Next
            End If
            ' **** Add Blocks to Drawing
            BlockAudit(ActDbs)

            ' **** Create Screen
            ' **** Set Profile Start Name
            Dim ProStr As String = ProNam.Text
            '--- Get Grid Boundaries
            Dim ProMin As Point3d = New Point3d(ToDouble(GrdLft.Text), _
                ToDouble(GrdBot.Text), 0)
            ' Grid bounds are read from the text boxes as they stand, so edits made after sampling
            ' are honoured.
            Dim ProMax As Point3d = New Point3d(ToDouble(GrdRgt.Text), _
                    ToDouble(GrdTop.Text), 0)

            '--- Define Color Numbers Array
            Dim ColNums() As Long = {7, 1, 5, 6, 3}
            Dim ColIdx As New List(Of Long)(ColNums)

            '--- Initialize Drawing
            ComDrawing.DrawInit(ProStr, ToDouble(VerScl.Text))
            '--- Set Drawing Parameters
            ComDrawing.DrawSetParms(GrdLay.Text, TxtLay.Text, ToDouble(TxtHgt.Text))
            '--- Draw Scaled Grid
            ComDrawing.DrawGrid(ProStr, ProMin, ProMax, _
                New Point3d(ToDouble(HorInt.Text), ToDouble(VerInt.Text), 0))

            ' **** Reset Color Index
            Dim ColItm As Byte = 0

            '--- Draw View Points
            For Each CurLst As List(Of Point2d) In WrkCol
                ComDrawing.DrawView(ProStr, CurLst, ColIdx(ColItm), ObjectId.Null, "Continuous")
                ' **** Increment Index
                ColItm = IIf(ColItm < ColIdx.Count - 1, ColItm + 1, 0)
            Next

            '--- Close to End Database Changes
            Opacity = 0
            ' Opacity is set to 0 first so the form vanishes at once. Close also fires
            ' FormClosing, which saves the settings before the insertion point is picked.
            Close()
            ' **** Update Display
            DoEvents()

            ' **** Pick Insertion Point
            Dim MovOpt As New PromptPointOptions(vbCrLf & "DS> Pick Lower Left Point:")
            ' If this pick is cancelled, no block reference is inserted. The transaction is still
            ' committed, so the plan points and the drawn profile stay in the drawing.
            Dim MovByb As PromptPointResult = ActEdt.GetPoint(MovOpt)
            ' **** Check Existance
            If MovByb.Status = PromptStatus.OK Then
                ' **** Open Block Table Database
                Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                ' **** Define Block Table Record
                Dim BlkTblRcd As BlockTableRecord = _
                    BlkTbl(ProStr).GetObject(OpenMode.ForRead, False)

                ' **** Add Attributes to Block
                Using NewBlkRef As New BlockReference(MovByb.Value, BlkTbl(ProStr))
                    ' **** Check Database Defaults
                    NewBlkRef.SetDatabaseDefaults()
                    ' **** Set Block Unit Scale
                    NewBlkRef.ScaleFactors = New Scale3d(1, 1, 1)

                    ModelSpace.AppendEntity(NewBlkRef)
                    ' **** Notify Transaction of New Entity
                    Trans.AddNewlyCreatedDBObject(NewBlkRef, True)

                End Using
            End If
            Trans.Commit()
        End Using
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' **** Close DialogBox
        Close()
    End Sub

    Private Sub HelpShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpShow.Click

        ' **** Show Help
        ActEdt.ShowHelp(ObjKey)

    End Sub

    Private Sub HorInt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles HorInt.Validated

        GrdLft.Text = "0.00"
        ' Uses MaxSta only. Before any path is sampled, MaxSta holds its field default of 0.
        GrdRgt.Text = RoundBy(MaxSta, 0 + ToDouble(HorInt.Text)).ToString("0.00")

    End Sub

    ''' <summary>
    ''' Runs on every close, OK or Cancel, so the settings are saved either way.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' **** Update Profile Parameters
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "HorInt", HorInt.Text)
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "VerInt", VerInt.Text)
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "VerScl", VerScl.Text)
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "GrdLay", GrdLay.Text)
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "TxtLay", TxtLay.Text)
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "TxtHgt", TxtHgt.Text)
        ' **** Registry Information
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SmpDis", SmpDis.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwPts", DrwPts.Checked)

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' **** Check for Dark Theme
        If ActEdt.DarkTheme = True Then GenForms.SetDark(Me, AppUseBlu)
        ' **** Display SubForm Title Banner Display
        If Not Debugger.IsAttached Then Text = "MapWorks " & Text
        ' **** Update Profile Parameters
        HorInt.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "HorInt", "10.0")
        VerInt.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "VerInt", "10.0")
        VerScl.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "VerScl", "1.0")
        GrdLay.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "GrdLay", "0")
        TxtLay.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "TxtLay", "0")
        TxtHgt.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "TxtHgt", "0.5")

        ' **** Registry Information
        SmpDis.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "SmpDis", "10.0")
        ' Plan points are off by default until the user turns them on once.
        DrwPts.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwPts", False)

        ' **** Start Database Transaction
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' **** Generate Unique Project Name
            ProNam.Text = DateTimeKey(Nothing)

            ' **** Update List of Layers
            Dim LayItm As List(Of String) = LayerList(ActDbs, False)
            ' The layer list fills only the grid layer combo.
            GrdLay.Items.AddRange(LayItm.ToArray)

            ' **** Update List of Surfaces
            SurLst.Items.AddRange(KeyArray(Surfaces.GetNameDict))

        End Using

        ' **** Check Surface Count
        If SurLst.Items.Count > 0 Then
            ' **** Define Surface Key
            Dim SurKey As String = IO.Path.GetFileNameWithoutExtension(ActEdt.DwgName)
            ' **** Loop through All Surfaces
            For SurLop As Integer = 0 To SurLst.Items.Count - 1
                ' **** Check for Database Name
                If SurLst.Items(SurLop).ToString.ToUpper = SurKey.ToUpper Then
                    ' **** Default Flag for Selection
                    SurLst.SetItemChecked(SurLop, True)
                End If
            Next
            ' **** Check Surface Count
            If SurLst.Items.Count = 1 Then
                ' **** Check First Entry
                SurLst.SetItemChecked(0, True)
            End If

            ' **** Unselect Boxes
            SurLst.SelectedIndex = -1
        End If

    End Sub

    Private Sub PikObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikObj.Click

        ' **** Check for Items
        If SurLst.CheckedItems.Count > 0 Then
            ' **** Hide Dialog
            ActEdt.FormHide(Me, False)
            ' **** Start Profile Path Selection
            Dim PikOpt As New PromptEntityOptions(vbLf & "DS> Select Profile Path:")
            PikOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
            ' Passing True means only Polyline itself is accepted, not derived classes. This is
            ' what makes the DirectCast to Curve below hold.
            PikOpt.AddAllowedClass(GetType(Polyline), True)

            Dim PikObj As PromptEntityResult = ActEdt.GetEntity(PikOpt)
            If PikObj.Status = PromptStatus.OK Then
                ' **** Start Path Transaction
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' **** Define New Entity
                    Dim CadObj As Entity = PikObj.ObjectId.GetObject(OpenMode.ForRead)
                    Dim CurPly As Curve = DirectCast(CadObj, Curve)

                    Dim PntLst As List(Of Point3d) = SupExtEntity.Points(CurPly, -1)
                    ' **** Create Profile
                    PolyPathSample(PntLst)
                    Trans.Commit()
                End Using
            End If

            ' **** Display Dialog
            ActEdt.FormShow(Me, False)

        Else
            ' **** Display Error
            MsgBox("No Surfaces Selected", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    Private Sub PikPts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikPts.Click
        ' **** Hide Dialog
        ActEdt.FormHide(Me, False)
        ' **** Start Profile Path Selection
        Dim StaOpt As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
        Dim PntByb As PromptPointResult = ActEdt.GetPoint(StaOpt)
        ' Cancelling the start point skips the end prompt, and the dialog is shown again either
        ' way.
        If PntByb.Status = PromptStatus.OK Then
            ' **** Start Profile Path Selection
            Dim EndOpt As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
            ' The rubber band from the start point shows the profile line while the end point is
            ' picked.
            EndOpt.UseBasePoint = True
            EndOpt.BasePoint = PntByb.Value

            Dim EndByb As PromptPointResult = ActEdt.GetPoint(EndOpt)
            If EndByb.Status = PromptStatus.OK Then
                Dim PntLst As New List(Of Point3d)
                PntLst.Add(PntByb.Value)
                PntLst.Add(EndByb.Value)
                ' **** Start Path Transaction
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' **** Create Profile
                    PolyPathSample(PntLst)
                    Trans.Commit()
                End Using
            End If
        End If

        ' **** Display Dialog
        ActEdt.FormShow(Me, False)

    End Sub

    Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
        ' **** Loop through All Items
        For CadItm As Integer = 0 To SurLst.Items.Count - 1
            ' **** update Setting
            SurLst.SetItemChecked(CadItm, True)
        Next
    End Sub

    Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
        ' **** Loop through All Items
        For CadItm As Integer = 0 To SurLst.Items.Count - 1
            ' **** update Setting
            SurLst.SetItemChecked(CadItm, False)
        Next
    End Sub

    Private Sub SmpPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmpPik.Click
        '--- Define Option Parameters
        Dim RefOpt As New PromptDistanceOptions(vbCrLf & "DS> Sample Distance:")
        ' These limits apply only to the picked distance. Text typed into SmpDis is guarded later
        ' by the SmpLen > 0 test.
        RefOpt.AllowZero = False
        RefOpt.AllowNegative = False

        '--- Get Sample Distance Input
        Dim RefDis As PromptDoubleResult = ActEdt.GetDistance(RefOpt)
        If RefDis.Status = PromptStatus.OK Then
            '--- Update Text
            SmpDis.Text = RefDis.Value.ToString()
        End If
    End Sub

    Private Sub VerInt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerInt.Validated

        ' The top edge passes +interval to RoundBy and the bottom edge passes -interval.
        GrdTop.Text = RoundBy(ToDouble(ElvMax.Text), 0 + ToDouble(VerInt.Text)).ToString("0.00")
        GrdBot.Text = RoundBy(ToDouble(ElvMin.Text), 0 - ToDouble(VerInt.Text)).ToString("0.00")

    End Sub

    ''' <summary>
    ''' Builds a station list along the path and samples every checked surface at each station. For
    ''' a path 25 long with SmpDis 10 the stations are 0, 10, 20 and 25, plus the distance of every
    ''' picked vertex not already in the list.
    ''' </summary>
    Private Sub PolyPathSample(ByVal PntLst As List(Of Point3d))

        ' **** Reset List Items
        WrkCol.Clear()
        DrwLst.Clear()
        ' **** Initialize Display Parameters
        MinSta = Double.MaxValue
        MaxSta = Double.MinValue
        MinElv = Double.MaxValue
        MaxElv = Double.MinValue

        '--- Convert to 2D Polyline
        Dim TmpPly As New Polyline(PntLst.Count)
        For PntIdx As Integer = 0 To PntLst.Count - 1
            TmpPly.AddVertexAt(PntIdx, PntLst(PntIdx).To2D, 0, 0, 0)
        Next

        Dim SmpPnt As Double
        Dim SmpLen As Double = ToDouble(SmpDis.Text)
        Dim SmpLst As New List(Of Double)
        SmpLst.Add(0)
        ' A sample distance of zero or less yields only the start, the end and the vertex
        ' stations.
        If SmpLen > 0 Then
            For SmpPnt = SmpLen To TmpPly.Length Step SmpLen
                SmpLst.Add(SmpPnt)
            Next
        End If
        If Not SmpLst.Contains(TmpPly.Length) Then SmpLst.Add(TmpPly.Length)
        '--- Loop through Existing Segments
        For Each CurPnt As Point3d In PntLst
            '--- Get Distance from Start
            Dim CurDis As Double = TmpPly.GetDistAtPoint(New Point3d(CurPnt.X, CurPnt.Y, 0))
            If Not SmpLst.Contains(CurDis) Then
                SmpLst.Add(CurDis)
            End If
        Next
        '--- Sort Segment Lengths
        SmpLst.Sort()

        ' **** Define New Points
        Dim NewPnt As New ProPntType

        Dim CadLst As New List(Of Point3d)
        '--- Loop through Checked Surfaces
        For Each CadStr As String In SurLst.CheckedItems
            ' **** Define Start Time
            Dim CalTim As Date = Now
            ' **** Activate Surface
            Surfaces.Activate(CadStr)
            ' **** Reset Point List
            Dim Pnt2d As New List(Of Point2d)

            ' **** Initialize Point Counters
            ActEdt.ProgressInit(CadStr, SmpLst.Count)
            ' **** Process Entities
            For Each CurSeg As Double In SmpLst

                '--- Get Current Point on Segment
                Dim CurPnt As Point3d = TmpPly.GetPointAtDist(CurSeg)
                '--- Check Point Position
                Dim PntElv As Double = Surfaces.ElevAtPoint(CurPnt, CadStr)
                ' Samples where ElevAtPoint returns -32767 are skipped, so they add nothing to the
                ' profile line, the plan points or the station and elevation limits.
                If PntElv <> -32767 Then
                    ' **** Adjust Elevation
                    CurPnt.SetElevAbsolute(PntElv)
                    ' **** Adjust Station Limits
                    MinSta = Math.Min(MinSta, CurSeg)
                    MaxSta = Math.Max(MaxSta, CurSeg)
                    ' **** Adjust Elevation Limits
                    MinElv = Math.Min(MinElv, PntElv)
                    MaxElv = Math.Max(MaxElv, PntElv)
                    ' **** Update Profile Points List
                    Pnt2d.Add(New Point2d(CurSeg, CurPnt.Z))
                    ' **** Update Profile Points
                    NewPnt.LayNam = CadStr
                    ' ProPntType is a Structure, so DrwLst.Add stores a copy and reusing NewPnt on
                    ' the next pass leaves earlier entries unchanged.
                    NewPnt.PntLoc = CurPnt
                    DrwLst.Add(NewPnt)
                End If
                ' **** Update Progress
                ActEdt.ProgressBump()

            Next
            ' **** End Progress
            ActEdt.ProgressStop()
            ActEdt.EchoString("DS> Surface [" & CadStr & "] ... " & _
                Now.Subtract(CalTim).TotalSeconds.ToString("0.000 Seconds"), True)
            ' **** Update Display
            DoEvents()
            ' **** Add to List of Points
            WrkCol.Add(Pnt2d)
            ' Each surface is deactivated before the next one is activated, so only one is active
            ' during sampling.
            Surfaces.Deactivate()
        Next
        '--- Update Profile Limits
        If WrkCol.Count > 0 AndAlso MinSta <= MaxSta Then
            ' **** Adjust Values
            ElvMin.Tag = MinElv
            ' Tag keeps the unrounded value, while Text shows two decimals.
            ElvMin.Text = Format(ElvMin.Tag, "0.00")
            ElvMax.Tag = MaxElv
            ElvMax.Text = Format(ElvMax.Tag, "0.00")
            ' **** Update Grid Elevations
            HorInt_Validated(Nothing, Nothing)
            ' This must run after ElvMax and ElvMin are set above, because it reads their
            ' two-place rounded Text rather than the Tag value.
            VerInt_Validated(Nothing, Nothing)
            ' **** Enable Drawing
            Accept.Enabled = True
        End If
    End Sub

End Class
