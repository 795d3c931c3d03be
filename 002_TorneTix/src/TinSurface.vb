' Holds a triangulated terrain surface for AutoCAD. It is stored as one point list plus triangles
' that each keep three indices into that list, with an edge list derived from the triangles.
' Points come from SetPoints, a grid, a file or an embedded record. Build then triangulates them,
' and ApplyBoundaries and ApplyBreakLines edit the triangles and point list in place and rebuild
' the edges. The query, contouring, drawing, volume and save members all read the same two lists,
' so any reordering of points must be matched by remapping every triangle index. An empty edge
' list stands for "not yet built", and GetEdges, GetBorder and SaveFile call SetEdges when they
' find it empty.
#Region " Imports "

#Region " System "
Imports System.ComponentModel
Imports System.IO
#End Region

#Region " AutoCad "
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
#End Region

#Region " TorneTix "
Imports TorneTix.Geometry
Imports TorneTix.GZCollections
Imports TorneTix.GZDatabase
#End Region

#Region " MapWorks "
Imports MapWorks.ComSurFileIO
#End Region

#Region " Support "
Imports TinSupport
Imports DotNetSupp
#End Region

#End Region


''' <summary>
''' The instance is mutable and hands out its live lists. Points, GetTriangleIds and GetEdges return
''' the internal lists themselves, so a caller that edits them changes the surface directly.
''' </summary>
Public Class TinSurface

    ' Declarations
    Private _BndLst As List(Of Point3d)
    ''' <summary>
    ''' Names the block definition, prefixes its layers and forms the embedded record key. LoadFile
    ''' sets it from the file name.
    ''' </summary>
    Private _CurNam As String
    Private _CurKey As String
    ''' <summary>
    ''' Stored as Object. The Description property, SetHeader and StatDict turn it into text.
    ''' </summary>
    Private _DesStr As Object
    Private _PrjCod As String
    Private _DatTim As Date
    Private _StoTim As Date
    Private _ExtBox As Extents3d
    ''' <summary>
    ''' Derived from _TriLst by SetEdges, with one entry per distinct vertex pair. An entry's Int
    ''' flag is True when two or more triangles share it. Build, ConvertGrid and a LoadFile without
    ''' edges leave it empty, so it is rebuilt on next use.
    ''' </summary>
    Private _EdgLst As List(Of TinEdge)
    ''' <summary>
    ''' Stored counts that StatDict reports only while the surface is not marked valid.
    ''' ApplyBoundaries and ApplyBreakLines refresh them; Build, ConvertGrid and LoadFile do not.
    ''' </summary>
    Private _TriCnt As UInteger
    Private _TriLst As List(Of TinTriangle)
    Private _PntCnt As UInteger
    Private _PntLst As List(Of Point3d)
    Private _RevNum As Integer
    Private _LnkFil As String
    ''' <summary>
    ''' Gates the echo and progress bar in Contours. The Delaunay progress bar in Build runs
    ''' whatever this holds.
    ''' </summary>
    Private _UsePrg As Boolean
    ''' <summary>
    ''' Set once triangles exist, by Build, ConvertGrid or LoadFile. While it is False, SaveFile and
    ''' SaveTin do nothing and StatDict falls back to the stored counts.
    ''' </summary>
    Private _ValSur As Boolean
    ''' <summary>
    ''' Gates the timing echoes in Build and is set through ShowPrompt.
    ''' </summary>
    Private _PmtStr As Boolean

    ''' <summary>
    ''' Trims the triangles with each boundary loop in turn, judging a triangle by whether its
    ''' centroid falls inside the loop. It then drops points that no remaining triangle uses and
    ''' remaps the indices. Each loop works on the result of the previous one, so the order of
    ''' BndLst matters where loops overlap. _ExtBox is left as it was.
    ''' </summary>
    Public Sub ApplyBoundaries(ByVal BndLst As List(Of KeyValuePair(Of Integer, List(Of Point3d))))

        If BndLst.Count > 0 Then

            For Each Bnd In BndLst

                ' Key 1 keeps what lies inside the loop by removing triangles whose centroid is
                ' outside it; key 2 removes what lies inside. Any other key removes nothing,
                ' though the point compaction below still runs.
                Dim BndTyp As Integer = Bnd.Key
                Dim BndLop As List(Of Point3d) = Bnd.Value
                ' A loop of two points or fewer cannot enclose anything, so it is skipped without
                ' touching the surface.
                If BndLop Is Nothing OrElse BndLop.Count <= 2 Then Continue For

                Dim PntInd As Boolean = False
                Dim TriPol As List(Of Point3d) = New List(Of Point3d)
                Dim TriLst As List(Of TinTriangle) = New List(Of TinTriangle)
                Dim TriBox As Extents3d = SupExtPoint3d.Extents(BndLop)

                ' Removals are collected first and applied after the scan, because removing from
                ' _TriLst while enumerating it would throw.
                For Each Tri In _TriLst

                    ' Setup Triangle Points
                    TriPol.Clear()
                    TriPol.Add(_PntLst(Tri.Id1))
                    TriPol.Add(_PntLst(Tri.Id2))
                    TriPol.Add(_PntLst(Tri.Id3))

                    ' Check Centroid
                    PntInd = SupExtMath.PntInPoly(SupExtPoint3d.Centroid(TriPol, SupExtPoint3d.CentroidMethod.Standard), TriBox, BndLop, False)

                    If BndTyp = 1 And Not PntInd Then
                        TriLst.Add(Tri)
                    ElseIf BndTyp = 2 And PntInd Then
                        TriLst.Add(Tri)
                    End If

                Next
                For Each Tri In TriLst
                    _TriLst.Remove(Tri)
                Next

                ' Create New Points List
                Dim PntIdx As List(Of Integer) = New List(Of Integer)
                For Each Tri In _TriLst
                    PntIdx.Add(Tri.Id1)
                    PntIdx.Add(Tri.Id2)
                    PntIdx.Add(Tri.Id3)
                Next
                ' After the purge PntIdx holds each referenced index once, so its count is the
                ' number of points still in use.
                GenInteger.PurgeDups(PntIdx, False)
                ' Compaction runs only when some point has become unreferenced. NewDic maps old
                ' index to new: with five points where only index 1 is unused, it becomes 0→0,
                ' 2→1, 3→2, 4→3, and the kept points keep their order.
                If PntIdx.Count < _PntLst.Count Then
                    Dim NewLst As List(Of Point3d) = New List(Of Point3d)
                    Dim NewDic As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
                    For Itm As Integer = 0 To _PntLst.Count - 1
                        If PntIdx.Contains(Itm) Then
                            NewDic.Add(Itm, NewLst.Count)
                            NewLst.Add(_PntLst(Itm))
                        End If
                    Next

                    ' Reset Point List
                    _PntLst.Clear()
                    _PntLst.AddRange(NewLst.ToArray)

                    ' Update Triangle List Point Indexes 
                    For Itm As Integer = 0 To _TriLst.Count - 1
                        ' Each triangle is read into a local, remapped through NewDic and written
                        ' back to its slot, so the list holds the new indices. Every lookup finds
                        ' its key, because NewDic was built from exactly the indices these
                        ' triangles use.
                        Dim TriIdx As TinTriangle = _TriLst(Itm)
                        TriIdx.Id1 = NewDic(TriIdx.Id1)
                        TriIdx.Id2 = NewDic(TriIdx.Id2)
                        TriIdx.Id3 = NewDic(TriIdx.Id3)
                        _TriLst(Itm) = TriIdx
                    Next
                End If
                ' Counts and edges are refreshed after every loop, because the next loop and the
                ' caller both read the edited lists.
                _PntCnt = _PntLst.Count
                _TriCnt = _TriLst.Count
                SetEdges()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Forces each break-line segment into the surface. Every triangle side the segment crosses
    ''' gets a new point at the crossing. Each triangle that gained points is replaced by a local
    ''' re-triangulation of its corners plus those points. Polylines come from
    ''' Surfaces.GetTaggedData with the break tag and optional layer filter, and each polyline's key
    ''' picks how new points get their elevation.
    ''' </summary>
    Public Sub ApplyBreakLines(ByVal OidLst As List(Of ObjectId), _
                               Optional ByVal LayNam As String = "")

        ' Retrieve Break Line Polygons
        Dim BrkPnt As List(Of KeyValuePair(Of Integer, List(Of Point3d))) = Surfaces.GetTaggedData(OidLst, "DSMW_BREAKTAG", LayNam)
        If BrkPnt.Count > 0 Then

            ' Define Surface Segments
            Dim BrkIgn As Integer = 0
            ' Surface edges are captured once before any insertion, so segments are compared
            ' against the original edges only. CurPnt is the live list returned by Points.
            Dim BrkSeg As List(Of Segment) = New List(Of Segment)
            Dim CurPnt As List(Of Point3d) = Points
            For Each Itm In GetEdges()
                BrkSeg.Add(New Segment(CurPnt(Itm.Id1), CurPnt(Itm.Id2)))
            Next

            For Each Bnd In BrkPnt

                ' Setup Points
                Dim BndPnt As List(Of Point3d) = Bnd.Value
                ' Walks consecutive vertex pairs, so an n-point polyline yields n-1 segments and a
                ' single point yields none.
                For Seg As Integer = 0 To BndPnt.Count - 2

                    ' Obtain Working Points
                    Dim BndBeg As Point3d = BndPnt(Seg + 0)
                    Dim BndEnd As Point3d = BndPnt(Seg + 1)

                    ' A segment that already matches a surface edge needs no splitting and is only
                    ' counted in BrkIgn for the closing message.
                    If Not SegmentList.Contains(BrkSeg, BndBeg, BndEnd) Then

                        Dim TriLst As List(Of TinTriangle) = New List(Of TinTriangle)
                        For Tri As Integer = 0 To _TriLst.Count - 1

                            ' Create Triangle Points
                            Dim TriPnt As List(Of Point3d) = New List(Of Point3d)
                            TriPnt.Add(_PntLst(_TriLst(Tri).Id1))
                            TriPnt.Add(_PntLst(_TriLst(Tri).Id2))
                            TriPnt.Add(_PntLst(_TriLst(Tri).Id3))

                            ' Triangle Segment Intersection
                            Dim IntPnt As Point3d
                            ' Tests the triangle's sides 0-1, 1-2 and 2-0 in turn. A return of 1
                            ' from PntIntDirDir is taken as a crossing, with IntPnt holding its
                            ' location.
                            For Itm As Integer = 0 To 2
                                Dim TrgNxt As Integer = IIf(Itm < 2, Itm + 1, 0)
                                If SupExtMath.PntIntDirDir(BndBeg, BndEnd, TriPnt(Itm), TriPnt(TrgNxt), IntPnt) = 1 Then

                                    ' Determine Break Line Tag Method
                                    Dim IntElv As Double
                                    ' Key 1 takes the elevation from the break line, so the
                                    ' surface is forced to the line's heights. Any other key
                                    ' interpolates along the triangle side, which keeps the
                                    ' surface's shape and only refines the mesh.
                                    If Bnd.Key = 1 Then
                                        IntElv = SupExtPoint3d.PntElevOnLine(BndBeg, BndEnd, IntPnt)
                                    Else
                                        IntElv = SupExtPoint3d.PntElevOnLine(TriPnt(Itm), TriPnt(TrgNxt), IntPnt)
                                    End If

                                    ' Update Point Elev, XY Point & Triangle Points
                                    SupExtPoint3d.SetElevAbsolute(IntPnt, IntElv)
                                    ' Both lookups match on the crossing's 2D position. A crossing
                                    ' already present, such as a side crossed from the
                                    ' neighbouring triangle or an existing vertex, is therefore
                                    ' not added twice.
                                    If SupExtPoint3d.IndexOf(_PntLst, SupExtPoint3d.To2D(IntPnt)) = -1 Then _PntLst.Add(IntPnt)
                                    If SupExtPoint3d.IndexOf(TriPnt, SupExtPoint3d.To2D(IntPnt)) = -1 Then TriPnt.Add(IntPnt)

                                End If
                            Next
                            ' More than three points means the segment crossed this triangle. With
                            ' no crossing, the Else branch copies the triangle unchanged.
                            If TriPnt.Count > 3 Then
                                Dim TinBrk As TinSurface = New TinSurface
                                ' The helper surface gets the corners plus crossings and
                                ' triangulates them with Build(True), which skips point purging.
                                ' Its prompts and progress are turned off, but the method chosen
                                ' by MapDefault.SurTinMth still applies.
                                TinBrk.ShowProgress = False : TinBrk.ShowPrompt(False) : TinBrk.SetPoints(TriPnt) : TinBrk.Build(True)
                                If TinBrk._TriLst.Count > 0 Then
                                    For Each Itm In TinBrk._TriLst
                                        Dim tp1 As Point3d = TinBrk._PntLst(Itm.Id1)
                                        Dim tp2 As Point3d = TinBrk._PntLst(Itm.Id2)
                                        Dim tp3 As Point3d = TinBrk._PntLst(Itm.Id3)
                                        Dim TriPln As List(Of Point3d) = New List(Of Point3d)
                                        TriPln.Add(tp1) : TriPln.Add(tp2) : TriPln.Add(tp3)
                                        ' Slivers with a plan area of 0.0001 or less are
                                        ' discarded, such as triangles formed by nearly collinear
                                        ' points along the break line.
                                        If Math.Abs(SupExtPoint3d.Area(TriPln)) > 0.0001 Then
                                            Dim NewTri As TinTriangle = New TinTriangle
                                            ' The helper's indices are local to it, so each corner
                                            ' is found again in the main list by 2D position. The
                                            ' crossings were added there above, so the lookup
                                            ' finds them.
                                            NewTri.Id1 = SupExtPoint3d.IndexOf(_PntLst, SupExtPoint3d.To2D(tp1))
                                            NewTri.Id2 = SupExtPoint3d.IndexOf(_PntLst, SupExtPoint3d.To2D(tp2))
                                            NewTri.Id3 = SupExtPoint3d.IndexOf(_PntLst, SupExtPoint3d.To2D(tp3))
                                            TriLst.Add(NewTri)
                                        End If
                                    Next
                                End If
                            Else
                                TriLst.Add(_TriLst(Tri))
                            End If
                        Next
                        ' The triangles are replaced after each break segment, so the next segment
                        ' is tested against the already split mesh.
                        _TriLst.Clear()
                        _TriLst.AddRange(TriLst.ToArray)
                        _PntCnt = _PntLst.Count
                        _TriCnt = _TriLst.Count
                        SetEdges()

                    Else
                        BrkIgn += 1
                    End If
                Next
            Next

            If BrkIgn > 0 Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of [" & BrkIgn & "] Break Segments Ignored !!!", True)
        End If
    End Sub
    ''' <summary>
    ''' Plan area enclosed by the chain from GetBorder. The absolute value removes the sign that
    ''' depends on the chain's winding.
    ''' </summary>
    Public ReadOnly Property Area2D() As Double
        Get
            Return Math.Abs(SupExtPoint3d.Area(GetBorder))
        End Get
    End Property
    ''' <summary>
    ''' Triangulates _PntLst in plan, ignoring Z, and replaces _TriLst with triangles whose indices
    ''' refer directly to _PntLst. Returns False and leaves the triangles untouched when fewer than
    ''' three points remain. PreAud True skips the purge; ApplyBreakLines passes it for its helper
    ''' surface.
    ''' </summary>
    Public Function Build(ByVal PreAud As Boolean) As Boolean

        Dim GotOne As Boolean = False
        ' Without PreAud the list is cleaned in place first, which can change the point count and
        ' order seen by every later index.
        If Not PreAud Then
            SupExtPoint3d.PurgeZero(_PntLst)
            SupExtPoint3d.PurgeDups(_PntLst, False)
        End If

        If _PntLst.Count > 2 Then

            Dim StrTim As Date = Now
            ' The method name comes from MapDefault.SurTinMth. A value other than the two handled
            ' here builds no triangles, yet the method still clears edges, marks the surface valid
            ' and returns True.
            Select Case MapDefault.SurTinMth

                Case "Delaunay"

                    If _PmtStr Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Standard Triangulation ... ", False) : GenSystem.DoEvents()

                    ' Ntmp is the number of real points. Indices from Ntmp upward belong to the
                    ' enclosing triangle added below.
                    Dim Ntmp As Integer = _PntLst.Count
                    Dim Da, Db, Ca, Cb As Double
                    Dim Ki, Km, Kk, Kn, Kr, Kin, Nin As Integer
                    Dim Ncv, Nerr As UInteger

                    ' The plan copies keep the first Ntmp entries in _PntLst order, so indices
                    ' found here are valid in _PntLst.
                    Dim Pn2D As List(Of Point3d) = New List(Of Point3d)
                    For Each LPnt In _PntLst
                        Pn2D.Add(New Point3d(LPnt.X, LPnt.Y, 0))
                    Next

                    ' Work arrays sized for 4n triangles and 5n cavity edges, with one spare slot
                    ' each because VB array bounds are inclusive. fX, fY and fR cache each
                    ' triangle's circumcircle.
                    Dim Ntri As UInteger = Pn2D.Count
                    Dim tc1(Ntri * 4) As UInteger
                    Dim tc2(Ntri * 4) As UInteger
                    Dim tc3(Ntri * 4) As UInteger
                    Dim fX(Ntri * 4) As Double
                    Dim fY(Ntri * 4) As Double
                    Dim fR(Ntri * 4) As Double
                    Dim fI(Ntri * 5) As Integer
                    Dim fJ(Ntri * 5) As Integer
                    Dim SurBox As Extents3d = SupExtPoint3d.Extents(Pn2D)
                    Dim CnrPnt As Point3d = SupExtExtents3d.Center(SurBox)
                    ' Three distant points form a triangle enclosing all real points. With width
                    ' 10, height 20 and centre (5,10) the sum is 30. That gives corners
                    ' (-2795,-1590), (2805,-1590) and (5,3110).
                    Pn2D.Add(New Point3d(CnrPnt.X - 90 * (SupExtExtents3d.Width(SurBox) + SupExtExtents3d.Height(SurBox)) - 100, CnrPnt.Y - 50 * (SupExtExtents3d.Width(SurBox) + SupExtExtents3d.Height(SurBox)) - 100, 0))
                    tc1(0) = Pn2D.Count - 1
                    Pn2D.Add(New Point3d(CnrPnt.X + 90 * (SupExtExtents3d.Width(SurBox) + SupExtExtents3d.Height(SurBox)) + 100, CnrPnt.Y - 50 * (SupExtExtents3d.Width(SurBox) + SupExtExtents3d.Height(SurBox)) - 100, 0))
                    tc2(0) = Pn2D.Count - 1
                    Pn2D.Add(New Point3d(CnrPnt.X, CnrPnt.Y + 100 * (SupExtExtents3d.Width(SurBox) + SupExtExtents3d.Height(SurBox) + 1), 0))
                    tc3(0) = Pn2D.Count - 1
                    Dim Ntr As UInteger = 1
                    Triangulation.CircumCircle(Pn2D(tc1(0)), Pn2D(tc2(0)), Pn2D(tc3(0)), fX(0), fY(0), fR(0))
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Triangulating:", 100)
                    GenSystem.DoEvents()

                    ' Inserts each real point in turn, Bowyer-Watson style. Every triangle whose
                    ' circumcircle holds the point is removed, then the hole is filled with
                    ' triangles from the point to the hole's border.
                    For Kj As Integer = 0 To Ntmp - 1
                        Ki = 0 : Ncv = 0
                        Ca = Pn2D(Kj).X
                        Cb = Pn2D(Kj).Y
                        Do While Ki < Ntr
                            Da = fX(Ki) - Ca
                            Db = fY(Ki) - Cb
                            ' The test treats fR as a squared radius against the squared distance
                            ' to the centre. A point exactly on the circle does not count as
                            ' inside.
                            If (Da * Da) + (Db * Db) < fR(Ki) Then
                                fI(Ncv) = tc1(Ki) : fJ(Ncv) = tc2(Ki) : Ncv += 1
                                fI(Ncv) = tc2(Ki) : fJ(Ncv) = tc3(Ki) : Ncv += 1
                                fI(Ncv) = tc3(Ki) : fJ(Ncv) = tc1(Ki) : Ncv += 1
                                ' Removal swaps the last triangle into slot Ki and shrinks Ntr. Ki
                                ' is stepped back so the loop re-tests the moved triangle in the
                                ' same slot.
                                Ntr -= 1 : tc1(Ki) = tc1(Ntr) : tc2(Ki) = tc2(Ntr) : tc3(Ki) = tc3(Ntr)
                                fX(Ki) = fX(Ntr) : fY(Ki) = fY(Ntr) : fR(Ki) = fR(Ntr) : Ki -= 1
                            End If
                            Ki += 1
                        Loop
                        ' An edge shared by two removed triangles appears once in each direction.
                        ' Both copies are marked -1, so only the hole's outer border remains.
                        For Km = 0 To Ncv - 2
                            For Kk = Km + 1 To Ncv - 1
                                If fI(Km) = fJ(Kk) AndAlso fJ(Km) = fI(Kk) Then
                                    fI(Km) = -1 : fJ(Km) = -1 : fI(Kk) = -1 : fJ(Kk) = -1
                                End If
                            Next
                        Next
                        ' Each surviving border edge joined to point Kj forms a new triangle, and
                        ' its circumcircle is cached for later insertions. Nerr counts triangles
                        ' whose circumcircle could not be computed.
                        For Kn = 0 To Ncv - 1
                            If fI(Kn) >= 0 AndAlso fJ(Kn) >= 0 Then
                                tc1(Ntr) = fI(Kn) : tc2(Ntr) = fJ(Kn) : tc3(Ntr) = Kj
                                If Not Triangulation.CircumCircle(Pn2D(tc1(Ntr)), Pn2D(tc2(Ntr)), Pn2D(tc3(Ntr)), fX(Ntr), fY(Ntr), fR(Ntr)) Then Nerr += 1
                                Ntr += 1
                            End If
                        Next
                        ' Share of points processed. The status and bar update only when the
                        ' whole-number percentage changes, which holds the number of interface
                        ' calls to about a hundred.
                        Kin = Kj / Ntmp * 100
                        If Kin <> Nin Then
                            SupExtEditor.SetStatus(SupExtEditor.ActEdt, Kin & "% Complete")
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt) : Nin = Kin
                            GenSystem.DoEvents()
                        End If
                    Next

                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                    SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
                    Kr = 0
                    ' Removes every triangle that uses an enclosing-triangle corner, with the same
                    ' swap-and-recheck step, leaving only triangles among real points.
                    Do While Kr < Ntr
                        If tc1(Kr) >= Ntmp OrElse tc2(Kr) >= Ntmp OrElse tc3(Kr) >= Ntmp Then
                            Ntr -= 1 : tc1(Kr) = tc1(Ntr) : tc2(Kr) = tc2(Ntr) : tc3(Kr) = tc3(Ntr)
                            fX(Kr) = fX(Ntr) : fY(Kr) = fY(Ntr) : fR(Kr) = fR(Ntr) : Kr -= 1
                        End If
                        Kr += 1
                    Loop
                    _TriLst.Clear()
                    If Ntr > 0 Then

                        Dim TriTmp As TinTriangle = New TinTriangle
                        ' TriTmp is reused, and each Add stores the indices it holds at that
                        ' moment.
                        For Ngot As UInteger = 0 To Ntr - 1
                            Dim p1 As Point3d = Pn2D(tc1(Ngot))
                            Dim p2 As Point3d = Pn2D(tc2(Ngot))
                            Dim p3 As Point3d = Pn2D(tc3(Ngot))
                            TriTmp.Id1 = tc1(Ngot)
                            TriTmp.Id2 = tc2(Ngot)
                            TriTmp.Id3 = tc3(Ngot)
                            _TriLst.Add(TriTmp)
                        Next
                    End If

                    If _PmtStr Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Standard Triangulation ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"), True) : GenSystem.DoEvents()

                Case "Dwyer"

                    ' Build Fast Mesh Tin
                    If _PmtStr Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> FastMesh Triangulation ... ", False) : GenSystem.DoEvents()

                    ' Convert to TriangleNet 2D vertices
                    Dim CurId As Integer = 0
                    ' Each vertex carries its _PntLst position as ID, and the triangle loop below
                    ' maps triangles back to indices through it.
                    Dim TntLst As List(Of TriangleNet.Geometry.Vertex) = New List(Of TriangleNet.Geometry.Vertex)
                    For Each Pnt In _PntLst
                        TntLst.Add(New TriangleNet.Geometry.Vertex(Pnt.X, Pnt.Y, CurId))
                        CurId += 1
                    Next

                    ' Execute FastMesh Delaunay 2D Triangulation
                    Dim TntFst As TriangleNet.Meshing.GenericMesher = New TriangleNet.Meshing.GenericMesher()
                    Dim MshFst As TriangleNet.Meshing.IMesh = TntFst.Triangulate(TntLst)

                    ' Save Triangulation Results Triangle List
                    Dim TriVal As TinTriangle = Nothing
                    _TriLst.Clear()
                    For Each Tri In MshFst.Triangles
                        TriVal.Id1 = Tri.GetVertex(0).ID
                        TriVal.Id2 = Tri.GetVertex(1).ID
                        TriVal.Id3 = Tri.GetVertex(2).ID
                        _TriLst.Add(TriVal)
                    Next
                    If _PmtStr Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> FastMesh Triangulation ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"), True) : GenSystem.DoEvents()

            End Select
            ' Old edges no longer match the new triangles; clearing them makes GetEdges, GetBorder
            ' and SaveFile rebuild them. Extents and the stored counts are not recalculated here.
            _EdgLst.Clear()

            ' Return Result
            _ValSur = True
            GotOne = True

        End If

        ' Return Value
        Return GotOne

    End Function
    ''' <summary>
    ''' Returns contour polylines for each level in ConInt, one point list per joined chain, with
    ''' every point's Z equal to its level. Each triangle gives at most one straight segment per
    ''' level. The segments are optionally cut at boundary loops before JoinVectors links them into
    ''' chains.
    ''' </summary>
    Public Function Contours(ByVal ConInt As List(Of Double), _
                             Optional ByVal BndCol As List(Of KeyValuePair(Of Integer, List(Of Point3d))) = Nothing) As List(Of List(Of Point3d))

        Dim StrTim As Date = Now
        Dim Cl2d As List(Of List(Of Point3d)) = New List(Of List(Of Point3d))
        If _UsePrg Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Contours ... ", False) : GenSystem.DoEvents()

        Dim BegX, BegY, EndX, EndY As Double
        ' With no points, triangles or levels the result is an empty list, though the timing echo
        ' still runs when progress is on.
        If _PntLst.Count > 0 And _TriLst.Count > 0 And ConInt.Count > 0 Then

            If _UsePrg Then SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Contouring: ", ConInt.Count)
            For Each Con As Double In ConInt

                Dim Seg2d As List(Of Segment) = New List(Of Segment)
                For Each Tri In _TriLst

                    ' Contour Triangle
                    Dim P1 As Point3d = _PntLst(Tri.Id1)
                    Dim P2 As Point3d = _PntLst(Tri.Id2)
                    Dim P3 As Point3d = _PntLst(Tri.Id3)

                    ' Setup Elevation List
                    Dim RefVal() As Double = New Double(2) {}
                    RefVal(0) = P1.Z : RefVal(1) = P2.Z : RefVal(2) = P3.Z
                    Dim ElvLst As List(Of Double) = New List(Of Double)(RefVal)
                    ' Only triangles whose corner elevations span the level are examined.
                    If GenDouble.Between(Con, GenDouble.Minimum(ElvLst), GenDouble.Maximum(ElvLst)) Then

                        ' Determine Contour Relationship
                        Dim BegCmp As Double = P1.Z - Con
                        Dim SecCmp As Double = P2.Z - Con
                        Dim EndCmp As Double = P3.Z - Con
                        Dim CmpSum As Integer = -1
                        ' Corners all on one side, with zero counting on both, give no segment. A
                        ' triangle touching the level only at a corner gives none. A side lying
                        ' exactly on the level produces nothing from either triangle that shares
                        ' it.
                        If BegCmp >= 0 AndAlso SecCmp >= 0 AndAlso EndCmp >= 0 Then
                            CmpSum = 0
                        ElseIf BegCmp <= 0 AndAlso SecCmp <= 0 AndAlso EndCmp <= 0 Then
                            CmpSum = 0
                        Else
                            Select Case True
                                ' The corner whose side differs from both others is the one
                                ' the level cuts off, and the segment joins the crossings on
                                ' its two edges. A corner on the level counts as below it, so
                                ' the segment then runs from that corner across the triangle.
                                ' Differing sides mean differing values, so the divisors are
                                ' never zero. For corners at Z 10, 20 and 20 with
                                ' level 15, BegCmp is -5 and EndCmp is 5, so the crossing lies
                                ' halfway along P1-P3.
                                Case (BegCmp > 0) <> (SecCmp > 0) AndAlso (BegCmp > 0) <> (EndCmp > 0)
                                    BegX = P1.X - (BegCmp * (P3.X - P1.X) / (EndCmp - BegCmp))
                                    BegY = P1.Y - (BegCmp * (P3.Y - P1.Y) / (EndCmp - BegCmp))
                                    EndX = P1.X - (BegCmp * (P2.X - P1.X) / (SecCmp - BegCmp))
                                    EndY = P1.Y - (BegCmp * (P2.Y - P1.Y) / (SecCmp - BegCmp))
                                    CmpSum = 2
                                Case (SecCmp > 0) <> (BegCmp > 0) AndAlso (SecCmp > 0) <> (EndCmp > 0)
                                    BegX = P2.X - (SecCmp * (P3.X - P2.X) / (EndCmp - SecCmp))
                                    BegY = P2.Y - (SecCmp * (P3.Y - P2.Y) / (EndCmp - SecCmp))
                                    EndX = P2.X - (SecCmp * (P1.X - P2.X) / (BegCmp - SecCmp))
                                    EndY = P2.Y - (SecCmp * (P1.Y - P2.Y) / (BegCmp - SecCmp))
                                    CmpSum = 2
                                Case (EndCmp > 0) <> (BegCmp > 0) AndAlso (EndCmp > 0) <> (SecCmp > 0)
                                    BegX = P3.X - (EndCmp * (P1.X - P3.X) / (BegCmp - EndCmp))
                                    BegY = P3.Y - (EndCmp * (P1.Y - P3.Y) / (BegCmp - EndCmp))
                                    EndX = P3.X - (EndCmp * (P2.X - P3.X) / (SecCmp - EndCmp))
                                    EndY = P3.Y - (EndCmp * (P2.Y - P3.Y) / (SecCmp - EndCmp))
                                    CmpSum = 2
                            End Select
                        End If

                        ' Add Contour Points
                        If CmpSum = 2 Then
                            Dim CurSeg As Segment = New Segment
                            CurSeg.BegPnt = New Point3d(BegX, BegY, Con)
                            CurSeg.EndPnt = New Point3d(EndX, EndY, Con)
                            CurSeg.TagDbl = Con
                            SegmentList.CheckAdd(Seg2d, CurSeg)
                        End If

                    End If
                Next


                If Seg2d.Count > 0 Then

                    ' Break at Boundary Crossing
                    If Not BndCol Is Nothing AndAlso BndCol.Count > 0 Then
                        For Each BndKvp In BndCol
                            SegmentList.BreakCrossing(Seg2d, BndKvp.Value)
                        Next
                        SegmentList.CleanupBounds(Seg2d, BndCol)
                    End If

                    ' Combine Segments to Contours
                    Cl2d.AddRange(SegmentList.JoinVectors(Seg2d))

                End If
                If _UsePrg Then SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

            Next
            If _UsePrg Then SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        End If

        If _UsePrg Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Contours ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"), True) : GenSystem.DoEvents()
        Return Cl2d

    End Function
    ''' <summary>
    ''' Replaces the surface with a TIN built from a regular grid. Each non-null node becomes a
    ''' point and each cell becomes up to two triangles. Edges are cleared for later rebuilding,
    ''' while extents, project code and date come from the grid.
    ''' </summary>
    Public Sub ConvertGrid(ByVal GrdObj As GridSurface)

        Dim Pe1, Pe2 As Double
        Dim Ptmp1, Ptmp2, Ptmp3, Ptmp4 As Integer

        Dim b1, b2, b3, b4 As Boolean, H1, H2, H3, H4 As Boolean
        Dim trA, trB, trC, trD As TinTriangle
        _PntLst.Clear()
        _TriLst.Clear()
        _EdgLst.Clear()
        _ExtBox = GrdObj.Extents
        Dim Grow As Integer = GrdObj.NumRow
        Dim Gcol As Integer = GrdObj.NumCol
        ' Maps each grid node to its index in _PntLst, or to -1 for a null node, so the cell pass
        ' can tell which corners exist.
        Dim IndGrd(Grow - 1, Gcol - 1) As Integer
        For Krow As Long = 0 To Grow - 1
            ' Row k sits at MinPoint.Y plus k cell heights and column k at MinPoint.X plus k cell
            ' widths, so row 0, column 0 is the lower-left node.
            Pe1 = _ExtBox.MinPoint.Y + (Krow * GrdObj.CelHgt)
            For Kcol As Long = 0 To Gcol - 1
                Pe2 = _ExtBox.MinPoint.X + (Kcol * GrdObj.CelWid)
                If GrdObj.ElevationAt(Krow, Kcol) <> GrdObj.NulVal Then
                    _PntLst.Add(New Point3d(Pe2, Pe1, GrdObj.ElevationAt(Krow, Kcol))) : IndGrd(Krow, Kcol) = _PntLst.Count - 1
                Else
                    IndGrd(Krow, Kcol) = -1
                End If
            Next
        Next

        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Building Tin: ", Grow)
        ' Each cell is visited through its lower-left node. Corners are 1 (row, col), 2 (row+1,
        ' col), 3 (row+1, col+1) and 4 (row, col+1).
        For Nrow As UInteger = 0 To Grow - 2
            For ncol As UInteger = 0 To Gcol - 2
                Ptmp1 = IndGrd(Nrow + 0, ncol + 0)
                Ptmp2 = IndGrd(Nrow + 1, ncol + 0)
                Ptmp3 = IndGrd(Nrow + 1, ncol + 1)
                Ptmp4 = IndGrd(Nrow + 0, ncol + 1)
                H1 = IIf(Ptmp1 > -1, True, False)
                H2 = IIf(Ptmp2 > -1, True, False)
                H3 = IIf(Ptmp3 > -1, True, False)
                H4 = IIf(Ptmp4 > -1, True, False)

                b1 = False : b2 = False : b3 = False : b4 = False
                ' A full cell is split along the 1-3 diagonal into triangles 1-2-3 and 1-3-4. With
                ' exactly three corners only the triangle on those three is made; for example,
                ' corner 4 null gives 1-2-3. With two or fewer corners the cell stays empty.
                If H1 And H2 And H3 And H4 Then
                    b1 = True : b2 = True
                Else
                    If H1 And H2 And H3 Then b1 = True
                    If H1 And H3 And H4 Then b2 = True
                    If H1 And H2 And H4 Then b3 = True
                    If H2 And H3 And H4 Then b4 = True
                End If
                If b1 Then trA = Nothing : trA.Id1 = Ptmp1 : trA.Id2 = Ptmp2 : trA.Id3 = Ptmp3 : _TriLst.Add(trA)
                If b2 Then trB = Nothing : trB.Id1 = Ptmp1 : trB.Id2 = Ptmp3 : trB.Id3 = Ptmp4 : _TriLst.Add(trB)
                If b3 Then trC = Nothing : trC.Id1 = Ptmp1 : trC.Id2 = Ptmp2 : trC.Id3 = Ptmp4 : _TriLst.Add(trC)
                If b4 Then trD = Nothing : trD.Id1 = Ptmp2 : trD.Id2 = Ptmp3 : trD.Id3 = Ptmp4 : _TriLst.Add(trD)
            Next
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        _PrjCod = GrdObj.PrjCod
        _DatTim = GrdObj.DatTim
        _ValSur = True

    End Sub
    Public Property BuildDate() As Date
        Get
            Return _DatTim
        End Get
        Set(ByVal value As Date)
            _DatTim = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return _DesStr
        End Get
        Set(ByVal value As String)
            _DesStr = value
        End Set
    End Property
    ''' <summary>
    ''' Draws the surface into a block named after the surface and inserts that block in model
    ''' space unless it is already referenced. It must run inside an open transaction, because new entities are registered with
    ''' the top transaction. Returns the number of parts drawn: one for the bounds, one for a
    ''' whole mesh, or one per face.
    ''' </summary>
    Public Function DoDrawables() As Integer

        Dim BtrRec As BlockTableRecord
        Dim IntCnt As Integer = 0

        ' Open BlockTableRecord For Edit
        Dim DbsTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
        ' An existing block of the same name is emptied and refilled, so redrawing replaces the
        ' earlier geometry instead of adding to it.
        BtrRec = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, _CurNam, OpenMode.ForWrite)
        If BtrRec Is Nothing Then
            Dim BtrId As ObjectId = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, _CurNam)
            BtrRec = BtrId.GetObject(OpenMode.ForWrite)
        Else
            SupExtBlockRec.EmptyContents(BtrRec, Nothing)
        End If
        BtrRec.Comments = "MapWorks Surface Geometry Block"

        ' Draw Extents
        If MapDefault.SurDrwBnd Then

            ' Bounds are drawn as corner tick lines around _ExtBox on a layer named after the
            ' surface, and count as one part however many lines there are.
            Dim GrpLay As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, _CurNam & "_BOUNDS", 1)
            For Each SegCor In SupExtExtents3d.CornerTics(_ExtBox)
                Dim DrwBnd As Line = SupExtBlockRec.AddLine(BtrRec, SegCor.BegPnt, SegCor.EndPnt).GetObject(OpenMode.ForWrite)
                DrwBnd.LayerId = GrpLay
            Next
            IntCnt += 1
        End If

        ' Draw Triangle Mesh
        If MapDefault.SurDrwTin Then

            Dim LayMsh As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, _CurNam & "_TRIANGLES", 9)
            ' Up to MapDefault.SurDrwMax triangles are drawn as a single SubDMesh; larger surfaces
            ' fall back to one Face entity per triangle.
            If _TriLst.Count <= MapDefault.SurDrwMax Then
                ' The face list puts a vertex count before each face's indices, so n triangles
                ' give 4n entries, and those indices refer to _PntLst in its current order.
                Dim FacLst As Int32Collection = New Int32Collection
                For Each FacTri In _TriLst
                    FacLst.Add(3)
                    FacLst.Add(FacTri.Id1)
                    FacLst.Add(FacTri.Id2)
                    FacLst.Add(FacTri.Id3)
                Next
                Dim MshSdm As SubDMesh = New SubDMesh
                Try
                    MshSdm.SetDatabaseDefaults()
                    MshSdm.SetSubDMesh(SupExtPntCollection.ToCollection(_PntLst), FacLst, 0)
                    MshSdm.LayerId = LayMsh
                    BtrRec.AppendEntity(MshSdm)
                    DbsTrx.AddNewlyCreatedDBObject(MshSdm, True)
                Finally
                    MshSdm.Dispose()
                End Try
                IntCnt += 1
            Else
                For Each FacTri In _TriLst
                    Dim MshFce As Face = New Face
                    Try

                        ' Set Default Properties
                        Dim FacObj As Face = MshFce
                        FacObj.SetDatabaseDefaults()

                        ' Add Face Vertex Points
                        FacObj.SetVertexAt(0, _PntLst(FacTri.Id1))
                        FacObj.SetVertexAt(1, _PntLst(FacTri.Id2))
                        FacObj.SetVertexAt(2, _PntLst(FacTri.Id3))
                        ' A Face takes four vertices; repeating the first makes it a triangle.
                        FacObj.SetVertexAt(3, _PntLst(FacTri.Id1))
                        ' Add Face Entity to DwgBtr and DbTrans
                        FacObj.LayerId = LayMsh
                        BtrRec.AppendEntity(FacObj)
                        DbsTrx.AddNewlyCreatedDBObject(FacObj, True)
                        IntCnt += 1
                    Finally
                        MshFce.Dispose()
                    End Try
                Next
            End If
        End If

        ' Draw 3D Contours
        If MapDefault.SurDrwCon Then

            ' Adjust Layers
            Dim ConMaj As ObjectId
            Dim ConMin As ObjectId
            ' SurDrwInt sets the contour spacing, and every fifth multiple of it is a major
            ' contour.
            Dim ConWgt As Single = MapDefault.SurDrwInt
            Dim MajWgt As Single = ConWgt * 5

            ' Define Proper Contour Intervals
            Dim ConLst As List(Of Double) = New List(Of Double)
            ' Levels run from the lowest extents elevation, rounded by the interval with a
            ' negative argument, to the highest, rounded with a positive one, in interval steps.
            ' They rely on _ExtBox being current.
            Dim BasCon As Double = GenDouble.RoundBy(_ExtBox.MinPoint.Z, -ConWgt)
            Dim TopCon As Double = GenDouble.RoundBy(_ExtBox.MaxPoint.Z, +ConWgt)
            For ElvCon As Double = BasCon To TopCon Step ConWgt
                ConLst.Add(ElvCon)
            Next

            ' Create Contour Layers
            ConMaj = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, _CurNam & "_CONTMAJ", 5)
            ConMin = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, _CurNam & "_CONTMIN", 8)

            ' Draw Contours
            Dim ConVal As Double
            Dim Mod5Val As Double
            Dim ConLay As ObjectId
            Dim ConLop3D As List(Of List(Of Point3d)) = Contours(ConLst)
            For Each Con3D As List(Of Point3d) In ConLop3D

                ' Obtain Current Contour elevation and assign layer
                ConVal = Math.Round(Con3D(0).Z, 3)
                Mod5Val = ConVal Mod MajWgt
                ConLay = IIf(Math.Abs(Mod5Val) < 0.0001, ConMaj, ConMin)

                ' Import Contour
                Dim ConPol As Polyline = New Polyline
                Try
                    ConPol.SetDatabaseDefaults()
                    ConPol.LayerId = IIf(Math.Abs(Mod5Val) < 0.0001, ConMaj, ConMin)
                    ConPol.ColorIndex = IIf(Math.Abs(Mod5Val) < 0.0001, MapDefault.SurColMaj, MapDefault.SurColMin)
                    ' Vertices are stored in 2D and the level is carried by Elevation. Plinegen
                    ' keeps the linetype pattern continuous across vertices.
                    ConPol.Elevation = ConVal : ConPol.Plinegen = True
                    For Each ConPnt As Point3d In Con3D
                        ConPol.AddVertexAt(ConPol.NumberOfVertices, SupExtPoint3d.To2D(ConPnt), 0, 0, 0)
                    Next
                    BtrRec.AppendEntity(ConPol) : DbsTrx.AddNewlyCreatedDBObject(ConPol, True)
                Finally
                    ConPol.Dispose()
                End Try
            Next
        End If

        ' Append Block Definition
        If IntCnt > 0 AndAlso BtrRec.GetBlockReferenceIds(True, False).Count = 0 Then
            Dim BrrTbl As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim BrrRfr As BlockReference = New BlockReference(Point3d.Origin, BtrRec.ObjectId) : BrrRfr.SetDatabaseDefaults()
            BrrTbl.AppendEntity(BrrRfr) : DbsTrx.AddNewlyCreatedDBObject(BrrRfr, True)
        End If

        ' Return Result
        Return IntCnt

    End Function
    ''' <summary>
    ''' Returns the elevation from the first triangle, in list order, that encloses the point in
    ''' plan. It returns -32767 when the point lies outside the extents or inside no triangle.
    ''' Volume treats that value as its miss marker, so a real elevation at or below -32767 reads as
    ''' a miss.
    ''' </summary>
    Public Function ElevationAt(ByVal ChkPnt As Point3d) As Double

        Dim RepVal As Double = -32767
        If SupExtExtents3d.Encloses(_ExtBox, ChkPnt, True) Then
            For Each Itm In _TriLst
                Dim TriObj As Triangle = New Triangle(_PntLst(Itm.Id1), _PntLst(Itm.Id2), _PntLst(Itm.Id3), 0)
                If TriObj.Encloses(ChkPnt, True) Then
                    RepVal = TriObj.ElevationAt(ChkPnt)
                    Exit For
                End If
            Next
        End If

        ' Return Value
        Return RepVal

    End Function
    Public ReadOnly Property Extents() As Extents3d
        Get
            Return _ExtBox
        End Get
    End Property
    ''' <summary>
    ''' Returns the first enclosing triangle, carrying its three vertex indices, or Nothing when no
    ''' triangle encloses the point.
    ''' </summary>
    Public Function FindTriangleAtXY(ByVal x As Double, ByVal y As Double) As Triangle

        Dim RetTri As Triangle = Nothing
        Dim ChkPnt As Point3d = New Point3d(x, y, 0)
        For Each Tri In _TriLst
            Dim Pt1 As Point3d = _PntLst(Tri.Id1)
            Dim Pt2 As Point3d = _PntLst(Tri.Id2)
            Dim Pt3 As Point3d = _PntLst(Tri.Id3)
            Dim TriObj As Triangle = New Triangle(Pt1, Pt2, Pt3, Tri.Id1, Tri.Id2, Tri.Id3)
            If TriObj.Encloses(ChkPnt, False) Then
                RetTri = TriObj
                Exit For
            End If
        Next

        ' Return Value
        Return RetTri

    End Function
    ''' <summary>
    ''' Builds the outline from edges that only one triangle uses. Only the first chain from
    ''' JoinVectors is returned, so a surface with holes or separate parts yields just one outline.
    ''' The (0) index needs at least one boundary edge to exist.
    ''' </summary>
    Public Function GetBorder() As List(Of Point3d)

        ' Declarations
        Dim RetLst As List(Of Point3d) = New List(Of Point3d)

        ' Find Boundary Line Vectors / Combine Segments
        If _EdgLst.Count = 0 Then SetEdges()
        Dim SurSeg As List(Of Segment) = New List(Of Segment)
        For Nrg As Integer = 0 To _EdgLst.Count - 1
            If Not _EdgLst(Nrg).Int Then
                Dim Pt1 As Point3d = _PntLst(_EdgLst(Nrg).Id1)
                Dim Pt2 As Point3d = _PntLst(_EdgLst(Nrg).Id2)
                SurSeg.Add(New Segment(Pt1, Pt2, 0))
            End If
        Next
        RetLst = SegmentList.JoinVectors(SurSeg)(0)

        ' Return Value
        Return RetLst

    End Function
    Public Function GetEdges() As List(Of TinEdge)
        If _EdgLst.Count = 0 Then SetEdges()
        Return _EdgLst
    End Function
    ''' <summary>
    ''' Each face repeats its first vertex as the fourth, with all four edges visible.
    ''' </summary>
    Public Function GetFaces() As List(Of Face)

        Dim RetLin As List(Of Face) = New List(Of Face)
        For Each Tri In _TriLst
            Dim Pt1 As Point3d = _PntLst(Tri.Id1)
            Dim Pt2 As Point3d = _PntLst(Tri.Id2)
            Dim Pt3 As Point3d = _PntLst(Tri.Id3)
            Dim Pt4 As Point3d = Pt1
            RetLin.Add(New Face(Pt1, Pt2, Pt3, Pt4, True, True, True, True))
        Next

        ' Return Value
        Return RetLin

    End Function
    ''' <summary>
    ''' Builds a header snapshot from the current fields and list counts. The edge count is whatever
    ''' _EdgLst holds, which is zero before edges are built.
    ''' </summary>
    Public Function GetHeader() As OldHeader

        Dim UseHed As OldHeader = Nothing
        SetHeader(UseHed)
        Return UseHed

    End Function
    ''' <summary>
    ''' Maps each point inside the box to its list index. Those points can then be edited and
    ''' written back with PutIndexed without disturbing triangle indices.
    ''' </summary>
    Public Function GetIndexed(ByVal BoxExt As Extents3d) As Dictionary(Of Integer, Point3d)

        ' Declarations
        Dim RetDic As Dictionary(Of Integer, Point3d) = New Dictionary(Of Integer, Point3d)

        ' Test Indexed Points
        For Nrg As Integer = 0 To _PntLst.Count - 1
            If SupExtExtents3d.Encloses(BoxExt, _PntLst(Nrg), True) Then
                RetDic.Add(Nrg, _PntLst(Nrg))
            End If
        Next

        ' Return Value
        Return RetDic

    End Function
    ''' <summary>
    ''' Returns each triangle side once as a Line, because SegmentList.Contains finds a side already
    ''' gathered from a neighbour. Each check searches all segments so far, so the cost grows with
    ''' the square of the edge count.
    ''' </summary>
    Public Function GetLines() As List(Of Line)

        Dim RetLin As List(Of Line) = New List(Of Line)
        Dim SegLst As List(Of Segment) = New List(Of Segment)
        For Each Tri In _TriLst
            Dim Pt1 As Point3d = _PntLst(Tri.Id1)
            Dim Pt2 As Point3d = _PntLst(Tri.Id2)
            Dim Pt3 As Point3d = _PntLst(Tri.Id3)
            If Not SegmentList.Contains(SegLst, Pt1, Pt2) Then SegLst.Add(New Segment(Pt1, Pt2, 0))
            If Not SegmentList.Contains(SegLst, Pt2, Pt3) Then SegLst.Add(New Segment(Pt2, Pt3, 0))
            If Not SegmentList.Contains(SegLst, Pt3, Pt1) Then SegLst.Add(New Segment(Pt3, Pt1, 0))
        Next
        For Each Sg In SegLst
            RetLin.Add(New Line(Sg.BegPnt, Sg.EndPnt))
        Next

        ' Return Value
        Return RetLin

    End Function
    ''' <summary>
    ''' Copies of the points inside the box, without their indices; use GetIndexed when edited
    ''' points must be written back.
    ''' </summary>
    Public Function GetPoints(ByVal BoxExt As Extents3d) As List(Of Point3d)

        ' Declarations
        Dim RetLst As List(Of Point3d) = New List(Of Point3d)

        ' Test Points
        For Each Pnt In _PntLst
            If SupExtExtents3d.Encloses(BoxExt, Pnt, True) Then
                RetLst.Add(Pnt)
            End If
        Next

        ' Return Value
        Return RetLst

    End Function
    ''' <summary>
    ''' Returns the internal list. Editing it changes the surface but leaves any built _EdgLst
    ''' unchanged.
    ''' </summary>
    Public Function GetTriangleIds() As List(Of TinTriangle)
        Return _TriLst
    End Function
    Public Function GetTrianglesBasic() As List(Of Triangle)

        Dim RetTri As List(Of Triangle) = New List(Of Triangle)
        For Each Tri In _TriLst
            RetTri.Add(New Triangle(_PntLst(Tri.Id1), _PntLst(Tri.Id2), _PntLst(Tri.Id3), 0))
        Next

        ' Return Triangles
        Return RetTri

    End Function
    ''' <summary>
    ''' Unlike GetTrianglesBasic, each Triangle is built with its three vertex indices, as in
    ''' FindTriangleAtXY.
    ''' </summary>
    Public Function GetTrianglesIndexed() As List(Of Triangle)

        Dim RetTri As List(Of Triangle) = New List(Of Triangle)
        For Each Tri In _TriLst

            Dim Pt1 As Point3d = _PntLst(Tri.Id1)
            Dim Pt2 As Point3d = _PntLst(Tri.Id2)
            Dim Pt3 As Point3d = _PntLst(Tri.Id3)
            Dim TriObj As Triangle = New Triangle(Pt1, Pt2, Pt3, Tri.Id1, Tri.Id2, Tri.Id3)
            RetTri.Add(TriObj)

        Next

        ' Return Triangles
        Return RetTri

    End Function
    Public ReadOnly Property ID() As String
        Get
            Return _CurKey
        End Get
    End Property
    ''' <summary>
    ''' Returns the hit on the first triangle, in list order, whose intersection lies on the
    ''' side of PriPnt towards SecPnt. Returns Point3d.Origin when no triangle qualifies.
    ''' </summary>
    Public Function Intersection(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d

        Dim IntPnt As Point3d = Point3d.Origin
        Dim RayPnt As Point3d
        For Each Tin In _TriLst
            Dim RayTyp As Integer = SupExtMath.RayPlaneIntersect(PriPnt, SecPnt, _PntLst(Tin.Id1), _PntLst(Tin.Id2), _PntLst(Tin.Id3), RayPnt)
            If RayTyp = 1 AndAlso (RayPnt - PriPnt).DotProduct(SecPnt - PriPnt) >= 0 Then
                IntPnt = RayPnt
                Exit For
            End If
        Next

        ' Return Value
        Return IntPnt

    End Function
    Public Property IsValid() As Boolean
        Get
            Return _ValSur
        End Get
        Set(ByVal value As Boolean)
            _ValSur = value
        End Set
    End Property
    Public Property LinkFile() As String
        Get
            Return _LnkFil
        End Get
        Set(ByVal value As String)
            _LnkFil = value
        End Set
    End Property
    ''' <summary>
    ''' Reads a TIN file and replaces points, triangles and edges with its contents. Description,
    ''' project code, date and extents come from the file header. Returns False and changes nothing
    ''' when the read fails.
    ''' </summary>
    Public Function LoadFile(ByVal FilNam As String) As Boolean

        Dim OldEdg() As TinEdge = Nothing
        Dim OldPnt() As Point3d = Nothing
        Dim OldTin() As TinTriangle = Nothing
        Dim OldHdr As OldHeader = Nothing
        Dim GotEmb As Boolean = False
        If ComSurFileIO.ReadTinFile(FilNam, OldHdr, OldEdg, OldTin, OldPnt, False) Then
            GetHeader(OldHdr)
            _PntLst = New List(Of Point3d)(OldPnt)
            ' A file without edges leaves an empty list, so the edges are rebuilt on first use.
            If Not OldEdg Is Nothing Then _EdgLst = New List(Of TinEdge)(OldEdg) Else _EdgLst = New List(Of TinEdge)
            _TriLst = New List(Of TinTriangle)(OldTin)
            ' The surface takes the file name without folder or extension.
            _CurNam = Path.GetFileNameWithoutExtension(FilNam)
            _ValSur = True
            GotEmb = True
        End If

        ' Return Value
        Return GotEmb

    End Function
    Public Property Name() As String
        Get
            Return _CurNam
        End Get
        Set(ByVal value As String)
            _CurNam = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or replaces the live list. Setting it neither recomputes extents nor checks the
    ''' triangles against the new list.
    ''' </summary>
    Public Property Points() As List(Of Point3d)
        Get
            Return _PntLst
        End Get
        Set(ByVal value As List(Of Point3d))
            _PntLst = value
        End Set
    End Property
    Public Property PrjCod() As String
        Get
            Return _PrjCod
        End Get
        Set(ByVal value As String)
            _PrjCod = value
        End Set
    End Property
    ''' <summary>
    ''' Replaces points by index, which keeps triangle indices valid. An index outside the list
    ''' throws, and extents are not updated.
    ''' </summary>
    Public Sub PutIndexed(ByVal ModDic As Dictionary(Of Integer, Point3d))
        For Each Itm In ModDic
            _PntLst(Itm.Key) = Itm.Value
        Next
    End Sub
    Public Property ShowProgress() As Boolean
        Get
            Return _UsePrg
        End Get
        Set(ByVal value As Boolean)
            _UsePrg = value
        End Set
    End Property
    ''' <summary>
    ''' Exports through TinFile only when the surface is marked valid, first backing up any existing
    ''' file of that name and making sure edges exist.
    ''' </summary>
    Public Function SaveFile(ByVal FilNam As String, _
                             Optional ByVal OutOpt As Integer = 0) As Boolean

        Dim GotTin As Boolean = False
        If _ValSur Then

            ' Get Filename and Create Backup
            GenSystem.BackupFile(FilNam, True)

            ' Set Surface Edges
            If _EdgLst.Count = 0 Then SetEdges()
            Dim NewFil As TinFile = New TinFile
            NewFil.Creator = "MapWorks"
            NewFil.DateTime = Now
            NewFil.Description = _DesStr
            NewFil.Edges = _EdgLst
            NewFil.Extents = _ExtBox
            NewFil.Points = _PntLst
            ' The project code comes from the drawing through Project.DwgCodeGet rather than from
            ' _PrjCod. The units come from the active database's Lunits.
            NewFil.ProjectCode = Project.DwgCodeGet()
            NewFil.Triangles = _TriLst
            NewFil.Units = SupExtDatabase.ActDbs.Lunits
            GotTin = NewFil.Export(FilNam, 0)

        End If

        ' Return Value
        Return GotTin

    End Function
    ''' <summary>
    ''' Records the file path in the drawing under a key made from the file name, preceded by the
    ''' marker TINLNK1. For a path ending in Ground.tin the key is TIN[Ground]LNK. Returns True in
    ''' every case.
    ''' </summary>
    Public Function SaveLink(ByVal FilNam As String) As Boolean

        Dim TinNam As String
        Dim TinKey As String
        Dim ResBuf As ResultBuffer = New ResultBuffer
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "TINLNK1"))
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, FilNam))

        ' Store Surface Link
        TinNam = Path.GetFileNameWithoutExtension(FilNam)
        TinKey = "TIN[" & TinNam & "]LNK"
        SupExtDatabase.XRecordSet(SupExtDatabase.ActDbs, "MapWorks", TinKey, ResBuf)
        ResBuf.Dispose()
        Return True

    End Function
    ''' <summary>
    ''' Embeds the whole surface in the drawing as one record under TIN[name]EMB. It runs only for a
    ''' valid surface with a usable name. A valid SurNam renames the surface first, even when the
    ''' save is then skipped.
    ''' </summary>
    Public Function SaveTin(Optional ByVal SurNam As String = "") As Boolean

        Dim GotEmb As Boolean = False
        If GenStrings.IsValid(SurNam) Then _CurNam = SurNam
        If _ValSur And GenStrings.IsValid(_CurNam) Then

            ' Export Preferences
            Dim StrTim As Date = Now
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Saving TIN in Drawing ... ", False) : GenSystem.DoEvents()

            ' The layout is marker TINHDR1, save time, description, project code, build date and
            ' six extent reals. Then come TINTRI1, the triangle count and three integers per
            ' triangle, then TINPTS1, the point count and three reals per point. For 2 triangles
            ' and 4 points that is 11 + 8 + 14 = 33 values.
            Dim ResLst As List(Of TypedValue) = New List(Of TypedValue)(10000)
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "TINHDR1"))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, Now.ToString("yyyyMMddHHmmss")))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _DesStr.Trim))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _PrjCod))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _DatTim.ToString("yyyyMMddHHmmss")))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.X))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.Y))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.Z))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.X))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.Y))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.Z))

            ' Store Triangles
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "TINTRI1"))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataInteger32, _TriLst.Count))
            For Each Itm In _TriLst
                ResLst.Add(New TypedValue(DxfCode.ExtendedDataInteger32, Itm.Id1))
                ResLst.Add(New TypedValue(DxfCode.ExtendedDataInteger32, Itm.Id2))
                ResLst.Add(New TypedValue(DxfCode.ExtendedDataInteger32, Itm.Id3))
            Next

            ' Store Points
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "TINPTS1"))
            ResLst.Add(New TypedValue(DxfCode.ExtendedDataInteger32, _PntLst.Count))
            For Each Itm In _PntLst
                ResLst.Add(New TypedValue(DxfCode.ExtendedDataReal, Itm.X))
                ResLst.Add(New TypedValue(DxfCode.ExtendedDataReal, Itm.Y))
                ResLst.Add(New TypedValue(DxfCode.ExtendedDataReal, Itm.Z))
            Next

            ' Embed Surface
            Dim TinKey As String = "TIN[" & _CurNam & "]EMB"
            SupExtDatabase.XRecordSet(SupExtDatabase.ActDbs, "MapWorks", TinKey, New ResultBuffer(ResLst.ToArray))
            Dim EndTim As String = Now.Subtract(StrTim).TotalSeconds.ToString("0.000")
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Saving TIN in Drawing ... " & EndTim & " Seconds.", True)
            GotEmb = True

        End If

        ' Return Value
        Return GotEmb

    End Function
    ''' <summary>
    ''' Rebuilds _EdgLst from the triangles. Each triangle yields three edges with the smaller index
    ''' first, the list is sorted, and runs of equal pairs collapse to one edge. That edge's Int
    ''' flag is True when its run is longer than one. For triangles (0,1,2) and (1,3,2) the sorted
    ''' pairs are 0-1, 0-2, 1-2, 1-2, 1-3, 2-3, so only 1-2 is interior.
    ''' </summary>
    Public Sub SetEdges()

        ' Compile Edge Data 
        Dim I1, I2, I3, S1, S2, S3 As Integer
        Dim nin As Short
        Dim NxtEdg, CurEdg As TinEdge
        NxtEdg = New TinEdge : NxtEdg.Int = True
        Dim EdgLst As List(Of TinEdge) = New List(Of TinEdge)
        For Each Tri In _TriLst
            I1 = Tri.Id1
            ' Ordering each pair makes an edge identical whichever triangle lists it, so shared
            ' edges sort next to each other.
            S1 = Tri.Id2 : If I1 > S1 Then GenSystem.SwapWith(I1, S1)
            I2 = Tri.Id2
            S2 = Tri.Id3 : If I2 > S2 Then GenSystem.SwapWith(I2, S2)
            I3 = Tri.Id3
            S3 = Tri.Id1 : If I3 > S3 Then GenSystem.SwapWith(I3, S3)
            NxtEdg.Id1 = I1 : NxtEdg.Id2 = S1 : EdgLst.Add(NxtEdg)
            NxtEdg.Id1 = I2 : NxtEdg.Id2 = S2 : EdgLst.Add(NxtEdg)
            NxtEdg.Id1 = I3 : NxtEdg.Id2 = S3 : EdgLst.Add(NxtEdg)
        Next
        ' The end marker added next sorts after every real edge as long as no index reaches
        ' Integer.MaxValue, and it forces the final run to be written out.
        EdgLst.Sort(AddressOf EdgeComp)

        ' Add End Marker
        NxtEdg.Id1 = Integer.MaxValue : NxtEdg.Id2 = Integer.MaxValue : EdgLst.Add(NxtEdg)

        _EdgLst.Clear()
        ' The first pass matches EdgLst(0) and starts the count at 1. With no triangles the list
        ' holds only the marker, so nothing is written and _EdgLst stays empty.
        nin = 0 : I1 = EdgLst(0).Id1 : I2 = EdgLst(0).Id2 : CurEdg = Nothing

        For Each Edg In EdgLst
            If Edg.Id1 = I1 And Edg.Id2 = I2 Then
                nin += 1
            Else
                ' A change of pair closes the previous run, storing it once, as interior when two
                ' or more triangles used it.
                CurEdg.Id1 = I1 : CurEdg.Id2 = I2 : CurEdg.Int = IIf(nin > 1, True, False)
                _EdgLst.Add(CurEdg) : I1 = Edg.Id1 : I2 = Edg.Id2 : nin = 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Copies the points and recomputes extents from them. Triangles are untouched, so existing
    ''' indices must still fit the new list.
    ''' </summary>
    Public Sub SetPoints(ByVal TinPts As List(Of Point3d))
        _PntLst.Clear()
        _PntLst.AddRange(TinPts.ToArray)
        _ExtBox = SupExtPoint3d.Extents(_PntLst)
    End Sub
    ''' <summary>
    ''' Copies the given triangles without clearing edges; call SetEdges afterwards if _EdgLst was
    ''' already built.
    ''' </summary>
    Public Sub SetTriangleIds(ByVal TriLst As List(Of TinTriangle))
        _TriLst.Clear()
        _TriLst.AddRange(TriLst.ToArray)
    End Sub
    Public Sub ShowPrompt(ByVal ShoPmt As Boolean)
        _PmtStr = ShoPmt
    End Sub
    ''' <summary>
    ''' Returns display statistics as text keyed by name. Extents have two decimals and the date
    ''' uses the full date-time pattern; northing is Y and easting is X.
    ''' </summary>
    Public Function StatDict(ByVal ExtPrm As Boolean) As Dictionary(Of String, String)

        Dim RetKvp As Dictionary(Of String, String) = New Dictionary(Of String, String)
        RetKvp.Add("SurfaceName", _CurNam)
        RetKvp.Add("SurfaceType", "TinSurface")
        RetKvp.Add("Description", _DesStr)
        RetKvp.Add("RevisionNumber", _RevNum.ToString)
        RetKvp.Add("RevisionDate", _DatTim.ToString("F"))
        RetKvp.Add("MinNorthing", _ExtBox.MinPoint.Y.ToString("F2"))
        RetKvp.Add("MinEasting", _ExtBox.MinPoint.X.ToString("F2"))
        RetKvp.Add("MaxNorthing", _ExtBox.MaxPoint.Y.ToString("F2"))
        RetKvp.Add("MaxEasting", _ExtBox.MaxPoint.X.ToString("F2"))
        RetKvp.Add("MinElevation", _ExtBox.MinPoint.Z.ToString("F2"))
        RetKvp.Add("MaxElevation", _ExtBox.MaxPoint.Z.ToString("F2"))
        ' These counts come from the current point and triangle lists, or from the stored header
        ' when only the header was loaded.
        RetKvp.Add("NumberOfPoints", If(_ValSur, CUInt(_PntLst.Count), _PntCnt).ToString)
        RetKvp.Add("NumberOfTriangles", If(_ValSur, CUInt(_TriLst.Count), _TriCnt).ToString)
        ' Statistics from TriangleList.Statistics are merged only for a valid surface, and a key
        ' equal to one added above would make Add throw.
        If ExtPrm And _ValSur Then
            Dim TriLst As List(Of Triangle) = New List(Of Triangle)
            For Each Itm In _TriLst
                Dim TriPt1 As Point3d = _PntLst(Itm.Id1)
                Dim Tript2 As Point3d = _PntLst(Itm.Id2)
                Dim tript3 As Point3d = _PntLst(Itm.Id3)
                Dim TriObj As Triangle = New Triangle(TriPt1, Tript2, tript3, 0)
                TriLst.Add(New Triangle(TriPt1, Tript2, tript3, 0))
            Next

            ' Obtain Statistics
            Dim StatKvp As Dictionary(Of String, String) = TriangleList.Statistics(TriLst)
            For Each Itm In StatKvp
                RetKvp.Add(Itm.Key, Itm.Value)
            Next
        End If
        RetKvp.Add("CoordSystem", _PrjCod)
        RetKvp.Add("LinkedFile", _LnkFil)

        ' Return Value
        Return RetKvp

    End Function
    ''' <summary>
    ''' MinLen 0 returns every triangle. Otherwise a triangle is kept when any side is longer than
    ''' MinLen: with MinLen 5, sides 3, 4, 5 are dropped while sides 3, 4, 6 are kept.
    ''' </summary>
    Public Function Triangles(Optional ByVal MinLen As Double = 0) As List(Of Triangle)

        Dim RetTri As List(Of Triangle) = New List(Of Triangle)
        If MinLen = 0 Then
            For Each Itm In _TriLst
                Dim TinPt1 As Point3d = _PntLst(Itm.Id1)
                Dim TinPt2 As Point3d = _PntLst(Itm.Id2)
                Dim TinPt3 As Point3d = _PntLst(Itm.Id3)
                RetTri.Add(New Triangle(TinPt1, TinPt2, TinPt3, 0))
            Next
        Else
            For Each Itm In _TriLst
                Dim TinPt1 As Point3d = _PntLst(Itm.Id1)
                Dim TinPt2 As Point3d = _PntLst(Itm.Id2)
                Dim TinPt3 As Point3d = _PntLst(Itm.Id3)
                Dim Dis12 As Double = SupExtMath.Distance(TinPt1, TinPt2, False)
                Dim Dis23 As Double = SupExtMath.Distance(TinPt2, TinPt3, False)
                Dim Dis31 As Double = SupExtMath.Distance(TinPt3, TinPt1, False)
                If Dis12 > MinLen OrElse Dis23 > MinLen OrElse Dis31 > MinLen Then
                    RetTri.Add(New Triangle(TinPt1, TinPt2, TinPt3, 0))
                End If
            Next
        End If

        ' Return Value
        Return RetTri

    End Function
    ''' <summary>
    ''' Compares CmpTin against this surface triangle by triangle. When all three corners of a
    ''' CmpTin triangle have an elevation here, the fill list gets that triangle and the cut list
    ''' gets the same plan triangle at this surface's elevations. Both lists stay the same length
    ''' and aligned by position for TriangleList.Volumes.
    ''' </summary>
    Public Function Volume(ByVal CmpTin As TinSurface) As Triangulation.VolResults

        ' Declarations
        Dim vol1, vol2, vol3 As Double
        Dim CutLst, FilLst As List(Of Triangle)
        Dim Ptc1, Ptc2, Ptc3 As Point3d
        Dim Ptf1, Ptf2, Ptf3 As Point3d
        Dim CmpLst As List(Of Point3d)

        ' Define Return Structure
        Dim VolPar As Triangulation.VolResults = Nothing

        ' Setup Triangle
        CutLst = New List(Of Triangle)
        FilLst = New List(Of Triangle)
        CmpLst = CmpTin.Points
        For Each Itm As TinTriangle In CmpTin.GetTriangleIds
            Ptf1 = CmpLst(Itm.Id1)
            Ptf2 = CmpLst(Itm.Id2)
            Ptf3 = CmpLst(Itm.Id3)
            vol1 = Me.ElevationAt(Ptf1)
            vol2 = Me.ElevationAt(Ptf2)
            ' A corner outside this surface comes back as -32767, which the following test treats
            ' as a miss.
            vol3 = Me.ElevationAt(Ptf3)

            'Calculate Volume by Triangle
            If vol1 > -32767 AndAlso vol2 > -32767 AndAlso vol3 > -32767 Then

                ' Create Filler Triangle
                FilLst.Add(New Triangle(Ptf1, Ptf2, Ptf3, 0))

                ' Obtain Filler Cut Triangle
                Ptc1 = New Point3d(Ptf1.X, Ptf1.Y, vol1)
                Ptc2 = New Point3d(Ptf2.X, Ptf2.Y, vol2)
                Ptc3 = New Point3d(Ptf3.X, Ptf3.Y, vol3)
                CutLst.Add(New Triangle(Ptc1, Ptc2, Ptc3, 0))

            Else

                ' Obtain Volume Triangle
                Dim VolTri As Triangle = New Triangle(SupExtPoint3d.Flattened(Ptf1, 0), _
                                                      SupExtPoint3d.Flattened(Ptf2, 0), _
                                                      SupExtPoint3d.Flattened(Ptf3, 0), 0)
                ' A triangle not fully inside this surface goes into both lists flattened to Z 0,
                ' which keeps the pairing and makes both members of the pair identical.
                CutLst.Add(VolTri) : FilLst.Add(VolTri)

            End If
        Next

        ' Calculate Volume
        Return TriangleList.Volumes(CutLst, FilLst)

    End Function
    ''' <summary>
    ''' Orders edges by Id1, then by Id2, for the sort in SetEdges.
    ''' </summary>
    Private Function EdgeComp(ByVal EdgOne As TinEdge, ByVal EdgTwo As TinEdge) As Integer
        If EdgOne.Id1 < EdgTwo.Id1 Then
            Return -1
        ElseIf EdgOne.Id1 > EdgTwo.Id1 Then
            Return 1
        Else
            If EdgOne.Id2 < EdgTwo.Id2 Then
                Return -1
            ElseIf EdgOne.Id2 > EdgTwo.Id2 Then
                Return 1
            Else
                Return 0
            End If
        End If
    End Function
    ''' <summary>
    ''' LoadFile passes a header, which selects this reader instead of the public GetHeader.
    ''' _ExtBox is reset to the stored minimum and then enlarged to the stored maximum.
    ''' </summary>
    Private Sub GetHeader(ByVal UseHed As OldHeader)

        ' Retrieve New Header Information
        _DesStr = UseHed.DesStr
        ' The header holds the project code as a number. It becomes text here, and SetHeader turns
        ' it back with GenStrings.ToInteger.
        _PrjCod = UseHed.PrjCod.ToString
        _DatTim = UseHed.DatTim

        ' Extract Drawing Extents
        _ExtBox = New Extents3d(New Point3d(UseHed.EasMin, UseHed.NorMin, UseHed.ElvMin), New Point3d(UseHed.EasMin, UseHed.NorMin, UseHed.ElvMin))
        _ExtBox.AddPoint(New Point3d(UseHed.EasMax, UseHed.NorMax, UseHed.ElvMax))

    End Sub
    ''' <summary>
    ''' Fills the caller's header in place with fixed format identifiers, the current metadata and
    ''' extents, and the live edge, point and triangle counts.
    ''' </summary>
    Private Sub SetHeader(ByRef UseHed As OldHeader)

        UseHed.CreNam = "" : UseHed.HdrStr = "MapWorks Surface Tin" : UseHed.HdrVer = 1
        UseHed.DesStr = CStr(_DesStr) : UseHed.PrjCod = GenStrings.ToInteger(_PrjCod)
        UseHed.DatTim = _DatTim : UseHed.EasMin = _ExtBox.MinPoint.X : UseHed.NorMin = _ExtBox.MinPoint.Y
        UseHed.ElvMin = _ExtBox.MinPoint.Z : UseHed.EasMax = _ExtBox.MaxPoint.X
        UseHed.NorMax = _ExtBox.MaxPoint.Y : UseHed.ElvMax = _ExtBox.MaxPoint.Z
        UseHed.NumEdg = _EdgLst.Count : UseHed.NumPts = _PntLst.Count : UseHed.NumTri = _TriLst.Count

    End Sub

End Class
