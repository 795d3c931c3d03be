' Host stand-in: the host's own commands that the plug-in runs through Editor.Command (FILLET,
' -BOUNDARY, LINE, ARC, ERASE), in plain versions, and Editor.Command itself. Not the host's code:
' each does only what its prompts below ask, in plan except FILLET of two lines.
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Partial Public Class Editor

        ''' <summary>
        ''' Runs a command at once: the first value names it, the others answer its prompts in turn
        ''' (a point as x,y,z, an entity by its handle, "" as Enter). Answers it leaves are dropped.
        ''' </summary>
        Public Sub Command(ParamArray parameter As Object())
            If parameter Is Nothing OrElse parameter.Length = 0 Then Return
            Dim Tokens As List(Of String) = parameter.Select(AddressOf CadHost.HostCommands.TokenText).ToList()
            CadHost.Runner.RunNow(Tokens(0), Tokens.Skip(1).ToList())
        End Sub

    End Class

End Namespace

Namespace CadHost

    Friend Module HostCommands

        ' Where the last LINE or ARC ended and the direction it ran there: Enter at their first
        ' prompt goes on from it.
        Private LastEnd As Point3d?
        Private LastDir As Vector3d
        Private LastWasArc As Boolean

        ''' <summary>The host command of that name (without its leading _ or .); Nothing when there is none.</summary>
        Friend Function Lookup(name As String) As Action
            Select Case name.ToUpperInvariant()
                Case "FILLET" : Return AddressOf Fillet
                Case "-BOUNDARY" : Return AddressOf Boundary
                Case "LINE" : Return AddressOf DrawLines
                Case "ARC" : Return AddressOf DrawArc
                Case "ERASE" : Return AddressOf EraseObjects
            End Select
            Return Nothing
        End Function

        ''' <summary>A value given to Editor.Command as it is typed at the prompt.</summary>
        Friend Function TokenText(value As Object) As String
            If value Is Nothing Then Return ""
            If TypeOf value Is Point3d Then
                Dim P As Point3d = CType(value, Point3d)
                Return String.Join(",", {P.X, P.Y, P.Z}.Select(Function(d) d.ToString("R", CultureInfo.InvariantCulture)))
            End If
            If TypeOf value Is Point2d Then
                Dim P As Point2d = CType(value, Point2d)
                Return P.X.ToString("R", CultureInfo.InvariantCulture) & "," & P.Y.ToString("R", CultureInfo.InvariantCulture)
            End If
            If TypeOf value Is ObjectId Then Return CType(value, ObjectId).Handle.ToString()
            If TypeOf value Is Double Then Return CDbl(value).ToString("R", CultureInfo.InvariantCulture)
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

        Private ReadOnly Property Doc As Document
            Get
                Return Application.DocumentManager.MdiActiveDocument
            End Get
        End Property

        Private Sub AddToModelSpace(ent As Entity)
            Dim Db As Database = Doc.Database
            Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                Dim Ms As BlockTableRecord = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite), BlockTableRecord)
                ent.SetDatabaseDefaults()
                Ms.AppendEntity(ent)
                Tr.AddNewlyCreatedDBObject(ent, True)
                Tr.Commit()
            End Using
        End Sub

        Private Function PointOptions(message As String, allowNone As Boolean, basePoint As Point3d?) As PromptPointOptions
            Dim Opts As New PromptPointOptions(message) With {.AllowNone = allowNone}
            If basePoint.HasValue Then
                Opts.BasePoint = basePoint.Value
                Opts.UseBasePoint = True
            End If
            Return Opts
        End Function

