Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

''' <summary>
''' Class used to build a Triangle list from a rectangle
''' </summary>
Public Class PadBuilder

  'Pad design settings
  Public AngSpc As Double = 10
  ''' <summary>
  ''' Scales VecLen into the vertical rise of a cut vector in ProjectVectors. With VecLen 50 and
  ''' CutFac 2, the end point is raised 100.
  ''' </summary>
  Public CutFac As Double = 1
  ''' <summary>
  ''' Scales VecLen into the vertical drop of a fill vector in ProjectVectors, mirroring CutFac.
  ''' </summary>
  Public FilFac As Double = 1
  ''' <summary>
  ''' Target spacing of the perpendicular vectors along each pad edge.
  ''' </summary>
  Public LinSpc As Double = 5
  Public SurNam As String = ""
  ''' <summary>
  ''' Horizontal length of every fan and edge vector before projection.
  ''' </summary>
  Public VecLen As Double = 50

#Region "Private Class Level Fields"

  'List of 3D face segments used to build triangle list
  Private OrgLst As List(Of Segment)

  'List of 3D face segments projected to design surface
  Private PrjLst As List(Of Segment)

  'List of padpoints
  Private BndPts As List(Of Point3d)
  Private PadPts As List(Of Point3d)

  'List of planar ground and final triangles
  Private GrdLst As List(Of Triangle)
  Private FinLst As List(Of Triangle)

#End Region

