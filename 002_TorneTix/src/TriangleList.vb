' Helpers that work on a list of Triangle values forming a triangulated surface, each taking the
' list as an argument; the module keeps no fields of its own. Some functions reshape the list
' (flattening, capping elevations), some summarize it (extents, statistics, cut and fill against a
' second list) and one writes it as a LandXML TIN file. Others derive topology: boundary or all
' edges, edges at a vertex, neighbors by shared segment, and Voronoi segments from perpendicular
' bisectors. Voronoi calls GetEdges first to get the outer boundary it tests open cells against.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.IO
Imports DotNetSupp

Public Module TriangleList
    ''' <summary>
    ''' Builds new triangles with the same X and Y but Z replaced by NewElv, e.g. a vertex (10, 20,
    ''' 35.2) with NewElv 5 becomes (10, 20, 5); the input triangles are only read, not changed.
    ''' </summary>
    Public Function Flattened(TriLst As List(Of Triangle), Optional NewElv As Double = 0.0) As List(Of Triangle)
        Dim Result As New List(Of Triangle)
        For Each Tri As Triangle In TriLst
            Dim PntA = Tri.PointA
            Dim PntB = Tri.PointB
            Dim PntC = Tri.PointC
            PntA = New Point3d(PntA.X, PntA.Y, NewElv)
            PntB = New Point3d(PntB.X, PntB.Y, NewElv)
            PntC = New Point3d(PntC.X, PntC.Y, NewElv)
            Result.Add(New Triangle(PntA, PntB, PntC))
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Caps each vertex elevation at MaxElv by calling SetElevAbsolute with the smaller of Z and
    ''' MaxElv, so Z 12 with MaxElv 10 becomes 10 while Z 8 stays 8; the triangles read from the
    ''' list are the ones added to the result.
    ''' </summary>
    Public Function Maximized(TriLst As List(Of Triangle), MaxElv As Double) As List(Of Triangle)
        Dim Result As New List(Of Triangle)
        For I = 0 To TriLst.Count - 1
            Dim Tri As Triangle = TriLst(I)
            Tri.PointA.SetElevAbsolute(Math.Min(Tri.PointA.Z, MaxElv))
            Tri.PointB.SetElevAbsolute(Math.Min(Tri.PointB.Z, MaxElv))
            Tri.PointC.SetElevAbsolute(Math.Min(Tri.PointC.Z, MaxElv))
            Result.Add(Tri)
        Next
        Return Result
    End Function
    ''' <summary>
    ''' The function name is the result variable, grown by every vertex; an empty list returns an
    ''' Extents3d to which no point was added.
    ''' </summary>
    Public Function Extents(TriLst As List(Of Triangle)) As Extents3d
        Extents = New Extents3d()
        For Each Tri As Triangle In TriLst
            Extents.AddPoint(Tri.PointA)
            Extents.AddPoint(Tri.PointB)
            Extents.AddPoint(Tri.PointC)
        Next
    End Function
    ''' <summary>
    ''' Point ids are positions in a duplicate-free list sorted by Point3dByXY, so each face can
    ''' find its corner ids by binary search with the same ordering. Returns True once the writer
    ''' block completes; exceptions from opening or writing the file are not caught here.
    ''' </summary>
    Public Function WriteXML(TriLst As List(Of Triangle), FilNam As String, Optional DesStr As String = "") As Boolean
        Dim ID1, ID2, ID3 As Integer
        Dim PointsLst As New List(Of Point3d)
        For Each Tri As Triangle In TriLst
            PointsLst.Add(Tri.PointA)
            PointsLst.Add(Tri.PointB)
            PointsLst.Add(Tri.PointC)
        Next
        ' Purging before sorting makes each shared vertex appear once in Pnts, e.g. two triangles
        ' sharing an edge give six corners but four points.
        SupExtPoint3d.PurgeDups(PointsLst)
        PointsLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)
        ' The search comparer wraps the same comparison used for the sort; BinarySearch only gives
        ' meaningful results on a list ordered by the comparer it searches with.
        Dim PntCmp As IComparer(Of Point3d) = Comparer(Of Point3d).Create(New Comparison(Of Point3d)(AddressOf SupExtPoint3d.Point3dByXY))
        ' Only a positive unit value writes a Units block; 2 writes the imperial foot element, 6
        ' the metric meter element, and any other positive value leaves the block empty.
        Dim UniInt As Integer = SupExtEditor.InsUnits(SupExtEditor.ActEdt())
        ' Append is False, so an existing file of that name is overwritten; text goes out in the
        ' system default encoding.
        Using ObjStrWri As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
            ObjStrWri.WriteLine("<?xml version='1.0'?>")
            ObjStrWri.WriteLine("<LandXML xmlns='http://www.landxml.org/schema/LandXML-1.2' xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance' xsi:schemaLocation='http://www.landxml.org/schema/LandXML-1.2 http://www.landxml.org/schema/LandXML-1.2/LandXML-1.2.xsd' date='2020-06-29' time='18:14:22' version='1.2' language='English' readOnly='false'>")
            ObjStrWri.WriteLine("  <Project name='" & Path.GetFileNameWithoutExtension(FilNam) & "'/>")
            If UniInt > 0 Then
                ObjStrWri.WriteLine("  <Units>")
                Select Case UniInt
                    Case 2
                        ObjStrWri.WriteLine(StrDup(4, " ") & "<Imperial linearUnit='foot' areaUnit='squareFoot' volumeUnit='cubicYard' angularUnit='decimal degrees' directionUnit='decimal degrees' temperatureUnit='fahrenheit' pressureUnit='inHG'/>")
                    Case 6
                        ObjStrWri.WriteLine(StrDup(4, " ") & "<Metric linearUnit='meter' areaUnit='squareMeter' volumeUnit='cubicMeter' angularUnit='decimal degrees' directionUnit='decimal degrees' temperatureUnit='fahrenheit' pressureUnit='inHG'/>")
                End Select
                ObjStrWri.WriteLine("  </Units>")
            End If
            ObjStrWri.WriteLine("  <Application name='MapWorks' version='" & My.Application.Info.Version.ToString & "' manufacturer='AlreMex LLC' manufacturerURL='www.alremex.com'/>")
            ObjStrWri.WriteLine("  <Surfaces>")
            ' The surface takes its name from the file name without extension, and DesStr becomes
            ' its desc attribute, both wrapped in double quotes.
            ObjStrWri.WriteLine("    <Surface name=" & GenStrings.InQuotes(Path.GetFileNameWithoutExtension(FilNam), """") & " desc=" & GenStrings.InQuotes(DesStr, """") & ">")
            ObjStrWri.WriteLine("      <Definition surfType=" & GenStrings.InQuotes("TIN", """") & ">")
            ObjStrWri.WriteLine("        <Pnts>")
            For I As Long = 0 To PointsLst.Count - 1
                ' Single quotes in the template are swapped for double quotes before formatting;
                ' coordinates go out as Y, X, Z, the northing-easting-elevation order of LandXML
                ' points, with ids counting from 0.
                ObjStrWri.WriteLine(String.Format("          <P id='{0}'>{1} {2} {3}</P>".Replace("'", Chr(34)), I, PointsLst(CInt(I)).Y, PointsLst(CInt(I)).X, PointsLst(CInt(I)).Z))
            Next
            ObjStrWri.WriteLine("        </Pnts>")
            ObjStrWri.WriteLine("        <Faces>")
            For Each Tri As Triangle In TriLst
                ' Each corner is looked up in the sorted point list, so a face line holds the
                ' three point ids in the triangle's own A, B, C order.
                ID1 = PointsLst.BinarySearch(Tri.PointA, PntCmp)
                ID2 = PointsLst.BinarySearch(Tri.PointB, PntCmp)
                ID3 = PointsLst.BinarySearch(Tri.PointC, PntCmp)
                ObjStrWri.WriteLine(String.Format("          <F>{0} {1} {2}</F>", ID1, ID2, ID3))
            Next
            ObjStrWri.WriteLine("        </Faces>")
            ObjStrWri.WriteLine("      </Definition>")
            ObjStrWri.WriteLine("    </Surface>")
            ObjStrWri.WriteLine("  </Surfaces>")
            ObjStrWri.WriteLine("</LandXML>")
            ObjStrWri.Close()
        End Using
        WriteXML = True
    End Function

    ''' <summary>
    ''' Counts how many triangles contribute each edge, keyed in plan by both endpoints at two
    ''' decimals, so Z is ignored and ends closer than the rounding merge. By default only edges
    ''' counted once are returned, which are the mesh boundary; IncAll returns each distinct edge
    ''' once. Example: two triangles sharing edge (0,0)-(1,1) give that key a count of 2, so the
    ''' default result holds the other four edges.
    ''' </summary>
    Public Function GetEdges(TriLst As List(Of Triangle), Optional IncAll As Boolean = False) As List(Of Segment)
        Dim EdgLst As New List(Of Segment)
        GetEdges = EdgLst
        Dim IdCnt As New Dictionary(Of String, Integer)
        Dim IdSeg As New Dictionary(Of String, Segment)
        Dim StrEdt As String
        Dim EdtCnt As Integer
        For Each Tri As Triangle In TriLst
            Dim SegLst As List(Of Segment) = Tri.Segments
            For Each Seg As Segment In SegLst
                ' The key depends on Normalize giving a shared edge the same endpoint order from
                ' both triangles that own it.
                Seg.Normalize()
                'detect segments in opposing directions
                StrEdt = Seg.BegPnt.X.ToString("0.00") & "|" & Seg.BegPnt.Y.ToString("0.00") & "|" & Seg.EndPnt.X.ToString("0.00") & "|" & Seg.EndPnt.Y.ToString("0.00")
                If Not IdCnt.ContainsKey(StrEdt) Then
                    IdCnt.Add(StrEdt, 1)
                    ' The first segment seen for a key is the one returned; later matches only
                    ' raise its count.
                    IdSeg.Add(StrEdt, Seg)
                Else
                    EdtCnt = IdCnt(StrEdt)
                    IdCnt(StrEdt) = EdtCnt + 1
                End If
            Next
        Next
        If IncAll Then
            For Each Item In IdCnt
                EdgLst.Add(IdSeg(Item.Key))
            Next
        Else
            For Each Item In IdCnt
                If Item.Value = 1 Then
                    EdgLst.Add(IdSeg(Item.Key))
                End If
            Next
        End If
        Return EdgLst
    End Function

    ''' <summary>
    ''' Returns the edges leaving TriPnt, matching vertices after rounding X, Y and Z to four
    ''' decimals. Each triangle contributes at most once, from the first of A, B, C that matches,
    ''' adding its two edges that start at that vertex through SegmentList.CheckAdd.
    ''' </summary>
    Public Function GetEdgesAt(TriLst As List(Of Triangle), TriPnt As Point3d) As List(Of Segment)
        Dim Result As New List(Of Segment)
        Dim RndPnt As Point3d = SupExtPoint3d.Rounded(TriPnt, 4)
        For Each Tri As Triangle In TriLst
            If SupExtPoint3d.Rounded(Tri.PointA, 4).Equals(RndPnt) Then
                SegmentList.CheckAdd(Result, New Segment(Tri.PointA, Tri.PointB))
                SegmentList.CheckAdd(Result, New Segment(Tri.PointA, Tri.PointC))
            ElseIf SupExtPoint3d.Rounded(Tri.PointB, 4).Equals(RndPnt) Then
                SegmentList.CheckAdd(Result, New Segment(Tri.PointB, Tri.PointA))
                SegmentList.CheckAdd(Result, New Segment(Tri.PointB, Tri.PointC))
            ElseIf SupExtPoint3d.Rounded(Tri.PointC, 4).Equals(RndPnt) Then
                SegmentList.CheckAdd(Result, New Segment(Tri.PointC, Tri.PointA))
                SegmentList.CheckAdd(Result, New Segment(Tri.PointC, Tri.PointB))
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Gathers per-triangle plan and surface areas, slopes and side lengths in lists kept in step
    ''' by index, then derives point figures from the deduplicated vertices. Values are formatted
    ''' with four decimals and slope points with two, under display labels used as keys.
    ''' </summary>
    Public Function Statistics(TriLst As List(Of Triangle)) As Dictionary(Of String, String)
        Dim ElvLst As List(Of Double)
        Dim AreLst2D As New List(Of Double)
        Dim SumAre2D As Double
        Dim EdgLst As New List(Of Double)
        Dim AreLst3D As New List(Of Double)
        Dim SlpLst As New List(Of Double)
        Dim PntLst As New List(Of Point3d)
        Dim MinSlp As Double = Double.MaxValue
        Dim MinPnt As New Point3d
        Dim MaxSlp As Double = Double.MinValue
        Dim MaxPnt As New Point3d
        Dim SumAre3D As Double
        Dim PntExt As Extents3d
        For Each Tri As Triangle In TriLst
            PntLst.AddRange(Tri.Points)
            Dim Are2D As Double = Tri.Area2D
            Dim Are3D As Double = Tri.Area3D
            SumAre2D += Are2D
            AreLst2D.Add(Are2D)
            SumAre3D += Are3D
            AreLst3D.Add(Are3D)
            Dim TriSlp As Double = Tri.Slope
            SlpLst.Add(TriSlp)
            EdgLst.Add(Tri.SideAB)
            EdgLst.Add(Tri.SideBC)
            EdgLst.Add(Tri.SideCA)
            ' Strict comparisons keep the first triangle among ties; with an empty list MinPnt and
            ' MaxPnt stay at the default origin.
            If TriSlp < MinSlp Then
                MinSlp = TriSlp
                MinPnt = Tri(-1)
            End If
            If TriSlp > MaxSlp Then
                MaxSlp = TriSlp
                MaxPnt = Tri(-1)
            End If
        Next
        ' Shared vertices are counted once for the point count, extents and elevation average and
        ' median.
        SupExtPoint3d.PurgeDups(PntLst)
        PntExt = SupExtPoint3d.Extents(PntLst)
        ElvLst = SupExtPoint3d.Elevations(PntLst)
        Dim Result As New Dictionary(Of String, String)
        Result.Add("Number of Points: ", PntLst.Count.ToString())
        Result.Add("Minimum X Coordinate:", PntExt.MinPoint.X.ToString("F4"))
        Result.Add("Minimum Y Coordinate:", PntExt.MinPoint.Y.ToString("F4"))
        Result.Add("Maximum X Coordinate:", PntExt.MaxPoint.X.ToString("F4"))
        Result.Add("Maximum Y Coordinate:", PntExt.MaxPoint.Y.ToString("F4"))
        Result.Add("Minimimum Elevation:", PntExt.MinPoint.Z.ToString("F4"))
        Result.Add("Maximimum Elevation:", PntExt.MaxPoint.Z.ToString("F4"))
        Result.Add("Average Elevation:", GenDouble.Average(ElvLst).ToString("F4"))
        Result.Add("Median Elevation:", GenDouble.Median(ElvLst).ToString("F4"))
        Result.Add("Number of Triangles: ", TriLst.Count.ToString())
        Result.Add("Surface (Slope) Area:", SumAre3D.ToString("F4"))
        Result.Add("Planar (Flat) Area:", SumAre2D.ToString("F4"))
        Result.Add("Planar Area Minimum:", GenDouble.Minimum(AreLst2D).ToString("F4"))
        Result.Add("Planar Area Maximum:", GenDouble.Maximum(AreLst2D).ToString("F4"))
        Result.Add("Minimum Edge Length:", GenDouble.Minimum(EdgLst).ToString("F4"))
        Result.Add("Maximum Edge Length:", GenDouble.Maximum(EdgLst).ToString("F4"))
        Result.Add("Minimum Slope Value:", GenDouble.Minimum(SlpLst).ToString("F4"))
        Result.Add("Minimum Slope Point:", SupExtPoint3d.ToStringXYZ(MinPnt, "F2"))
        Result.Add("Maximum Slope Value:", GenDouble.Maximum(SlpLst).ToString("F4"))
        Result.Add("Maximum Slope Point:", SupExtPoint3d.ToStringXYZ(MaxPnt, "F2"))
        Result.Add("Simple Average Slope:", GenDouble.Average(SlpLst).ToString("F4"))
        ' These averages weight each slope by the matching triangle's plan or surface area,
        ' relying on SlpLst and the area lists having equal length and order.
        Result.Add("Weighted Avg2D Slope:", GenDouble.Average(SlpLst, AreLst2D).ToString("F4"))
        Result.Add("Weighted Avg3D Slope:", GenDouble.Average(SlpLst, AreLst3D).ToString("F4"))
        Result.Add("Median Slope Value:", GenDouble.Median(SlpLst).ToString("F4"))
        Return Result
    End Function
    Public Function Volumes(BasLst As List(Of Triangle), CmpLst As List(Of Triangle)) As Triangulation.VolResults
        Dim VolDif As Double, ElvDifAA, ElvDifBB, ElvDifCC As Double
        Dim Result As New Triangulation.VolResults()
        For I = 0 To BasLst.Count - 1
            Dim BasTri As Triangle = BasLst(I)
            Dim CmpTri As Triangle = CmpLst(I)
            VolDif = 0
            Dim TriPntA As Point2d = SupExtPoint3d.To2D(SupExtPoint3d.Rounded(BasTri.PointA, 5))
            If TriPntA.IsEqualTo(SupExtPoint3d.To2D(SupExtPoint3d.Rounded(CmpTri.PointA, 5))) Then
                Dim TriPntB As Point2d = SupExtPoint3d.To2D(SupExtPoint3d.Rounded(BasTri.PointB, 5))
                If TriPntB.IsEqualTo(SupExtPoint3d.To2D(SupExtPoint3d.Rounded(CmpTri.PointB, 5))) Then
                    Dim TriPntC As Point2d = SupExtPoint3d.To2D(SupExtPoint3d.Rounded(BasTri.PointC, 5))
                    If TriPntC.IsEqualTo(SupExtPoint3d.To2D(SupExtPoint3d.Rounded(CmpTri.PointC, 5))) Then
                        ElvDifAA = CmpTri.PointA.Z - BasTri.PointA.Z
                        ElvDifBB = CmpTri.PointB.Z - BasTri.PointB.Z
                        ElvDifCC = CmpTri.PointC.Z - BasTri.PointC.Z
                        If ElvDifAA.Equals(0.0) AndAlso ElvDifBB.Equals(0.0) AndAlso ElvDifCC.Equals(0.0) Then
                            VolDif = 0
                        Else
                            'If computed values, should be as correct as any straight line approximation 
                            VolDif = (ElvDifAA + ElvDifBB + ElvDifCC) * BasTri.Area2D / 3.0
                        End If
                    End If
                End If
            End If
            Dim BasAre2D As Double = BasTri.Area2D
            Dim CmpAre3D As Double = CmpTri.Area3D
            ' The sign of VolDif chooses the bucket; cut volume is stored as a positive magnitude.
            If VolDif = 0 Then
                Result.NonAre += BasAre2D
            ElseIf VolDif < 0 Then
                Result.CutAre += BasAre2D
                Result.CutVol += Math.Abs(VolDif)
            ElseIf VolDif > 0 Then
                Result.FilAre += BasAre2D
                Result.FilVol += VolDif
            End If
            ' FltAre totals every base plan area, while PriAre and SecAre both total the compared
            ' surface area.
            Result.FltAre += BasAre2D
            Result.PriAre += CmpAre3D
            Result.SecAre += CmpAre3D
        Next
        ' Total area is the sum of the three buckets, which equals FltAre since each pair lands in
        ' exactly one.
        Result.TotAre = Result.CutAre + Result.FilAre + Result.NonAre
        Result.ValRes = True
        Return Result
    End Function
    ''' <summary>
    ''' Linear scan returning the lowest index whose Encloses is true, or -1 when none does or the
    ''' list is empty.
    ''' </summary>
    Public Function FindTriangleAt(TriLst As List(Of Triangle), EncPnt As Point3d) As Integer
        FindTriangleAt = -1
        For I = 0 To TriLst.Count - 1
            If TriLst(I).Encloses(EncPnt) Then
                FindTriangleAt = I
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Builds, for every triangle index, the list of other triangle indices sharing a segment as
    ''' judged by CompareId. The inner loops stop at the first match, so a neighbor is listed once
    ''' even if more segments match. Every triangle is compared with every other, so the work grows
    ''' with the square of the count; the start and elapsed time are echoed to the active editor.
    ''' </summary>
    Public Function FindAllNeighbors(TriLst As List(Of Triangle)) As List(Of List(Of Integer))
        Dim StrTim = Now()
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Determining Neighbors ... ")
        GenSystem.DoEvents()
        Dim result As New List(Of List(Of Integer))
        For PriInd = 0 To TriLst.Count - 1
            Dim TriNbr As New List(Of Integer)
            Dim CntLst As List(Of Segment) = TriLst(PriInd).Segments
            For SecInd = 0 To TriLst.Count - 1
                If PriInd.Equals(SecInd) Then Continue For
                Dim OthInt As Integer = -1
                Dim OthLst As List(Of Segment) = TriLst(SecInd).Segments
                For Each CntSeg As Segment In CntLst
                    For Each OthSeg As Segment In OthLst
                        If CntSeg.CompareId(OthSeg) Then
                            OthInt = SecInd
                            Exit For
                        End If
                    Next
                    If OthInt > -1 Then Exit For
                Next
                If OthInt > -1 Then
                    TriNbr.Add(OthInt)
                End If
            Next
            result.Add(TriNbr)
        Next
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Determining Neighbors ... " & Now().Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        Return result
    End Function
    ''' <summary>
    ''' Same shared-segment test as one row of FindAllNeighbors, for the triangle at PriInd only and
    ''' without progress messages.
    ''' </summary>
    Function FindNeighbors(TriLst As List(Of Triangle), PriInd As Integer) As List(Of Integer)
        FindNeighbors = New List(Of Integer)
        Dim CntLst As List(Of Segment) = TriLst(PriInd).Segments
        For SecInd = 0 To TriLst.Count - 1
            If PriInd.Equals(SecInd) Then Continue For
            Dim OthInt As Integer = -1
            Dim OthLst As List(Of Segment) = TriLst(SecInd).Segments
            For Each CntSeg As Segment In CntLst
                For Each OthSeg As Segment In OthLst
                    If CntSeg.CompareId(OthSeg) Then
                        OthInt = SecInd
                        Exit For
                    End If
                Next
                If OthInt > -1 Then Exit For
            Next
            If OthInt > -1 Then
                FindNeighbors.Add(OthInt)
            End If
        Next
    End Function

    ''' <summary>
    ''' Holds an Extents3d together with bottom and top row and left and right column bounds.
    ''' </summary>
    Public Structure TriIndex
        Public ActExt As Extents3d
        Public BotRow, TopRow, LftCol, RgtCol As Integer
    End Structure

    ''' <summary>
    ''' Finds each triangle's circumcenter from the perpendicular bisectors of its sides, then turns
    ''' each bisector into a Voronoi segment between the circumcenters lying on it. A bisector is
    ''' split by its midpoint into two directions, and circumcenters are sorted to a side by
    ''' comparing plan azimuths rounded to TolDec decimals.
    ''' </summary>
    Public Function Voronoi(TriLst As List(Of Triangle), Optional TolDec As Integer = 8) As List(Of Segment)
        Dim InPntA, InPntB As New Point3d
        Dim StrTim = Now()
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Analyzing (" & TriLst.Count & ") Triangles ... ")
        GenSystem.DoEvents()
        Dim InPntC As New Point3d
        Dim VorLni As New List(Of Segment)
        ' Edges used by one triangle only form the boundary; they are joined into rings, the first
        ' one is taken and made clockwise for the enclosure tests below.
        Dim EdgLni As List(Of Segment) = GetEdges(TriLst)
        Dim EdgVrt As System.Collections.Generic.List(Of Point3d) = SegmentList.JoinVectors(EdgLni)(0)
        If Not SupExtPoint3d.Clockwise(EdgVrt) Then EdgVrt.Reverse()
        Dim VorSeg As New List(Of Segment)
        Dim VorPnt As New List(Of Point3d)
        For Each Tri As Triangle In TriLst
            ' Triangles are turned counterclockwise first so left and right of each side mean the
            ' same thing in every triangle.
            If Tri.Clockwise Then Tri.Reverse()
            Dim SlfAB As Double = SupExtMath.Distance(Tri.PointA, Tri.PointB) / 2.0
            Dim SlfBC As Double = SupExtMath.Distance(Tri.PointB, Tri.PointC) / 2.0
            Dim SlfCA As Double = SupExtMath.Distance(Tri.PointC, Tri.PointA) / 2.0
            ' The two ends of each bisector come from PointLeft and PointRight, called with half
            ' the side length and 0.5.
            Dim MnpABLft As Point3d = SupExtPoint3d.PointLeft(Tri.PointA, Tri.PointB, SlfAB, 0.5)
            Dim MnpABRht As Point3d = SupExtPoint3d.PointRight(Tri.PointA, Tri.PointB, SlfAB, 0.5)
            Dim MnpBCLft As Point3d = SupExtPoint3d.PointLeft(Tri.PointB, Tri.PointC, SlfBC, 0.5)
            Dim MnpBCRht As Point3d = SupExtPoint3d.PointRight(Tri.PointB, Tri.PointC, SlfBC, 0.5)
            Dim MnpCALft As Point3d = SupExtPoint3d.PointLeft(Tri.PointC, Tri.PointA, SlfCA, 0.5)
            Dim MnpCARht As Point3d = SupExtPoint3d.PointRight(Tri.PointC, Tri.PointA, SlfCA, 0.5)
            ' Two bisectors meet at the circumcenter, which is kept only when all three
            ' intersections agree after rounding to TolDec decimals. Each takes its elevation
            ' along another bisector, so they are compared and kept in plan.
            Dim Int1 As Integer = SupExtMath.PntIntDirDir(MnpABRht, MnpABLft, MnpBCRht, MnpBCLft, InPntA)
            Dim Int2 As Integer = SupExtMath.PntIntDirDir(MnpBCRht, MnpBCLft, MnpCARht, MnpCALft, InPntB)
            Dim Int3 As Integer = SupExtMath.PntIntDirDir(MnpCARht, MnpCALft, MnpABRht, MnpABLft, InPntC)
            InPntA = SupExtPoint3d.Flattened(InPntA, 0) : InPntB = SupExtPoint3d.Flattened(InPntB, 0) : InPntC = SupExtPoint3d.Flattened(InPntC, 0)
            Dim InPnt1 As Point3d = SupExtPoint3d.Rounded(InPntA, TolDec)
            ' With the default TolDec of 8 the three intersections must agree to eight decimals in
            ' every coordinate; a triangle failing this adds neither its circumcenter nor its
            ' bisectors.
            If InPnt1.Equals(SupExtPoint3d.Rounded(InPntB, TolDec)) AndAlso SupExtPoint3d.Rounded(InPntB, TolDec).Equals(SupExtPoint3d.Rounded(InPntC, TolDec)) Then
                SupExtPoint3d.CheckAdd(VorPnt, InPntA)
                SegmentList.CheckAdd(VorSeg, New Segment(MnpABRht, MnpABLft))
                SegmentList.CheckAdd(VorSeg, New Segment(MnpBCRht, MnpBCLft))
                SegmentList.CheckAdd(VorSeg, New Segment(MnpCARht, MnpCALft))
            End If
        Next
        Dim ActAng, StrAng, EndAng As Double
        For Each Seg As Segment In VorSeg
            Dim LftPnts As New List(Of Point3d)
            Dim RgtPnts As New List(Of Point3d)
            ' A circumcenter lying on this bisector has, from the midpoint, the same rounded
            ' azimuth as one end. Example: midpoint (5,0), BegPnt (5,3), EndPnt (5,-3); a center
            ' at (5,2) goes left, one at (5,-4) right, giving segment (5,2)-(5,-4).
            Dim SegMpt As Point3d = SupExtPoint3d.Flattened(Seg.MidPnt, 0)
            StrAng = GenDouble.RoundTo(SupExtMath.Azimuth(SegMpt, Seg.BegPnt), TolDec)
            EndAng = GenDouble.RoundTo(SupExtMath.Azimuth(SegMpt, Seg.EndPnt), TolDec)
            For Each VorPnt1 As Point3d In VorPnt
                ActAng = GenDouble.RoundTo(SupExtMath.Azimuth(SegMpt, VorPnt1), TolDec)
                If ActAng.Equals(StrAng) Then
                    LftPnts.Add(VorPnt1)
                ElseIf ActAng.Equals(EndAng) Then
                    RgtPnts.Add(VorPnt1)
                End If
            Next
            ' One center in each direction is the usual interior case: the side is shared and the
            ' segment joins the two triangles' centers.
            If LftPnts.Count = 1 AndAlso RgtPnts.Count = 1 Then
                VorLni.Add(New Segment(LftPnts.Item(0), RgtPnts.Item(0)))
            ElseIf LftPnts.Count = 2 And RgtPnts.Count = 0 Then
                SupExtPoint3d.SortByDist(LftPnts, SegMpt)
                VorLni.Add(New Segment(LftPnts.Item(0), LftPnts.Item(1)))
            ElseIf LftPnts.Count = 0 And RgtPnts.Count = 2 Then
                SupExtPoint3d.SortByDist(RgtPnts, SegMpt)
                VorLni.Add(New Segment(RgtPnts.Item(0), RgtPnts.Item(1)))
            ElseIf LftPnts.Count = 1 And RgtPnts.Count = 0 Then
                If SupExtPoint3d.Encloses(EdgVrt, LftPnts.Item(0)) Then
                    VorLni.Add(New Segment(LftPnts.Item(0), SegMpt, 0, -1))
                End If
            ElseIf LftPnts.Count = 0 And RgtPnts.Count = 1 Then
                If SupExtPoint3d.Encloses(EdgVrt, RgtPnts.Item(0)) Then
                    VorLni.Add(New Segment(RgtPnts.Item(0), SegMpt, 0, -1))
                End If
            End If
        Next
        ' The same message is echoed again with the elapsed seconds, four decimals.
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Analyzing (" & TriLst.Count & ") Triangles ... " & Now().Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        Return VorLni
    End Function

End Module