#Region "LINE, ARC, ERASE"

        ''' <summary>LINE: a first point (Enter: the last end; after an arc, a length along its end tangent), then next points until Enter.</summary>
        Private Sub DrawLines()
            Dim Ed As Editor = Doc.Editor
            Dim First As PromptPointResult = Ed.GetPoint(PointOptions(vbLf & "Specify first point: ", True, Nothing))
            Dim From As Point3d
            If First.Status = PromptStatus.None AndAlso LastEnd.HasValue Then
                From = LastEnd.Value
                If LastWasArc Then
                    Dim Opts As New PromptDistanceOptions(vbLf & "Specify length of line: ") With {.BasePoint = From, .UseBasePoint = True}
                    Dim Len As PromptDoubleResult = Ed.GetDistance(Opts)
                    If Len.Status <> PromptStatus.OK Then Return
                    Dim Ahead As Point3d = From + LastDir.GetNormal() * Len.Value
                    AddLine(From, Ahead)
                    From = Ahead
                End If
            ElseIf First.Status = PromptStatus.OK Then
                From = First.Value
            Else
                Return
            End If
            Do
                Dim Nx As PromptPointResult = Ed.GetPoint(PointOptions(vbLf & "Specify next point: ", True, From))
                ' Anything other than a point ends the loop, so the Close and Undo options that
                ' the host's LINE accepts at this prompt are not available in this stub.
                If Nx.Status <> PromptStatus.OK Then Exit Do
                AddLine(From, Nx.Value)
                From = Nx.Value
            Loop
        End Sub

        Private Sub AddLine(p0 As Point3d, p1 As Point3d)
            AddToModelSpace(New Line(p0, p1))
            LastEnd = p1
            LastDir = p1 - p0
            LastWasArc = False
        End Sub

        ''' <summary>ARC: start, second and end point; Enter at the start goes on from the last end, tangent to it, to an end point.</summary>
        Private Sub DrawArc()
            Dim Ed As Editor = Doc.Editor
            Dim P1 As PromptPointResult = Ed.GetPoint(PointOptions(vbLf & "Specify start point of arc: ", True, Nothing))
            If P1.Status = PromptStatus.None AndAlso LastEnd.HasValue Then
                Dim Tail As PromptPointResult = Ed.GetPoint(PointOptions(vbLf & "Specify end point of arc: ", False, LastEnd.Value))
                If Tail.Status <> PromptStatus.OK Then Return
                ' The centre lies on the start's left (or right) normal, as far from start and end.
                Dim S As Point3d = LastEnd.Value
                Dim Lft As New Vector3d(-LastDir.Y, LastDir.X, 0)
                Dim D As New Vector3d(Tail.Value.X - S.X, Tail.Value.Y - S.Y, 0)
                If Lft.Length < 0.000000000001 OrElse Math.Abs(Lft.GetNormal().DotProduct(D)) < 0.000000000001 Then Return
                Dim H As Double = D.LengthSqrd / (2 * Lft.GetNormal().DotProduct(D))
                AddArc(S + Lft.GetNormal() * H, S, New Point3d(Tail.Value.X, Tail.Value.Y, S.Z), H > 0)
                Return
            End If
            If P1.Status <> PromptStatus.OK Then Return
            ' Only the three-point form follows. The host's ARC also offers Center at the first
            ' prompt and Center or End at the second, and this stub does not.
            Dim P2 As PromptPointResult = Ed.GetPoint(PointOptions(vbLf & "Specify second point of arc: ", False, Nothing))
            If P2.Status <> PromptStatus.OK Then Return
            Dim P3 As PromptPointResult = Ed.GetPoint(PointOptions(vbLf & "Specify end point of arc: ", False, Nothing))
            If P3.Status <> PromptStatus.OK Then Return
            Dim A As Point3d = P1.Value, B As Point3d = P2.Value, C As Point3d = P3.Value
            Dim Den As Double = 2 * (A.X * (B.Y - C.Y) + B.X * (C.Y - A.Y) + C.X * (A.Y - B.Y))
            If Math.Abs(Den) < 0.000000000001 Then Return
            Dim A2 As Double = A.X * A.X + A.Y * A.Y, B2 As Double = B.X * B.X + B.Y * B.Y, C2 As Double = C.X * C.X + C.Y * C.Y
            Dim Cen As New Point3d((A2 * (B.Y - C.Y) + B2 * (C.Y - A.Y) + C2 * (A.Y - B.Y)) / Den,
                                   (A2 * (C.X - B.X) + B2 * (A.X - C.X) + C2 * (B.X - A.X)) / Den, A.Z)
            AddArc(Cen, A, New Point3d(C.X, C.Y, A.Z), (B.X - A.X) * (C.Y - B.Y) - (B.Y - A.Y) * (C.X - B.X) > 0)
        End Sub

        ' An arc in plan from one point to the other, counter-clockwise or not; its end is the last end.
        Private Sub AddArc(cen As Point3d, fromPt As Point3d, toPt As Point3d, ccw As Boolean)
            Dim R As Double = cen.DistanceTo(fromPt)
            Dim Ang As Func(Of Point3d, Double) = Function(p) Math.Atan2(p.Y - cen.Y, p.X - cen.X)
            AddToModelSpace(If(ccw, New Arc(cen, R, Ang(fromPt), Ang(toPt)), New Arc(cen, R, Ang(toPt), Ang(fromPt))))
            Dim Radial As Vector3d = toPt - cen
            LastEnd = toPt
            LastDir = If(ccw, New Vector3d(-Radial.Y, Radial.X, 0), New Vector3d(Radial.Y, -Radial.X, 0))
            LastWasArc = True
        End Sub

        ''' <summary>ERASE: the objects selected (L or _L: the last one drawn).</summary>
        Private Sub EraseObjects()
            Dim Sel As PromptSelectionResult = Doc.Editor.GetSelection()
            If Sel.Status <> PromptStatus.OK Then Return
            Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
                For Each Id As ObjectId In Sel.Value.GetObjectIds()
                    Tr.GetObject(Id, OpenMode.ForWrite).Erase()
                Next
                Tr.Commit()
            End Using
        End Sub

#End Region

#Region "FILLET"

        ''' <summary>FILLET with the radius FILLETRAD: two lines, or (Polyline) every line-to-line corner of a 2D polyline.</summary>
        Private Sub Fillet()
            Dim Ed As Editor = Doc.Editor
            Dim Rad As Double = CDbl(Application.GetSystemVariable("FILLETRAD"))
            Ed.WriteMessage(vbLf & "Current settings: Radius = " & Runner.FormatNumber(Rad))
            ' Polyline is the only keyword here, and the radius always comes from FILLETRAD. The
            ' host's FILLET prompt also offers Undo, Radius, Trim and Multiple.
            Dim Opts As New PromptEntityOptions(vbLf & "Select first object or [Polyline]: ")
            Opts.Keywords.Add("Polyline")
            Dim First As PromptEntityResult = Ed.GetEntity(Opts)
            If First.Status = PromptStatus.Keyword Then
                Dim Pl As PromptEntityResult = Ed.GetEntity(vbLf & "Select 2D polyline: ")
                If Pl.Status = PromptStatus.OK Then FilletPolyline(Pl.ObjectId, Rad)
                Return
            End If
            If First.Status <> PromptStatus.OK Then Return
            Dim Second As PromptEntityResult = Ed.GetEntity(vbLf & "Select second object: ")
            If Second.Status <> PromptStatus.OK Then Return
            FilletLines(First.ObjectId, Second.ObjectId, Rad)
        End Sub

        Private Function AngleBetween(u As Vector3d, v As Vector3d) As Double
            Return Math.Acos(Math.Max(-1.0, Math.Min(1.0, u.GetNormal().DotProduct(v.GetNormal()))))
        End Function

        ' Both lines are cut back from where they meet to the arc's tangent points; the arc, in
        ' their plane, is drawn last.
        Private Sub FilletLines(id1 As ObjectId, id2 As ObjectId, rad As Double)
            Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Dim L1 As Line = TryCast(Tr.GetObject(id1, OpenMode.ForWrite), Line)
                Dim L2 As Line = TryCast(Tr.GetObject(id2, OpenMode.ForWrite), Line)
                ' Only two lines are handled in this stub, whereas the host's FILLET also works on
                ' arcs, circles, polylines and other curves.
                If L1 Is Nothing OrElse L2 Is Nothing Then
                    Runner.Write(vbLf & "Only lines can be filleted here." & vbLf)
                    Return
                End If
                ' Where the lines (extended) come closest.
                Dim D1 As Vector3d = L1.EndPoint - L1.StartPoint, D2 As Vector3d = L2.EndPoint - L2.StartPoint
                Dim W As Vector3d = L1.StartPoint - L2.StartPoint
                Dim A As Double = D1.DotProduct(D1), B As Double = D1.DotProduct(D2), C As Double = D2.DotProduct(D2)
                Dim Den As Double = A * C - B * B
                If Den <= 0.000000000001 * A * C Then
                    Runner.Write(vbLf & "Lines are parallel." & vbLf)
                    Return
                End If
                Dim S As Double = (B * D2.DotProduct(W) - C * D1.DotProduct(W)) / Den
                Dim T As Double = (A * D2.DotProduct(W) - B * D1.DotProduct(W)) / Den
                Dim Q1 As Point3d = L1.StartPoint + D1 * S, Q2 As Point3d = L2.StartPoint + D2 * T
                Dim Corner As Point3d = Q1 + (Q2 - Q1) / 2
                ' The part kept is chosen by distance alone: the end nearer the corner is cut
                ' back. The host's FILLET instead keeps the part of each line on the side where it
                ' was picked.
                Dim Start1 As Boolean = Corner.DistanceTo(L1.StartPoint) < Corner.DistanceTo(L1.EndPoint)
                Dim Start2 As Boolean = Corner.DistanceTo(L2.StartPoint) < Corner.DistanceTo(L2.EndPoint)
                Dim U1 As Vector3d = (If(Start1, L1.EndPoint, L1.StartPoint) - Corner).GetNormal()
                Dim U2 As Vector3d = (If(Start2, L2.EndPoint, L2.StartPoint) - Corner).GetNormal()
                Dim Half As Double = AngleBetween(U1, U2) / 2
                Dim Cut As Double = rad / Math.Tan(Half)
                Dim T1 As Point3d = Corner + U1 * Cut, T2 As Point3d = Corner + U2 * Cut
                ' Both lines are always trimmed or extended to the tangent points. TRIMMODE is
                ' never read, unlike in the host's FILLET, which leaves the lines as they are when
                ' that variable is 0.
                If Start1 Then L1.StartPoint = T1 Else L1.EndPoint = T1
                If Start2 Then L2.StartPoint = T2 Else L2.EndPoint = T2
                Tr.Commit()
                If rad <= 0 Then Return
                Dim Nrm As Vector3d = U1.CrossProduct(U2).GetNormal()
                If Nrm.Z < 0 Then Nrm = -Nrm
                Dim Cen As Point3d = Corner + (U1 + U2).GetNormal() * (rad / Math.Sin(Half))
                Dim Ax As Vector3d = Geo.OcsXAxis(Nrm), Ay As Vector3d = Nrm.CrossProduct(Ax)
                Dim Ang As Func(Of Point3d, Double) = Function(p) Math.Atan2((p - Cen).DotProduct(Ay), (p - Cen).DotProduct(Ax))
                ' The short way round, counter-clockwise about the normal.
                If (T1 - Cen).CrossProduct(T2 - Cen).DotProduct(Nrm) < 0 Then
                    Dim Swap As Point3d = T1 : T1 = T2 : T2 = Swap
                End If
                AddToModelSpace(New Arc(Cen, Nrm, rad, Ang(T1), Ang(T2)))
            End Using
        End Sub

        ' Each corner between two straight segments, with room for the arc on both, becomes two
        ' vertices joined by a bulge.
        Private Sub FilletPolyline(id As ObjectId, rad As Double)
            Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Dim Pl As Polyline = TryCast(Tr.GetObject(id, OpenMode.ForWrite), Polyline)
                If Pl Is Nothing Then
                    Runner.Write(vbLf & "Object selected is not a 2D polyline." & vbLf)
                    Return
                End If
                Dim N As Integer = Pl.NumberOfVertices
                Dim Pts As New List(Of Point2d), Bul As New List(Of Double)
                Dim Done As Integer = 0
                For I As Integer = 0 To N - 1
                    Dim P As Point2d = Pl.GetPoint2dAt(I)
                    Dim Prv As Integer = If(I = 0, If(Pl.Closed, N - 1, -1), I - 1)
                    Dim Nxt As Integer = If(I = N - 1, If(Pl.Closed, 0, -1), I + 1)
                    If rad > 0 AndAlso Prv >= 0 AndAlso Nxt >= 0 AndAlso Pl.GetBulgeAt(Prv) = 0 AndAlso Pl.GetBulgeAt(I) = 0 Then
                        Dim V1 As Vector2d = Pl.GetPoint2dAt(Prv) - P, V2 As Vector2d = Pl.GetPoint2dAt(Nxt) - P
                        Dim Turn As Double = V1.X * V2.Y - V1.Y * V2.X
                        If V1.Length > 0 AndAlso V2.Length > 0 AndAlso Math.Abs(Turn) > 0.000000000001 * V1.Length * V2.Length Then
                            Dim Half As Double = Math.Acos(Math.Max(-1.0, Math.Min(1.0, V1.GetNormal().DotProduct(V2.GetNormal())))) / 2
                            Dim Cut As Double = rad / Math.Tan(Half)
                            If Cut <= V1.Length AndAlso Cut <= V2.Length Then
                                ' A left turn bulges positive.
                                Pts.Add(P + V1.GetNormal() * Cut)
                                Bul.Add(-Math.Sign(Turn) * Math.Tan((Math.PI - 2 * Half) / 4))
                                Pts.Add(P + V2.GetNormal() * Cut)
                                Bul.Add(0)
                                Done += 1
                                Continue For
                            End If
                        End If
                    End If
                    Pts.Add(P)
                    Bul.Add(Pl.GetBulgeAt(I))
                Next
                For I As Integer = N - 1 To 0 Step -1
                    Pl.RemoveVertexAt(I)
                Next
                For I As Integer = 0 To Pts.Count - 1
                    Pl.AddVertexAt(I, Pts(I), Bul(I), 0, 0)
                Next
                Tr.Commit()
                Runner.Write(vbLf & Done & " lines were filleted" & vbLf)
            End Using
        End Sub

