Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class SecSampleLidar

    ''' <summary>
    ''' Reads the lidar file once and keeps every point of the listed classes whose foot falls on a
    ''' sample line of the chosen series within OfsTol of it. Each line's points of each class are
    ''' ordered by offset or by chain; non-ground classes are split at gaps and their ends optionally
    ''' dropped to the ground points (class 2) of the same line. All are drawn on DrwLay as tagged 3D
    ''' polylines or as points.
    ''' File points are brought into the drawing's system when both systems are known and differ.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        If IO.File.Exists(FilNam.Text) = False Then
            MsgBox("Lidar File Not Found", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If
        If SerLst.Text.Length = 0 Then
            MsgBox("No Sample Series Selected", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If

        Dim TolDbl As Double = DotNetSupp.GenStrings.ToDouble(OfsTol.Text)
        Dim GapDbl As Double = DotNetSupp.GenStrings.ToDouble(GapDis.Text)
        ' Classes are comma separated; "*" takes every class value.
        Dim ClsLst As New List(Of Integer)
        For Each ClsItm As String In ClsStr.Text.Split(","c)
            If ClsItm.Trim = "*" Then
                For ClsAdd As Integer = 0 To 31 : ClsLst.Add(ClsAdd) : Next
            ElseIf IsNumeric(ClsItm) Then
                ClsLst.Add(CInt(ClsItm))
            End If
        Next

        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliInf As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
            If AliInf.HorOid.IsValid Then
                Dim SmpIds As Dictionary(Of Double, ObjectId) = ComSections.GetSampleIds(AliInf.HorOid, SerLst.Text, False)
                Dim SmpPts As New List(Of List(Of Point3d)), SmpExt As New List(Of Extents3d)
                Dim SmpHit As New List(Of List(Of OffsetPoint)), GrdHit As New List(Of List(Of OffsetPoint))
                Dim AllExt As New Extents3d
                For Each SmpKvp As KeyValuePair(Of Double, ObjectId) In SmpIds
                    Dim CurPts As List(Of Point3d) = ComSections.GetSamplePoints(SmpKvp.Value, False)
                    Dim CurExt As New Extents3d
                    For Each CurPnt As Point3d In CurPts
                        CurExt.AddPoint(New Point3d(CurPnt.X - TolDbl, CurPnt.Y - TolDbl, 0))
                        CurExt.AddPoint(New Point3d(CurPnt.X + TolDbl, CurPnt.Y + TolDbl, 0))
                    Next
                    If CurPts.Count > 1 Then
                        SmpPts.Add(CurPts) : SmpExt.Add(CurExt) : AllExt.AddExtents(CurExt)
                        SmpHit.Add(New List(Of OffsetPoint)) : GrdHit.Add(New List(Of OffsetPoint))
                    End If
                Next

                If SmpPts.Count > 0 Then
                    Dim CmdTim As DateTime = Now
                    ActEdt.EchoString("DS> Sampling Lidar Points ... ", False)
                    DotNetSupp.GenSystem.DoEvents()

                    Dim SrcCod As String = Project.FindProjection(FilNam.Text)
                    Dim DstCod As String = Project.DwgCodeGet
                    Dim PrjXfm As ProjectX = Nothing
                    If DotNetSupp.GenStrings.IsValid(SrcCod) AndAlso DotNetSupp.GenStrings.IsValid(DstCod) AndAlso
                       SrcCod.ToUpper.Equals(DstCod.ToUpper) = False Then PrjXfm = New ProjectX(SrcCod, DstCod)

                    Dim LasRdr As New laszip.net.LASzip
                    LasRdr.open_reader(FilNam.Text, True)
                    Dim TotPnt As Long = LasRdr.header.number_of_point_records
                    If TotPnt = 0 Then TotPnt = CLng(LasRdr.header.extended_number_of_point_records)
                    Dim PntCrd(2) As Double
                    For PntIdx As Long = 0 To TotPnt - 1
                        LasRdr.read_point()
                        Dim ClsVal As Integer = CloudSupport.ClassValue(LasRdr.point.classification)
                        ' Ground points are also kept aside when ends are dropped to them.
                        Dim IsCls As Boolean = ClsLst.Contains(ClsVal)
                        Dim IsGrd As Boolean = DrpEnd.Checked AndAlso ClsVal = 2
                        If Not IsCls AndAlso Not IsGrd Then Continue For
                        LasRdr.get_coordinates(PntCrd)
                        If PrjXfm IsNot Nothing Then PrjXfm.TransformXYZ(PntCrd(0), PntCrd(1), PntCrd(2))
                        If PntCrd(0) < AllExt.MinPoint.X OrElse PntCrd(0) > AllExt.MaxPoint.X Then Continue For
                        If PntCrd(1) < AllExt.MinPoint.Y OrElse PntCrd(1) > AllExt.MaxPoint.Y Then Continue For
                        Dim CurPnt As New Point3d(PntCrd(0), PntCrd(1), PntCrd(2))
                        For SmpIdx As Integer = 0 To SmpPts.Count - 1
                            If CurPnt.X < SmpExt(SmpIdx).MinPoint.X OrElse CurPnt.X > SmpExt(SmpIdx).MaxPoint.X Then Continue For
                            If CurPnt.Y < SmpExt(SmpIdx).MinPoint.Y OrElse CurPnt.Y > SmpExt(SmpIdx).MaxPoint.Y Then Continue For
                            Dim OfsRec As New OffsetPoint
                            If LineOffset(SmpPts(SmpIdx), CurPnt, TolDbl, OfsRec) Then
                                OfsRec.ClsVal = ClsVal
                                If Not SnpLin.Checked Then OfsRec.PntLoc = CurPnt
                                If IsCls Then SmpHit(SmpIdx).Add(OfsRec)
                                If IsGrd Then GrdHit(SmpIdx).Add(OfsRec)
                            End If
                        Next
                    Next
                    LasRdr.close_reader()
                    If PrjXfm IsNot Nothing Then PrjXfm.Dispose()

                    Dim mSpa As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Dim LayOid As ObjectId = LayerAdd(ActDbs, DrwLay.Text, -1)
                    RegAppAdd(ActDbs, "DSMW_SECSRC")
                    Dim HitCnt As Integer = 0
                    For SmpIdx As Integer = 0 To SmpPts.Count - 1
                        HitCnt += SmpHit(SmpIdx).Count
                        ' Each class makes its own lines, so ground and e.g. buildings are not joined.
                        Dim ClsGrp As New SortedDictionary(Of Integer, List(Of OffsetPoint))
                        For Each OfsRec As OffsetPoint In SmpHit(SmpIdx)
                            If Not ClsGrp.ContainsKey(OfsRec.ClsVal) Then ClsGrp.Add(OfsRec.ClsVal, New List(Of OffsetPoint))
                            ClsGrp(OfsRec.ClsVal).Add(OfsRec)
                        Next
                        For Each ClsKvp As KeyValuePair(Of Integer, List(Of OffsetPoint)) In ClsGrp
                            Dim OfsLst As List(Of OffsetPoint) = ClsKvp.Value
                            Dim SrtLst As New List(Of Point3d)
                            If OrdCha.Checked Then
                                SrtLst = SortByChain(OfsLst)
                            Else
                                OfsLst.Sort(AddressOf SortByOffset)
                                For Each OfsRec As OffsetPoint In OfsLst : SrtLst.Add(OfsRec.PntLoc) : Next
                            End If
                            ' Ground (class 2) stays one line; other classes break at gaps and may
                            ' have their ends dropped to the ground.
                            Dim NonGrd As Boolean = ClsKvp.Key <> 2
                            Dim RunLst As List(Of List(Of Point3d))
                            If BrkGap.Checked AndAlso NonGrd Then
                                RunLst = BreakGapDist(SrtLst, GapDbl)
                            Else
                                RunLst = New List(Of List(Of Point3d))({SrtLst})
                            End If
                            For Each RunPts As List(Of Point3d) In RunLst
                                If DrpEnd.Checked AndAlso NonGrd AndAlso GrdHit(SmpIdx).Count > 0 Then
                                    ' Each end gets a vertex straight below it at the ground point
                                    ' nearest in offset, when that ground is lower.
                                    Dim EndPnt As Point3d = DropPoint(SmpPts(SmpIdx), GrdHit(SmpIdx), RunPts(RunPts.Count - 1))
                                    Dim BegPnt As Point3d = DropPoint(SmpPts(SmpIdx), GrdHit(SmpIdx), RunPts(0))
                                    If EndPnt.Z < RunPts(RunPts.Count - 1).Z Then RunPts.Add(EndPnt)
                                    If BegPnt.Z < RunPts(0).Z Then RunPts.Insert(0, BegPnt)
                                End If
                                If DrwLst.Text = "Points" Then
                                    For Each RunPnt As Point3d In RunPts
                                        Dim DbPnt As New DBPoint(RunPnt)
                                        DbPnt.SetDatabaseDefaults() : DbPnt.LayerId = LayOid
                                        mSpa.AppendEntity(DbPnt) : Trans.AddNewlyCreatedDBObject(DbPnt, True)
                                    Next
                                ElseIf RunPts.Count > 1 Then
                                    Dim pLin As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(RunPts), False)
                                    pLin.SetDatabaseDefaults() : pLin.LayerId = LayOid : pLin.ColorIndex = 256
                                    ' Tagged with the sample series, so SerPik reads it back.
                                    Dim SecInf As New ComSections.SectionInfo With {.AliOid = AliInf.HorOid, .SerNam = SerLst.Text}
                                    ComSections.SetSectionInfo(pLin, SecInf)
                                    mSpa.AppendEntity(pLin) : Trans.AddNewlyCreatedDBObject(pLin, True)
                                End If
                            Next
                        Next
                    Next
                    ActEdt.EchoString("DS> Sampling Lidar Points ... (" & HitCnt & " Points) " &
                                      Now.Subtract(CmdTim).TotalSeconds.ToString("0.00 Seconds"), True)
                End If
            End If
            Trans.Commit()
        End Using
        Me.Close()
    End Sub

    ''' <summary>
    ''' Finds the leg of the sample line whose plan foot for PntLoc lies on it and is nearest, within
    ''' TolDbl. OfsVal is the distance along the line from its alignment vertex (vertex 1), negative
    ''' before it; PntLoc is the foot, keeping the point's elevation.
    ''' </summary>
    Private Function LineOffset(ByVal LinPts As List(Of Point3d), ByVal PntLoc As Point3d, ByVal TolDbl As Double, ByRef OfsRec As OffsetPoint) As Boolean
        Dim CenIdx As Integer = Math.Min(1, LinPts.Count - 1)
        Dim CumLen As Double = 0.0, CenLen As Double = 0.0, BstDis As Double = Double.MaxValue
        For LegIdx As Integer = 0 To LinPts.Count - 2
            If LegIdx = CenIdx Then CenLen = CumLen
            Dim DltX As Double = LinPts(LegIdx + 1).X - LinPts(LegIdx).X
            Dim DltY As Double = LinPts(LegIdx + 1).Y - LinPts(LegIdx).Y
            Dim LegLen As Double = Math.Sqrt(DltX * DltX + DltY * DltY)
            If LegLen > 0 Then
                Dim ParVal As Double = ((PntLoc.X - LinPts(LegIdx).X) * DltX + (PntLoc.Y - LinPts(LegIdx).Y) * DltY) / (LegLen * LegLen)
                Dim PrpDis As Double = Math.Abs((PntLoc.X - LinPts(LegIdx).X) * DltY - (PntLoc.Y - LinPts(LegIdx).Y) * DltX) / LegLen
                If ParVal >= 0 AndAlso ParVal <= 1 AndAlso PrpDis <= TolDbl AndAlso PrpDis < BstDis Then
                    BstDis = PrpDis
                    OfsRec.OfsVal = CumLen + ParVal * LegLen
                    OfsRec.PntLoc = New Point3d(LinPts(LegIdx).X + ParVal * DltX, LinPts(LegIdx).Y + ParVal * DltY, PntLoc.Z)
                End If
            End If
            CumLen += LegLen
        Next
        If CenIdx = LinPts.Count - 1 Then CenLen = CumLen
        If BstDis = Double.MaxValue Then Return False
        OfsRec.OfsVal -= CenLen
        Return True
    End Function

    ''' <summary>
    ''' The point below RunPnt at the elevation of the ground point nearest to it in offset.
    ''' </summary>
    Private Function DropPoint(ByVal LinPts As List(Of Point3d), ByVal GrdLst As List(Of OffsetPoint), ByVal RunPnt As Point3d) As Point3d
        Dim RunOfs As New OffsetPoint
        If Not LineOffset(LinPts, RunPnt, Double.MaxValue, RunOfs) Then Return RunPnt
        Dim GrdElv As Double = RunPnt.Z, BstDlt As Double = Double.MaxValue
        For Each GrdRec As OffsetPoint In GrdLst
            If Math.Abs(GrdRec.OfsVal - RunOfs.OfsVal) < BstDlt Then
                BstDlt = Math.Abs(GrdRec.OfsVal - RunOfs.OfsVal) : GrdElv = GrdRec.PntLoc.Z
            End If
        Next
        Return New Point3d(RunPnt.X, RunPnt.Y, GrdElv)
    End Function

End Class
