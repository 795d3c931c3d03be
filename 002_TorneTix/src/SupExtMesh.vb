Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>Helpers for subdivision meshes.</summary>
Public NotInheritable Class SupExtMesh

    Private Sub New()
    End Sub

    ''' <summary>The mesh's faces as 3d faces (new, not in a drawing); a face of more than four corners is fanned into triangles.</summary>
    Public Shared Function ToFaces(ByVal MshEnt As Entity) As List(Of Face)
        Dim RetLst As New List(Of Face)
        Dim MshObj As SubDMesh = CType(MshEnt, SubDMesh)
        Dim VtxCol As Point3dCollection = MshObj.Vertices
        Dim FacArr As Int32Collection = MshObj.FaceArray
        Dim ArrIdx As Integer = 0
        While ArrIdx < FacArr.Count
            Dim CorCnt As Integer = FacArr(ArrIdx)
            Dim CorPts As New List(Of Point3d)
            For CorIdx As Integer = 1 To CorCnt
                CorPts.Add(VtxCol(FacArr(ArrIdx + CorIdx)))
            Next
            ArrIdx += CorCnt + 1
            If CorCnt = 3 Then
                RetLst.Add(New Face(CorPts(0), CorPts(1), CorPts(2), CorPts(2), True, True, True, True))
            ElseIf CorCnt = 4 Then
                RetLst.Add(New Face(CorPts(0), CorPts(1), CorPts(2), CorPts(3), True, True, True, True))
            ElseIf CorCnt > 4 Then
                For CorIdx As Integer = 1 To CorCnt - 2
                    RetLst.Add(New Face(CorPts(0), CorPts(CorIdx), CorPts(CorIdx + 1), CorPts(CorIdx + 1), True, True, True, True))
                Next
            End If
        End While
        Return RetLst
    End Function

    ''' <summary>
    ''' The face list of a subdivision mesh over the points: a Delaunay triangulation in plan,
    ''' each triangle written as 3 and its three point indexes, counterclockwise.
    ''' </summary>
    Public Shared Function MeshIndex(ByVal PntLst As IList(Of Point3d)) As List(Of Integer)
        Dim RetLst As New List(Of Integer)
        Dim PntCnt As Integer = PntLst.Count
        If PntCnt < 3 Then Return RetLst
        Dim MinX As Double = PntLst.Min(Function(P) P.X), MaxX As Double = PntLst.Max(Function(P) P.X)
        Dim MinY As Double = PntLst.Min(Function(P) P.Y), MaxY As Double = PntLst.Max(Function(P) P.Y)
        Dim SpnVal As Double = Math.Max(MaxX - MinX, MaxY - MinY) * 10 + 1
        Dim MidX As Double = (MinX + MaxX) / 2, MidY As Double = (MinY + MaxY) / 2
        ' The working points: the input, then a triangle holding them all.
        Dim WrkX As New List(Of Double)(PntLst.Select(Function(P) P.X)), WrkY As New List(Of Double)(PntLst.Select(Function(P) P.Y))
        WrkX.Add(MidX - 2 * SpnVal) : WrkY.Add(MidY - SpnVal)
        WrkX.Add(MidX + 2 * SpnVal) : WrkY.Add(MidY - SpnVal)
        WrkX.Add(MidX) : WrkY.Add(MidY + 2 * SpnVal)
        Dim TriLst As New List(Of Integer()) From {New Integer() {PntCnt, PntCnt + 1, PntCnt + 2}}
        Dim SeeSet As New HashSet(Of String)
        For PntIdx As Integer = 0 To PntCnt - 1
            ' A point repeated in plan would give degenerate triangles; the first stands for it.
            If Not SeeSet.Add(WrkX(PntIdx).ToString("R") & "|" & WrkY(PntIdx).ToString("R")) Then Continue For
            Dim BadLst As New List(Of Integer())
            For Each TriIdx As Integer() In TriLst
                If InCircle(WrkX, WrkY, TriIdx, WrkX(PntIdx), WrkY(PntIdx)) Then BadLst.Add(TriIdx)
            Next
            ' The edges of the cavity are the edges of the bad triangles that only one of them has.
            Dim EdgCnt As New Dictionary(Of String, Integer())
            Dim EdgDup As New HashSet(Of String)
            For Each TriIdx As Integer() In BadLst
                For EdgIdx As Integer = 0 To 2
                    Dim EdgA As Integer = TriIdx(EdgIdx), EdgB As Integer = TriIdx((EdgIdx + 1) Mod 3)
                    Dim EdgKey As String = Math.Min(EdgA, EdgB) & "|" & Math.Max(EdgA, EdgB)
                    If EdgCnt.ContainsKey(EdgKey) Then EdgDup.Add(EdgKey) Else EdgCnt.Add(EdgKey, New Integer() {EdgA, EdgB})
                Next
                TriLst.Remove(TriIdx)
            Next
            For Each EdgPar As KeyValuePair(Of String, Integer()) In EdgCnt
                If EdgDup.Contains(EdgPar.Key) Then Continue For
                TriLst.Add(CounterClockwise(WrkX, WrkY, New Integer() {EdgPar.Value(0), EdgPar.Value(1), PntIdx}))
            Next
        Next
        For Each TriIdx As Integer() In TriLst
            If TriIdx.Any(Function(I) I >= PntCnt) Then Continue For
            RetLst.Add(3) : RetLst.AddRange(TriIdx)
        Next
        Return RetLst
    End Function

    Private Shared Function CounterClockwise(ByVal WrkX As List(Of Double), ByVal WrkY As List(Of Double), ByVal TriIdx As Integer()) As Integer()
        Dim CrsVal As Double = (WrkX(TriIdx(1)) - WrkX(TriIdx(0))) * (WrkY(TriIdx(2)) - WrkY(TriIdx(0))) -
                               (WrkY(TriIdx(1)) - WrkY(TriIdx(0))) * (WrkX(TriIdx(2)) - WrkX(TriIdx(0)))
        If CrsVal < 0 Then Return New Integer() {TriIdx(0), TriIdx(2), TriIdx(1)}
        Return TriIdx
    End Function

    '   True when the point lies inside the circle through the (counterclockwise) triangle's corners
    Private Shared Function InCircle(ByVal WrkX As List(Of Double), ByVal WrkY As List(Of Double), ByVal TriIdx As Integer(), ByVal PntX As Double, ByVal PntY As Double) As Boolean
        Dim AdX As Double = WrkX(TriIdx(0)) - PntX, AdY As Double = WrkY(TriIdx(0)) - PntY
        Dim BdX As Double = WrkX(TriIdx(1)) - PntX, BdY As Double = WrkY(TriIdx(1)) - PntY
        Dim CdX As Double = WrkX(TriIdx(2)) - PntX, CdY As Double = WrkY(TriIdx(2)) - PntY
        Dim DetVal As Double = (AdX * AdX + AdY * AdY) * (BdX * CdY - CdX * BdY) -
                               (BdX * BdX + BdY * BdY) * (AdX * CdY - CdX * AdY) +
                               (CdX * CdX + CdY * CdY) * (AdX * BdY - BdX * AdY)
        Return DetVal > 0
    End Function

End Class