#End Region

#Region "-BOUNDARY"

        ''' <summary>-BOUNDARY: internal points until Enter; a closed polyline round the smallest loop of visible curves about each, one per area.</summary>
        Private Sub Boundary()
            Dim Ed As Editor = Doc.Editor
            Dim Faces As List(Of List(Of Point2d)) = Nothing
            Dim Made As New List(Of List(Of Point2d))
            Do
                Dim Res As PromptPointResult = Ed.GetPoint(PointOptions(vbLf & "Pick internal point: ", True, Nothing))
                If Res.Status <> PromptStatus.OK Then Exit Do
                If Faces Is Nothing Then Faces = Loops()
                Dim At As New Point2d(Res.Value.X, Res.Value.Y)
                ' Only the smallest loop around the point is kept, so loops lying inside it add no
                ' boundaries. This differs from the host's BOUNDARY with island detection on.
                Dim Around As List(Of Point2d) = Faces.Where(Function(f) Encloses(f, At)).OrderBy(Function(f) Area(f)).FirstOrDefault()
                If Around Is Nothing Then
                    Runner.Write(vbLf & "Valid boundary not found." & vbLf)
                ElseIf Not Made.Contains(Around) Then
                    Made.Add(Around)
                End If
            Loop
            For Each Lp As List(Of Point2d) In Made
                Dim Pl As New Polyline()
                For I As Integer = 0 To Lp.Count - 1
                    Pl.AddVertexAt(I, Lp(I), 0, 0, 0)
                Next
                Pl.Closed = True
                AddToModelSpace(Pl)
            Next
            Runner.Write(vbLf & "BOUNDARY created " & Made.Count & " polyline" & If(Made.Count = 1, "", "s") & vbLf)
        End Sub

        ' Every counter-clockwise loop of the plan graph that the visible curves of model space
        ' make, split where they cross; arcs count as short chords, loose ends drop out.
        Private Function Loops() As List(Of List(Of Point2d))
            Const Tol As Double = 0.000001
            Dim Pieces As New List(Of Point2d())
            Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Dim Ms As BlockTableRecord = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForRead), BlockTableRecord)
                For Each Id As ObjectId In Ms
                    Dim Crv As Curve = TryCast(Tr.GetObject(Id, OpenMode.ForRead), Curve)
                    If Crv Is Nothing OrElse Not Crv.Visible Then Continue For
                    For Each X As Seg In Crv.Segs()
                        ' Each arc is laid in as at least four straight chords, so the polylines
                        ' made here have straight segments where the host's BOUNDARY would keep
                        ' arc segments.
                        Dim K As Integer = If(X.IsArc, Math.Max(4, CInt(Math.Ceiling(Math.Abs(X.Sw) / (Math.PI / 36)))), 1)
                        For J As Integer = 0 To K - 1
                            Dim A As Point3d = X.At(J / K), B As Point3d = X.At((J + 1) / K)
                            Pieces.Add({New Point2d(A.X, A.Y), New Point2d(B.X, B.Y)})
                        Next
                    Next
                Next
                Tr.Commit()
            End Using
            ' Nodes where the pieces end or cross; edges between neighbouring nodes.
            Dim Nodes As New List(Of Point2d)
            Dim NodeOf As Func(Of Point2d, Integer) = Function(p)
                                                          Dim Found As Integer = Nodes.FindIndex(Function(q) q.GetDistanceTo(p) < Tol)
                                                          If Found >= 0 Then Return Found
                                                          Nodes.Add(p)
                                                          Return Nodes.Count - 1
                                                      End Function
            Dim Links As New List(Of HashSet(Of Integer))
            For Each Pc As Point2d() In Pieces
                Dim D As Vector2d = Pc(1) - Pc(0)
                If D.Length < Tol Then Continue For
                Dim Cuts As New List(Of Double) From {0.0, 1.0}
                For Each Other As Point2d() In Pieces
                    Dim E As Vector2d = Other(1) - Other(0)
                    Dim Den As Double = D.X * E.Y - D.Y * E.X
                    If Math.Abs(Den) < 0.000000000001 * D.Length * Math.Max(E.Length, Tol) Then Continue For
                    Dim W As Vector2d = Other(0) - Pc(0)
                    Dim S As Double = (W.X * E.Y - W.Y * E.X) / Den, U As Double = (W.X * D.Y - W.Y * D.X) / Den
                    Dim SlackS As Double = Tol / D.Length, SlackU As Double = Tol / Math.Max(E.Length, Tol)
                    If S > -SlackS AndAlso S < 1 + SlackS AndAlso U > -SlackU AndAlso U < 1 + SlackU Then Cuts.Add(Math.Max(0, Math.Min(1, S)))
                Next
                Cuts.Sort()
                For J As Integer = 0 To Cuts.Count - 2
                    Dim N0 As Integer = NodeOf(Pc(0) + D * Cuts(J)), N1 As Integer = NodeOf(Pc(0) + D * Cuts(J + 1))
                    If N0 = N1 Then Continue For
                    While Links.Count < Nodes.Count
                        Links.Add(New HashSet(Of Integer))
                    End While
                    Links(N0).Add(N1)
                    Links(N1).Add(N0)
                Next
            Next
            While Links.Count < Nodes.Count
                Links.Add(New HashSet(Of Integer))
            End While
            ' Loose ends lead into no loop.
            Dim Loose As Integer = Links.FindIndex(Function(l) l.Count = 1)
            While Loose >= 0
                Dim Other As Integer = Links(Loose).First()
                Links(Loose).Clear()
                Links(Other).Remove(Loose)
                Loose = Links.FindIndex(Function(l) l.Count = 1)
            End While
            ' Round each node the neighbours by angle; a loop turns to the next one clockwise, so
            ' the area it goes round lies on its left.
            Dim Around As List(Of Integer)() = Links.Select(Function(l, i) l.OrderBy(Function(j) Math.Atan2(Nodes(j).Y - Nodes(i).Y, Nodes(j).X - Nodes(i).X)).ToList()).ToArray()
            Dim Walked As New HashSet(Of Long)
            Dim Result As New List(Of List(Of Point2d))
            For I As Integer = 0 To Nodes.Count - 1
                For Each J As Integer In Around(I)
                    If Walked.Contains(CLng(I) * Nodes.Count + J) Then Continue For
                    Dim Lp As New List(Of Point2d)
                    Dim A As Integer = I, B As Integer = J
                    Do While Walked.Add(CLng(A) * Nodes.Count + B)
                        Lp.Add(Nodes(A))
                        Dim Back As Integer = Around(B).IndexOf(A)
                        Dim C As Integer = Around(B)((Back + Around(B).Count - 1) Mod Around(B).Count)
                        A = B
                        B = C
                    Loop
                    If Area(Lp) > Tol Then Result.Add(Lp)
                Next
            Next
            Return Result
        End Function

        ' The signed area (positive counter-clockwise).
        Private Function Area(lp As List(Of Point2d)) As Double
            Dim A As Double = 0
            For I As Integer = 0 To lp.Count - 1
                Dim P As Point2d = lp(I), Q As Point2d = lp((I + 1) Mod lp.Count)
                A += P.X * Q.Y - Q.X * P.Y
            Next
            Return A / 2
        End Function

        Private Function Encloses(lp As List(Of Point2d), p As Point2d) As Boolean
            Dim Inside As Boolean = False
            For I As Integer = 0 To lp.Count - 1
                Dim A As Point2d = lp(I), B As Point2d = lp((I + 1) Mod lp.Count)
                If (A.Y > p.Y) <> (B.Y > p.Y) AndAlso p.X < A.X + (p.Y - A.Y) * (B.X - A.X) / (B.Y - A.Y) Then Inside = Not Inside
            Next
            Return Inside
        End Function

#End Region

    End Module

End Namespace
