Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers for 3d faces (triangles and quadrilaterals of a surface). Slopes are percent, and
''' directions azimuths in degrees from north. Called as SupExtFace.Member; the forms called
''' unqualified or as extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtFace

    Private Sub New()
    End Sub

    ''' <summary>The four corners of the face in order (a triangle repeats its third).</summary>
    Public Shared Function Points(ByVal FacObj As Face) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        For VtxIdx As Short = 0 To 3
            RetLst.Add(FacObj.GetVertexAt(VtxIdx))
        Next
        Return RetLst
    End Function

    ''' <summary>The distinct corners of the face in order (three for a triangle).</summary>
    Public Shared Function UniquePoints(ByVal FacObj As Face) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        For Each VtxPnt As Point3d In Points(FacObj)
            If Not RetLst.Any(Function(P) P.IsEqualTo(VtxPnt)) Then RetLst.Add(VtxPnt)
        Next
        Return RetLst
    End Function

    ''' <summary>True when the face has three distinct corners.</summary>
    Public Shared Function IsTriangle(ByVal FacObj As Face) As Boolean
        Return UniquePoints(FacObj).Count = 3
    End Function

    ''' <summary>True when the corners run clockwise in plan.</summary>
    Public Shared Function IsClockwise(ByVal FacObj As Face) As Boolean
        Return SupExtPoint3d.Clockwise(UniquePoints(FacObj))
    End Function

    ''' <summary>Turns the order of the corners round (the first stays first).</summary>
    Public Shared Sub Reverse(ByVal FacObj As Face)
        Dim VtxLst As List(Of Point3d) = UniquePoints(FacObj)
        If Not FacObj.IsWriteEnabled Then FacObj.UpgradeOpen()
        Dim NewLst As New List(Of Point3d) From {VtxLst(0)}
        For VtxIdx As Integer = VtxLst.Count - 1 To 1 Step -1
            NewLst.Add(VtxLst(VtxIdx))
        Next
        If NewLst.Count = 3 Then NewLst.Add(NewLst(2))
        For VtxIdx As Short = 0 To 3
            FacObj.SetVertexAt(VtxIdx, NewLst(VtxIdx))
        Next
    End Sub

    ''' <summary>Sets every corner to the elevation.</summary>
    Public Shared Sub Flatten(ByVal FacObj As Face, ByVal NewElv As Double)
        If Not FacObj.IsWriteEnabled Then FacObj.UpgradeOpen()
        For VtxIdx As Short = 0 To 3
            FacObj.SetVertexAt(VtxIdx, SupExtPoint3d.Flattened(FacObj.GetVertexAt(VtxIdx), NewElv))
        Next
    End Sub

    ''' <summary>The centre (mean) of the distinct corners.</summary>
    Public Shared Function Centroid(ByVal FacObj As Face) As Point3d
        Return SupExtPoint3d.Average(UniquePoints(FacObj))
    End Function

    ''' <summary>The mean elevation of the distinct corners.</summary>
    Public Shared Function Average(ByVal FacObj As Face) As Double
        Return UniquePoints(FacObj).Average(Function(P) P.Z)
    End Function

    ''' <summary>The unit normal of the face, pointing up (or the Z axis for a face with no area).</summary>
    Public Shared Function Normal(ByVal FacObj As Face) As Vector3d
        Dim VtxLst As List(Of Point3d) = UniquePoints(FacObj)
        If VtxLst.Count < 3 Then Return Vector3d.ZAxis
        ' Newell's method takes every corner into account, so a warped quadrilateral gets its mean normal.
        Dim NrmX As Double = 0, NrmY As Double = 0, NrmZ As Double = 0
        For VtxIdx As Integer = 0 To VtxLst.Count - 1
            Dim CurPnt As Point3d = VtxLst(VtxIdx), NxtPnt As Point3d = VtxLst((VtxIdx + 1) Mod VtxLst.Count)
            NrmX += (CurPnt.Y - NxtPnt.Y) * (CurPnt.Z + NxtPnt.Z)
            NrmY += (CurPnt.Z - NxtPnt.Z) * (CurPnt.X + NxtPnt.X)
            NrmZ += (CurPnt.X - NxtPnt.X) * (CurPnt.Y + NxtPnt.Y)
        Next
        Dim NrmVec As New Vector3d(NrmX, NrmY, NrmZ)
        If NrmVec.Length = 0 Then Return Vector3d.ZAxis
        If NrmVec.Z < 0 Then NrmVec = NrmVec.Negate
        Return NrmVec.GetNormal
    End Function

    ''' <summary>The slope of the face in percent (rise over run of its steepest line).</summary>
    Public Shared Function Slope(ByVal FacObj As Face) As Double
        Dim NrmVec As Vector3d = Normal(FacObj)
        If NrmVec.Z = 0 Then Return Double.PositiveInfinity
        Return Sqrt(NrmVec.X ^ 2 + NrmVec.Y ^ 2) / NrmVec.Z * 100
    End Function

    ''' <summary>The azimuth (degrees from north) the face falls towards; 0 for a level face.</summary>
    Public Shared Function Direction(ByVal FacObj As Face) As Double
        Dim NrmVec As Vector3d = Normal(FacObj)
        If NrmVec.X = 0 AndAlso NrmVec.Y = 0 Then Return 0
        Return SupExtMath.Azimuth(Point3d.Origin, New Point3d(NrmVec.X, NrmVec.Y, 0))
    End Function

    ''' <summary>The area of the face in plan.</summary>
    Public Shared Function Area2D(ByVal FacObj As Face) As Double
        Return Abs(SupExtPoint3d.Area(UniquePoints(FacObj)))
    End Function

    ''' <summary>The area of the face in space.</summary>
    Public Shared Function Area3D(ByVal FacObj As Face) As Double
        Dim VtxLst As List(Of Point3d) = UniquePoints(FacObj)
        Dim RetAre As Double = 0
        For VtxIdx As Integer = 1 To VtxLst.Count - 2
            RetAre += (VtxLst(VtxIdx) - VtxLst(0)).CrossProduct(VtxLst(VtxIdx + 1) - VtxLst(0)).Length / 2
        Next
        Return RetAre
    End Function

    ''' <summary>
    ''' The face divided into DivCnt by DivCnt smaller faces (new, not in a drawing): a triangle
    ''' into triangles, a quadrilateral into quadrilaterals.
    ''' </summary>
    Public Shared Function SubDivide(ByVal FacObj As Face, ByVal DivCnt As Integer) As List(Of Face)
        Dim RetLst As New List(Of Face)
        Dim UseCnt As Integer = Max(1, DivCnt)
        Dim VtxLst As List(Of Point3d) = UniquePoints(FacObj)
        If VtxLst.Count = 3 Then
            ' Barycentric grid: row RowIdx holds UseCnt - RowIdx + 1 points.
            Dim PntAt = Function(RowIdx As Integer, ColIdx As Integer) As Point3d
                            Dim FacA As Double = (UseCnt - RowIdx - ColIdx) / UseCnt, FacB As Double = ColIdx / UseCnt, FacC As Double = RowIdx / UseCnt
                            Return New Point3d(VtxLst(0).X * FacA + VtxLst(1).X * FacB + VtxLst(2).X * FacC,
                                               VtxLst(0).Y * FacA + VtxLst(1).Y * FacB + VtxLst(2).Y * FacC,
                                               VtxLst(0).Z * FacA + VtxLst(1).Z * FacB + VtxLst(2).Z * FacC)
                        End Function
            For RowIdx As Integer = 0 To UseCnt - 1
                For ColIdx As Integer = 0 To UseCnt - RowIdx - 1
                    Dim PntA As Point3d = PntAt(RowIdx, ColIdx), PntB As Point3d = PntAt(RowIdx, ColIdx + 1), PntC As Point3d = PntAt(RowIdx + 1, ColIdx)
                    RetLst.Add(New Face(PntA, PntB, PntC, PntC, True, True, True, True))
                    If ColIdx < UseCnt - RowIdx - 1 Then
                        Dim PntD As Point3d = PntAt(RowIdx + 1, ColIdx + 1)
                        RetLst.Add(New Face(PntB, PntD, PntC, PntC, True, True, True, True))
                    End If
                Next
            Next
        ElseIf VtxLst.Count = 4 Then
            Dim PntAt = Function(UprIdx As Integer, VprIdx As Integer) As Point3d
                            Dim ParU As Double = UprIdx / UseCnt, ParV As Double = VprIdx / UseCnt
                            Dim BotPnt As Point3d = SupExtPoint3d.PartWayTo(VtxLst(0), VtxLst(1), ParU)
                            Dim TopPnt As Point3d = SupExtPoint3d.PartWayTo(VtxLst(3), VtxLst(2), ParU)
                            Return SupExtPoint3d.PartWayTo(BotPnt, TopPnt, ParV)
                        End Function
            For VprIdx As Integer = 0 To UseCnt - 1
                For UprIdx As Integer = 0 To UseCnt - 1
                    RetLst.Add(New Face(PntAt(UprIdx, VprIdx), PntAt(UprIdx + 1, VprIdx), PntAt(UprIdx + 1, VprIdx + 1), PntAt(UprIdx, VprIdx + 1), True, True, True, True))
                Next
            Next
        End If
        Return RetLst
    End Function

End Class
