' Host stand-in: Autodesk.AutoCAD.EditorInput selection - selection sets, and selection filters
' evaluated against the drawing by their DXF codes (type, layer, block, xdata application, ...) with
' the -4 groups (AND, OR, XOR, NOT) and relational tests.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    ''' <summary>
    ''' Builds selection sets and evaluates selection filters against a drawing database.
    ''' SelectionFilter walks its TypedValue array once. It nests on the -4 group openers, applies a
    ''' relational operator to the single condition that follows it, and asks the Selection module
    ''' for the values an entity holds under each group code. The Selection module gathers candidate
    ''' entities from every layout record and reduces each one to sample points or a chain of
    ''' points. Picks, windows, polygons and fences are then answered by tests in X and Y only.
    ''' Filtered drops null ids, erased ids, repeats and any entity the filter rejects.
    ''' </summary>
    Public Class SelectedObject
        Friend Sub New(id As ObjectId)
            ObjectId = id
        End Sub
        Public ReadOnly Property ObjectId As ObjectId
    End Class

    ''' <summary>A point where a fence crossed an object.</summary>
    Public Class PickPointDescriptor
        Friend Sub New(pointOnLine As Point3d)
            Me.PointOnLine = pointOnLine
        End Sub
        Public ReadOnly Property PointOnLine As Point3d
    End Class

    Public Class FenceSelectedObject
        Inherits SelectedObject
        Private ReadOnly Points As PickPointDescriptor()
        Friend Sub New(id As ObjectId, points As PickPointDescriptor())
            MyBase.New(id)
            Me.Points = points
        End Sub
        Public Function GetIntersectionPoints() As PickPointDescriptor()
            Return Points
        End Function
    End Class

    Public NotInheritable Class SelectionSet
        Implements IEnumerable

        Private ReadOnly Items As List(Of SelectedObject)

        Friend Sub New(items As List(Of SelectedObject))
            Me.Items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return Items(index)
            End Get
        End Property

        Public Function GetObjectIds() As ObjectId()
            Return Items.Select(Function(o) o.ObjectId).ToArray()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The DXF-code conditions a selection must meet.</summary>
    Public NotInheritable Class SelectionFilter
        Private ReadOnly Values As TypedValue()
        Public Sub New(value As TypedValue())
            Values = If(value, New TypedValue() {})
        End Sub
        ''' <summary>True when the entity meets every condition.</summary>
        Friend Function Passes(ent As Entity) As Boolean
            Dim Pos As Integer = 0
            Return EvalAll(ent, Pos, Nothing) AndAlso Pos >= Values.Length
        End Function

        ' Evaluates conditions until the closing operator (or the end); all must hold (or, for "<OR"
        ' and "<XOR", any / exactly one).
        Private Function EvalAll(ent As Entity, ByRef pos As Integer, group As String) As Boolean
            Dim Results As New List(Of Boolean)
            While pos < Values.Length
                Dim Tv As TypedValue = Values(pos)
                If Tv.TypeCode = -4 Then
                    Dim Op As String = CStr(Tv.Value).Trim().ToUpperInvariant()
                    If Op.EndsWith(">") AndAlso Op.Length > 1 Then
                        pos += 1
                        Exit While
                    End If
                    If Op.StartsWith("<") AndAlso Op.Length > 1 Then
                        pos += 1
                        Results.Add(EvalAll(ent, pos, Op.Substring(1)))
                        Continue While
                    End If
                    ' A relational operator: it applies to the next condition.
                    pos += 1
                    If pos < Values.Length Then
                        Results.Add(Test(ent, Values(pos), Op))
                        pos += 1
                    End If
                    Continue While
                End If
                Results.Add(Test(ent, Tv, "="))
                pos += 1
            End While
            Select Case group
                Case "OR"
                    Return Results.Any(Function(r) r)
                Case "XOR"
                    Return Results.Where(Function(r) r).Count() = 1
                Case "NOT"
                    Return Not Results.All(Function(r) r)
                Case Else
                    Return Results.All(Function(r) r)
            End Select
        End Function

        Private Shared Function Test(ent As Entity, tv As TypedValue, op As String) As Boolean
            Dim Actual As List(Of Object) = Selection.DxfValues(ent, tv.TypeCode)
            ' Application names are matched here as a 1001 group in the entity's xdata. DxfValues
            ' has no case for -3, so a filter laid out as AutoCAD expects, with -3 ahead of the
            ' 1001 names, finds no values for -3 and fails for every entity.
            If tv.TypeCode = 1001 Then
                Return Actual.Any(Function(a) Selection.WcMatch(CStr(a), CStr(tv.Value)))
            End If
            Return Actual.Any(Function(a) Compare(a, tv.Value, op))
        End Function

        Private Shared Function Compare(actual As Object, wanted As Object, op As String) As Boolean
            If op = "*" Then Return True
            If TypeOf wanted Is String Then
                Dim Matched As Boolean = Selection.WcMatch(Convert.ToString(actual, CultureInfo.InvariantCulture), CStr(wanted))
                Return If(op = "!=" OrElse op = "/=" OrElse op = "<>", Not Matched, Matched)
            End If
            If TypeOf wanted Is Point3d OrElse TypeOf wanted Is Point2d Then
                Dim W As Point3d = Selection.AsPoint(wanted)
                Dim A As Point3d = Selection.AsPoint(actual)
                Dim Ops As String() = op.Split(","c)
                Return Cmp(A.X, W.X, Ops(0)) AndAlso Cmp(A.Y, W.Y, If(Ops.Length > 1, Ops(1), Ops(0))) AndAlso Cmp(A.Z, W.Z, If(Ops.Length > 2, Ops(2), Ops(0)))
            End If
            If TypeOf actual Is String Then Return String.Equals(CStr(actual), Convert.ToString(wanted, CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase)
            Return Cmp(Convert.ToDouble(actual), Convert.ToDouble(wanted), op)
        End Function

        Private Shared Function Cmp(a As Double, b As Double, op As String) As Boolean
            Select Case op.Trim()
                Case "*" : Return True
                Case "=" : Return Math.Abs(a - b) <= 0.000000001
                Case "!=", "/=", "<>" : Return Math.Abs(a - b) > 0.000000001
                Case "<" : Return a < b
                Case "<=" : Return a <= b
                Case ">" : Return a > b
                Case ">=" : Return a >= b
                Case "&" : Return (CLng(a) And CLng(b)) <> 0
                Case "&=" : Return (CLng(a) And CLng(b)) = CLng(b)
                Case Else : Return a = b
            End Select
        End Function
    End Class

    ''' <summary>What selections need to know of the drawing's entities.</summary>
    Friend Module Selection

        ''' <summary>The entities of every layout (model space and paper spaces), in drawing order.</summary>
        Function AllEntities(db As Database) As List(Of ObjectId)
            Dim Ids As New List(Of ObjectId)
            Using Tr As Transaction = db.TransactionManager.StartTransaction()
                Dim Table As BlockTable = CType(Tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                For Each RecId As ObjectId In Table
                    Dim Rec As BlockTableRecord = CType(Tr.GetObject(RecId, OpenMode.ForRead), BlockTableRecord)
                    If Not Rec.IsLayout Then Continue For
                    For Each Id As ObjectId In Rec
                        If Not Id.IsErased Then Ids.Add(Id)
                    Next
                Next
                Tr.Commit()
            End Using
            Return Ids
        End Function

        ''' <summary>The entity added last.</summary>
        Function LastEntity(db As Database) As ObjectId
            Dim All As List(Of ObjectId) = AllEntities(db)
            If All.Count = 0 Then Return ObjectId.Null
            Return All.OrderBy(Function(id) id.Handle.Value).Last()
        End Function

        ''' <summary>The ids the filter passes (all of them without a filter), once each.</summary>
        Function Filtered(db As Database, ids As IEnumerable(Of ObjectId), filter As SelectionFilter) As List(Of ObjectId)
            Dim Kept As New List(Of ObjectId)
            Using Tr As Transaction = db.TransactionManager.StartTransaction()
                For Each Id As ObjectId In ids
                    If Id.IsNull OrElse Id.IsErased OrElse Kept.Contains(Id) Then Continue For
                    Dim Ent As Entity = TryCast(Tr.GetObject(Id, OpenMode.ForRead), Entity)
                    If Ent Is Nothing Then Continue For
                    If filter Is Nothing OrElse filter.Passes(Ent) Then Kept.Add(Id)
                Next
                Tr.Commit()
            End Using
            Return Kept
        End Function

        ''' <summary>The values an entity holds under a DXF group code.</summary>
        Function DxfValues(ent As Entity, code As Integer) As List(Of Object)
            Dim Found As New List(Of Object)
            Select Case code
                Case 0
                    Found.Add(ent.ObjectId.ObjectClass.DxfName)
                Case 100
                    Found.Add(ent.ObjectId.ObjectClass.Name)
                Case 5
                    Found.Add(ent.Handle.ToString())
                Case 8
                    Found.Add(ent.Layer)
                Case 6
                    Found.Add(ent.Linetype)
                Case 62
                    Found.Add(CInt(ent.ColorIndex))
                Case 2
                    If TypeOf ent Is BlockReference Then Found.Add(CType(ent, BlockReference).Name)
                Case 1
                    If TypeOf ent Is DBText Then Found.Add(CType(ent, DBText).TextString)
                    If TypeOf ent Is MText Then Found.Add(CType(ent, MText).Contents)
                Case 410
                    Found.Add(LayoutName(ent))
                Case 67
                    Found.Add(If(LayoutName(ent) = "Model", 0, 1))
                ' AutoCAD reads group 10 from the entity's own data, such as a circle's center.
                ' Here it is the first sample point, which for a curve is the point at its start
                ' parameter, so a circle gives a point on its rim rather than its center.
                Case 10
                    Dim Pts As List(Of Point3d) = SamplePoints(ent)
                    If Pts.Count > 0 Then Found.Add(Pts(0))
                Case Is >= 1000
                    Dim Xd As ResultBuffer = ent.XData
                    If Xd IsNot Nothing Then
                        For Each Tv As TypedValue In Xd
                            If Tv.TypeCode = code Then Found.Add(Tv.Value)
                        Next
                    End If
            End Select
            Return Found
        End Function

        Private Function LayoutName(ent As Entity) As String
            Using Tr As Transaction = ent.Database.TransactionManager.StartTransaction()
                Dim Owner As BlockTableRecord = TryCast(Tr.GetObject(ent.OwnerId, OpenMode.ForRead), BlockTableRecord)
                Dim Name As String = ""
                If Owner IsNot Nothing Then
                    If Owner.Name.Equals(BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase) Then
                        Name = "Model"
                    ElseIf Not Owner.LayoutId.IsNull Then
                        Name = CType(Tr.GetObject(Owner.LayoutId, OpenMode.ForRead), Layout).LayoutName
                    Else
                        Name = Owner.Name
                    End If
                End If
                Tr.Commit()
                Return Name
            End Using
        End Function

        ''' <summary>
        ''' The host's wildcard match: comma-separated patterns; # digit, @ letter, . other, * any run,
        ''' ? one character, [..] a set ([~..] outside it), ~ first = not, ` quotes the next; case ignored.
        ''' </summary>
        Function WcMatch(value As String, pattern As String) As Boolean
            If value Is Nothing Then value = ""
            For Each Alt As String In SplitPatterns(pattern)
                Dim Negate As Boolean = Alt.StartsWith("~")
                Dim Body As String = If(Negate, Alt.Substring(1), Alt)
                Dim Hit As Boolean = Regex.IsMatch(value, "^" & ToRegex(Body) & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If Hit Xor Negate Then Return True
            Next
            Return False
        End Function

        Private Function SplitPatterns(pattern As String) As List(Of String)
            Dim Parts As New List(Of String)
            Dim Cur As New StringBuilder()
            Dim I As Integer = 0
            While I < pattern.Length
                Dim C As Char = pattern(I)
                If C = "`"c AndAlso I + 1 < pattern.Length Then
                    Cur.Append(C).Append(pattern(I + 1))
                    I += 2
                    Continue While
                End If
                If C = ","c Then
                    Parts.Add(Cur.ToString())
                    Cur.Clear()
                Else
                    Cur.Append(C)
                End If
                I += 1
            End While
            Parts.Add(Cur.ToString())
            Return Parts
        End Function

        Private Function ToRegex(pattern As String) As String
            Dim R As New StringBuilder()
            Dim I As Integer = 0
            While I < pattern.Length
                Dim C As Char = pattern(I)
                Select Case C
                    Case "`"c
                        If I + 1 < pattern.Length Then
                            R.Append(Regex.Escape(pattern(I + 1).ToString()))
                            I += 1
                        End If
                    Case "#"c : R.Append("[0-9]")
                    Case "@"c : R.Append("[A-Za-z]")
                    Case "."c : R.Append("[^A-Za-z0-9]")
                    Case "*"c : R.Append(".*")
                    Case "?"c : R.Append(".")
                    Case "["c
                        Dim Close As Integer = pattern.IndexOf("]"c, I + 1)
                        If Close < 0 Then
                            R.Append("\[")
                        Else
                            Dim SetText As String = pattern.Substring(I + 1, Close - I - 1)
                            Dim Neg As Boolean = SetText.StartsWith("~")
                            If Neg Then SetText = SetText.Substring(1)
                            R.Append("[").Append(If(Neg, "^", "")).Append(SetText.Replace("\", "\\").Replace("^", "\^")).Append("]")
                            I = Close
                        End If
                    Case Else
                        R.Append(Regex.Escape(C.ToString()))
                End Select
                I += 1
            End While
            Return R.ToString()
        End Function

        Function AsPoint(value As Object) As Point3d
            If TypeOf value Is Point3d Then Return CType(value, Point3d)
            If TypeOf value Is Point2d Then
                Dim P As Point2d = CType(value, Point2d)
                Return New Point3d(P.X, P.Y, 0)
            End If
            Return Point3d.Origin
        End Function

#Region "Geometry of a pick"

        ''' <summary>Points on an entity: along a curve, else its position and the corners of its extents.</summary>
        Function SamplePoints(ent As Entity) As List(Of Point3d)
            Dim Pts As New List(Of Point3d)
            Dim Crv As Curve = TryCast(ent, Curve)
            If Crv IsNot Nothing Then
                Try
                    Dim P0 As Double = Crv.StartParam, P1 As Double = Crv.EndParam
                    Const Steps As Integer = 64
                    For I As Integer = 0 To Steps
                        Pts.Add(Crv.GetPointAtParameter(P0 + (P1 - P0) * I / Steps))
                    Next
                    ' Vertices of polylines sit on whole parameters.
                    For P As Integer = CInt(Math.Ceiling(P0)) To CInt(Math.Floor(P1))
                        Pts.Add(Crv.GetPointAtParameter(P))
                    Next
                    Return Pts
                Catch ex As System.Exception
                    Pts.Clear()
                End Try
            End If
            If TypeOf ent Is DBPoint Then Pts.Add(CType(ent, DBPoint).Position)
            If TypeOf ent Is BlockReference Then Pts.Add(CType(ent, BlockReference).Position)
            If TypeOf ent Is DBText Then Pts.Add(CType(ent, DBText).Position)
            If TypeOf ent Is MText Then Pts.Add(CType(ent, MText).Location)
            Try
                Dim Ext As Extents3d = ent.GeometricExtents
                Dim A As Point3d = Ext.MinPoint, B As Point3d = Ext.MaxPoint
                Pts.Add(A)
                Pts.Add(New Point3d(B.X, A.Y, A.Z))
                Pts.Add(B)
                Pts.Add(New Point3d(A.X, B.Y, B.Z))
            Catch ex As System.Exception
            End Try
            Return Pts
        End Function

        ''' <summary>Where a pick of the entity lands: inside a curve's first segment, else its first sample point.</summary>
        Function PickPoint(id As ObjectId) As Point3d
            Using Tr As Transaction = id.Database.TransactionManager.StartTransaction()
                Dim Ent As Entity = TryCast(Tr.GetObject(id, OpenMode.ForRead), Entity)
                Dim Pt As Point3d = Point3d.Origin
                Dim Crv As Curve = TryCast(Ent, Curve)
                If Crv IsNot Nothing AndAlso Crv.EndParam > Crv.StartParam Then
                    Pt = Crv.GetPointAtParameter(Crv.StartParam + Math.Min(1, Crv.EndParam - Crv.StartParam) / 2)
                ElseIf Ent IsNot Nothing Then
                    Dim Pts As List(Of Point3d) = SamplePoints(Ent)
                    If Pts.Count > 0 Then Pt = Pts(0)
                End If
                Tr.Commit()
                Return Pt
            End Using
        End Function

        ''' <summary>Plan distance from a point to an entity (0 inside the extents of a non-curve).</summary>
        Private Function PlanDistance(ent As Entity, pt As Point3d) As Double
            Dim Crv As Curve = TryCast(ent, Curve)
            If Crv IsNot Nothing Then
                Try
                    Dim Near As Point3d = Crv.GetClosestPointTo(pt, Vector3d.ZAxis, False)
                    Return Math.Sqrt((Near.X - pt.X) ^ 2 + (Near.Y - pt.Y) ^ 2)
                Catch ex As System.Exception
                End Try
            End If
            Dim Best As Double = Double.MaxValue
            Try
                Dim Ext As Extents3d = ent.GeometricExtents
                Dim Dx As Double = Math.Max(0, Math.Max(Ext.MinPoint.X - pt.X, pt.X - Ext.MaxPoint.X))
                Dim Dy As Double = Math.Max(0, Math.Max(Ext.MinPoint.Y - pt.Y, pt.Y - Ext.MaxPoint.Y))
                Best = Math.Sqrt(Dx * Dx + Dy * Dy)
            Catch ex As System.Exception
            End Try
            For Each P As Point3d In SamplePoints(ent)
                Best = Math.Min(Best, Math.Sqrt((P.X - pt.X) ^ 2 + (P.Y - pt.Y) ^ 2))
            Next
            Return Best
        End Function

        ''' <summary>The entity nearest a point within the pick box (a fiftieth of the view height).</summary>
        Function Nearest(db As Database, pt As Point3d) As ObjectId
            ' The aperture here is a fiftieth of VIEWSIZE in drawing units, not AutoCAD's PICKBOX
            ' size in pixels.
            Dim Aperture As Double = CDbl(ApplicationServices.Application.GetSystemVariable("VIEWSIZE")) / 50.0
            Dim Best As ObjectId = ObjectId.Null
            Dim BestDist As Double = Aperture
            Using Tr As Transaction = db.TransactionManager.StartTransaction()
                For Each Id As ObjectId In AllEntities(db)
                    Dim Ent As Entity = TryCast(Tr.GetObject(Id, OpenMode.ForRead), Entity)
                    If Ent Is Nothing Then Continue For
                    Dim D As Double = PlanDistance(Ent, pt)
                    If D <= BestDist Then
                        BestDist = D
                        Best = Id
                    End If
                Next
                Tr.Commit()
            End Using
            Return Best
        End Function

        ''' <summary>A window (wholly inside) or crossing (partly inside) selection, in plan.</summary>
        Function InWindow(db As Database, a As Point3d, b As Point3d, crossing As Boolean) As List(Of ObjectId)
            ' Entities of every layout are tested through their sample points in the world XY
            ' plane, whether shown or not. AutoCAD's window and crossing selections take only
            ' objects in the current space that are visible in the view.
            Dim Poly As New Point3dCollection()
            Poly.Add(New Point3d(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), 0))
            Poly.Add(New Point3d(Math.Max(a.X, b.X), Math.Min(a.Y, b.Y), 0))
            Poly.Add(New Point3d(Math.Max(a.X, b.X), Math.Max(a.Y, b.Y), 0))
            Poly.Add(New Point3d(Math.Min(a.X, b.X), Math.Max(a.Y, b.Y), 0))
            Return InPolygonCore(db, Poly, crossing)
        End Function

        Function InPolygon(db As Database, polygon As Point3dCollection) As List(Of ObjectId)
            Return InPolygonCore(db, polygon, False)
        End Function

        Private Function InPolygonCore(db As Database, polygon As Point3dCollection, crossing As Boolean) As List(Of ObjectId)
            Dim Poly As List(Of Point3d) = polygon.Cast(Of Point3d)().ToList()
            Dim Ids As New List(Of ObjectId)
            Using Tr As Transaction = db.TransactionManager.StartTransaction()
                For Each Id As ObjectId In AllEntities(db)
                    Dim Ent As Entity = TryCast(Tr.GetObject(Id, OpenMode.ForRead), Entity)
                    If Ent Is Nothing Then Continue For
                    Dim Pts As List(Of Point3d) = SamplePoints(Ent)
                    If Pts.Count = 0 Then Continue For
                    Dim Inside As Integer = Pts.Where(Function(p) InsidePolygon(Poly, p)).Count()
                    If (crossing AndAlso (Inside > 0 OrElse CrossesEdges(Poly, Pts))) OrElse (Not crossing AndAlso Inside = Pts.Count) Then Ids.Add(Id)
                Next
                Tr.Commit()
            End Using
            Return Ids
        End Function

        Private Function InsidePolygon(poly As List(Of Point3d), p As Point3d) As Boolean
            Dim Inside As Boolean = False
            Dim J As Integer = poly.Count - 1
            For I As Integer = 0 To poly.Count - 1
                If (poly(I).Y > p.Y) <> (poly(J).Y > p.Y) AndAlso
                   p.X < (poly(J).X - poly(I).X) * (p.Y - poly(I).Y) / (poly(J).Y - poly(I).Y) + poly(I).X Then Inside = Not Inside
                J = I
            Next
            ' Points on the boundary count as inside.
            If Not Inside Then
                For I As Integer = 0 To poly.Count - 1
                    If SegmentHit(poly(I), poly((I + 1) Mod poly.Count), p, p).HasValue Then Return True
                Next
            End If
            Return Inside
        End Function

        Private Function CrossesEdges(poly As List(Of Point3d), pts As List(Of Point3d)) As Boolean
            For I As Integer = 0 To poly.Count - 1
                For K As Integer = 0 To pts.Count - 2
                    If SegmentHit(poly(I), poly((I + 1) Mod poly.Count), pts(K), pts(K + 1)).HasValue Then Return True
                Next
            Next
            Return False
        End Function

        ''' <summary>Where two plan segments meet (Nothing when they don't); Z from the second.</summary>
        Private Function SegmentHit(a As Point3d, b As Point3d, c As Point3d, d As Point3d) As Point3d?
            Dim R1x As Double = b.X - a.X, R1y As Double = b.Y - a.Y
            Dim R2x As Double = d.X - c.X, R2y As Double = d.Y - c.Y
            Dim Den As Double = R1x * R2y - R1y * R2x
            Const Eps As Double = 0.000000001
            If Math.Abs(Den) < Eps Then
                ' Parallel: touching only where c lies on a-b.
                Dim Cross As Double = (c.X - a.X) * R1y - (c.Y - a.Y) * R1x
                If Math.Abs(Cross) > Eps Then Return Nothing
                Dim Len2 As Double = R1x * R1x + R1y * R1y
                Dim T As Double = If(Len2 = 0, 0, ((c.X - a.X) * R1x + (c.Y - a.Y) * R1y) / Len2)
                If T >= -Eps AndAlso T <= 1 + Eps AndAlso (Len2 > 0 OrElse (c.X = a.X AndAlso c.Y = a.Y)) Then Return c
                Return Nothing
            End If
            Dim U As Double = ((c.X - a.X) * R2y - (c.Y - a.Y) * R2x) / Den
            Dim V As Double = ((c.X - a.X) * R1y - (c.Y - a.Y) * R1x) / Den
            If U < -Eps OrElse U > 1 + Eps OrElse V < -Eps OrElse V > 1 + Eps Then Return Nothing
            Return New Point3d(a.X + U * R1x, a.Y + U * R1y, c.Z + V * (d.Z - c.Z))
        End Function

        ''' <summary>The entities a fence line crosses, with the points (on the fence) where it crosses each.</summary>
        Function Fence(db As Database, fenceLine As Point3dCollection) As Dictionary(Of ObjectId, List(Of Point3d))
            Dim Fen As List(Of Point3d) = fenceLine.Cast(Of Point3d)().ToList()
            Dim Hits As New Dictionary(Of ObjectId, List(Of Point3d))
            Using Tr As Transaction = db.TransactionManager.StartTransaction()
                For Each Id As ObjectId In AllEntities(db)
                    Dim Ent As Entity = TryCast(Tr.GetObject(Id, OpenMode.ForRead), Entity)
                    If Ent Is Nothing Then Continue For
                    Dim Found As New List(Of Point3d)
                    For I As Integer = 0 To Fen.Count - 2
                        For Each Hit As Point3d In FenceHits(Ent, Fen(I), Fen(I + 1))
                            ' The point on the fence line, in plan.
                            Dim Len2 As Double = (Fen(I + 1).X - Fen(I).X) ^ 2 + (Fen(I + 1).Y - Fen(I).Y) ^ 2
                            Dim T As Double = If(Len2 = 0, 0, ((Hit.X - Fen(I).X) * (Fen(I + 1).X - Fen(I).X) + (Hit.Y - Fen(I).Y) * (Fen(I + 1).Y - Fen(I).Y)) / Len2)
                            Dim H As New Point3d(Hit.X, Hit.Y, Fen(I).Z + T * (Fen(I + 1).Z - Fen(I).Z))
                            If Not Found.Any(Function(f) f.DistanceTo(H) < 0.000001) Then Found.Add(H)
                        Next
                    Next
                    If Found.Count > 0 Then Hits(Id) = Found
                Next
                Tr.Commit()
            End Using
            Return Hits
        End Function

        ' Where a fence segment crosses the entity in plan: the drawing's own intersection of the
        ' entity with a line, else (for what it can't intersect) the entity's outline stepped finely.
        Private Function FenceHits(ent As Entity, a As Point3d, b As Point3d) As List(Of Point3d)
            Dim Hits As New List(Of Point3d)
            Try
                Using Seg As New Line(a, b)
                    Dim Pts As New Point3dCollection()
                    ent.IntersectWith(Seg, Intersect.OnBothOperands, New Plane(Point3d.Origin, Vector3d.ZAxis), Pts, IntPtr.Zero, IntPtr.Zero)
                    For Each P As Point3d In Pts
                        Hits.Add(P)
                    Next
                End Using
                Return Hits
            Catch ex As System.Exception
                Hits.Clear()
            End Try
            Dim Chain As List(Of Point3d) = FencePoints(ent)
            For K As Integer = 0 To Chain.Count - 2
                Dim Hit As Point3d? = SegmentHit(a, b, Chain(K), Chain(K + 1))
                If Hit.HasValue Then Hits.Add(Hit.Value)
            Next
            Return Hits
        End Function

        ' The entity as a chain of points in order: a curve finely, polyline vertices exactly.
        Private Function FencePoints(ent As Entity) As List(Of Point3d)
            Dim Crv As Curve = TryCast(ent, Curve)
            Dim Pts As New List(Of Point3d)
            If Crv Is Nothing Then Return Pts
            Try
                Dim P0 As Double = Crv.StartParam, P1 As Double = Crv.EndParam
                Dim Span As Double = P1 - P0
                Dim Whole As Integer = CInt(Math.Round(Span))
                If TypeOf ent Is Line Then
                    Pts.Add(Crv.StartPoint)
                    Pts.Add(Crv.EndPoint)
                    Return Pts
                End If
                ' Between whole parameters (polyline vertices) the curve is stepped finely.
                Dim Per As Integer = If(Whole >= 1 AndAlso Math.Abs(Span - Whole) < 0.000000001, 32, 256)
                Dim Steps As Integer = If(Whole >= 1 AndAlso Math.Abs(Span - Whole) < 0.000000001, Whole * Per, Per)
                For I As Integer = 0 To Steps
                    Pts.Add(Crv.GetPointAtParameter(P0 + Span * I / Steps))
                Next
            Catch ex As System.Exception
                Pts.Clear()
            End Try
            Return Pts
        End Function

#End Region

    End Module

End Namespace
