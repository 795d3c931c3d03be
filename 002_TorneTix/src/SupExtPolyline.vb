Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers for lightweight polylines: direction, vertex data, reversing and re-ordering, and
''' closing a surveyed building. Called as SupExtPolyline.Member; the forms called unqualified
''' or as extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtPolyline

    Private Sub New()
    End Sub

    ''' <summary>The vertices of the polyline and the bulge leaving each.</summary>
    Public Shared Sub GetData(ByVal PlnObj As Polyline, ByRef VtxLst As List(Of Point3d), ByRef BlgLst As List(Of Double))
        VtxLst = New List(Of Point3d)
        BlgLst = New List(Of Double)
        For VtxIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
            VtxLst.Add(PlnObj.GetPoint3dAt(VtxIdx))
            BlgLst.Add(PlnObj.GetBulgeAt(VtxIdx))
        Next
    End Sub

    ''' <summary>True when the polyline's vertices run clockwise in plan.</summary>
    Public Shared Function Clockwise(ByVal PlnObj As Polyline) As Boolean
        Dim VtxLst As List(Of Point3d) = Nothing, BlgLst As List(Of Double) = Nothing
        GetData(PlnObj, VtxLst, BlgLst)
        Return SupExtPoint3d.Clockwise(VtxLst)
    End Function

    ''' <summary>
    ''' The index of the vertex nearest the point in plan, when within MaxDst of it; -1 otherwise.
    ''' </summary>
    Public Shared Function IndexOf(ByVal PlnObj As Polyline, ByVal ChkPnt As Point3d, ByVal MaxDst As Double) As Integer
        Dim RetIdx As Integer = -1
        Dim BstDst As Double = Double.MaxValue
        For VtxIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
            Dim VtxDst As Double = SupExtMath.Distance(PlnObj.GetPoint3dAt(VtxIdx), ChkPnt, False)
            If VtxDst <= MaxDst AndAlso VtxDst < BstDst Then BstDst = VtxDst : RetIdx = VtxIdx
        Next
        Return RetIdx
    End Function

    ''' <summary>Reverses the direction of the polyline (vertices, bulges and widths).</summary>
    Public Shared Sub Reverse(ByVal PlnObj As Polyline)
        Dim VtxCnt As Integer = PlnObj.NumberOfVertices
        Dim VtxLst As New List(Of Point2d), BlgLst As New List(Of Double), BegWid As New List(Of Double), EndWid As New List(Of Double)
        For VtxIdx As Integer = 0 To VtxCnt - 1
            VtxLst.Add(PlnObj.GetPoint2dAt(VtxIdx))
            BlgLst.Add(PlnObj.GetBulgeAt(VtxIdx))
            BegWid.Add(PlnObj.GetStartWidthAt(VtxIdx))
            EndWid.Add(PlnObj.GetEndWidthAt(VtxIdx))
        Next
        If Not PlnObj.IsWriteEnabled Then PlnObj.UpgradeOpen()
        ' The segment leaving new vertex N is old segment (Count - 2 - N) walked backwards; on a
        ' closed polyline the closing segment leaves the last vertex.
        For NewIdx As Integer = 0 To VtxCnt - 1
            Dim OldIdx As Integer = VtxCnt - 1 - NewIdx
            Dim SegIdx As Integer = IIf(NewIdx < VtxCnt - 1, OldIdx - 1, VtxCnt - 1)
            PlnObj.SetPointAt(NewIdx, VtxLst(OldIdx))
            PlnObj.SetBulgeAt(NewIdx, -BlgLst(SegIdx))
            PlnObj.SetStartWidthAt(NewIdx, EndWid(SegIdx))
            PlnObj.SetEndWidthAt(NewIdx, BegWid(SegIdx))
        Next
    End Sub

    ''' <summary>Makes the vertex at (or nearest) the point the first of the closed polyline, keeping its shape.</summary>
    Public Shared Sub SetOrigin(ByVal PlnObj As Polyline, ByVal NewOrg As Point3d)
        Dim OrgIdx As Integer = IndexOf(PlnObj, NewOrg, Double.MaxValue)
        If OrgIdx <= 0 Then Exit Sub
        Dim VtxCnt As Integer = PlnObj.NumberOfVertices
        Dim VtxLst As New List(Of Point2d), BlgLst As New List(Of Double)
        For VtxIdx As Integer = 0 To VtxCnt - 1
            VtxLst.Add(PlnObj.GetPoint2dAt((VtxIdx + OrgIdx) Mod VtxCnt))
            BlgLst.Add(PlnObj.GetBulgeAt((VtxIdx + OrgIdx) Mod VtxCnt))
        Next
        If Not PlnObj.IsWriteEnabled Then PlnObj.UpgradeOpen()
        For VtxIdx As Integer = 0 To VtxCnt - 1
            PlnObj.SetPointAt(VtxIdx, VtxLst(VtxIdx))
            PlnObj.SetBulgeAt(VtxIdx, BlgLst(VtxIdx))
        Next
    End Sub

    ''' <summary>Removes the vertices that lie on the straight line between their neighbours.</summary>
    Public Shared Sub RemoveInline(ByVal PlnObj As Polyline)
        If Not PlnObj.IsWriteEnabled Then PlnObj.UpgradeOpen()
        Dim VtxIdx As Integer = IIf(PlnObj.Closed, 0, 1)
        Do While PlnObj.NumberOfVertices > 2 AndAlso VtxIdx < PlnObj.NumberOfVertices - IIf(PlnObj.Closed, 0, 1)
            Dim VtxCnt As Integer = PlnObj.NumberOfVertices
            Dim PrvIdx As Integer = (VtxIdx - 1 + VtxCnt) Mod VtxCnt
            Dim NxtIdx As Integer = (VtxIdx + 1) Mod VtxCnt
            Dim PrvPnt As Point3d = PlnObj.GetPoint3dAt(PrvIdx), CurPnt As Point3d = PlnObj.GetPoint3dAt(VtxIdx), NxtPnt As Point3d = PlnObj.GetPoint3dAt(NxtIdx)
            Dim IsStr As Boolean = PlnObj.GetBulgeAt(PrvIdx) = 0 AndAlso PlnObj.GetBulgeAt(VtxIdx) = 0
            Dim SegLen As Double = SupExtMath.Distance(PrvPnt, NxtPnt, False)
            Dim CrsVal As Double = (NxtPnt.X - PrvPnt.X) * (CurPnt.Y - PrvPnt.Y) - (NxtPnt.Y - PrvPnt.Y) * (CurPnt.X - PrvPnt.X)
            If IsStr AndAlso SegLen > 0 AndAlso Abs(CrsVal) / SegLen <= 0.000001 Then
                PlnObj.RemoveVertexAt(VtxIdx)
            Else
                VtxIdx += 1
            End If
        Loop
    End Sub

    ''' <summary>
    ''' The corner that closes a building surveyed on three or more corners with square corners:
    ''' where the square from the first side at its first point meets the square from the last
    ''' side at its last point. The empty point when those lines are parallel.
    ''' </summary>
    Public Shared Function PolyBldgClose(ByVal PntLst As IList(Of Point3d)) As Point3d
        If PntLst.Count < 3 Then Return New Point3d
        Dim BegPnt As Point3d = PntLst(0), BegNxt As Point3d = PntLst(1)
        Dim EndPnt As Point3d = PntLst(PntLst.Count - 1), EndPrv As Point3d = PntLst(PntLst.Count - 2)
        Dim BegDir As New Vector2d(-(BegNxt.Y - BegPnt.Y), BegNxt.X - BegPnt.X)
        Dim EndDir As New Vector2d(-(EndPnt.Y - EndPrv.Y), EndPnt.X - EndPrv.X)
        Dim DenVal As Double = BegDir.X * EndDir.Y - BegDir.Y * EndDir.X
        If Abs(DenVal) < 0.000000001 Then Return New Point3d
        Dim ParVal As Double = ((EndPnt.X - BegPnt.X) * EndDir.Y - (EndPnt.Y - BegPnt.Y) * EndDir.X) / DenVal
        Return New Point3d(BegPnt.X + BegDir.X * ParVal, BegPnt.Y + BegDir.Y * ParVal, (BegPnt.Z + EndPnt.Z) / 2)
    End Function

    ''' <summary>
    ''' Joins curves (lines, arcs, polylines) end to end into polylines (new, not in a drawing),
    ''' one for each connected run; a run that returns to its start is closed.
    ''' </summary>
    Public Shared Function JoinCurves(ByVal CrvLst As IEnumerable(Of Curve)) As List(Of Polyline)
        Dim PceLst As New List(Of List(Of KeyValuePair(Of Point3d, Double)))
        For Each CrvObj As Curve In CrvLst
            Dim PceVtx As New List(Of KeyValuePair(Of Point3d, Double))
            If TypeOf CrvObj Is Line Then
                PceVtx.Add(New KeyValuePair(Of Point3d, Double)(CrvObj.StartPoint, 0))
                PceVtx.Add(New KeyValuePair(Of Point3d, Double)(CrvObj.EndPoint, 0))
            ElseIf TypeOf CrvObj Is Arc Then
                PceVtx.Add(New KeyValuePair(Of Point3d, Double)(CrvObj.StartPoint, SupExtArc.Bulge(CType(CrvObj, Arc))))
                PceVtx.Add(New KeyValuePair(Of Point3d, Double)(CrvObj.EndPoint, 0))
            ElseIf TypeOf CrvObj Is Polyline Then
                Dim PlnObj As Polyline = CType(CrvObj, Polyline)
                For VtxIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
                    PceVtx.Add(New KeyValuePair(Of Point3d, Double)(PlnObj.GetPoint3dAt(VtxIdx), PlnObj.GetBulgeAt(VtxIdx)))
                Next
                If PlnObj.Closed Then PceVtx.Add(New KeyValuePair(Of Point3d, Double)(PlnObj.GetPoint3dAt(0), 0))
            Else
                For Each VtxPnt As Point3d In SupExtEntity.Points(CrvObj, 0)
                    PceVtx.Add(New KeyValuePair(Of Point3d, Double)(VtxPnt, 0))
                Next
                If CrvObj.Closed AndAlso PceVtx.Count > 0 Then PceVtx.Add(PceVtx(0))
            End If
            If PceVtx.Count > 1 Then PceLst.Add(PceVtx)
        Next
        Dim RetLst As New List(Of Polyline)
        Do While PceLst.Count > 0
            Dim ChnVtx As List(Of KeyValuePair(Of Point3d, Double)) = PceLst(0)
            PceLst.RemoveAt(0)
            Do
                Dim EndPnt As Point3d = ChnVtx(ChnVtx.Count - 1).Key
                Dim FndIdx As Integer = -1, FndRev As Boolean = False
                For PceIdx As Integer = 0 To PceLst.Count - 1
                    If PceLst(PceIdx)(0).Key.IsEqualTo(EndPnt) Then FndIdx = PceIdx : Exit For
                    If PceLst(PceIdx)(PceLst(PceIdx).Count - 1).Key.IsEqualTo(EndPnt) Then FndIdx = PceIdx : FndRev = True : Exit For
                Next
                If FndIdx < 0 Then Exit Do
                Dim AddVtx As List(Of KeyValuePair(Of Point3d, Double)) = PceLst(FndIdx)
                PceLst.RemoveAt(FndIdx)
                If FndRev Then
                    Dim RevVtx As New List(Of KeyValuePair(Of Point3d, Double))
                    For VtxIdx As Integer = AddVtx.Count - 1 To 0 Step -1
                        RevVtx.Add(New KeyValuePair(Of Point3d, Double)(AddVtx(VtxIdx).Key, IIf(VtxIdx > 0, -AddVtx(Math.Max(VtxIdx - 1, 0)).Value, 0)))
                    Next
                    AddVtx = RevVtx
                End If
                ChnVtx.RemoveAt(ChnVtx.Count - 1)
                ChnVtx.AddRange(AddVtx)
            Loop
            Dim IsCls As Boolean = ChnVtx.Count > 2 AndAlso ChnVtx(0).Key.IsEqualTo(ChnVtx(ChnVtx.Count - 1).Key)
            If IsCls Then ChnVtx.RemoveAt(ChnVtx.Count - 1)
            Dim NewPln As New Polyline
            For VtxIdx As Integer = 0 To ChnVtx.Count - 1
                NewPln.AddVertexAt(VtxIdx, SupExtPoint3d.To2D(ChnVtx(VtxIdx).Key), ChnVtx(VtxIdx).Value, 0, 0)
            Next
            NewPln.Elevation = ChnVtx(0).Key.Z
            NewPln.Closed = IsCls
            RetLst.Add(NewPln)
        Loop
        Return RetLst
    End Function

End Class