#Region "Public Methods"

  ''' <summary>
  ''' Initializes the object
  ''' </summary>
  Public Sub New()

    OrgLst = New List(Of Segment)
    PrjLst = New List(Of Segment)
    BndPts = New List(Of Point3d)
    PadPts = New List(Of Point3d)

    GrdLst = New List(Of Triangle)
    FinLst = New List(Of Triangle)

  End Sub

  ''' <summary>
  ''' Must run after ProjectVectors, because the boundary is the chain of projected end points in
  ''' PrjLst order.
  ''' </summary>
  Public Sub BuildBoundary()

    'Initialize
    BndPts.Clear()

    'Iterate projected edges
    Dim UseSeg As Segment
    For Each UseSeg In PrjLst

      'Store boundary points
      BndPts.Add(UseSeg.EndPnt)

    Next

  End Sub
  ''' <summary>
  ''' Appends to OrgLst without clearing it, so Initialize or MovePadBase must run first or vectors
  ''' pile up from earlier positions.
  ''' </summary>
  Public Sub BuildVectors()

    'Initialize
    Dim MinInd As Integer = 0

    'Iterate pad points
    Dim PntInd As Integer
    For PntInd = MinInd To PadPts.Count - 1

      'Set point
      Dim MidPnt As Point3d = PadPts(PntInd)

      'Set closest point
      Dim MinInd2 As Integer = IIf(PntInd = 0, PadPts.Count - 1, PntInd - 1)
      Dim MinPnt As Point3d = PadPts(MinInd2)

      'Set furtherest point
      Dim MaxInd As Integer = IIf(PntInd < PadPts.Count - 1, PntInd + 1, 0)
      Dim MaxPnt As Point3d = PadPts(MaxInd)

      'Get point azimuths
      Dim PadAzm As Double = SupExtMath.Azimuth(MidPnt, MinPnt)
      Dim NxtAzm As Double = SupExtMath.Azimuth(MidPnt, MaxPnt)

      'Calculate "fan" azimuths
      Dim BegAzm As Double = PadAzm + 90
      Dim EndAzm As Double = NxtAzm + 270

      'Calculate "fan" points
      Dim BegPnt As Point3d = SupExtMath.PntPolar(MidPnt, BegAzm, VecLen, Double.MinValue)
      Dim EndPnt As Point3d = SupExtMath.PntPolar(MidPnt, EndAzm, VecLen, Double.MinValue)

      '...Create angle vectors

      'Calculate count and angle
      Dim MinAng As Double = SupExtMath.Angle3P(MidPnt, BegPnt, EndPnt, True)
      ' The implicit Integer conversion rounds. With a 90 corner and AngSpc 10, VecCnt is 9 and
      ' AngInc 10, and the loop yields offsets 10 to 80, which is 8 vectors.
      Dim VecCnt As Integer = MinAng / AngSpc
      Dim AngInc As Double = MinAng / VecCnt

      'Setup "fan" vectors
      Dim SegCurPnt As Point3d
      Dim VecLst As List(Of Segment) = New List(Of Segment)
      Dim VecSeg As Segment
      Dim VecAng As Double
      For VecAng = BegAzm + AngInc To BegAzm + MinAng - AngInc * 0.5 Step AngInc
        SegCurPnt = SupExtMath.PntPolar(MidPnt, VecAng, VecLen, Double.MinValue)
        VecSeg = New Segment
        VecSeg.BegPnt = MidPnt
        VecSeg.EndPnt = SegCurPnt
        VecLst.Add(VecSeg)
      Next

      'Initialize
      Dim SegFnd As Boolean = False

      'Iterate 
      For Each VecSeg In VecLst

        'If end point is within pad area exit
        If SupExtPoint3d.Encloses(PadPts, VecSeg.EndPnt) Then
          SegFnd = True
          Exit For
        End If

      Next

      'Add project list
      If Not SegFnd Then

        'Iterate 
        For Each VecSeg In VecLst
          OrgLst.Add(VecSeg)
        Next

      End If

      '...Create linear vectors

      'Initialize based on pad points
      Dim FanAzm As Double

      'Calculate count and segment
      FanAzm = 0
      Dim FanDis As Double = SupExtMath.Distance(MidPnt, MaxPnt, False)
      ' This count is rounded too, and the loop runs 0 To LinCnt inclusive. A 23 long edge with
      ' LinSpc 5 gives LinCnt 5, FanInc 4.6 and 6 vectors, one at each end.
      Dim LinCnt As Integer = FanDis / LinSpc
      Dim FanInc As Double = FanDis / LinCnt

      'Setup linear vectors
      Dim LinSeg As Segment
      For MidInd As Integer = 0 To LinCnt
        LinSeg = New Segment
        LinSeg.BegPnt = SupExtMath.PntPolar(MidPnt, NxtAzm, FanAzm, Double.MinValue)
        LinSeg.EndPnt = SupExtMath.PntPolar(LinSeg.BegPnt, NxtAzm + 270, VecLen, Double.MinValue)
        OrgLst.Add(LinSeg)
        FanAzm += FanInc
      Next

    Next

    '...Remove overlapping segments

    'Initialize
    Dim TmpOvrLap As New Segment
    Dim ColOvrLap As New List(Of Segment)
    Dim DicOvrLap As New Dictionary(Of Integer, Segment)

    'Iterate original segment list
    Dim OrgInd As Integer
    ' A begin point shared by exactly two segments is a corner without a fan, where the end
    ' vectors of two adjacent edges meet. The pair is collapsed toward one vector ending halfway
    ' between their ends.
    For OrgInd = 0 To OrgLst.Count - 1


      'Get original segment
      Dim OrgCnt As Integer = 1
      Dim OrgSeg As Segment = OrgLst(OrgInd)

      'Iterate original segment list
      Dim OrgSgt As Segment
      For Each OrgSgt In OrgLst

        'Exclude matching segments
        If OrgSeg.Equals(OrgSgt) Then
          Continue For
        End If

        'If beginning points match
        If OrgSgt.BegPnt.Equals(OrgSeg.BegPnt) Then
          TmpOvrLap = OrgSgt
          OrgCnt += 1
        End If

      Next

      'One overlapping segment found, handled once per pair
      If OrgCnt = 2 AndAlso Not ColOvrLap.Contains(OrgSeg) Then

        '...Build replacement segment

        'Half way to overlapping points
        Dim MidPnt As Point3d = SupExtPoint3d.HalfWayTo(OrgSeg.EndPnt, TmpOvrLap.EndPnt)

        'Set replacement segment
        Dim RepSeg As New Segment(OrgSeg.BegPnt, MidPnt)
        DicOvrLap.Add(OrgInd, RepSeg)
        ColOvrLap.Add(TmpOvrLap)

      End If

    Next

    'Store replacement segments
    Dim DicUseVec As KeyValuePair(Of Integer, Segment)
    ' Replacements are applied by index before any Remove, because removing shifts the indexes
    ' stored in DicOvrLap.
    For Each DicUseVec In DicOvrLap
      OrgLst(DicUseVec.Key) = DicUseVec.Value
    Next

    'Remove overlapping segments
    For Each UseVec As Segment In ColOvrLap
      OrgLst.Remove(UseVec)
    Next

  End Sub
  Public Function CalcVolumes() As Dictionary(Of String, String)

    'Initialize
    Dim RepDic As New Dictionary(Of String, String)
    ' This is a copy of PrjLst, so the closing segment added below stays out of PrjLst.
    Dim OrgLst As List(Of Segment) = New List(Of Segment)(GetVectors())

    'Check for crossing segments
    If SegmentList.HasIntersects(OrgLst) Then
      Return RepDic
    End If

    'Start transaction
    Using ActTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

      'Convert to polyline
      Dim UsePll As Curve = TryCast(SupExtPoint3d.ToPolyline(PadPts), Curve)

      'Project points to surface
      Dim PadLst As List(Of Point3d) = New List(Of Point3d)
      For Each UseSeg As Segment In OrgLst

        'Set elevation
        Dim UsePnt As Point3d = UseSeg.BegPnt
        SupExtPoint3d.SetElevAbsolute(UsePnt, SupExtCurve.ElevationAtPoint(UsePll, UsePnt))

        'Add point to list
        SupExtPoint3d.CheckAdd(PadLst, UsePnt)

      Next

      'Triangulate
      GrdLst.Clear()
      ' Pad interior triangles. Each FinLst add below is matched by one GrdLst add in the same
      ' order, keeping the finish and ground lists index-aligned.
      FinLst = Triangulation.Triangulate(PadLst, True)

      'Iterate triangles
      For Each UseTri As Triangle In FinLst

        'Ground triangle
        Dim NewTri As Triangle = UseTri.Clone
        NewTri.PointA = New Point3d(NewTri.PointA.X, NewTri.PointA.Y, Surfaces.ElevAtPoint(UseTri.PointA, SurNam))
        NewTri.PointB = New Point3d(NewTri.PointB.X, NewTri.PointB.Y, Surfaces.ElevAtPoint(UseTri.PointB, SurNam))
        NewTri.PointC = New Point3d(NewTri.PointC.X, NewTri.PointC.Y, Surfaces.ElevAtPoint(UseTri.PointC, SurNam))

        'Add triangle
        GrdLst.Add(NewTri)

      Next

      '...Create perimeter triangles

      'Complete list
      OrgLst.Add(OrgLst(0))

      'Initialize
      Dim BegSeg As Segment = OrgLst(0)

      'Setup perimeter triangles
      For SegInd As Integer = 1 To OrgLst.Count - 1

        'Initialize
        Dim CurSeg As Segment = OrgLst(SegInd)

        'Store triangle 1
        Dim OrgTri As Triangle
        ' Two vectors from the same pad point are a fan, so one triangle fills the gap. Only
        ' vertex A, the pad point, is moved to the surface, since the ends come from the surface
        ' projection.
        If CurSeg.BegPnt.IsEqualTo(BegSeg.BegPnt) Then
          OrgTri = New Triangle(CurSeg.BegPnt,
                                CurSeg.EndPnt,
                                BegSeg.EndPnt, 0)

          'Add to list
          FinLst.Add(OrgTri)

          Dim Gnd01 As Triangle = OrgTri.Clone
          Gnd01.PointA = New Point3d(Gnd01.PointA.X, Gnd01.PointA.Y, Surfaces.ElevAtPoint(OrgTri.PointA, SurNam))
          GrdLst.Add(Gnd01)
        Else

          '...Build triangles

          Dim OrgTr0 As Triangle = New Triangle(BegSeg.BegPnt,
                                                BegSeg.EndPnt,
                                                CurSeg.EndPnt, 0)
          Dim Gnd00 As Triangle = OrgTr0.Clone
          Gnd00.PointA = New Point3d(Gnd00.PointA.X, Gnd00.PointA.Y, Surfaces.ElevAtPoint(BegSeg.BegPnt, SurNam))

          Dim OrgTr1 As Triangle = New Triangle(BegSeg.BegPnt,
                                                CurSeg.EndPnt,
                                                CurSeg.BegPnt, 0)
          Dim Gnd01 As Triangle = OrgTr1.Clone
          Gnd01.PointA = New Point3d(Gnd01.PointA.X, Gnd01.PointA.Y, Surfaces.ElevAtPoint(BegSeg.BegPnt, SurNam))
          Gnd01.PointC = New Point3d(Gnd01.PointC.X, Gnd01.PointC.Y, Surfaces.ElevAtPoint(CurSeg.BegPnt, SurNam))

          'Add triangles
          FinLst.Add(OrgTr0)
          FinLst.Add(OrgTr1)
          GrdLst.Add(Gnd00)
          GrdLst.Add(Gnd01)

        End If
        'Set new beginning segment
        BegSeg = CurSeg

      Next

      Dim VolRes As Triangulation.VolResults = TriangleList.Volumes(GrdLst, FinLst)

      'Add report
      RepDic.Add("CutVol", VolRes.CutVol.ToString("0.0"))
      RepDic.Add("FilVol", VolRes.FilVol.ToString("0.0"))
      RepDic.Add("CutAre", VolRes.CutAre.ToString("0.0"))
      RepDic.Add("FilAre", VolRes.FilAre.ToString("0.0"))
      RepDic.Add("FltAre", VolRes.FltAre.ToString("0.0"))
      RepDic.Add("PriAre", VolRes.PriAre.ToString("0.0"))
      RepDic.Add("SecAre", VolRes.SecAre.ToString("0.0"))

      '...Dispose
      ActTrn.Commit()

    End Using

    'Return
    Return RepDic

  End Function
  ''' <summary>
  ''' The first point is repeated so consecutive pairs draw a closed run. This needs at least one
  ''' boundary point.
  ''' </summary>
  Public Function GetBoundary() As List(Of Point3d)

    'Returns point list used to define boundary

    'Initialize
    Dim BndDrw As List(Of Point3d) = New List(Of Point3d)(BndPts)

    'Enclose runs
    BndDrw.Add(BndDrw(0))

    'Return boundary points
    Return BndDrw

  End Function
  Public Function GetFinishTri() As List(Of Triangle)

    ' Returns the live list, so caller changes alter the builder.
    Return FinLst

  End Function
  Public Function GetGroundTri() As List(Of Triangle)

    Return GrdLst

  End Function
  ''' <summary>
  ''' Returns a copy closed by repeating its first point, so it needs at least one pad point.
  ''' </summary>
  Public Function GetPadBase() As List(Of Point3d)

    'Returns unordered point list used to build cut/fill runs

    'Initialize
    Dim PadLst As New List(Of Point3d)(PadPts)

    'Enclose runs
    PadLst.Add(PadLst(0))

    Return PadLst

  End Function
  Public Function GetVectors() As List(Of Segment)

    ' Returns PrjLst itself, not a copy.
    Return PrjLst

  End Function
  ''' <summary>
  ''' Reverses the caller's list in place when it is not clockwise, so every outline has the same
  ''' winding and the +90 and +270 perpendiculars face a consistent side.
  ''' </summary>
  Public Sub Initialize(ByVal UsePts As List(Of Point3d))

    'Clear out object
    If Not SupExtPoint3d.Clockwise(UsePts) Then
      UsePts.Reverse()
    End If
    PadPts = SupExtPoint3d.Closed(UsePts, False, 0.00000001)
    OrgLst.Clear()
    PrjLst.Clear()

  End Sub
  ''' <summary>
  ''' Clears the vectors so the next BuildVectors starts from the moved outline.
  ''' </summary>
  Public Sub MovePadBase(ByVal OfsVec As Vector3d)

    For UseInd As Integer = 0 To PadPts.Count - 1
      PadPts(UseInd) = New Point3d(PadPts(UseInd).X + OfsVec.X,
                                   PadPts(UseInd).Y + OfsVec.Y,
                                   PadPts(UseInd).Z + OfsVec.Z)
    Next

    OrgLst.Clear()
    PrjLst.Clear()

  End Sub
  Public Sub ProjectVectors()

    'Initialize
    PrjLst.Clear()
    Dim TmpPnt As Point3d

    'Iterate original segments
    For Each OrgSeg As Segment In OrgLst

      'Intialize
      Dim OrgPnt As Point3d = OrgSeg.BegPnt
      Dim EndPnt As Point3d = OrgSeg.EndPnt
      Dim EndDep As Double = EndPnt.Z
      Dim TmpElv As Double = Surfaces.ElevAtPoint(OrgSeg.BegPnt, SurNam)

      'Execute
      If TmpElv > -32767 Then

        'Set end elevation
        If TmpElv > OrgSeg.BegPnt.Z Then
          EndDep += VecLen * CutFac    'Perpindicular cut
        Else
          EndDep -= VecLen * FilFac    'Perpindicular fill
        End If
        SupExtPoint3d.SetElevAbsolute(EndPnt, EndDep)

        'Project
        TmpPnt = Surfaces.Intersection(SurNam, OrgPnt, EndPnt)

        'Set new end point
        If Not TmpPnt.Equals(New Point3d) Then
          OrgSeg.EndPnt = TmpPnt
        End If

      End If

      'Store new projected segment
      PrjLst.Add(OrgSeg)

    Next

  End Sub

#End Region

End Class
