' Builds a section profile from a path across the drawing. The path is a picked curve or a line
' between two picked points, and it is fence-selected against objects on the checked layers so
' that each crossing becomes a 3D plan point. IntersectObjs turns those points into 2D profile
' points, with X as running distance and Y as elevation, then fills the elevation and grid fields
' and enables Accept. Accept draws the grid and profile into a block named from ProNam, closes the
' form and inserts that block at a picked point. Settings are read from the registry on Load and
' written back on FormClosing.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Public Class ProObjects
    ''' <summary>
    ''' 3D crossing points in plan, filled by IntersectObjs and sorted against the path's first
    ''' point; Accept can also draw them as DBPoints.
    ''' </summary>
    Dim PlnPts As New List(Of Point3d)
    ''' <summary>
    ''' Profile points built from PlnPts: X is the cumulative distance between successive crossings
    ''' and Y is their elevation.
    ''' </summary>
    Dim ProPts As New List(Of Point2d)
    ''' <summary>
    ''' Registry section for this form's own options, also passed to ShowHelp as the help key.
    ''' </summary>
    Dim ObjKey As String = "ProIntObj"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' One transaction covers the optional points and the block reference, and it commits even
        ' if the insertion pick is cancelled, so points added here are kept.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs(), OpenMode.ForWrite)

            If DrwPts.Checked And PlnPts.Count > 0 Then

                For Each Pnt As Point3d In PlnPts
                    Dim DBPnt As New DBPoint(Pnt)
                    DBPnt.SetDatabaseDefaults()
                    ModSpc.AppendEntity(DBPnt)
                    Trans.AddNewlyCreatedDBObject(DBPnt, True)
                Next

            End If

            BlockAudit(ActDbs)

            Dim ProNme As String = ProNam.Text
            ' Grid corners are read back from the text fields that HorInt_Validated and
            ' VerInt_Validated fill; Z is unused and set to 0.
            Dim GrdMin As Point3d = New Point3d(GenStrings.ToDouble(GrdLft.Text), GenStrings.ToDouble(GrdBot.Text), 0.0)
            Dim GrdMax As Point3d = New Point3d(GenStrings.ToDouble(GrdRgt.Text), GenStrings.ToDouble(GrdTop.Text), 0.0)

            ComDrawing.DrawInit(ProNme, GenStrings.ToDouble(VerScl.Text))

            ComDrawing.DrawSetParms(GrdLay.Text, TxtLay.Text, GenStrings.ToDouble(TxtHgt.Text))

            ' The X and Y of this point carry the horizontal and vertical grid intervals rather
            ' than a location.
            Call ComDrawing.DrawGrid(ProNme, GrdMin, GrdMax, New Point3d(GenStrings.ToDouble(HorInt.Text),
                 GenStrings.ToDouble(VerInt.Text), 0.0))

            Call ComDrawing.DrawView(ProNme, ProPts, ActDbs.Cecolor.ColorIndex,
                        ObjectId.Null, "Continuous")

            ' Making the form invisible, closing it and pumping messages clears it from the screen
            ' before the editor asks for the insertion point below.
            Opacity = 0.0

            Close()

            GenSystem.DoEvents()

            Dim BasOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Lower Left Point:")
            Dim BasPnt As PromptPointResult = ActEdt.GetPoint(BasOpt)

            If BasPnt.Status = PromptStatus.OK Then

                Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                ' Item looks the block up by ProNme, so a block of that name must exist in the
                ' block table by this point.
                Dim BlkTbr As BlockTableRecord = BlkTbl.Item(ProNme).GetObject(OpenMode.ForRead, False)

                Using ModBtr As BlockReference = New BlockReference(BasPnt.Value, BlkTbl.Item(ProNme))
                    ModBtr.SetDatabaseDefaults()
                    ModBtr.ScaleFactors = New Scale3d(1.0, 1.0, 1.0)
                    ModSpc.AppendEntity(ModBtr)
                    Trans.AddNewlyCreatedDBObject(ModBtr, True)
                End Using

            End If

            Trans.Commit()

        End Using

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Close()

    End Sub

    Private Sub HorInt_Validated(sender As Object, e As EventArgs) Handles HorInt.Validated

        Dim HorPnt As Double

        ' The grid always starts at chainage 0, the first crossing; for the right edge, a last X
        ' of 123.4 with an interval of 10 is passed to RoundBy as (123.4, 10).
        GrdLft.Text = "0.00"

        If ProPts.Count > 0 Then

            ' Chainage only grows along ProPts, so the last item holds the greatest X.
            HorPnt = ProPts(ProPts.Count - 1).X
            GrdRgt.Text = GenDouble.RoundBy(HorPnt, 0.0 + GenStrings.ToDouble(HorInt.Text)).ToString("0.00")

        End If

    End Sub

    ''' <summary>
    ''' Takes the path as points plus an entity to leave out. Both lists are emptied and Accept
    ''' disabled first, so a failed or empty selection leaves nothing to accept.
    ''' </summary>
    Private Sub IntersectObjs(ByVal PntLst As List(Of Point3d), ByVal IgnOid As ObjectId)

        PlnPts.Clear()
        ProPts.Clear()
        Accept.Enabled = False

        Dim LyrLst As String = ""
        Dim CkdLst = ProLay.CheckedItems

        ' Checked layer names are joined with commas, the form a layer-name selection filter uses
        ' to match any of several layers.
        For Each Lyr As String In CkdLst
            LyrLst &= IIf(LyrLst.Length > 0, ",", "") & Lyr
        Next

        Dim FenLst As New List(Of TypedValue)
        FenLst.Add(New TypedValue(DxfCode.LayerName, LyrLst))

        Dim FenFil As New SelectionFilter(FenLst.ToArray())
        ' The fence runs through the path points in order, and only objects crossing it on the
        ' filtered layers are returned.
        Dim FenRes As PromptSelectionResult = ActEdt.SelectFence(SupExtPntCollection.ToCollection(PntLst), FenFil)

        If FenRes.Status = PromptStatus.OK Then

            Dim PntSet As SelectionSet = FenRes.Value

            Using TRX As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each objSEL As SelectedObject In PntSet
                    ' Skips the path entity so its own crossings with the fence are not counted.
                    If objSEL.ObjectId.Equals(IgnOid) Then Continue For
                    Dim Ent As Entity = objSEL.ObjectId.GetObject(OpenMode.ForRead)
                    Dim PntCol As FenceSelectedObject = objSEL
                    For Each SELPKD As PickPointDescriptor In PntCol.GetIntersectionPoints
                        Dim PntPic As Point3d = SELPKD.PointOnLine
                        If PlnPts.Contains(PntPic) Then Continue For
                        ' A polyline gives its elevation to the point; other curves return the 3D
                        ' point at the matching parameter, so the crossing takes the object's own
                        ' Z.
                        If TypeOf Ent Is Polyline Then
                            PntPic.SetElevAbsolute(CType(Ent, Polyline).Elevation)
                        Else
                            Try
                                Dim EntCrv As Curve = TryCast(Ent, Curve)
                                Dim EntPrm As Double = EntCrv.GetParameterAtPoint(PntPic)
                                PntPic = EntCrv.GetPointAtParameter(EntPrm)
                            Catch ex As Exception
                                Dim NewPik As Point3d = GetOsnap(ActEdt, PntPic, "_nea", True)
                                If Not NewPik.Equals(Point3d.Origin) Then PntPic = NewPik
                            End Try
                        End If
                        ' With IgnZer checked, points at exactly Z 0 are dropped, so a crossing at
                        ' Z 0 is skipped while one at Z 0.01 is kept; unchecked, every point is
                        ' kept.
                        If IgnZer.Checked And Not PntPic.Z = 0 Then
                            PlnPts.Add(PntPic)
                        ElseIf Not IgnZer.Checked Then
                            PlnPts.Add(PntPic)
                        End If
                    Next
                Next

                TRX.Commit()

            End Using

            ' Sorted with the path's first point as reference before any distances are summed.
            PlnPts.SortByDist(PntLst(0))

            Dim PlnDst As Double

            ProPts.Clear()

            If PlnPts.Count = 0 Then Exit Sub

            ' The first crossing sits at chainage 0 with its own elevation.
            ProPts.Add(New Point2d(0.0, PlnPts(0).Z))

            ' Distances accumulate between consecutive plan points, so gaps of 5 and 3 give X
            ' values 0, 5 and 8; a repeated 2D point is not added, but its distance still counts.
            For PlnRow As Integer = 1 To PlnPts.Count - 1
                PlnDst += SupExtMath.Distance(PlnPts(PlnRow - 1), PlnPts(PlnRow), False)
                Dim NewPnt As New Point2d(PlnDst, PlnPts(PlnRow).Z)
                If Not ProPts.Contains(NewPnt) Then ProPts.Add(NewPnt)
            Next

        End If

        If ProPts.Count > 0 Then

            Dim PlnExtMin As Point3d
            Dim PlnExtMax As Point3d

            ' In the 3D copy, Y is elevation, so the Y values of the extents are the lowest and
            ' highest elevations.
            SupExtMath.PntExtents(SupExtPoint2d.To3D(ProPts), PlnExtMin, PlnExtMax)

            ' Tag holds the raw value, while Text shows it to two decimals and is what
            ' VerInt_Validated reads.
            ElvMin.Tag = PlnExtMin.Y
            ElvMin.Text = Format(ElvMin.Tag, "0.00")
            ElvMax.Tag = PlnExtMax.Y
            ElvMax.Text = Format(ElvMax.Tag, "0.00")

            ' These run only after ElvMin and ElvMax are set, since the grid top and bottom are
            ' derived from them.
            HorInt_Validated(Nothing, Nothing)
            VerInt_Validated(Nothing, Nothing)

            Accept.Enabled = True

        End If

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        ' Grid and text settings go under a shared SecGenSet section; the two check boxes go under
        ' this form's own section.
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "HorInt", HorInt.Text)
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "VerInt", VerInt.Text)
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "VerScl", VerScl.Text)
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "GrdLay", GrdLay.Text)
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "TxtLay", TxtLay.Text)
        GenRegistry.RegPutValue("MapWorks", "SecGenSet", "TxtHgt", TxtHgt.Text)

        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwPts", DrwPts.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "IgnZer", IgnZer.Checked)

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not AppSupport.AppTestMode Then Me.Text = "MapWorks " & Me.Text

        ' Each value falls back to the given default when nothing is stored.
        HorInt.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "HorInt", "10.0")
        VerInt.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "VerInt", "10.0")
        VerScl.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "VerScl", "1.0")

        GrdLay.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "GrdLay", "0")
        TxtLay.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "TxtLay", "0")
        TxtHgt.Text = GenRegistry.RegGetValue("MapWorks", "SecGenSet", "TxtHgt", "0.5")

        DrwPts.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwPts", False)
        IgnZer.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "IgnZer", True)

        Using BasTrx As Transaction = ActDbs.TransactionManager.StartTransaction

            ' Each layer is listed with the dictionary's Boolean as its checked state.
            Dim LayDct As SortedDictionary(Of String, Boolean) = LayerVisDictionary(ActDbs, False)

            For Each LayStr As KeyValuePair(Of String, Boolean) In LayDct
                Dim NewRow As Integer = ProLay.Items.Add(LayStr.Key)
                ProLay.SetItemChecked(NewRow, LayStr.Value)
            Next

            Dim StrLst As List(Of String) = LayerList(ActDbs, False)

            GrdLay.Items.AddRange(StrLst.ToArray)
            TxtLay.Items.AddRange(StrLst.ToArray)

            ' The profile name is also the block name that Accept creates and inserts.
            ProNam.Text = GenDateTime.DateTimeKey()

        End Using

    End Sub

    Private Sub PikObj_Click(sender As Object, e As EventArgs) Handles PikObj.Click

        Dim PicOpt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Profile Path:")

        PicOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Any Curve subclass can be picked; other entities get the reject message.
        PicOpt.AddAllowedClass(GetType(Curve), False)

        Dim PicRes As PromptEntityResult = ActEdt.GetEntity(PicOpt)

        If PicRes.Status = PromptStatus.OK Then
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Ent As Curve = PicRes.ObjectId.GetObject(OpenMode.ForRead)
                ' The chosen path stays highlighted while intersections are found and is
                ' unhighlighted afterwards.
                Ent.Highlight()
                ' The curve's own ObjectId is passed so the curve is excluded from its own fence.
                IntersectObjs(SupExtEntity.Points(Ent, -1.0), Ent.ObjectId)
                Ent.Unhighlight()
                Trans.Commit()
            End Using
        End If
        GenSystem.DoEvents()

    End Sub

    Private Sub PikPts_Click(sender As Object, e As EventArgs) Handles PikPts.Click
        ' The form is hidden for the two point prompts and shown again whatever their outcome.
        FormHide(ActEdt, Me, False)
        Dim BasOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Starting Point:")
        Dim BasRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(BasOpt)
        If BasRes.Status = PromptStatus.OK Then
            Dim DstOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Ending Point:")
            ' The ending prompt rubber-bands from the starting point.
            DstOpt.UseBasePoint = True
            DstOpt.BasePoint = BasRes.Value
            Dim DstRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(DstOpt)
            If DstRes.Status = PromptStatus.OK Then
                Dim Pnts As New List(Of Point3d)
                Pnts.Add(BasRes.Value)
                Pnts.Add(DstRes.Value)
                ' A two-point path gives a straight fence, and no entity is excluded.
                Call IntersectObjs(Pnts, ObjectId.Null)
            End If
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        For RowInd As Integer = 0 To ProLay.Items.Count - 1
            ProLay.SetItemChecked(RowInd, True)
        Next
    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        For RowInd As Integer = 0 To ProLay.Items.Count - 1
            ProLay.SetItemChecked(RowInd, False)
        Next
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub VerInt_Validated(sender As Object, e As EventArgs) Handles VerInt.Validated

        ' The interval is read as a Double, as the grid is drawn. The top passes it positive and
        ' the bottom negative, so keep the signs paired.
        Dim ElvInt As Double = GenStrings.ToDouble(VerInt.Text)

        ' Both bounds read the displayed elevations, so they follow the two-decimal text that
        ' IntersectObjs wrote, not the raw Tag values.
        GrdTop.Text = GenDouble.RoundBy(GenStrings.ToDouble(ElvMax.Text), 0.0 + ElvInt).ToString("0.00")
        GrdBot.Text = GenDouble.RoundBy(GenStrings.ToDouble(ElvMin.Text), 0.0 - ElvInt).ToString("0.00")

    End Sub

End Class
