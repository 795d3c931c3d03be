' Polyline-style helpers over lists of vertices that carry a point and a bulge: area, length,
' closure and flatness tests, duplicate handling, arc flattening, scaling and reordering. Each
' routine works only on the list it is given, and no state is shared between them. PurgeDups and
' RemoveArcs hand the caller a new list through ByRef, while Scale and SetOrigin change the given
' list or its vertices in place. Arc geometry for bulged segments comes from ExtCurveX.
Imports Autodesk.AutoCAD.Geometry

Public Module Vertex3dList
  ''' <summary>
  ''' Straight-edge area sums (x2 - x1)(y2 + y1)/2 over every edge, including the closing edge from
  ''' the last vertex back to the first. For example, the square (0,0),(1,0),(1,1),(0,1) sums to -1,
  ''' and the absolute value 1 is kept.
  ''' </summary>
  Public Function Area(VtxLst As List(Of Vertex3d)) As Double
    Dim Rtn As Double = 0
    For I As Integer = 0 To VtxLst.Count - 1
      Dim NxtIdx = CUInt(IIf(I < VtxLst.Count - 1, I + 1, 0))
      Dim NxtVtx = VtxLst(NxtIdx)
      Dim Sum = (NxtVtx.Point.X - VtxLst(I).Point.X) * (NxtVtx.Point.Y + VtxLst(I).Point.Y) * 0.5
      Rtn += Sum
    Next
    Rtn = Math.Abs(Rtn)
    'add the segment area of arcs.
    Dim Clkws = SupExtPoint3d.Clockwise(Vertex3dList.Points(VtxLst))
    ' Bulged segments adjust the area only when ExtCurveX reports CrvSol. SegAre is added or
    ' subtracted according to the bulge sign combined with the winding reported by Clockwise.
    For I As Integer = 0 To VtxLst.Count - 1
      Dim NxtIdx = CUInt(IIf(I < VtxLst.Count - 1, I + 1, 0))
      If VtxLst(I).Bulge <> 0 Then
        Using Arc As New ExtCurveX("BC", VtxLst(I).Bulge, SupExtMath.Distance(VtxLst(I).Point, VtxLst(NxtIdx).Point, False))
          If Arc.CrvSol Then
            If VtxLst(I).Bulge < 0 Then
              Rtn += IIf(Clkws, Arc.SegAre, -Arc.SegAre)
            Else
              Rtn += IIf(Clkws, -Arc.SegAre, Arc.SegAre)
            End If
          End If
        End Using
      End If
    Next
    Return Rtn
  End Function
  Public Function Clone(VtxLst As List(Of Vertex3d)) As List(Of Vertex3d)
    Dim Rtn As New List(Of Vertex3d)
    For Each Vtx In VtxLst
      Rtn.Add(New Vertex3d(Vtx.Point, Vtx.Bulge))
    Next
    Return Rtn
  End Function
  ''' <summary>
  ''' Compares the last point against the first within a tolerance; like IsClosed, it throws on an
  ''' empty list.
  ''' </summary>
  Public Function ClosesBad(VtxLst As List(Of Vertex3d)) As Boolean
    Return SupExtMath.PntEqual(VtxLst(VtxLst.Count - 1).Point, VtxLst(0).Point, True, 0.00000001)
  End Function
  Public Function Elevations(VtxLst As List(Of Vertex3d)) As List(Of Double)
    Dim Rtn As New List(Of Double)
    For Each Vtx In VtxLst
      Rtn.Add(Vtx.Point.Z)
    Next
    Return Rtn
  End Function
  Public Function HasBulges(VtxLst As List(Of Vertex3d)) As Boolean
    Dim Rtn As Boolean = False
    For Each Vtx In VtxLst
      If Vtx.Bulge <> 0 Then
        Rtn = True
        Exit For
      End If
    Next
    Return Rtn
  End Function
  ''' <summary>
  ''' Uses exact Point3d equality as the dictionary key, so a repeated point anywhere in the list
  ''' counts, not only a neighbour. Lists of zero or one vertex return False.
  ''' </summary>
  Public Function HasDuplicates(VtxLst As List(Of Vertex3d)) As Boolean
    Dim Rtn As Boolean = False
    If VtxLst.Count > 1 Then
      Dim Dic As New Dictionary(Of Point3d, Double)
      For Each Vtx In VtxLst
        If Not Dic.ContainsKey(Vtx.Point) Then
          Dic.Add(Vtx.Point, Vtx.Bulge)
        Else
          Rtn = True
          Exit For
        End If
      Next
    End If
    Return Rtn
  End Function
  ''' <summary>
  ''' Matches on X and Y rounded to AppSupport.AppPntDec places and ignores Z. Returns the first
  ''' match, or -1 if there is none.
  ''' </summary>
  Public Function IndexOf(VtxLst As List(Of Vertex3d), FndPnt As Point3d) As Integer
    Dim Rtn As Integer = -1
    For I = 0 To VtxLst.Count - 1
      Dim ThsVtx = VtxLst(I)
      Dim ThsPnt = ThsVtx.Point
      Dim ThsX = DotNetSupp.GenDouble.RoundTo(ThsPnt.X, AppSupport.AppPntDec)
      If ThsX.Equals(DotNetSupp.GenDouble.RoundTo(FndPnt.X, AppSupport.AppPntDec)) Then
        Dim ThsY = DotNetSupp.GenDouble.RoundTo(ThsVtx.Point.Y, AppSupport.AppPntDec)
        If ThsY.Equals(DotNetSupp.GenDouble.RoundTo(FndPnt.Y, AppSupport.AppPntDec)) Then
          Rtn = I
          Exit For
        End If
      End If
    Next
    Return Rtn
  End Function
  ''' <summary>
  ''' Uses exact equality, unlike ClosesBad's tolerance; an empty list throws on the index.
  ''' </summary>
  Public Function IsClosed(VtxLst As List(Of Vertex3d)) As Boolean
    Return VtxLst(VtxLst.Count - 1).Point.Equals(VtxLst(0).Point)
  End Function
  Public Function IsFlat(VtxLst As List(Of Vertex3d)) As Boolean
    Dim Rtn As Boolean = True
    If VtxLst.Count > 1 Then
      Dim ThsElv = VtxLst(0).Point.Z
      For Each Vtx In VtxLst
        Dim ThsZ = Vtx.Point.Z
        If Math.Abs(ThsZ - ThsElv) > 0 Then
          Rtn = False
          Exit For
        End If
      Next
    End If
    Return Rtn
  End Function
  ''' <summary>
  ''' Sums the open segments only, with no closing edge. For a bulge b the included angle is
  ''' 4·atan|b| and the radius is chord/(2·sin(2·atan|b|)); for example, bulge 1 on a chord of 2
  ''' gives angle π and radius 1, so the length is π.
  ''' </summary>
  Public Function Length(VtxLst As List(Of Vertex3d)) As Double
    Dim Rtn As Double = 0
    For I As Integer = 0 To VtxLst.Count - 2
      Dim Sheet = SupExtMath.Distance(VtxLst(I).Point, VtxLst(I + 1).Point, False)
      If VtxLst(I).Bulge = 0 Then
        Rtn += Sheet
      Else
        Dim Angle = Math.Atan(Math.Abs(VtxLst(I).Bulge)) * 4
        Dim Radius = Math.Abs(Sheet / 2 / Math.Sin(Math.Atan(Math.Abs(VtxLst(I).Bulge)) * 2))
        Rtn += Angle * Radius
      End If
    Next
    Return Rtn
  End Function
  Public Function Points(VtxLst As List(Of Vertex3d)) As List(Of Point3d)
    Dim Rtn As New List(Of Point3d)
    For Each Vtx In VtxLst
      Rtn.Add(Vtx.Point)
    Next
    Return Rtn
  End Function
  ''' <summary>
  ''' Drops only consecutive equal vertices, keeping the first of each run, and points the caller's
  ''' variable at a new list.
  ''' </summary>
  Public Sub PurgeDups(ByRef VtxLst As List(Of Vertex3d))
    If VtxLst.Count > 1 Then
      Dim New3dList As New List(Of Vertex3d)(New Vertex3d() {VtxLst(0)})
      For I = 1 To VtxLst.Count - 1
        If Not VtxLst(I).Equals(New3dList(New3dList.Count - 1)) Then New3dList.Add(VtxLst(I))
      Next
      VtxLst = New3dList
    End If
  End Sub
  ''' <summary>
  ''' Replaces each bulged segment with its start point plus the points ExtCircularArc.Points
  ''' returns for that arc at MidOrd. A straight segment adds its start point only if that point is
  ''' not already anywhere in the list. The last vertex is always appended, and an empty input
  ''' throws at that step.
  ''' </summary>
  Public Sub RemoveArcs(ByRef VtxLst As List(Of Vertex3d),
                        MidOrd As Double)
    Dim Pnt3ds As New List(Of Point3d)
    For I = 0 To VtxLst.Count - 2
      If VtxLst(I).Bulge <> 0 Then
        Dim ThsPnt As Point3d = VtxLst(I + 0).Point
        Dim NxtPnt = VtxLst(I + 1).Point
        If Pnt3ds.Count = 0 OrElse Not Pnt3ds(Pnt3ds.Count - 1).Equals(ThsPnt) Then Pnt3ds.Add(ThsPnt)
        Using Arc As New ExtCurveX(ThsPnt, NxtPnt, VtxLst(I).Bulge)
          Using ARc3d = New CircularArc3d(Arc.BegPnt, Arc.ArcMid, Arc.EndPnt)
            For Each Pnt In ExtCircularArc.Points(ARc3d, MidOrd)
              Pnt3ds.Add(Pnt)
            Next
          End Using    'arc
        End Using    'arc
        If Not Pnt3ds.Contains(NxtPnt) Then Pnt3ds.Add(NxtPnt)
      Else
        If Not Pnt3ds.Contains(VtxLst(I).Point) Then Pnt3ds.Add(VtxLst(I).Point)
      End If
    Next
    Pnt3ds.Add(VtxLst(VtxLst.Count - 1).Point)
    VtxLst = New List(Of Vertex3d)
    For Each Pnt In Pnt3ds
      VtxLst.Add(New Vertex3d(Pnt))
    Next
  End Sub
  ''' <summary>
  ''' Moves each vertex point in place along its azimuth from BasPnt to SclFac times its horizontal
  ''' distance; bulges are left unchanged.
  ''' </summary>
  Public Sub Scale(ByRef VtxLst As List(Of Vertex3d),
                   BasPnt As Point3d,
                   SclFac As Double)
    For I = 0 To VtxLst.Count - 1
      Dim ThsVtx = VtxLst(I)
      Dim Azimuth = SupExtMath.Azimuth(BasPnt, ThsVtx.Point)
      Dim HDist = SupExtMath.Distance(BasPnt, ThsVtx.Point, False)
      Dim NewDst = HDist * SclFac
      Dim SclPnt = SupExtMath.PntPolar(BasPnt, Azimuth, NewDst, Double.MinValue)
      VtxLst(I).Point = SclPnt
    Next
  End Sub
  ''' <summary>
  ''' Rotates the list so the vertex matching OrgPnt at six decimals comes first, keeping the cyclic
  ''' order; for example, A,B,C,D with origin C becomes C,D,A,B. If no vertex matches, the list is
  ''' left unchanged.
  ''' </summary>
  Public Sub SetOrigin(ByRef VtxLst As List(Of Vertex3d),
                       OrgPnt As Point3d)
    Dim OrgIdx As Integer = -1
    For I = 0 To VtxLst.Count - 1
      Dim ThsVtx = VtxLst(I)
      If SupExtPoint3d.Rounded(ThsVtx.Point, 6).Equals(SupExtPoint3d.Rounded(OrgPnt, 6)) Then
        OrgIdx = I
        Exit For
      End If
    Next
    If OrgIdx > -1 Then
      Dim NewVtxs As New List(Of Vertex3d)
      For I = OrgIdx To VtxLst.Count - 1
        NewVtxs.Add(VtxLst(I))
      Next
      For I = 0 To OrgIdx - 1
        NewVtxs.Add(VtxLst(I))
      Next
      VtxLst.Clear()
      VtxLst.AddRange(NewVtxs)
    End If
  End Sub
  Public Function ToCollection(VtxLst As List(Of Vertex3d)) As Point3dCollection
    Dim Rtn As New Point3dCollection
    For Each Vtx In VtxLst
      Rtn.Add(Vtx.Point)
    Next
    Return Rtn
  End Function
End Module
