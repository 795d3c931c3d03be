Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Delaunay triangulation in plan (X and Y; Z rides along) and the cut and fill results that the
''' surface volume tools return.
''' </summary>
Public NotInheritable Class Triangulation

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Cut and fill between a base and a compare surface. Areas are plan areas except PriAre and
    ''' SecAre (surface areas); a positive difference (compare above base) is fill. ValRes is True
    ''' once a computation has run.
    ''' </summary>
    Public Structure VolResults
        Dim CutAre As Double
        Dim CutVol As Double
        Dim FilAre As Double
        Dim FilVol As Double
        Dim FltAre As Double
        Dim NonAre As Double
        Dim PriAre As Double
        Dim SecAre As Double
        Dim TotAre As Double
        Dim ValRes As Boolean
    End Structure

    ''' <summary>
    ''' Centre (XcVal, YcVal) and squared radius (RsqVal) of the circle through three points in plan.
    ''' Returns False for collinear points; the centre is then their centroid and RsqVal 0, so no
    ''' point tests inside that circle.
    ''' </summary>
    Public Shared Function CircumCircle(ByVal Pt1 As Point3d, ByVal Pt2 As Point3d, ByVal Pt3 As Point3d,
                                 ByRef XcVal As Double, ByRef YcVal As Double, ByRef RsqVal As Double) As Boolean
        ' Worked relative to the first point, which keeps the products small for map coordinates.
        Dim Bx As Double = Pt2.X - Pt1.X, By As Double = Pt2.Y - Pt1.Y
        Dim Cx As Double = Pt3.X - Pt1.X, Cy As Double = Pt3.Y - Pt1.Y
        Dim DetVal As Double = 2.0 * (Bx * Cy - By * Cx)
        Dim SizVal As Double = Math.Max(Math.Abs(Bx) + Math.Abs(By), Math.Abs(Cx) + Math.Abs(Cy))
        If SizVal = 0.0 OrElse Math.Abs(DetVal) <= 1.0E-12 * SizVal * SizVal Then
            XcVal = (Pt1.X + Pt2.X + Pt3.X) / 3.0
            YcVal = (Pt1.Y + Pt2.Y + Pt3.Y) / 3.0
            RsqVal = 0.0
            Return False
        End If
        Dim BsqVal As Double = Bx * Bx + By * By
        Dim CsqVal As Double = Cx * Cx + Cy * Cy
        Dim Ux As Double = (Cy * BsqVal - By * CsqVal) / DetVal
        Dim Uy As Double = (Bx * CsqVal - Cx * BsqVal) / DetVal
        XcVal = Pt1.X + Ux
        YcVal = Pt1.Y + Uy
        RsqVal = Ux * Ux + Uy * Uy
        Return True
    End Function

    ''' <summary>
    ''' Delaunay triangles of the points (Bowyer-Watson). Each triangle keeps the points' elevations,
    ''' carries the indices of its corners in PntLst and runs counter-clockwise. Points repeating an
    ''' earlier one in plan are skipped. With ClpBnd the points, in their order, are the boundary of
    ''' a closed figure (a pad outline) and only the triangles inside it are returned.
    ''' </summary>
    Public Shared Function Triangulate(ByVal PntLst As List(Of Point3d), ByVal ClpBnd As Boolean) As List(Of Triangle)

        Dim RetLst As New List(Of Triangle)
        If PntLst Is Nothing OrElse PntLst.Count < 3 Then Return RetLst

        ' Plan coordinates relative to the extents' lower left, indexed as PntLst.
        Dim MinX As Double = Double.MaxValue, MinY As Double = Double.MaxValue
        Dim MaxX As Double = Double.MinValue, MaxY As Double = Double.MinValue
        For Each Pnt As Point3d In PntLst
            MinX = Math.Min(MinX, Pnt.X) : MinY = Math.Min(MinY, Pnt.Y)
            MaxX = Math.Max(MaxX, Pnt.X) : MaxY = Math.Max(MaxY, Pnt.Y)
        Next
        Dim NumPnt As Integer = PntLst.Count
        Dim PnX(NumPnt + 2) As Double
        Dim PnY(NumPnt + 2) As Double
        For Idx As Integer = 0 To NumPnt - 1
            PnX(Idx) = PntLst(Idx).X - MinX
            PnY(Idx) = PntLst(Idx).Y - MinY
        Next

        ' Super triangle around all points; its corners take the indices after the real points.
        Dim SpnVal As Double = Math.Max(Math.Max(MaxX - MinX, MaxY - MinY), 1.0)
        Dim MidX As Double = (MaxX - MinX) / 2.0, MidY As Double = (MaxY - MinY) / 2.0
        PnX(NumPnt) = MidX - 20.0 * SpnVal : PnY(NumPnt) = MidY - 10.0 * SpnVal
        PnX(NumPnt + 1) = MidX + 20.0 * SpnVal : PnY(NumPnt + 1) = MidY - 10.0 * SpnVal
        PnX(NumPnt + 2) = MidX : PnY(NumPnt + 2) = MidY + 20.0 * SpnVal

        Dim TriLst As New List(Of Integer())        ' corner indices
        Dim CirLst As New List(Of Double())         ' circumcircle x, y, squared radius
        AddTriangle(TriLst, CirLst, PnX, PnY, NumPnt, NumPnt + 1, NumPnt + 2)

        Dim SeenPt As New HashSet(Of String)
        For Idx As Integer = 0 To NumPnt - 1
            ' Repeated plan locations would give zero-area triangles.
            If Not SeenPt.Add(PnX(Idx).ToString("R") & "," & PnY(Idx).ToString("R")) Then Continue For

            ' Triangles whose circumcircle holds the point form the cavity; its rim edges are those
            ' not shared by two cavity triangles.
            Dim EdgCnt As New Dictionary(Of Long, Integer)
            Dim EdgOrd As New List(Of Integer())
            For TriIdx As Integer = TriLst.Count - 1 To 0 Step -1
                Dim Cir As Double() = CirLst(TriIdx)
                Dim Dx As Double = Cir(0) - PnX(Idx), Dy As Double = Cir(1) - PnY(Idx)
                If Dx * Dx + Dy * Dy < Cir(2) Then
                    Dim Tri As Integer() = TriLst(TriIdx)
                    For Side As Integer = 0 To 2
                        Dim EdA As Integer = Tri(Side), EdB As Integer = Tri((Side + 1) Mod 3)
                        Dim EdKey As Long = CLng(Math.Min(EdA, EdB)) * (NumPnt + 3) + Math.Max(EdA, EdB)
                        If EdgCnt.ContainsKey(EdKey) Then
                            EdgCnt(EdKey) += 1
                        Else
                            EdgCnt.Add(EdKey, 1)
                            EdgOrd.Add(New Integer() {EdA, EdB})
                        End If
                    Next
                    TriLst.RemoveAt(TriIdx)
                    CirLst.RemoveAt(TriIdx)
                End If
            Next
            For Each Edg As Integer() In EdgOrd
                Dim EdKey As Long = CLng(Math.Min(Edg(0), Edg(1))) * (NumPnt + 3) + Math.Max(Edg(0), Edg(1))
                If EdgCnt(EdKey) = 1 Then AddTriangle(TriLst, CirLst, PnX, PnY, Edg(0), Edg(1), Idx)
            Next
        Next

        ' Drop the triangles on the super triangle's corners and any without area.
        For Each Tri As Integer() In TriLst
            If Tri(0) >= NumPnt OrElse Tri(1) >= NumPnt OrElse Tri(2) >= NumPnt Then Continue For
            Dim AreVal As Double = (PnX(Tri(1)) - PnX(Tri(0))) * (PnY(Tri(2)) - PnY(Tri(0))) -
                                   (PnX(Tri(2)) - PnX(Tri(0))) * (PnY(Tri(1)) - PnY(Tri(0)))
            If Math.Abs(AreVal) <= 1.0E-12 * SpnVal * SpnVal Then Continue For
            If ClpBnd Then
                Dim CtrX As Double = (PnX(Tri(0)) + PnX(Tri(1)) + PnX(Tri(2))) / 3.0
                Dim CtrY As Double = (PnY(Tri(0)) + PnY(Tri(1)) + PnY(Tri(2))) / 3.0
                If Not InsideFigure(PnX, PnY, NumPnt, CtrX, CtrY) Then Continue For
            End If
            RetLst.Add(New Triangle(PntLst(Tri(0)), PntLst(Tri(1)), PntLst(Tri(2)), Tri(0), Tri(1), Tri(2)))
        Next

        Return RetLst

    End Function

    ''' <summary>
    ''' Adds the triangle counter-clockwise with its circumcircle.
    ''' </summary>
    Private Shared Sub AddTriangle(ByVal TriLst As List(Of Integer()), ByVal CirLst As List(Of Double()),
                            ByVal PnX() As Double, ByVal PnY() As Double,
                            ByVal IdA As Integer, ByVal IdB As Integer, ByVal IdC As Integer)
        Dim AreVal As Double = (PnX(IdB) - PnX(IdA)) * (PnY(IdC) - PnY(IdA)) - (PnX(IdC) - PnX(IdA)) * (PnY(IdB) - PnY(IdA))
        If AreVal < 0 Then
            Dim TmpIdx As Integer = IdB : IdB = IdC : IdC = TmpIdx
        End If
        Dim XcVal, YcVal, RsqVal As Double
        CircumCircle(New Point3d(PnX(IdA), PnY(IdA), 0), New Point3d(PnX(IdB), PnY(IdB), 0),
                     New Point3d(PnX(IdC), PnY(IdC), 0), XcVal, YcVal, RsqVal)
        TriLst.Add(New Integer() {IdA, IdB, IdC})
        CirLst.Add(New Double() {XcVal, YcVal, RsqVal})
    End Sub

    ''' <summary>
    ''' Even-odd test of a plan location against the closed figure through the first NumPnt points.
    ''' </summary>
    Private Shared Function InsideFigure(ByVal PnX() As Double, ByVal PnY() As Double, ByVal NumPnt As Integer,
                                  ByVal TstX As Double, ByVal TstY As Double) As Boolean
        Dim InsFlg As Boolean = False
        Dim PrvIdx As Integer = NumPnt - 1
        For CurIdx As Integer = 0 To NumPnt - 1
            If (PnY(CurIdx) > TstY) <> (PnY(PrvIdx) > TstY) Then
                Dim CrsX As Double = PnX(CurIdx) + (TstY - PnY(CurIdx)) * (PnX(PrvIdx) - PnX(CurIdx)) / (PnY(PrvIdx) - PnY(CurIdx))
                If TstX < CrsX Then InsFlg = Not InsFlg
            End If
            PrvIdx = CurIdx
        Next
        Return InsFlg
    End Function

End Class
