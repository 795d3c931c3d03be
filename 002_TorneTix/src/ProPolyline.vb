' Builds a profile view from a picked 3D polyline. Picking a polyline turns its points into
' (station, elevation) pairs in ProPts, measured either along the path or against a chosen
' alignment. The grid bounds are then set from the station and elevation range and the two
' intervals. Accept draws the grid and view into a block named from the polyline handle. It then
' updates existing inserts of that block, or asks for a point and inserts a new one. PlnSel_Click
' fills ProPts, ObjCol, ObjLtp and ObjOid, and Accept_Click reads them, so a pick must come before
' Accept.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class ProPolyline

#Region " Set Object Property Defaults "

    ''' <summary>
    ''' Color index 256 is ByLayer in AutoCAD; a pick replaces this default, the line type and the
    ''' object id with the picked polyline's values, which DrawView then receives.
    ''' </summary>
    Private ObjCol As Long = 256
    Private ObjOid As ObjectId = ObjectId.Null
    Private ObjLtp As String = "Continuous"

#End Region

#Region " Local Global Variables "

    ''' <summary>
    ''' Each pick clears and refills this list; X holds the station and Y holds the vertex Z.
    ''' </summary>
    Private ProPts As New List(Of Point2d)

    ''' <summary>
    ''' Used both as the registry key for the station-mode choices and as the help topic.
    ''' </summary>
    Private ObjKey As String = "ProFrmPln"

    ''' <summary>
    ''' Set whenever the alignment list selection changes; only its HorOid is read, for alignment
    ''' stationing.
    ''' </summary>
    Private AliInf As AlignInfo

#End Region

