Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Work on lists of segments: unique adds, joining into point chains (contours, borders),
''' breaking at and trimming to boundaries, crossing tests. Ends are matched in plan.
''' </summary>
Public NotInheritable Class SegmentList

    Private Sub New()
    End Sub

    ''' <summary>
    ''' True when a segment of SegLst joins BegPnt and EndPnt, in either direction.
    ''' </summary>
    Public Shared Function Contains(ByVal SegLst As List(Of Segment), ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Boolean
        Dim TstSeg As New Segment(BegPnt, EndPnt)
        For Each CurSeg As Segment In SegLst
            If CurSeg.Compare2d(TstSeg) <> 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Adds NewSeg unless a segment joining the same two points is already in SegLst.
    ''' </summary>
    Public Shared Sub CheckAdd(ByVal SegLst As List(Of Segment), ByVal NewSeg As Segment)
        If Not Contains(SegLst, NewSeg.BegPnt, NewSeg.EndPnt) Then SegLst.Add(NewSeg)
    End Sub

    ''' <summary>
    ''' Joins segments meeting end to end into point chains, in either direction. Open chains come
    ''' first, running from one free end to the other; a closed chain repeats its first point at
    ''' the end. Every segment is used once.
    ''' </summary>
    Public Shared Function JoinVectors(ByVal SegLst As List(Of Segment)) As List(Of List(Of Point3d))

        Dim RetLst As New List(Of List(Of Point3d))
        Dim EndMap As New Dictionary(Of String, List(Of Integer))
        For Idx As Integer = 0 To SegLst.Count - 1
            AddEnd(EndMap, PlanKey(SegLst(Idx).BegPnt), Idx)
            AddEnd(EndMap, PlanKey(SegLst(Idx).EndPnt), Idx)
        Next
        Dim UsdSeg(SegLst.Count - 1) As Boolean

        ' Chains start at free ends (met by an odd number of segments) before closed loops.
        Dim StrLst As New List(Of Integer)
        For Idx As Integer = 0 To SegLst.Count - 1
            If EndMap(PlanKey(SegLst(Idx).BegPnt)).Count Mod 2 = 1 OrElse EndMap(PlanKey(SegLst(Idx).EndPnt)).Count Mod 2 = 1 Then StrLst.Add(Idx)
        Next
        For Idx As Integer = 0 To SegLst.Count - 1
            StrLst.Add(Idx)
        Next

        For Each StrIdx As Integer In StrLst
            If UsdSeg(StrIdx) Then Continue For
            Dim StrSeg As Segment = SegLst(StrIdx)
            Dim BegPnt As Point3d = StrSeg.BegPnt, NxtPnt As Point3d = StrSeg.EndPnt
            ' Begin from the free end where there is one.
            If EndMap(PlanKey(StrSeg.BegPnt)).Count Mod 2 = 0 AndAlso EndMap(PlanKey(StrSeg.EndPnt)).Count Mod 2 = 1 Then
                BegPnt = StrSeg.EndPnt : NxtPnt = StrSeg.BegPnt
            End If
            UsdSeg(StrIdx) = True
            Dim Chain As New List(Of Point3d) From {BegPnt, NxtPnt}
            Do
                Dim NxtIdx As Integer = -1
                For Each CanIdx As Integer In EndMap(PlanKey(NxtPnt))
                    If Not UsdSeg(CanIdx) Then NxtIdx = CanIdx : Exit For
                Next
                If NxtIdx < 0 Then Exit Do
                UsdSeg(NxtIdx) = True
                Dim NxtSeg As Segment = SegLst(NxtIdx)
                NxtPnt = If(PlanKey(NxtSeg.BegPnt) = PlanKey(NxtPnt), NxtSeg.EndPnt, NxtSeg.BegPnt)
                Chain.Add(NxtPnt)
            Loop
            RetLst.Add(Chain)
        Next

        Return RetLst

    End Function

    ''' <summary>
    ''' Splits every segment of SegLst where it crosses a side of the closed boundary BndPts. The
    ''' pieces keep the segment's tag and take interpolated elevations.
    ''' </summary>
    Public Shared Sub BreakCrossing(ByVal SegLst As List(Of Segment), ByVal BndPts As List(Of Point3d))
        If BndPts Is Nothing OrElse BndPts.Count < 2 Then Exit Sub
        Dim NewLst As New List(Of Segment)
        For Each CurSeg As Segment In SegLst
            Dim ParLst As New List(Of Double)
            For BndIdx As Integer = 0 To BndPts.Count - 1
                Dim SidBeg As Point3d = BndPts(BndIdx)
                Dim SidEnd As Point3d = BndPts((BndIdx + 1) Mod BndPts.Count)
                Dim ParVal As Double
                If CrossParameter(CurSeg.BegPnt, CurSeg.EndPnt, SidBeg, SidEnd, ParVal) AndAlso
                   ParVal > 1.0E-9 AndAlso ParVal < 1.0 - 1.0E-9 AndAlso Not ParLst.Contains(ParVal) Then
                    ParLst.Add(ParVal)
                End If
            Next
            If ParLst.Count = 0 Then
                NewLst.Add(CurSeg)
            Else
                ParLst.Sort()
                ParLst.Add(1.0)
                Dim PrvPnt As Point3d = CurSeg.BegPnt
                For Each ParVal As Double In ParLst
                    Dim CutPnt As Point3d = CurSeg.EndPnt
                    If ParVal < 1.0 Then
                        CutPnt = New Point3d(CurSeg.BegPnt.X + (CurSeg.EndPnt.X - CurSeg.BegPnt.X) * ParVal,
                                             CurSeg.BegPnt.Y + (CurSeg.EndPnt.Y - CurSeg.BegPnt.Y) * ParVal,
                                             CurSeg.BegPnt.Z + (CurSeg.EndPnt.Z - CurSeg.BegPnt.Z) * ParVal)
                    End If
                    Dim PceSeg As New Segment(PrvPnt, CutPnt)
                    PceSeg.TagDbl = CurSeg.TagDbl
                    NewLst.Add(PceSeg)
                    PrvPnt = CutPnt
                Next
            End If
        Next
        SegLst.Clear()
        SegLst.AddRange(NewLst)
    End Sub

    ''' <summary>
    ''' Removes the segments lying outside an internal boundary (key 1) or inside an external
    ''' boundary (key 2), judged at their mid points; break them at the boundaries first.
    ''' </summary>
    Public Shared Sub CleanupBounds(ByVal SegLst As List(Of Segment), ByVal BndCol As List(Of KeyValuePair(Of Integer, List(Of Point3d))))
        If BndCol Is Nothing Then Exit Sub
        SegLst.RemoveAll(Function(CurSeg As Segment)
                             Dim MidPnt As Point3d = CurSeg.MidPnt
                             For Each BndKvp As KeyValuePair(Of Integer, List(Of Point3d)) In BndCol
                                 If BndKvp.Value Is Nothing OrElse BndKvp.Value.Count < 3 Then Continue For
                                 Dim InsBnd As Boolean = InsideFigure(BndKvp.Value, MidPnt)
                                 If BndKvp.Key = 1 AndAlso Not InsBnd Then Return True
                                 If BndKvp.Key = 2 AndAlso InsBnd Then Return True
                             Next
                             Return False
                         End Function)
    End Sub

    ''' <summary>
    ''' True when two segments of SegLst cross in plan anywhere but at an end they share.
    ''' </summary>
    Public Shared Function HasIntersects(ByVal SegLst As List(Of Segment)) As Boolean
        For FstIdx As Integer = 0 To SegLst.Count - 2
            For SecIdx As Integer = FstIdx + 1 To SegLst.Count - 1
                Dim FstSeg As Segment = SegLst(FstIdx), SecSeg As Segment = SegLst(SecIdx)
                Dim ParVal As Double, OthPar As Double
                If CrossParameter(FstSeg.BegPnt, FstSeg.EndPnt, SecSeg.BegPnt, SecSeg.EndPnt, ParVal, OthPar) Then
                    Dim AtEnd As Boolean = (ParVal < 1.0E-9 OrElse ParVal > 1.0 - 1.0E-9) AndAlso
                                           (OthPar < 1.0E-9 OrElse OthPar > 1.0 - 1.0E-9)
                    If Not AtEnd Then Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Where segment A1-A2 meets segment B1-B2 in plan: True with the parameters along each (0 at
    ''' the first point, 1 at the second) when they meet; False when they miss or are parallel.
    ''' </summary>
    Private Shared Function CrossParameter(ByVal A1 As Point3d, ByVal A2 As Point3d, ByVal B1 As Point3d, ByVal B2 As Point3d,
                                    ByRef ParA As Double, Optional ByRef ParB As Double = 0) As Boolean
        Dim Dxa As Double = A2.X - A1.X, Dya As Double = A2.Y - A1.Y
        Dim Dxb As Double = B2.X - B1.X, Dyb As Double = B2.Y - B1.Y
        Dim DenVal As Double = Dxa * Dyb - Dya * Dxb
        If DenVal = 0.0 Then Return False
        ParA = ((B1.X - A1.X) * Dyb - (B1.Y - A1.Y) * Dxb) / DenVal
        ParB = ((B1.X - A1.X) * Dya - (B1.Y - A1.Y) * Dxa) / DenVal
        Const TolVal As Double = 1.0E-12
        Return ParA >= -TolVal AndAlso ParA <= 1.0 + TolVal AndAlso ParB >= -TolVal AndAlso ParB <= 1.0 + TolVal
    End Function

    ''' <summary>
    ''' Even-odd test of a plan location against a closed figure.
    ''' </summary>
    Private Shared Function InsideFigure(ByVal BndPts As List(Of Point3d), ByVal TstPnt As Point3d) As Boolean
        Dim InsFlg As Boolean = False
        Dim PrvPnt As Point3d = BndPts(BndPts.Count - 1)
        For Each CurPnt As Point3d In BndPts
            If (CurPnt.Y > TstPnt.Y) <> (PrvPnt.Y > TstPnt.Y) Then
                Dim CrsX As Double = CurPnt.X + (TstPnt.Y - CurPnt.Y) * (PrvPnt.X - CurPnt.X) / (PrvPnt.Y - CurPnt.Y)
                If TstPnt.X < CrsX Then InsFlg = Not InsFlg
            End If
            PrvPnt = CurPnt
        Next
        Return InsFlg
    End Function

    Private Shared Function PlanKey(ByVal Pnt As Point3d) As String
        Return Math.Round(Pnt.X, 6).ToString("R") & "|" & Math.Round(Pnt.Y, 6).ToString("R")
    End Function

    Private Shared Sub AddEnd(ByVal EndMap As Dictionary(Of String, List(Of Integer)), ByVal KeyStr As String, ByVal SegIdx As Integer)
        Dim IdxLst As List(Of Integer) = Nothing
        If Not EndMap.TryGetValue(KeyStr, IdxLst) Then
            IdxLst = New List(Of Integer)
            EndMap.Add(KeyStr, IdxLst)
        End If
        IdxLst.Add(SegIdx)
    End Sub

End Class
