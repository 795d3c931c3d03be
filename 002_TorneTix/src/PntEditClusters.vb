' Merges clusters of nearby survey points within a chosen point group, either as one new point per
' cluster or by moving one member of each cluster and deleting the rest. Picking a group, editing
' the radius or changing any option reruns GrpLst_SelectedIndexChanged, which groups the points
' and fills WrkGrd with one proposed action per row. Accept_Click then reads the grid back and
' applies those actions to the drawing in a single transaction. TotLst holds the group's points
' from the last refresh, and Accept_Click looks up points to update in it by the ObjectId stored
' in each row's first cell.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp


Public Class PntEditClusters
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private TotLst As List(Of SurveyPoint)

    ''' <summary>
    ''' Key under which the search radius is stored in the registry, and the topic passed to the
    ''' help viewer.
    ''' </summary>
    Private ObjKey As String = "PntEdtClu"
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' An empty grid means no cluster had two or more points, so there is nothing to apply.
        If WrkGrd.Rows.Count > 0 Then
            Using GenTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For I As Int32 = 0 To WrkGrd.RowCount - 1
                    ' The grid was rebuilt when PntNew last changed, so its rows already match the
                    ' mode read here.
                    If PntNew.Checked Then
                        Dim CrtPnt As New SurveyPoint
                        With CrtPnt
                            ' Grid columns are: 0 action, 1 point number, 2-4 old
                            ' northing/easting/elevation, 5-7 new northing/easting/elevation, 8
                            ' azimuth, 9 distance, 10 vertical change, 11 description.
                            .Point = WrkGrd.Item(1, I).Value
                            .Northing = WrkGrd.Item(5, I).Value
                            .Easting = WrkGrd.Item(6, I).Value
                            .Elevation = WrkGrd.Item(7, I).Value
                            .RawDescription = WrkGrd.Item(11, I).Value
                            ' The merged description in column 11 becomes both the raw and the
                            ' full description.
                            .FullDescription = WrkGrd.Item(11, I).Value
                        End With
                        Dim TmpLst As New List(Of SurveyPoint)({CrtPnt})
                        ' Points.Add returns the ids of the points it created. A shorter list means this
                        ' point failed; the error is echoed and the loop goes on.
                        Dim CrtLst As List(Of ObjectId) = Points.Add(TmpLst, True, "")
                        If CrtLst.Count < TmpLst.Count Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Adding Point [" & CrtPnt.Point & "]", True)
                        End If
                    Else
                        ' The tag was set to the source point's ObjectId when the row was built.
                        ' Rows for new points carry no tag and are handled in the other branch.
                        Dim RowObjID As ObjectId = WrkGrd.Item(0, I).Tag
                        Dim TmpAct As String = WrkGrd.Item(0, I).Value
                        Select Case TmpAct
                            Case "C" 'Change():
                                ' TotLst must still be the list from the refresh that built this
                                ' grid, or the ObjectId will not be found in it.
                                Dim UpdPnt As SurveyPoint = TotLst.Item(PointList.IndexOf(TotLst, RowObjID))
                                With UpdPnt
                                    .Northing = WrkGrd.Item(5, I).Value
                                    .Easting = WrkGrd.Item(6, I).Value
                                    .Elevation = WrkGrd.Item(7, I).Value
                                    .RawDescription = WrkGrd.Item(11, I).Value
                                    .FullDescription = WrkGrd.Item(11, I).Value
                                    Points.Update(UpdPnt)
                                End With
                            ' Red "X" rows are the cluster members that were not kept.
                            Case "X" : Points.Delete(RowObjID)
                        End Select
                    End If
                Next
                ' Every add, update and delete is committed together, and then the form closes.
                GenTrn.Commit()
            End Using
            Close()
        Else
            MsgBox("Nothing to Process", vbOKOnly + vbExclamation, Me.Text)
        End If
    End Sub 'Accept_Click
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub ColumnShow()
        ' These columns hold old coordinates and change measurements. "A" rows leave them blank,
        ' so they are hidden in new-point mode.
        Dim NewLst As New List(Of Int32)({2, 3, 4, 8, 9, 10})
        For Each ColNum As Integer In NewLst
            If Me.PntNew.Checked Then
                Me.WrkGrd.Columns(ColNum).Visible = False
            Else
                Me.WrkGrd.Columns(ColNum).Visible = True
            End If
        Next ColNum
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub DesMat_CheckedChanged(sender As Object, e As EventArgs) Handles DesMat.CheckedChanged
        GrpLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub 'DesMat_CheckedChanged
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub FndRad_Validated(sender As Object, e As EventArgs) Handles FndRad.Validated
        ' This fires only when focus leaves the radius box, so typing does not recluster on every
        ' keystroke.
        GrpLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub GrpLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GrpLst.SelectedIndexChanged
        Using GenTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' TotLst is reloaded on every refresh, so it always matches the rows about to be
            ' built.
            TotLst = Points.GetGroup(GrpLst.Text)
            ' Clustering removes points from this copy, which leaves TotLst whole for the later
            ' ObjectId lookups.
            Dim TmpLst As New List(Of SurveyPoint)(TotLst.ToArray)
            WrkGrd.Rows.Clear()
            If TmpLst.Count > 0 Then
                WrkGrd.SuspendLayout()
                ' Numbers for new points start here and go up by one for each cluster.
                Dim StrNum As Integer = Points.GetNext
                Dim CurLst As List(Of SurveyPoint)
                CurLst = New List(Of SurveyPoint)
                Dim FndRfd As Double = GenStrings.ToDouble(FndRad.Text)
                Me.Cursor = Cursors.WaitCursor
                GenSystem.DoEvents()
                ' Clustering is greedy and measured from a seed. The first remaining point is the
                ' seed, and every remaining point closer than the radius joins it. With radius
                ' 1.0, A(0,0), B(0.8,0) and C(1.5,0) give the cluster {A,B}. C is only 0.7 from B
                ' but 1.5 from A, so it stays alone. A last lone point ends the loop, since it
                ' cannot form a cluster.
                While TmpLst.Count > 1
                    Dim AddLst As New List(Of SurveyPoint)
                    CurLst.Clear()
                    CurLst.Add(TmpLst.Item(0))
                    TmpLst.Remove(CurLst.Item(0))
                    Dim GetPnt As Point3d = CurLst.Item(0).Location
                    For Each CkdPnt As SurveyPoint In TmpLst
                        Dim PntVal As Boolean = True
                        'Add in Description Must Match
                        If DesMat.Checked AndAlso CkdPnt.FullDescription.ToUpper <> CurLst.Item(0).FullDescription.ToUpper Then
                            PntVal = False
                        End If
                        'Check If Proper Distance
                        If PntVal AndAlso SupExtMath.Distance(GetPnt, CkdPnt.Location, False) < FndRfd Then
                            CurLst.Add(CkdPnt)
                            AddLst.Add(CkdPnt)
                        End If
                    Next CkdPnt
                    ' Joined points are removed only after the scan, because the list cannot
                    ' change while For Each walks it.
                    If (AddLst.Count > 0) Then
                        For Each CkdPnt As SurveyPoint In AddLst
                            TmpLst.Remove(CkdPnt)
                        Next CkdPnt
                    End If
                    ' Only clusters of two or more points produce rows.
                    If CurLst.Count > 1 Then
                        Dim FrcDes As String = ""

                        ' These are positions within CurLst of the lowest- and highest-numbered
                        ' points. They pick the kept point, its description and its coordinates
                        ' when the low or high options are set.
                        Dim FrcLow As Int32 = PointList.IndexOf(CurLst, PointList.LowNumber(CurLst))
                        Dim FrcHig As Int32 = PointList.IndexOf(CurLst, PointList.HighNumber(CurLst))

                        ' This is the index of the member that is moved rather than deleted in
                        ' change mode.
                        Dim SelPnt As Int32 = IIf(PntLow.Checked, FrcLow, FrcHig)

                        If DesCmb.Checked Then
                            For Each ChkPnt As SurveyPoint In CurLst
                                Dim TmpDes As String = ChkPnt.FullDescription.Trim
                                ' Combined descriptions skip any text already contained in the
                                ' string so far. The check is by substring, so "CB" is skipped
                                ' after "CB1".
                                If Not FrcDes.Contains(TmpDes) Then
                                    FrcDes &= IIf(FrcDes.Length > 0, " ", "")
                                    FrcDes &= ChkPnt.FullDescription.Trim
                                End If
                            Next ChkPnt
                        Else
                            If DesLon.Checked Then
                                FrcDes = CurLst.Item(FrcLow).FullDescription
                            Else
                                '(.Default)
                                FrcDes = CurLst.Item(FrcHig).FullDescription
                            End If
                        End If

                        ' The bounding box of the cluster supplies its center and its min and max
                        ' corners.
                        Dim Extent3d As New Extents3d()
                        For Each OurPnt As SurveyPoint In CurLst
                            Extent3d.AddPoint(OurPnt.Location)
                        Next OurPnt
                        ' "Average" is the center of the bounding box, not the mean of the points.
                        ' X values 0, 2 and 10 give 5.
                        Dim CenPnt As Point3d = SupExtExtents3d.Center(Extent3d)

                        '-----------------------------------------------------------------
                        Dim SetPnt As New Point3d
                        ' If no coordinate option is checked, SetPnt keeps the Point3d default of
                        ' the origin.
                        If Me.CrdAvg.Checked Then
                            SetPnt = CenPnt
                        ElseIf Me.CrdLon.Checked Then
                            SetPnt = CurLst.Item(FrcLow).Location
                        ElseIf Me.CrdHin.Checked Then
                            SetPnt = CurLst.Item(FrcHig).Location
                        ElseIf Me.CrdLov.Checked Then
                            SetPnt = Extent3d.MinPoint
                        ElseIf Me.CrdHiv.Checked Then
                            SetPnt = Extent3d.MaxPoint
                        End If

                        ' The elevation is chosen apart from the plan position. For example, the
                        ' box-center position can be paired with the highest-numbered point's
                        ' elevation.
                        If Me.ElvAvg.Checked Then
                            SupExtPoint3d.SetElevAbsolute(SetPnt, CenPnt.Z)
                        ElseIf Me.ElvLon.Checked Then
                            SupExtPoint3d.SetElevAbsolute(SetPnt, CurLst.Item(FrcLow).Location.Z)
                        ElseIf Me.ElvHin.Checked Then
                            SupExtPoint3d.SetElevAbsolute(SetPnt, CurLst.Item(FrcHig).Location.Z)
                        ElseIf Me.ElvLov.Checked Then
                            SupExtPoint3d.SetElevAbsolute(SetPnt, Extent3d.MinPoint.Z)
                        ElseIf Me.ElvHiv.Checked Then
                            SupExtPoint3d.SetElevAbsolute(SetPnt, Extent3d.MaxPoint.Z)
                        End If

                        If Me.PntNew.Checked Then
                            ' "A" rows put the target point into the new columns, with Y as
                            ' northing and X as easting, and leave the old-value columns blank.
                            WrkGrd.Rows.Add("A", StrNum.ToString, "", "", "", SetPnt.Y, SetPnt.X, SetPnt.Z, "", "", "", FrcDes)
                            StrNum += 1
                        Else
                            For Index As Int32 = 0 To CurLst.Count - 1
                                Dim ChgPnt As SurveyPoint = CurLst.Item(Index)
                                Dim GetLoc As Point3d = ChgPnt.Location
                                ' Members with non-numeric point names get no row, so they are
                                ' neither moved nor deleted.
                                If IsNumeric(ChgPnt.Point) Then
                                    If Index = SelPnt Then
                                        ' The "C" row shows the move from the old location to the
                                        ' target as an azimuth in whole-second DMS, a distance and
                                        ' an elevation change.
                                        Dim ChgAng As String = GenFormat.FmtDmsAng(SupExtMath.Azimuth(GetLoc, SetPnt), 0)
                                        Dim ChgDst As Double = SupExtMath.Distance(GetLoc, SetPnt, False)
                                        Dim ChgVer As Double = SetPnt.Z - GetLoc.Z
                                        WrkGrd.Rows.Add("C", ChgPnt.Point, GetLoc.Y, GetLoc.X, GetLoc.Z, SetPnt.Y, SetPnt.X, SetPnt.Z, ChgAng, ChgDst, ChgVer, FrcDes)
                                    Else
                                        ' Other members are marked for deletion. The whole row is
                                        ' painted red so deletions stand out.
                                        WrkGrd.Rows.Add("X", ChgPnt.Point, GetLoc.Y, GetLoc.X, GetLoc.Z, "", "", "", "", "", "", FrcDes)
                                        For Chk As Int32 = 0 To WrkGrd.Columns.Count - 1
                                            WrkGrd.Item(Chk, WrkGrd.RowCount - 1).Style.ForeColor = System.Drawing.Color.Red
                                        Next Chk
                                    End If
                                    ' The ObjectId rides on the action cell, where Accept_Click
                                    ' reads it back.
                                    WrkGrd.Item(0, WrkGrd.RowCount - 1).Tag = ChgPnt.ObjectId
                                End If
                            Next Index
                        End If
                    End If

                End While
                Me.Cursor = Cursors.Default
                GenSystem.DoEvents()
            End If
            ' Clearing the current cell leaves no row shown as selected after the rebuild.
            WrkGrd.CurrentCell = Nothing
            WrkGrd.ResumeLayout()
            GenTrn.Commit()
        End Using
    End Sub 'GrpLst_SelectedIndexChanged
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub GrpTmp_Click(sender As Object, e As EventArgs) Handles GrpTmp.Click
        ' The form is hidden while the temporary group is made, then shown again.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        Using GenTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The name is added to the list only if it is not there yet, and the new group is made
            ' current.
            If Points.GroupMakeTemp Then
                DotNetSupp.GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            GenTrn.Commit()
        End Using

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The radius text is saved on every close, whether by Accept or by Cancel.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FndRad", FndRad.Text)
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If (SupExtEditor.DarkTheme(SupExtEditor.ActEdt)) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not System.Diagnostics.Debugger.IsAttached Then
            Me.Text = My.Application.Info.ProductName & " " & Me.Text
        End If

        ' The radius must be loaded before a group is selected below, because selecting one runs
        ' the clustering, which parses FndRad.
        FndRad.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "FndRad", "1.0")

        Using GenTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim GrpNme As List(Of String) = Points.GroupNames
            If GrpNme.Count > 0 Then
                GrpLst.Items.AddRange(GrpNme.ToArray)
                PntGrp.Items.AddRange(GrpNme.ToArray)
                ' Setting SelectedIndex raises SelectedIndexChanged, which builds the first grid.
                ' Accept stays disabled when the drawing has no point groups.
                GrpLst.SelectedIndex = 0
                Accept.Enabled = True
            End If
        End Using

    End Sub 'MainForm_Load
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub ParametersChanged(sender As Object, e As EventArgs) Handles PntHgh.CheckedChanged, PntLow.CheckedChanged, PntNew.CheckedChanged, _
                                                                            ElvAvg.CheckedChanged, ElvLon.CheckedChanged, ElvHin.CheckedChanged, _
                                                                            CrdAvg.CheckedChanged, CrdLon.CheckedChanged, CrdHin.CheckedChanged, _
                                                                            DesCmb.CheckedChanged, DesLon.CheckedChanged, DesHin.CheckedChanged, _
                                                                            ElvHiv.CheckedChanged, ElvLov.CheckedChanged, CrdHiv.CheckedChanged, CrdLov.CheckedChanged
        ' Any change to a merge option rebuilds the whole grid from the current group.
        GrpLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub 'ParametersChanged
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub PntNew_CheckedChanged(sender As Object, e As EventArgs) Handles PntNew.CheckedChanged
        ' PntNew also triggers ParametersChanged, so changing mode both rebuilds the rows and
        ' updates which columns are visible.
        ColumnShow()
    End Sub 'PntNew_CheckedChanged
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub PntLow_CheckedChanged(sender As Object, e As EventArgs) Handles PntLow.CheckedChanged
        ColumnShow()
    End Sub 'PntLow_CheckedChanged
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub PntHgh_CheckedChanged(sender As Object, e As EventArgs) Handles PntHgh.CheckedChanged
        ColumnShow()
    End Sub 'PntHgh_CheckedChanged
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        ' Each toolbar export sends the grid as currently shown, including any hidden columns or
        ' colored rows the target keeps.
        GenDataGrid.SendToClipboard(WrkGrd)
    End Sub 'TbrCpy_Click
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(WrkGrd, False)
    End Sub 'TbrExl_Click
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub 'TbrPrt_Click
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        GenDataGrid.SendToFile(WrkGrd)
    End Sub 'TbrSav_Click
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(WrkGrd)
    End Sub 'TbrTbl_Click
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(WrkGrd, False)
    End Sub 'TbrWrd_Click
    '-----------------------------------------------------------------------------------------------------------------------------------------

End Class 'PntEditClusters