#Region " Main Form Routines "

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            BlockAudit(ActDbs)

            Dim IdName = ProNam.Text

            Dim BegPnt, EndPnt As Point3d

            ' EndPnt is the lower-left corner (left station, bottom elevation) and BegPnt the
            ' upper-right; DrawGrid receives them in that order.
            EndPnt = New Point3d(ToDouble(GrdLft.Text), ToDouble(GrdBot.Text), 0.0)
            BegPnt = New Point3d(ToDouble(GrdRgt.Text), ToDouble(GrdTop.Text), 0.0)

            ' IdName, the polyline handle text, names the block; the later BlkTbl(IdName) lookup
            ' expects the Draw calls to have produced a block of that name.
            DrawInit(IdName, ToDouble(VerScl.Text))

            DrawSetParms(GrdLay.Text, TxtLay.Text, ToDouble(TxtHgt.Text))

            DrawGrid(IdName, EndPnt, BegPnt, New Point3d(ToDouble(HorInt.Text), ToDouble(VerInt.Text), 0.0))

            DrawView(IdName, ProPts, ObjCol, ObjOid, ObjLtp)

            ' The form is hidden and closed before prompting so the user can pick in the drawing;
            ' DoEvents lets the close go through while the transaction stays open.
            Me.Opacity = 0

            Me.Close()

            DoEvents()

            ' Check if Profile Exists
            '
            Dim FilterList As New List(Of TypedValue)
            ' Matches block references of this profile's name, so accepting the same polyline
            ' again updates the existing inserts instead of placing a duplicate.
            FilterList.Add(New TypedValue(DxfCode.Start, "INSERT"))
            FilterList.Add(New TypedValue(DxfCode.BlockName, IdName))
            Dim SelFilter As New SelectionFilter(FilterList.ToArray)

            Dim PsrSet = ActEdt.SelectAll(SelFilter)

            If PsrSet.Status = PromptStatus.OK Then

                For Each ObjId As ObjectId In PsrSet.Value.GetObjectIds

                    Dim ObjEnt As Entity = ObjId.GetObject(OpenMode.ForWrite)

                    SupExtEntity.Update(ObjEnt)

                Next

                EchoString(ActEdt, "DS> Existing insert(s) of " & IdName & " detected and updated.", True)

            Else

                ' Only when no insert exists is a point asked for; if the pick is cancelled,
                ' nothing is inserted but the transaction is still committed.
                Dim PrmPnt As New PromptPointOptions(vbCrLf & "DS> Pick Lower Left Point:")

                Dim PsrPnt = ActEdt.GetPoint(PrmPnt)

                If PsrPnt.Status = PromptStatus.OK Then

                    Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)

                    Dim BlkRcd As BlockTableRecord = BlkTbl(IdName).GetObject(OpenMode.ForRead, False)

                    Dim BlkSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                    Using BlkRef As New BlockReference(PsrPnt.Value, BlkTbl(IdName))

                        BlkRef.SetDatabaseDefaults()

                        ' Unit scale on the insert, because the vertical exaggeration was already
                        ' passed to DrawInit.
                        BlkRef.ScaleFactors = New Scale3d(1, 1, 1)

                        BlkSpc.AppendEntity(BlkRef)

                        MyTrans.AddNewlyCreatedDBObject(BlkRef, True)

                    End Using

                End If

            End If


            MyTrans.Commit()

        End Using

    End Sub

    Private Sub AliNam_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged

        Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            ' GetInfo runs inside a transaction, which is committed right after it.
            AliInf = GetInfo(AliLst.Text)

            MyTrans.Commit()

        End Using

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub HorInt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles HorInt.Validated

        ' Without a pick there is no station range. The first and last points are taken as the
        ' ends, whichever way the stations run along the vertices.
        If ProPts.Count = 0 Then Exit Sub

        ' The left edge takes the smaller end station with the interval negated; the right edge
        ' takes the larger end station with it positive; both are written with two decimals.
        GrdLft.Text = RoundBy(Math.Min(ProPts(0).X, ProPts(ProPts.Count - 1).X), -ToDouble(HorInt.Text)).ToString("0.00")

        GrdRgt.Text = RoundBy(Math.Max(ProPts(0).X, ProPts(ProPts.Count - 1).X), +ToDouble(HorInt.Text)).ToString("0.00")

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Grid and text settings are saved under SecGenSet, and the station-mode choices under
        ' ObjKey; MainForm_Load reads back the same keys.
        RegPutValue("MapWorks", "SecGenSet", "HorInt", HorInt.Text)

        RegPutValue("MapWorks", "SecGenSet", "VerInt", VerInt.Text)

        RegPutValue("MapWorks", "SecGenSet", "VerScl", VerScl.Text)

        RegPutValue("MapWorks", "SecGenSet", "GrdLay", GrdLay.Text)

        RegPutValue("MapWorks", "SecGenSet", "TxtLay", TxtLay.Text)

        RegPutValue("MapWorks", "SecGenSet", "TxtHgt", TxtHgt.Text)

        RegPutValue("MapWorks", ObjKey, "StaAli", StaAli.Checked)

        RegPutValue("MapWorks", ObjKey, "StaPth", StaPth.Checked)

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        If Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text

        ' Initialize Form Controls
        '
        HorInt.Text = RegGetValue("MapWorks", "SecGenSet", "HorInt", "10.0")

        VerInt.Text = RegGetValue("MapWorks", "SecGenSet", "VerInt", "10.0")

        VerScl.Text = RegGetValue("MapWorks", "SecGenSet", "VerScl", "1.0")

        GrdLay.Text = RegGetValue("MapWorks", "SecGenSet", "GrdLay", "0")

        TxtLay.Text = RegGetValue("MapWorks", "SecGenSet", "TxtLay", "0")

        TxtHgt.Text = RegGetValue("MapWorks", "SecGenSet", "TxtHgt", "0.5")

        ' By default stations run along the path and the alignment option is off.
        StaAli.Checked = RegGetValue("MapWorks", ObjKey, "StaAli", False)

        StaPth.Checked = RegGetValue("MapWorks", ObjKey, "StaPth", True)

        Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MdlSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForRead)

            ' Load Grid & Text Layer List 
            '
            Dim LtbNam As List(Of String) = LayerList(ActDbs, False)
            GrdLay.Items.AddRange(LtbNam.ToArray)
            TxtLay.Items.AddRange(LtbNam.ToArray)

            ' Load Alignment List 
            '
            Dim LabNam As List(Of String) = Alignments.GetList()
            ' With no alignments, path stationing is forced and the alignment option is disabled,
            ' so AliInf is not needed.
            If LabNam.Count > 0 Then
                AliLst.Items.AddRange(LabNam.ToArray)
                ' Setting SelectedIndex raises SelectedIndexChanged, which loads AliInf for the
                ' first alignment.
                AliLst.SelectedIndex = 0
                StaAli.Enabled = True
            Else
                AliLst.Enabled = False
                StaPth.Checked = True
                StaAli.Enabled = False
            End If

            MyTrans.Commit()
        End Using

    End Sub

    Private Sub PlnSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlnSel.Click

        ' The form is hidden for the pick and shown again at the end, whether or not the pick
        ' succeeded.
        FormHide(ActEdt, Me, False)

        Dim PrmOid As New PromptEntityOptions(vbCrLf & "DS> Select Profile Path:")

        PrmOid.SetRejectMessage(vbCrLf & "DS> Selection Error !")

        ' True asks for an exact class match, so only Polyline3d entities can be picked.
        PrmOid.AddAllowedClass(GetType(Polyline3d), True)

        Dim PsrOid = ActEdt.GetEntity(PrmOid)

        If PsrOid.Status = PromptStatus.OK Then

            Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                ProPts.Clear()

                ' The handle value is stored as a decimal string and becomes the block name, so
                ' picking the same polyline again targets the same block.
                ProNam.Text = PsrOid.ObjectId.Handle.Value.ToString

                ' Get Polyline 3d
                '
                Dim MyPln As Polyline3d = PsrOid.ObjectId.GetObject(OpenMode.ForRead)

                Dim MyLst As List(Of Vertex3d) = GenFigures.GetData(MyPln)

                ObjCol = ColorShown(MyPln)

                ObjLtp = LtypeShown(MyPln)

                ' Get Points
                '
                If StaPth.Checked Then

                    Dim Lgt As Double

                    For Each pnt As Point3d In SupExtCurve.Points(MyPln)

                        ' Station is the distance along the polyline; for example, points
                        ' (0,0,100) and (30,40,105) give (0,100) and (50,105).
                        Lgt = MyPln.GetDistAtPoint(pnt)

                        ProPts.Add(New Point2d(Lgt, pnt.Z))

                    Next

                End If

                If StaAli.Checked Then

                    Dim Sta, Off As Double

                    For Each pnt As Point3d In SupExtCurve.Points(MyPln)

                        ' Station is measured against the alignment, with arguments passed Y first
                        ' and then X; the offset is discarded.
                        StationOffset(AliInf.HorOid, pnt.Y, pnt.X, Sta, Off)

                        ProPts.Add(New Point2d(Sta, pnt.Z))

                    Next

                End If

                ' The elevation range comes from the polyline's extents and feeds VerInt_Validated
                ' below.
                ElvMin.Text = Format(MyPln.GeometricExtents.MinPoint.Z, "0.00")

                ElvMax.Text = Format(MyPln.GeometricExtents.MaxPoint.Z, "0.00")

                ' Both handlers are called directly so the grid bounds follow the new point range
                ' without the interval boxes being edited.
                HorInt_Validated(Nothing, Nothing)

                VerInt_Validated(Nothing, Nothing)

                ObjOid = MyPln.ObjectId

                Accept.Enabled = True

                MyTrans.Commit()

            End Using

        End If

        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub VerInt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerInt.Validated

        ' The top rounds the maximum elevation with the positive interval, and the bottom rounds
        ' the minimum with the negative interval.
        GrdTop.Text = RoundBy(ToDouble(ElvMax.Text), +ToDouble(VerInt.Text)).ToString("0.00")

        GrdBot.Text = RoundBy(ToDouble(ElvMin.Text), -ToDouble(VerInt.Text)).ToString("0.00")

    End Sub

#End Region

End Class
