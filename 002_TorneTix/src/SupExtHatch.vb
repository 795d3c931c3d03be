' Turns each loop of a hatch into a polyline, built either from the loop's bulge vertices or from
' its line and arc edges, with arc angles turned into bulges by BulgeFromAngles. CreateBoundaries
' writes those polylines into the hatch's owning block inside the caller's open transaction and
' returns their ids. ToPolylines instead returns polylines that are never saved, tagged as outer
' or inner and sorted with StringPolyline. ToSegments explodes a non-solid hatch and keeps the end
' points of the lines it yields.
Imports System.Collections.Generic

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.Runtime

Public Module SupExtHatch

    '   Creates the Boundaries of the Hatch Object
    <System.Runtime.CompilerServices.Extension()> _
    Public Function CreateBoundaries(ByVal HatObj As Hatch) As List(Of ObjectId)

        CreateBoundaries = New List(Of ObjectId)

        Dim db As Database = HatObj.Database
        ' TopTransaction is read, not started, so a caller must already have a transaction open;
        ' every polyline made here is added to it and is committed or aborted with it.
        Dim trx As Transaction = db.TransactionManager.TopTransaction

        ' The polylines go into the same block table record that owns the hatch, so they land in
        ' the hatch's own space or block.
        Dim btr As BlockTableRecord = trx.GetObject(HatObj.BlockId, OpenMode.ForWrite)

        Dim NbrLop As Integer = HatObj.NumberOfLoops

        For Lop As Integer = 0 To NbrLop - 1

            Dim LopObj As HatchLoop = HatObj.GetLoopAt(Lop)

            Dim LopTyp As HatchLoopTypes = HatObj.LoopTypeAt(Lop)

            ' LoopTypeAt returns flags, so the And test is nonzero whenever the Polyline bit is
            ' set, whatever other bits come with it; such loops carry bulge vertices rather than
            ' curves.
            If HatObj.LoopTypeAt(Lop) And HatchLoopTypes.Polyline Then

                Dim PolVer As BulgeVertexCollection = LopObj.Polyline

                Dim PolVerCnt As Integer = PolVer.Count

                Using PolTem As New Polyline(PolVerCnt)

                    For PolVerNum As Integer = 0 To PolVer.Count - 1

                        Dim PolVerOne As BulgeVertex = PolVer(PolVerNum)

                        ' Bulges are copied vertex by vertex with zero widths; setting Closed
                        ' afterwards supplies the edge from the last vertex back to the first.
                        PolTem.AddVertexAt(PolVerNum, PolVerOne.Vertex, PolVerOne.Bulge, 0, 0)

                    Next

                    PolTem.Closed = True

                    btr.AppendEntity(PolTem)

                    trx.AddNewlyCreatedDBObject(PolTem, True)

                    CreateBoundaries.Add(PolTem.ObjectId)

                End Using

            Else

                Dim CurBul As Double = 0

                Dim CvsCol As Curve2dCollection = LopObj.Curves

                If Not CvsCol Is Nothing Then

                    Using PolTem As New Polyline

                        PolTem.SetPropertiesFrom(HatObj)

                        ' Only LineSegment2d and CircularArc2d edges add vertices; any other
                        ' Curve2d kind in the loop adds none.
                        For Each CurVer As Curve2d In CvsCol

                            If TypeOf CurVer Is LineSegment2d Then

                                Dim CurSeg As LineSegment2d = CurVer

                                ' The first edge contributes its start point and every edge its
                                ' end point, so the edges must run end to start; the four lines of
                                ' a square give five vertices.
                                If PolTem.NumberOfVertices = 0 Then PolTem.AddVertexAt(PolTem.NumberOfVertices, CurSeg.StartPoint, 0, 0, 0)

                                PolTem.AddVertexAt(PolTem.NumberOfVertices, CurSeg.EndPoint, 0, 0, 0)

                            ElseIf TypeOf CurVer Is CircularArc2d Then

                                Dim CurArc As CircularArc2d = CurVer

                                If PolTem.NumberOfVertices = 0 Then PolTem.AddVertexAt(PolTem.NumberOfVertices, CurArc.StartPoint,
                                    BulgeFromAngles(CurArc.StartAngle, CurArc.EndAngle, CurArc.IsClockWise), 0, 0)

                                CurBul = BulgeFromAngles(CurArc.StartAngle, CurArc.EndAngle, CurArc.IsClockWise)

                                ' A bulge belongs to the vertex where the arc starts, which is the
                                ' last one added, so it is set before the arc's end point is
                                ' appended.
                                PolTem.SetBulgeAt(PolTem.NumberOfVertices - 1, CurBul)

                                PolTem.AddVertexAt(PolTem.NumberOfVertices, CurArc.EndPoint, 0, 0, 0)

                            End If

                        Next

                        ' A loop that yielded no vertices is skipped, and leaving the Using
                        ' disposes the empty polyline.
                        If PolTem.NumberOfVertices = 0 Then Continue For

                        ' When the loop returns to its start, the repeated vertex is dropped and
                        ' the polyline closed, so the square's five vertices become four; a loop
                        ' that does not meet itself stays open.
                        If PolTem.GetPoint2dAt(PolTem.NumberOfVertices - 1) = PolTem.GetPoint2dAt(0) Then

                            PolTem.RemoveVertexAt(PolTem.NumberOfVertices - 1)

                            PolTem.Closed = True

                        End If

                        btr.AppendEntity(PolTem)

                        trx.AddNewlyCreatedDBObject(PolTem, True)

                        CreateBoundaries.Add(PolTem.ObjectId)

                    End Using

                End If

            End If

        Next

    End Function

    '   Converts the Hatch Object to Polylines
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToPolylines(ByVal HatObj As Hatch) As List(Of KeyValuePair(Of String, Polyline))

        ' Same conversion as CreateBoundaries, but nothing is added to a database, so the caller
        ' owns each returned polyline and must add or dispose it.
        ToPolylines = New List(Of KeyValuePair(Of String, Polyline))

        Dim NbrLop As Integer = HatObj.NumberOfLoops

        For Lop As Integer = 0 To NbrLop - 1

            Dim LopTyp As HatchLoopTypes = HatObj.LoopTypeAt(Lop)

            Dim LopObj As HatchLoop = HatObj.GetLoopAt(Lop)

            If HatObj.LoopTypeAt(Lop) And HatchLoopTypes.Polyline Then

                Dim PolVer As BulgeVertexCollection = LopObj.Polyline

                Dim PolVerCnt As Integer = PolVer.Count

                Dim PolTem As New Polyline(PolVerCnt)

                For PolVerNum As Integer = 0 To PolVer.Count - 1

                    Dim PolVerOne As BulgeVertex = PolVer(PolVerNum)

                    PolTem.AddVertexAt(PolVerNum, PolVerOne.Vertex, PolVerOne.Bulge, 0, 0)

                Next

                PolTem.Closed = True

                ' LoopType is a flag set whose text reads like "External, Polyline", so any loop
                ' flagged External is keyed "O" and all others "I".
                Dim LopNam As String = IIf(LopObj.LoopType.ToString().Contains("External"), "O", "I")

                ToPolylines.Add(New KeyValuePair(Of String, Polyline)(LopNam, PolTem))

            Else

                Dim CurBul As Double = 0

                Dim CvsCol As Curve2dCollection = LopObj.Curves

                If Not CvsCol Is Nothing Then

                    Dim PolTem As New Polyline

                    PolTem.SetPropertiesFrom(HatObj)

                    For Each CurVer As Curve2d In CvsCol

                        If TypeOf CurVer Is LineSegment2d Then

                            Dim CurSeg As LineSegment2d = CurVer

                            If PolTem.NumberOfVertices = 0 Then PolTem.AddVertexAt(PolTem.NumberOfVertices, CurSeg.StartPoint, 0, 0, 0)

                            PolTem.AddVertexAt(PolTem.NumberOfVertices, CurSeg.EndPoint, 0, 0, 0)

                        ElseIf TypeOf CurVer Is CircularArc2d Then

                            Dim CurArc As CircularArc2d = CurVer

                            If PolTem.NumberOfVertices = 0 Then PolTem.AddVertexAt(PolTem.NumberOfVertices, CurArc.StartPoint,
                                BulgeFromAngles(CurArc.StartAngle, CurArc.EndAngle, CurArc.IsClockWise), 0, 0)

                            CurBul = BulgeFromAngles(CurArc.StartAngle, CurArc.EndAngle, CurArc.IsClockWise)

                            PolTem.SetBulgeAt(PolTem.NumberOfVertices - 1, CurBul)

                            PolTem.AddVertexAt(PolTem.NumberOfVertices, CurArc.EndPoint, 0, 0, 0)

                        End If

                    Next

                    ' This polyline is not in a database, so it is disposed here before the loop
                    ' is skipped.
                    If PolTem.NumberOfVertices = 0 Then PolTem.Dispose() : Continue For

                    If PolTem.GetPoint2dAt(PolTem.NumberOfVertices - 1) = PolTem.GetPoint2dAt(0) Then

                        PolTem.RemoveVertexAt(PolTem.NumberOfVertices - 1)

                        PolTem.Closed = True

                    End If

                    Dim LopNam As String = IIf(LopObj.LoopType.ToString().Contains("External"), "O", "I")

                    ToPolylines.Add(New KeyValuePair(Of String, Polyline)(LopNam, PolTem))

                End If

            End If

        Next

        ' Sorting by key puts every "I" loop ahead of every "O" loop; List.Sort is not stable, so
        ' loops sharing a key may lose their loop order.
        Call ToPolylines.Sort(AddressOf StringPolyline)

    End Function

    '   Converts the Hatch Object to Segments
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToSegments(ByVal HatObj As Hatch) As List(Of Segment)

        ToSegments = New List(Of Segment)

        '   Solid Hatches are excluded
        If Not HatObj.PatternName.ToUpper().Contains("SOLID") Then

            Dim ColObj As New DBObjectCollection

            ' Explode leaves the hatch as it is and fills the collection with new objects; only
            ' the Line objects among them become segments, each disposed once its end points are
            ' read.
            Call HatObj.Explode(ColObj)

            If ColObj.Count > 0 Then

                For Each ColOne As DBObject In ColObj

                    If TypeOf ColOne Is Line Then

                        Using LinObj As Line = ColOne

                            ToSegments.Add(New Segment(LinObj.StartPoint, LinObj.EndPoint))

                        End Using

                    End If

                Next

            End If

        End If

    End Function

    ''' <summary>
    ''' The bulge is the tangent of a quarter of the included angle, so an arc from 0 to PI/2 gives
    ''' tan(PI/8) = 0.4142; clockwise arcs get the negative.
    ''' </summary>
    Private Function BulgeFromAngles(ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal ClkWis As Boolean) As Double
        Dim BegTmp As Double
        Dim BulStr As Double = 0.0
        ' 8 * Atan(1) is 2PI, and taking it off the start keeps the sweep positive when the arc
        ' crosses angle zero: start 5.5 and end 0.5 give a sweep of 1.283 and a bulge of 0.332.
        If StartAngle > EndAngle Then
            'Given an Arc Angle of 3.9, the Arc Angle goes beyond -2PI
            BegTmp = StartAngle - 8 * Math.Atan(1.0)
        Else
            BegTmp = StartAngle
        End If
        BulStr = Math.Tan((EndAngle - BegTmp) / 4)
        If ClkWis Then BulStr = -BulStr
        Return BulStr
    End Function

    ''' <summary>
    ''' Comparison for List.Sort that orders pairs by key alone and ignores the polylines; equal
    ''' keys give 0.
    ''' </summary>
    Public Function StringPolyline(ByVal PntOne As KeyValuePair(Of String, Polyline), ByVal PntTwo As KeyValuePair(Of String, Polyline)) As Integer
        If PntOne.Key = PntTwo.Key Then Return 0
        If PntOne.Key < PntTwo.Key Then Return -1
        If PntOne.Key > PntTwo.Key Then Return 1
        Return 1
    End Function

End Module
