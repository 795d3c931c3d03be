' Host stand-in: Autodesk.AutoCAD.DatabaseServices annotation and area entities - hatches, leaders,
' multileaders, tables, dimensions, multilines, viewports and raster images.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ' ---- hatches ----

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
    End Enum

    <Flags()> Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
        NotClosed = 32
        SelfIntersecting = 64
        TextIsland = 128
        Duplicate = 256
    End Enum

    Public Class BulgeVertex
        Implements IStatePart
        Public Sub New(vertex As Point2d, bulge As Double)
            Me.Vertex = vertex
            Me.Bulge = bulge
        End Sub
        Public Property Vertex As Point2d
        Public Property Bulge As Double
        Friend Function CopyPart() As Object Implements IStatePart.CopyPart
            Return MemberwiseClone()
        End Function
    End Class

    Public Class BulgeVertexCollection
        Inherits List(Of BulgeVertex)
        Implements IStatePart
        Public Sub New()
        End Sub
        Friend Function CopyPart() As Object Implements IStatePart.CopyPart
            Dim C As New BulgeVertexCollection()
            For Each B As BulgeVertex In Me
                C.Add(New BulgeVertex(B.Vertex, B.Bulge))
            Next
            Return C
        End Function
    End Class

    ''' <summary>A boundary of a hatch: a polyline (bulge vertices) or a list of 2d curves.</summary>
    Public Class HatchLoop
        Implements IStatePart
        Private _type As HatchLoopTypes
        Private _polyline As New BulgeVertexCollection()
        Private _curves As New Curve2dCollection()
        Public Sub New(loopType As HatchLoopTypes)
            _type = loopType
        End Sub
        Public Property LoopType As HatchLoopTypes
            Get
                Return _type
            End Get
            Set(value As HatchLoopTypes)
                _type = value
            End Set
        End Property
        Public ReadOnly Property IsPolyline As Boolean
            Get
                Return (_type And HatchLoopTypes.Polyline) <> 0
            End Get
        End Property
        Public ReadOnly Property Polyline As BulgeVertexCollection
            Get
                Return _polyline
            End Get
        End Property
        Public ReadOnly Property Curves As Curve2dCollection
            Get
                Return _curves
            End Get
        End Property
        Friend Function CopyPart() As Object Implements IStatePart.CopyPart
            Dim C As New HatchLoop(_type)
            C._polyline = DirectCast(_polyline.CopyPart(), BulgeVertexCollection)
            For Each Cv As Curve2d In _curves
                C._curves.Add(Cv)
            Next
            Return C
        End Function
        ''' <summary>The loop as pieces at a height.</summary>
        Friend Function Segs(elevation As Double) As List(Of Seg)
            Dim L As New List(Of Seg)
            If IsPolyline Then
                Dim N As Integer = _polyline.Count
                If N > 1 AndAlso _polyline(0).Vertex.IsEqualTo(_polyline(N - 1).Vertex) Then N -= 1
                For I As Integer = 0 To N - 1
                    Dim A As BulgeVertex = _polyline(I), B As BulgeVertex = _polyline((I + 1) Mod N)
                    L.Add(Seg.FromBulge(New Point3d(A.Vertex.X, A.Vertex.Y, elevation), New Point3d(B.Vertex.X, B.Vertex.Y, elevation), A.Bulge, Vector3d.ZAxis, I, I + 1))
                Next
            Else
                Dim I As Integer = 0
                For Each Cv As Curve2d In _curves
                    Dim Arc2 As CircularArc2d = TryCast(Cv, CircularArc2d)
                    If Arc2 IsNot Nothing Then
                        Dim Sp As Point2d = Arc2.StartPoint, Ep As Point2d = Arc2.EndPoint
                        Dim Sw As Double = Arc2.EndAngle - Arc2.StartAngle
                        If Arc2.IsClockWise Then Sw = -Sw
                        If Math.Abs(Math.Abs(Sw) - 2 * Math.PI) < 0.000000001 OrElse Sp.IsEqualTo(Ep) Then
                            L.Add(Seg.Arc(New Point3d(Arc2.Center.X, Arc2.Center.Y, elevation), Arc2.Radius, Vector3d.ZAxis, 0, 2 * Math.PI, I, I + 1))
                        Else
                            L.Add(Seg.FromBulge(New Point3d(Sp.X, Sp.Y, elevation), New Point3d(Ep.X, Ep.Y, elevation), Math.Tan(Sw / 4), Vector3d.ZAxis, I, I + 1))
                        End If
                    Else
                        Dim Sp As Point2d = Cv.StartPoint, Ep As Point2d = Cv.EndPoint
                        L.Add(Seg.Line(New Point3d(Sp.X, Sp.Y, elevation), New Point3d(Ep.X, Ep.Y, elevation), I, I + 1))
                    End If
                    I += 1
                Next
            End If
            Return L
        End Function
    End Class

    Public Class Hatch
        Inherits Entity
        Private _loops As New List(Of HatchLoop)
        Private _patternName As String = "SOLID"
        Private _patternType As HatchPatternType = HatchPatternType.PreDefined
        Public Property PatternScale As Double = 1
        Public Property PatternAngle As Double
        Public Property Associative As Boolean
        Public Property Elevation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property BackgroundColor As Color = Color.FromColorIndex(ColorMethod.None, 257)
        Public Property Origin As Point2d
        Public ReadOnly Property PatternName As String
            Get
                Return _patternName
            End Get
        End Property
        Public ReadOnly Property PatternType As HatchPatternType
            Get
                Return _patternType
            End Get
        End Property
        Public ReadOnly Property IsSolidFill As Boolean
            Get
                Return String.Equals(_patternName, "SOLID", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public Sub SetHatchPattern(patternType As HatchPatternType, patternName As String)
            Touch()
            _patternType = patternType
            _patternName = patternName
        End Sub
        Public ReadOnly Property NumberOfLoops As Integer
            Get
                Return _loops.Count
            End Get
        End Property
        Public Sub AppendLoop(hatchLoop As HatchLoop)
            Touch()
            _loops.Add(DirectCast(hatchLoop.CopyPart(), HatchLoop))
        End Sub
        ''' <summary>A loop made from boundary entities (closed curves) given by id.</summary>
        Public Sub AppendLoop(loopType As HatchLoopTypes, dbObjIds As ObjectIdCollection)
            Touch()
            Dim Lp As New HatchLoop(loopType Or HatchLoopTypes.Polyline)
            For Each Id As ObjectId In dbObjIds
                Dim C As Curve = TryCast(Id.Slot.Obj, Curve)
                If C Is Nothing Then Continue For
                For Each X As Seg In C.Segs()
                    If X.IsArc AndAlso Math.Abs(Math.Abs(X.Sw) - 2 * Math.PI) < 0.000000001 Then
                        ' a full circle as two half arcs
                        Dim P0 As Point3d = X.At(0), P1 As Point3d = X.At(0.5)
                        Lp.Polyline.Add(New BulgeVertex(New Point2d(P0.X, P0.Y), Math.Sign(X.Sw)))
                        Lp.Polyline.Add(New BulgeVertex(New Point2d(P1.X, P1.Y), Math.Sign(X.Sw)))
                    Else
                        Lp.Polyline.Add(New BulgeVertex(New Point2d(X.P0.X, X.P0.Y), X.Bulge))
                    End If
                Next
            Next
            _loops.Add(Lp)
        End Sub
        Public Sub AppendLoop(loopType As HatchLoopTypes, vertices As Point2dCollection, bulges As DoubleCollection)
            Touch()
            Dim Lp As New HatchLoop(loopType Or HatchLoopTypes.Polyline)
            For I As Integer = 0 To vertices.Count - 1
                Lp.Polyline.Add(New BulgeVertex(vertices(I), If(bulges IsNot Nothing AndAlso I < bulges.Count, bulges(I), 0)))
            Next
            _loops.Add(Lp)
        End Sub
        Public Function GetLoopAt(loopIndex As Integer) As HatchLoop
            Return DirectCast(_loops(loopIndex).CopyPart(), HatchLoop)
        End Function
        Public Sub RemoveLoopAt(loopIndex As Integer)
            Touch()
            _loops.RemoveAt(loopIndex)
        End Sub
        Public Sub InsertLoopAt(loopIndex As Integer, hatchLoop As HatchLoop)
            Touch()
            _loops.Insert(loopIndex, DirectCast(hatchLoop.CopyPart(), HatchLoop))
        End Sub
        Public Function LoopTypeAt(loopIndex As Integer) As HatchLoopTypes
            Return _loops(loopIndex).LoopType
        End Function
        ''' <summary>Works out the fill; the stand-in draws nothing, so there is nothing to compute.</summary>
        Public Sub EvaluateHatch(underEstimateNumLines As Boolean)
        End Sub
        ''' <summary>Filled area: outer loops less the islands inside them.</summary>
        Public ReadOnly Property Area As Double
            Get
                Dim Total As Double = 0
                Dim Outer As Double = 0
                For Each Lp As HatchLoop In _loops
                    Dim A As Double = Math.Abs(Curve.SignedArea(Lp.Segs(Elevation)))
                    If (Lp.LoopType And (HatchLoopTypes.External Or HatchLoopTypes.Outermost)) <> 0 OrElse Outer = 0 Then
                        Total += A
                        Outer += 1
                    Else
                        Total -= A
                    End If
                Next
                Return Math.Max(0, Total)
            End Get
        End Property
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim L As New List(Of Seg)
            For Each Lp As HatchLoop In _loops
                L.AddRange(Lp.Segs(Elevation))
            Next
            Return L
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim NewLoops As New List(Of HatchLoop)
            For Each Lp As HatchLoop In _loops
                Dim C As New HatchLoop(Lp.LoopType Or HatchLoopTypes.Polyline)
                Dim Z As Double = Elevation
                For Each X As Seg In Lp.Segs(Elevation)
                    Dim T As Seg = X.Transformed(transform)
                    C.Polyline.Add(New BulgeVertex(New Point2d(T.P0.X, T.P0.Y), T.Bulge))
                    Z = T.P0.Z
                Next
                Elevation = Z
                NewLoops.Add(C)
            Next
            _loops = NewLoops
            PatternScale *= Vector3d.XAxis.TransformBy(transform).Length
        End Sub
        ''' <summary>The boundary pieces as lines and arcs.</summary>
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each X As Seg In EdgeSegs()
                Dim E As Entity
                If X.IsArc Then
                    Dim Sx As Seg = If(X.Sw >= 0, X, X.Reversed())
                    E = New Arc(Sx.C, Sx.Nrm, Sx.R, NormalizeAngle(Sx.AngleOf(Sx.P0)), NormalizeAngle(Sx.AngleOf(Sx.P1)))
                Else
                    E = New Line(X.P0, X.P1)
                End If
                E.CopyEntityProperties(Me)
                entitySet.Add(E)
            Next
            Return True
        End Function
    End Class

    ' ---- leaders ----

    Public Class Leader
        Inherits Curve
        Private _v As New List(Of Point3d)
        Friend AnnotationSlot As IdSlot
        Public Property HasArrowHead As Boolean = True
        Public Property Dimasz As Double = 0.18
        Public Property Dimscale As Double = 1
        Public Property Dimgap As Double = 0.09
        Public Property DimensionStyle As ObjectId
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public ReadOnly Property NumVertices As Integer
            Get
                Return _v.Count
            End Get
        End Property
        Public Function AppendVertex(vertex As Point3d) As Boolean
            Touch()
            _v.Add(vertex)
            Return True
        End Function
        Public Function VertexAt(index As Integer) As Point3d
            Return _v(index)
        End Function
        Public Function SetVertexAt(index As Integer, vertex As Point3d) As Boolean
            Touch()
            _v(index) = vertex
            Return True
        End Function
        Public Property Annotation As ObjectId
            Get
                Return New ObjectId(AnnotationSlot)
            End Get
            Set(value As ObjectId)
                Touch()
                AnnotationSlot = value.Slot
            End Set
        End Property
        ''' <summary>Brings the leader's end up to its annotation.</summary>
        Public Sub EvaluateLeader()
            If AnnotationSlot Is Nothing OrElse _v.Count = 0 Then Return
            Dim Mt As MText = TryCast(AnnotationSlot.Obj, MText)
            If Mt Is Nothing Then Return
            Dim Ex As Extents3d = Mt.ExtentsOrEmpty()
            If Not Ex.IsSet Then Return
            Dim Last As Point3d = _v(_v.Count - 1)
            Dim Cx As Double = If(Last.X < Ex.MinPoint.X, Ex.MinPoint.X - Dimgap, If(Last.X > Ex.MaxPoint.X, Ex.MaxPoint.X + Dimgap, Last.X))
            _v(_v.Count - 1) = New Point3d(Cx, Last.Y, Last.Z)
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            Dim L As New List(Of Seg)
            For I As Integer = 0 To _v.Count - 2
                L.Add(Seg.Line(_v(I), _v(I + 1), I, I + 1))
            Next
            Return L
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            For I As Integer = 0 To _v.Count - 1
                _v(I) = _v(I).TransformBy(transform)
            Next
        End Sub
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each X As Seg In Segs()
                Dim L As New Line(X.P0, X.P1)
                L.CopyEntityProperties(Me)
                entitySet.Add(L)
            Next
            Return True
        End Function
    End Class

    Public Enum ContentType
        NoneContent = 0
        BlockContent = 1
        MTextContent = 2
        ToleranceContent = 3
    End Enum

    Public Enum TextAttachmentType
        AttachmentTopOfTop = 0
        AttachmentMiddleOfTop = 1
        AttachmentBottomOfTop = 2
        AttachmentBottomOfTopLine = 3
        AttachmentMiddle = 4
        AttachmentMiddleOfBottom = 5
        AttachmentBottomOfBottom = 6
        AttachmentBottomLine = 7
        AttachmentAllLine = 8
        AttachmentCenter = 9
        AttachmentLinedCenter = 10
    End Enum

    Public Enum LeaderDirectionType
        UnknownLeader = 0
        LeftLeader = 1
        RightLeader = 2
        TopLeader = 3
        BottomLeader = 4
    End Enum

    ''' <summary>A multileader: leader lines of vertices, and text content.</summary>
    Public Class MLeader
        Inherits Entity
        Private _lines As New List(Of List(Of Point3d))
        Private _mtext As MText
        Public Property ContentType As ContentType = ContentType.MTextContent
        Public Property BlockContentId As ObjectId
        Public Property BlockScale As Scale3d = New Scale3d(1)
        Public Property ArrowSize As Double = 0.18
        Public Property LandingGap As Double = 0.09
        Public Property Scale As Double = 1
        Public Property TextHeight As Double = 0.18
        Public Property TextLocation As Point3d
        Public Property MText As MText
            Get
                If _mtext Is Nothing Then Return Nothing
                Return DirectCast(_mtext.Clone(), MText)
            End Get
            Set(value As MText)
                Touch()
                _mtext = If(value Is Nothing, Nothing, DirectCast(value.Clone(), MText))
                If _mtext IsNot Nothing Then TextLocation = _mtext.Location
            End Set
        End Property
        Private _textAttach As New Dictionary(Of LeaderDirectionType, TextAttachmentType)
        Public Sub SetTextAttachmentType(type As TextAttachmentType, leaderDirection As LeaderDirectionType)
            _textAttach(leaderDirection) = type
        End Sub
        Private ReadOnly _doglegs As New Dictionary(Of Integer, Vector3d)
        Public Sub SetDogleg(leaderIndex As Integer, value As Vector3d)
            _doglegs(leaderIndex) = value
        End Sub
        ''' <summary>Adds a leader cluster; returns its index.</summary>
        Public Function AddLeader() As Integer
            ' No cluster is created and 0 comes back on every call, where AutoCAD adds a cluster
            ' and returns its new index.
            Return 0
        End Function
        ''' <summary>
        ''' The cluster index is ignored: every line goes into one flat list, whereas AutoCAD adds
        ''' the line to the cluster given.
        ''' </summary>
        Public Function AddLeaderLine(leaderIndex As Integer) As Integer
            Touch()
            _lines.Add(New List(Of Point3d))
            Return _lines.Count - 1
        End Function
        Public Function AddLeaderLine(point As Point3d) As Integer
            Dim I As Integer = AddLeaderLine(0)
            _lines(I).Add(point)
            Return I
        End Function
        Public ReadOnly Property LeaderLineCount As Integer
            Get
                Return _lines.Count
            End Get
        End Property
        Public Sub AddFirstVertex(leaderLineIndex As Integer, point As Point3d)
            Touch()
            _lines(leaderLineIndex).Insert(0, point)
        End Sub
        Public Sub AddLastVertex(leaderLineIndex As Integer, point As Point3d)
            Touch()
            _lines(leaderLineIndex).Add(point)
        End Sub
        Public Sub SetFirstVertex(leaderLineIndex As Integer, point As Point3d)
            Touch()
            Dim L As List(Of Point3d) = _lines(leaderLineIndex)
            If L.Count = 0 Then L.Add(point) Else L(0) = point
        End Sub
        Public Sub SetLastVertex(leaderLineIndex As Integer, point As Point3d)
            Touch()
            Dim L As List(Of Point3d) = _lines(leaderLineIndex)
            If L.Count < 2 Then L.Add(point) Else L(L.Count - 1) = point
        End Sub
        Public Function GetFirstVertex(leaderLineIndex As Integer) As Point3d
            Return _lines(leaderLineIndex)(0)
        End Function
        Public Function GetLastVertex(leaderLineIndex As Integer) As Point3d
            Dim L As List(Of Point3d) = _lines(leaderLineIndex)
            Return L(L.Count - 1)
        End Function
        Public Function GetVertex(leaderLineIndex As Integer, index As Integer) As Point3d
            Return _lines(leaderLineIndex)(index)
        End Function
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim L As New List(Of Seg)
            For Each Ln As List(Of Point3d) In _lines
                For I As Integer = 0 To Ln.Count - 2
                    L.Add(Seg.Line(Ln(I), Ln(I + 1), I, I + 1))
                Next
            Next
            Return L
        End Function
        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Dim E As Extents3d = MyBase.ExtentsOrEmpty()
            If _mtext IsNot Nothing Then
                Dim X As Extents3d = _mtext.ExtentsOrEmpty()
                If X.IsSet Then E.AddExtents(X)
            End If
            Return E
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            For Each Ln As List(Of Point3d) In _lines
                For I As Integer = 0 To Ln.Count - 1
                    Ln(I) = Ln(I).TransformBy(transform)
                Next
            Next
            If _mtext IsNot Nothing Then _mtext.TransformBy(transform)
            TextLocation = TextLocation.TransformBy(transform)
        End Sub
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each X As Seg In EdgeSegs()
                Dim L As New Line(X.P0, X.P1)
                L.CopyEntityProperties(Me)
                entitySet.Add(L)
            Next
            If _mtext IsNot Nothing Then
                Dim M As MText = DirectCast(_mtext.Clone(), MText)
                M.CopyEntityProperties(Me)
                entitySet.Add(M)
            End If
            Return True
        End Function
    End Class

    ' ---- tables ----

    Public Enum CellAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
    End Enum

    <Flags()> Public Enum RowType
        Unknown = 0
        DataRow = 1
        TitleRow = 2
        HeaderRow = 4
    End Enum

    Public Enum CellType
        Unknown = 0
        TextCell = 1
        BlockCell = 2
        MultipleContentCell = 3
    End Enum

    ''' <summary>A table cell's text and look.</summary>
    Friend NotInheritable Class CellData
        Implements IStatePart
        Friend Text As String = ""
        Friend Height As Double = -1
        Friend Alignment As CellAlignment = CellAlignment.MiddleCenter
        Friend StyleSlot As IdSlot
        Friend Color As Color
        Friend Rotation As Double
        Friend MergedInto As Integer() = Nothing
        Friend Value As Object
        Friend CellStyle As String = ""
        Friend Fill As Color
        Friend BlockSlot As IdSlot
        Friend BlockAutoScale As Boolean = True
        Friend BlockScale As Double = 1.0
        Friend BlockAttributes As New Dictionary(Of IdSlot, String)
        Friend Function CopyPart() As Object Implements IStatePart.CopyPart
            Dim C As CellData = DirectCast(MemberwiseClone(), CellData)
            C.BlockAttributes = New Dictionary(Of IdSlot, String)(BlockAttributes)
            Return C
        End Function
    End Class

    Public Class Table
        Inherits BlockReference
        Private _cells As New List(Of List(Of CellData))
        Private _rowHeights As New List(Of Double)
        Private _colWidths As New List(Of Double)
        Private _direction As Vector3d = Vector3d.XAxis
        Friend ReadOnly ColumnNames As New List(Of String)
        ''' <summary>A new table has one row of one cell, as the host makes it.</summary>
        Public Sub New()
            MyBase.New(Point3d.Origin, ObjectId.Null)
            SetSize(1, 1)
        End Sub
        Public Property TableStyle As ObjectId
        Public Property FlowDirection As FlowDirection = FlowDirection.TopToBottom
        Public Property Direction As Vector3d
            Get
                Return _direction
            End Get
            Set(value As Vector3d)
                Touch()
                _direction = value
                Rotation = Math.Atan2(value.Y, value.X)
            End Set
        End Property
        Public ReadOnly Property NumRows As Integer
            Get
                Return _cells.Count
            End Get
        End Property
        Public ReadOnly Property NumColumns As Integer
            Get
                Return _colWidths.Count
            End Get
        End Property
        Public Sub SetSize(rows As Integer, columns As Integer)
            Touch()
            While _cells.Count < rows
                _cells.Add(New List(Of CellData))
                _rowHeights.Add(0.3)
            End While
            If _cells.Count > rows Then
                _cells.RemoveRange(rows, _cells.Count - rows)
                _rowHeights.RemoveRange(rows, _rowHeights.Count - rows)
            End If
            While _colWidths.Count < columns
                _colWidths.Add(2.5)
            End While
            If _colWidths.Count > columns Then _colWidths.RemoveRange(columns, _colWidths.Count - columns)
            For Each Row As List(Of CellData) In _cells
                While Row.Count < columns
                    Row.Add(New CellData())
                End While
                If Row.Count > columns Then Row.RemoveRange(columns, Row.Count - columns)
            Next
        End Sub
        Friend Function CellAt(row As Integer, column As Integer) As CellData
            If row < 0 OrElse row >= _cells.Count OrElse column < 0 OrElse column >= _colWidths.Count Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidIndex)
            Return _cells(row)(column)
        End Function
        Public Sub InsertRows(row As Integer, height As Double, rows As Integer)
            Touch()
            For I As Integer = 0 To rows - 1
                Dim R As New List(Of CellData)
                For C As Integer = 0 To _colWidths.Count - 1
                    R.Add(New CellData())
                Next
                _cells.Insert(Math.Min(row, _cells.Count), R)
                _rowHeights.Insert(Math.Min(row, _rowHeights.Count), height)
            Next
        End Sub
        Public Sub DeleteRows(row As Integer, rows As Integer)
            Touch()
            _cells.RemoveRange(row, rows)
            _rowHeights.RemoveRange(row, rows)
        End Sub
        Public Sub InsertColumns(col As Integer, width As Double, columns As Integer)
            Touch()
            For I As Integer = 0 To columns - 1
                _colWidths.Insert(Math.Min(col, _colWidths.Count), width)
                For Each R As List(Of CellData) In _cells
                    R.Insert(Math.Min(col, R.Count), New CellData())
                Next
            Next
        End Sub
        Public Sub SetRowHeight(height As Double)
            Touch()
            For I As Integer = 0 To _rowHeights.Count - 1
                _rowHeights(I) = height
            Next
        End Sub
        Public Sub SetRowHeight(row As Integer, height As Double)
            Touch()
            _rowHeights(row) = height
        End Sub
        Public Sub SetColumnWidth(width As Double)
            Touch()
            For I As Integer = 0 To _colWidths.Count - 1
                _colWidths(I) = width
            Next
        End Sub
        Public Sub SetColumnWidth(col As Integer, width As Double)
            Touch()
            _colWidths(col) = width
        End Sub
        Public Function RowHeight(row As Integer) As Double
            Return _rowHeights(row)
        End Function
        Public Function ColumnWidth(col As Integer) As Double
            Return _colWidths(col)
        End Function
        Public Property Height As Double
            Get
                Return _rowHeights.Sum()
            End Get
            Set(value As Double)
                If _rowHeights.Count = 0 Then Return
                Dim F As Double = value / Height
                For I As Integer = 0 To _rowHeights.Count - 1
                    _rowHeights(I) *= F
                Next
            End Set
        End Property
        Public Property Width As Double
            Get
                Return _colWidths.Sum()
            End Get
            Set(value As Double)
                If _colWidths.Count = 0 Then Return
                Dim F As Double = value / Width
                For I As Integer = 0 To _colWidths.Count - 1
                    _colWidths(I) *= F
                Next
            End Set
        End Property
        Public Function TextString(row As Integer, col As Integer) As String
            Return CellAt(row, col).Text
        End Function
        Public Sub MergeCells(range As CellRange)
            Touch()
            For R As Integer = range.TopRow To range.BottomRow
                For C As Integer = range.LeftColumn To range.RightColumn
                    If R <> range.TopRow OrElse C <> range.LeftColumn Then CellAt(R, C).MergedInto = {range.TopRow, range.LeftColumn}
                Next
            Next
        End Sub
        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(Me, 0, 0, Math.Max(0, NumRows - 1), Math.Max(0, NumColumns - 1))
            End Get
        End Property
        Public ReadOnly Property Rows As RowsCollection
            Get
                Return New RowsCollection(Me)
            End Get
        End Property
        Public ReadOnly Property Columns As ColumnsCollection
            Get
                Return New ColumnsCollection(Me)
            End Get
        End Property
        Public Property BreakEnabled As Boolean
        ''' <summary>Copies cells of a table (this one or another) onto a range: values and/or formats.</summary>
        Public Sub CopyFrom(source As Table, options As TableCopyOptions, sourceRange As CellRange, targetRange As CellRange)
            Touch()
            For R As Integer = 0 To targetRange.BottomRow - targetRange.TopRow
                For C As Integer = 0 To targetRange.RightColumn - targetRange.LeftColumn
                    Dim Sr As Integer = sourceRange.TopRow + R Mod (sourceRange.BottomRow - sourceRange.TopRow + 1)
                    Dim Sc As Integer = sourceRange.LeftColumn + C Mod (sourceRange.RightColumn - sourceRange.LeftColumn + 1)
                    Dim Src As CellData = source.CellAt(Sr, Sc)
                    Dim Dst As CellData = CellAt(targetRange.TopRow + R, targetRange.LeftColumn + C)
                    If (options And (TableCopyOptions.SkipContent Or TableCopyOptions.SkipValue)) = 0 Then
                        Dst.Text = Src.Text
                        Dst.Value = Src.Value
                    End If
                    If (options And TableCopyOptions.SkipFormat) = 0 Then
                        Dst.Height = Src.Height
                        Dst.Alignment = Src.Alignment
                        Dst.StyleSlot = Src.StyleSlot
                        Dst.Color = Src.Color
                        Dst.Fill = Src.Fill
                        Dst.CellStyle = Src.CellStyle
                    End If
                Next
            Next
        End Sub
        ''' <summary>
        ''' This does nothing here; AutoCAD lays out the table's rows and columns again.
        ''' </summary>
        Public Sub GenerateLayout()
        End Sub
        ''' <summary>
        ''' Nothing is rebuilt here, and the flag is ignored; AutoCAD regenerates the table's block
        ''' from its cells.
        ''' </summary>
        Public Sub RecomputeTableBlock(forceUpdate As Boolean)
        End Sub
        Public Sub SuppressRegenerateTable(suppress As Boolean)
        End Sub
        Public Overrides ReadOnly Property Name As String
            Get
                Return "*T"
            End Get
        End Property
        ''' <summary>The table's grid lines and cell texts.</summary>
        Friend Function Parts() As List(Of Entity)
            Dim L As New List(Of Entity)
            Dim Dir As Vector3d = New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)
            Dim Down As Vector3d = New Vector3d(Math.Sin(Rotation), -Math.Cos(Rotation), 0)
            Dim W As Double = Width, H As Double = Height
            Dim Y As Double = 0
            For R As Integer = 0 To NumRows
                L.Add(New Line(Position + Down * Y, Position + Down * Y + Dir * W))
                If R < NumRows Then Y += _rowHeights(R)
            Next
            Dim X As Double = 0
            For C As Integer = 0 To NumColumns
                L.Add(New Line(Position + Dir * X, Position + Dir * X + Down * H))
                If C < NumColumns Then X += _colWidths(C)
            Next
            Y = 0
            For R As Integer = 0 To NumRows - 1
                X = 0
                For C As Integer = 0 To NumColumns - 1
                    Dim Cd As CellData = _cells(R)(C)
                    If Cd.Text.Length > 0 AndAlso Cd.MergedInto Is Nothing Then
                        Dim M As New MText() With {.Contents = Cd.Text, .TextHeight = If(Cd.Height > 0, Cd.Height, 0.18), .Rotation = Rotation, .Attachment = AttachmentPoint.MiddleCenter}
                        M.Location = Position + Dir * (X + _colWidths(C) / 2) + Down * (Y + _rowHeights(R) / 2)
                        L.Add(M)
                    End If
                    X += _colWidths(C)
                Next
                Y += _rowHeights(R)
            Next
            For Each E As Entity In L
                E.CopyEntityProperties(Me)
            Next
            Return L
        End Function
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Return Parts().SelectMany(Function(e) e.EdgeSegs()).ToList()
        End Function
        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Dim E As New Extents3d()
            For Each P As Entity In Parts()
                Dim X As Extents3d = P.ExtentsOrEmpty()
                If X.IsSet Then E.AddExtents(X)
            Next
            Return E
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim D As Vector3d = New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0).TransformBy(transform)
            Position = Position.TransformBy(transform)
            Rotation = NormalizeAngle(Math.Atan2(D.Y, D.X))
            _direction = D.GetNormal()
        End Sub
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each E As Entity In Parts()
                entitySet.Add(E)
            Next
            Return True
        End Function
    End Class

    ''' <summary>A block of cells of a table; a single cell when it spans one.</summary>
    Public Class CellRange
        Private ReadOnly _table As Table
        Public ReadOnly Property TopRow As Integer
        Public ReadOnly Property LeftColumn As Integer
        Public ReadOnly Property BottomRow As Integer
        Public ReadOnly Property RightColumn As Integer
        Friend Sub New(table As Table, topRow As Integer, leftColumn As Integer, bottomRow As Integer, rightColumn As Integer)
            _table = table
            Me.TopRow = topRow
            Me.LeftColumn = leftColumn
            Me.BottomRow = bottomRow
            Me.RightColumn = rightColumn
        End Sub
        Public Shared Function Create(table As Table, topRow As Integer, leftColumn As Integer, bottomRow As Integer, rightColumn As Integer) As CellRange
            Return New CellRange(table, topRow, leftColumn, bottomRow, rightColumn)
        End Function
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                _table.CellAt(row, column)
                Return New Cell(_table, row, column, row, column)
            End Get
        End Property
        Private Iterator Function Each_() As IEnumerable(Of CellData)
            For R As Integer = TopRow To BottomRow
                For C As Integer = LeftColumn To RightColumn
                    Yield _table.CellAt(R, C)
                Next
            Next
        End Function
        Friend Sub ForEachCell(act As Action(Of CellData))
            _table.Touch()
            For Each Cd As CellData In Each_()
                act(Cd)
            Next
        End Sub
        Friend Function First() As CellData
            Return _table.CellAt(TopRow, LeftColumn)
        End Function
        Public Property TextString As String
            Get
                Return First().Text
            End Get
            Set(value As String)
                ForEachCell(Sub(c) c.Text = If(value, ""))
            End Set
        End Property
        Public Property TextHeight As Double?
            Get
                Return First().Height
            End Get
            Set(value As Double?)
                ForEachCell(Sub(c) c.Height = If(value, -1))
            End Set
        End Property
        Public Property Alignment As CellAlignment?
            Get
                Return First().Alignment
            End Get
            Set(value As CellAlignment?)
                ForEachCell(Sub(c) c.Alignment = If(value, CellAlignment.MiddleCenter))
            End Set
        End Property
        Public Property TextStyleId As ObjectId?
            Get
                Return New ObjectId(First().StyleSlot)
            End Get
            Set(value As ObjectId?)
                ForEachCell(Sub(c) c.StyleSlot = If(value.HasValue, value.Value.Slot, Nothing))
            End Set
        End Property
        Public Property Value As Object
            Get
                Return If(First().Value, First().Text)
            End Get
            Set(value As Object)
                ForEachCell(Sub(c)
                                c.Value = value
                                c.Text = If(value Is Nothing, "", Convert.ToString(value, Globalization.CultureInfo.CurrentCulture))
                            End Sub)
            End Set
        End Property
        Public Property Style As String
            Get
                Return First().CellStyle
            End Get
            Set(value As String)
                ForEachCell(Sub(c) c.CellStyle = If(value, ""))
            End Set
        End Property
        Public Property BackgroundColor As Color
            Get
                Return First().Fill
            End Get
            Set(value As Color)
                ForEachCell(Sub(c) c.Fill = value)
            End Set
        End Property
        ''' <summary>The block a block cell shows.</summary>
        Public Property BlockTableRecordId As ObjectId
            Get
                Return New ObjectId(First().BlockSlot)
            End Get
            Set(value As ObjectId)
                ForEachCell(Sub(c) c.BlockSlot = value.Slot)
            End Set
        End Property
        Public Sub SetBlockAttributeValue(attdefId As ObjectId, value As String)
            ForEachCell(Sub(c) c.BlockAttributes(attdefId.Slot) = If(value, ""))
        End Sub
        ''' <summary>What the (first) cell holds: one content once it has text or a block.</summary>
        Public ReadOnly Property Contents As CellContentsCollection
            Get
                Return New CellContentsCollection(_table, TopRow, LeftColumn)
            End Get
        End Property
    End Class

    ''' <summary>The contents of a table cell.</summary>
    Public Class CellContentsCollection
        Private ReadOnly _table As Table
        Private ReadOnly _row As Integer
        Private ReadOnly _column As Integer
        Friend Sub New(table As Table, row As Integer, column As Integer)
            _table = table
            _row = row
            _column = column
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As CellContent
            Get
                Dim Cd As CellData = _table.CellAt(_row, _column)
                Dim Count As Integer = If(Cd.Text.Length > 0 OrElse Cd.BlockSlot IsNot Nothing, 1, 0)
                If index < 0 OrElse index >= Count Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidIndex)
                Return New CellContent(_table, Cd)
            End Get
        End Property
    End Class

    ''' <summary>One content of a table cell; the scale applies to a block content.</summary>
    Public Class CellContent
        Private ReadOnly _table As Table
        Private ReadOnly _cell As CellData
        Friend Sub New(table As Table, cell As CellData)
            _table = table
            _cell = cell
        End Sub
        Public Property IsAutoScale As Boolean
            Get
                Return _cell.BlockAutoScale
            End Get
            Set(value As Boolean)
                _table.Touch()
                _cell.BlockAutoScale = value
            End Set
        End Property
        Public Property Scale As Double
            Get
                Return _cell.BlockScale
            End Get
            Set(value As Double)
                _table.Touch()
                _cell.BlockScale = value
            End Set
        End Property
    End Class

    Public Class Cell
        Inherits CellRange
        Friend Sub New(table As Table, topRow As Integer, leftColumn As Integer, bottomRow As Integer, rightColumn As Integer)
            MyBase.New(table, topRow, leftColumn, bottomRow, rightColumn)
        End Sub
        Public ReadOnly Property Row As Integer
            Get
                Return TopRow
            End Get
        End Property
        Public ReadOnly Property Column As Integer
            Get
                Return LeftColumn
            End Get
        End Property
    End Class

    Public Class Row
        Inherits CellRange
        Private ReadOnly _tbl As Table
        Friend Sub New(table As Table, index As Integer)
            MyBase.New(table, index, 0, index, Math.Max(0, table.NumColumns - 1))
            _tbl = table
        End Sub
        Public Property Height As Double
            Get
                Return _tbl.RowHeight(TopRow)
            End Get
            Set(value As Double)
                _tbl.SetRowHeight(TopRow, value)
            End Set
        End Property
    End Class

    Public Class Column
        Inherits CellRange
        Private ReadOnly _tbl As Table
        Friend Sub New(table As Table, index As Integer)
            MyBase.New(table, 0, index, Math.Max(0, table.NumRows - 1), index)
            _tbl = table
        End Sub
        ''' <summary>The column's name, kept by its table.</summary>
        Public Property Name As String
            Get
                Return If(LeftColumn < _tbl.ColumnNames.Count, _tbl.ColumnNames(LeftColumn), "")
            End Get
            Set(value As String)
                While _tbl.ColumnNames.Count <= LeftColumn
                    _tbl.ColumnNames.Add("")
                End While
                _tbl.ColumnNames(LeftColumn) = value
            End Set
        End Property
        Public Property Width As Double
            Get
                Return _tbl.ColumnWidth(LeftColumn)
            End Get
            Set(value As Double)
                _tbl.SetColumnWidth(LeftColumn, value)
            End Set
        End Property
    End Class

    Public Class RowsCollection
        Implements IEnumerable(Of Row)
        Private ReadOnly _table As Table
        Friend Sub New(table As Table)
            _table = table
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _table.NumRows
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return New Row(_table, index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of Row) Implements IEnumerable(Of Row).GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) New Row(_table, i)).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ColumnsCollection
        Implements IEnumerable(Of Column)
        Private ReadOnly _table As Table
        Friend Sub New(table As Table)
            _table = table
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _table.NumColumns
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return New Column(_table, index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of Column) Implements IEnumerable(Of Column).GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) New Column(_table, i)).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ' ---- dimensions ----

    Public MustInherit Class Dimension
        Inherits Entity
        Public Property DimensionStyle As ObjectId
        Public Property DimensionText As String = ""
        Public Property TextPosition As Point3d
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Elevation As Double
        Public Property Dimscale As Double = 1
        Public Property Dimtxt As Double = 0.18
        Public Property Dimasz As Double = 0.18
        Public Property Dimtih As Boolean = True
        Public Property Dimtoh As Boolean = True
        Public Property Dimdec As Integer = 4
        Public Property Dimtad As Integer
        Public Property Dimgap As Double = 0.09
        Public Property Dimse1 As Boolean
        Public Property Dimse2 As Boolean
        ''' <summary>The measured value.</summary>
        Public MustOverride ReadOnly Property Measurement As Double
        Friend MustOverride Function Points() As List(Of Point3d)
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim P As List(Of Point3d) = Points()
            Dim L As New List(Of Seg)
            For I As Integer = 0 To P.Count - 2 Step 2
                L.Add(Seg.Line(P(I), P(I + 1), 0, 1))
            Next
            Return L
        End Function
        ''' <summary>Its lines and text.</summary>
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            ' Only lines and the text come out, with no arrowheads or definition points, which
            ' AutoCAD's exploded dimension also holds.
            For Each X As Seg In EdgeSegs()
                Dim L As New Line(X.P0, X.P1)
                L.CopyEntityProperties(Me)
                entitySet.Add(L)
            Next
            Dim T As New MText() With {.Contents = If(DimensionText = "" OrElse DimensionText = "<>", Math.Round(Measurement, Dimdec).ToString(), DimensionText.Replace("<>", Math.Round(Measurement, Dimdec).ToString())), .TextHeight = Dimtxt * Dimscale, .Location = TextPosition, .Attachment = AttachmentPoint.BottomCenter}
            T.CopyEntityProperties(Me)
            entitySet.Add(T)
            Return True
        End Function
    End Class

    Public Class AlignedDimension
        Inherits Dimension
        Public Sub New()
        End Sub
        Public Sub New(xLine1Point As Point3d, xLine2Point As Point3d, dimensionLinePoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            Me.XLine1Point = xLine1Point
            Me.XLine2Point = xLine2Point
            Me.DimLinePoint = dimensionLinePoint
            Me.DimensionText = If(dimensionText, "")
            Me.DimensionStyle = dimensionStyle
            TextPosition = New Point3d((xLine1Point.X + xLine2Point.X) / 2, (xLine1Point.Y + xLine2Point.Y) / 2, xLine1Point.Z) + (dimensionLinePoint - xLine2Point)
        End Sub
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d
        Public Property Oblique As Double
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return XLine1Point.DistanceTo(XLine2Point)
            End Get
        End Property
        Friend Overrides Function Points() As List(Of Point3d)
            Dim D As Vector3d = XLine2Point - XLine1Point
            Dim Off As Vector3d = DimLinePoint - XLine2Point
            If D.Length > 0 Then
                Dim U As Vector3d = D.GetNormal()
                Off = Off - U * Off.DotProduct(U)
            End If
            Return New List(Of Point3d) From {XLine1Point, XLine1Point + Off, XLine2Point, XLine2Point + Off, XLine1Point + Off, XLine2Point + Off}
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            XLine1Point = XLine1Point.TransformBy(transform)
            XLine2Point = XLine2Point.TransformBy(transform)
            DimLinePoint = DimLinePoint.TransformBy(transform)
            TextPosition = TextPosition.TransformBy(transform)
        End Sub
    End Class

    Public Class RotatedDimension
        Inherits Dimension
        Public Sub New()
        End Sub
        Public Sub New(rotation As Double, line1Point As Point3d, line2Point As Point3d, dimensionLinePoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            Me.Rotation = rotation
            XLine1Point = line1Point
            XLine2Point = line2Point
            Me.DimLinePoint = dimensionLinePoint
            Me.DimensionText = If(dimensionText, "")
            Me.DimensionStyle = dimensionStyle
        End Sub
        Public Property Rotation As Double
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return Math.Abs((XLine2Point - XLine1Point).DotProduct(New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)))
            End Get
        End Property
        Friend Overrides Function Points() As List(Of Point3d)
            Dim U As New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)
            Dim N As New Vector3d(-U.Y, U.X, 0)
            Dim A As Point3d = XLine1Point + N * (DimLinePoint - XLine1Point).DotProduct(N)
            Dim B As Point3d = XLine2Point + N * (DimLinePoint - XLine2Point).DotProduct(N)
            Return New List(Of Point3d) From {XLine1Point, A, XLine2Point, B, A, B}
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim U As Vector3d = New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0).TransformBy(transform)
            Rotation = Math.Atan2(U.Y, U.X)
            XLine1Point = XLine1Point.TransformBy(transform)
            XLine2Point = XLine2Point.TransformBy(transform)
            DimLinePoint = DimLinePoint.TransformBy(transform)
            TextPosition = TextPosition.TransformBy(transform)
        End Sub
    End Class

    ' ---- multilines ----

    Public Enum MlineJustification
        Top = 0
        Zero = 1
        Bottom = 2
    End Enum

    Public Class Mline
        Inherits Entity
        Private _v As New List(Of Point3d)
        Public Property Style As ObjectId
        Public Property Scale As Double = 1
        Public Property Justification As MlineJustification = MlineJustification.Top
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property IsClosed As Boolean
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return _v.Count
            End Get
        End Property
        Public Sub AppendSegment(newVertex As Point3d)
            Touch()
            _v.Add(newVertex)
        End Sub
        Public Sub RemoveLastSegment(lastVertex As Point3d)
            Touch()
            If _v.Count > 0 Then _v.RemoveAt(_v.Count - 1)
        End Sub
        Public Function VertexAt(index As Integer) As Point3d
            Return _v(index)
        End Function
        Public Sub MoveVertexAt(index As Integer, newPosition As Point3d)
            Touch()
            _v(index) = newPosition
        End Sub
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim L As New List(Of Seg)
            For I As Integer = 0 To _v.Count - 2
                L.Add(Seg.Line(_v(I), _v(I + 1), I, I + 1))
            Next
            If IsClosed AndAlso _v.Count > 2 Then L.Add(Seg.Line(_v(_v.Count - 1), _v(0), _v.Count - 1, _v.Count))
            Return L
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            For I As Integer = 0 To _v.Count - 1
                _v(I) = _v(I).TransformBy(transform)
            Next
        End Sub
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each X As Seg In EdgeSegs()
                Dim L As New Line(X.P0, X.P1)
                L.CopyEntityProperties(Me)
                entitySet.Add(L)
            Next
            Return True
        End Function
    End Class

    ' ---- viewports ----

    Public Class Viewport
        Inherits Entity
        Public Property CenterPoint As Point3d
        Public Property Height As Double = 1
        Public Property Width As Double = 1
        Public Property ViewCenter As Point2d
        Public Property ViewHeight As Double = 1
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property Locked As Boolean
        Public Property [On] As Boolean = True
        Public ReadOnly Property Number As Integer
            Get
                Return If(OwnerSlot Is Nothing, -1, DirectCast(OwnerSlot.Obj, BlockTableRecord).Live().Where(Function(s) TypeOf s.Obj Is Viewport).ToList().FindIndex(Function(s) s Is Slot) + 1)
            End Get
        End Property
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim Hx As New Vector3d(Width / 2, 0, 0), Hy As New Vector3d(0, Height / 2, 0)
            Dim P As Point3d() = {CenterPoint - Hx - Hy, CenterPoint + Hx - Hy, CenterPoint + Hx + Hy, CenterPoint - Hx + Hy}
            Return Enumerable.Range(0, 4).Select(Function(i) Seg.Line(P(i), P((i + 1) Mod 4), i, i + 1)).ToList()
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim S As Double = Vector3d.XAxis.TransformBy(transform).Length
            CenterPoint = CenterPoint.TransformBy(transform)
            Width *= S
            Height *= S
        End Sub
    End Class

    ' ---- raster images ----

    Public Class RasterImageDef
        Inherits DBObject
        Private _source As String = ""
        Private _size As Vector2d
        Private _loaded As Boolean
        Public Property SourceFileName As String
            Get
                Return _source
            End Get
            Set(value As String)
                _source = If(value, "")
            End Set
        End Property
        ''' <summary>
        ''' It shares one field with SourceFileName. In AutoCAD, the active file name is the path
        ''' where the image was actually found, which can differ from the saved source path.
        ''' </summary>
        Public Property ActiveFileName As String
            Get
                Return _source
            End Get
            Set(value As String)
                _source = If(value, "")
            End Set
        End Property
        Public ReadOnly Property IsLoaded As Boolean
            Get
                Return _loaded
            End Get
        End Property
        ''' <summary>Reads the image's size in pixels.</summary>
        Public Sub Load()
            If Not IO.File.Exists(_source) Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.FileNotFound)
            ' Read through a managed stream: the native image reader takes no backslash paths under Mono.
            Using Stm As New IO.FileStream(_source, IO.FileMode.Open, IO.FileAccess.Read), Img As Drawing.Image = Drawing.Image.FromStream(Stm)
                _size = New Vector2d(Img.Width, Img.Height)
            End Using
            _loaded = True
        End Sub
        ''' <summary>
        ''' Only the loaded flag is cleared; modifyDatabase is ignored.
        ''' </summary>
        Public Sub Unload(modifyDatabase As Boolean)
            _loaded = False
        End Sub
        Public ReadOnly Property Size As Vector2d
            Get
                Return _size
            End Get
        End Property
        ''' <summary>The drawing's image dictionary, made when missing.</summary>
        Public Shared Function GetImageDictionary(database As Database) As ObjectId
            Dim Nod As DBDictionary = DirectCast(database.NamedObjectsDictionaryId.Slot.Obj, DBDictionary)
            If Nod.Contains("ACAD_IMAGE_DICT") Then Return Nod.GetAt("ACAD_IMAGE_DICT")
            Return ObjectId.Null
        End Function
        Public Shared Function CreateImageDictionary(database As Database) As ObjectId
            Dim Id As ObjectId = GetImageDictionary(database)
            If Not Id.IsNull Then Return Id
            Dim Nod As DBDictionary = DirectCast(database.NamedObjectsDictionaryId.Slot.Obj, DBDictionary)
            Return Nod.SetAt("ACAD_IMAGE_DICT", New DBDictionary())
        End Function
    End Class

    Public Class RasterImage
        Inherits Entity
        Friend DefSlot As IdSlot
        Private _origin As Point3d
        Private _u As Vector3d = Vector3d.XAxis
        Private _v As Vector3d = Vector3d.YAxis
        Private _clip As List(Of Point2d)
        Public Property ImageDefId As ObjectId
            Get
                Return New ObjectId(DefSlot)
            End Get
            Set(value As ObjectId)
                Touch()
                DefSlot = value.Slot
            End Set
        End Property
        Public Property ShowImage As Boolean = True
        Public Property Brightness As SByte = 50
        Public Property Contrast As SByte = 50
        Public Property Fade As SByte
        Public Property ImageTransparency As Boolean
        Public ReadOnly Property IsClipped As Boolean
            Get
                Return _clip IsNot Nothing
            End Get
        End Property
        Public Property Orientation As CoordinateSystem3d
            Get
                Return New CoordinateSystem3d(_origin, _u, _v)
            End Get
            Set(value As CoordinateSystem3d)
                Touch()
                _origin = value.Origin
                _u = value.Xaxis
                _v = value.Yaxis
            End Set
        End Property
        Public ReadOnly Property Position As Point3d
            Get
                Return _origin
            End Get
        End Property
        ''' <summary>Size in pixels (of the image file) or in drawing units.</summary>
        Public Function ImageSize(getCachedValue As Boolean) As Vector2d
            If DefSlot Is Nothing Then Return New Vector2d(ImageWidth, ImageHeight)
            Dim D As RasterImageDef = DirectCast(DefSlot.Obj, RasterImageDef)
            If Not D.IsLoaded AndAlso IO.File.Exists(D.SourceFileName) Then D.Load()
            Return If(D.IsLoaded, D.Size, New Vector2d(ImageWidth, ImageHeight))
        End Function
        Public ReadOnly Property Width As Double
            Get
                Return _u.Length
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return _v.Length
            End Get
        End Property
        ''' <summary>Angle of the image's X axis in the XY plane; set, it turns the image about its origin.</summary>
        Public Property Rotation As Double
            Get
                Return NormalizeAngle(Math.Atan2(_u.Y, _u.X))
            End Get
            Set(value As Double)
                Touch()
                Dim Delta As Double = value - Rotation
                _u = _u.RotateBy(Delta, Vector3d.ZAxis)
                _v = _v.RotateBy(Delta, Vector3d.ZAxis)
            End Set
        End Property
        ''' <summary>Drawing units a pixel.</summary>
        Public ReadOnly Property Scale As Vector2d
            Get
                Dim Px As Vector2d = ImageSize(True)
                Return New Vector2d(If(Px.X = 0, 1, _u.Length / Px.X), If(Px.Y = 0, 1, _v.Length / Px.Y))
            End Get
        End Property
        Public ReadOnly Property ImageWidth As Double
            Get
                Return _u.Length
            End Get
        End Property
        Public ReadOnly Property ImageHeight As Double
            Get
                Return _v.Length
            End Get
        End Property
        Public ReadOnly Property Path As String
            Get
                Return If(DefSlot Is Nothing, "", DirectCast(DefSlot.Obj, RasterImageDef).SourceFileName)
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(Path)
            End Get
        End Property
        Public Sub AssociateRasterDef(imageDef As RasterImageDef)
            Touch()
            DefSlot = imageDef.Slot
        End Sub
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim P As Point3d() = {_origin, _origin + _u, _origin + _u + _v, _origin + _v}
            Return Enumerable.Range(0, 4).Select(Function(i) Seg.Line(P(i), P((i + 1) Mod 4), i, i + 1)).ToList()
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            _origin = _origin.TransformBy(transform)
            _u = _u.TransformBy(transform)
            _v = _v.TransformBy(transform)
        End Sub
    End Class

    ''' <summary>An area that hides what lies under it: a closed boundary.</summary>
    Public Class Wipeout
        Inherits RasterImage
        Private _pts As New List(Of Point3d)
        ''' <summary>Sets the boundary from points in the plane of the normal (closed by repeating the first).</summary>
        Public Sub SetFrom(points As Point2dCollection, normal As Vector3d)
            Touch()
            _pts = New List(Of Point3d)
            Dim M As Matrix3d = If(IsZ(normal), Matrix3d.Identity, OcsToWcs(normal))
            For Each P As Point2d In points
                _pts.Add(New Point3d(P.X, P.Y, 0).TransformBy(M))
            Next
        End Sub
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim L As New List(Of Seg)
            For I As Integer = 0 To _pts.Count - 2
                L.Add(Seg.Line(_pts(I), _pts(I + 1), I, I + 1))
            Next
            Return L
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            For I As Integer = 0 To _pts.Count - 1
                _pts(I) = _pts(I).TransformBy(transform)
            Next
        End Sub
    End Class

    ''' <summary>An attached PDF page: placed by position, rotation and scale.</summary>
    Public Class PdfReference
        Inherits Entity
        Private _position As Point3d
        Private _rotation As Double
        Private _scale As New Scale3d(1)
        Public Property Position As Point3d
            Get
                Return _position
            End Get
            Set(value As Point3d)
                Touch()
                _position = value
            End Set
        End Property
        Public Property Rotation As Double
            Get
                Return _rotation
            End Get
            Set(value As Double)
                Touch()
                _rotation = value
            End Set
        End Property
        Public Property ScaleFactors As Scale3d
            Get
                Return _scale
            End Get
            Set(value As Scale3d)
                Touch()
                _scale = value
            End Set
        End Property
        Public Property DefinitionId As ObjectId
        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            ' The extents are only the insertion point, where AutoCAD's extents cover the placed
            ' page.
            Return New Extents3d(_position, _position)
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim Dir As Vector3d = New Vector3d(Math.Cos(_rotation), Math.Sin(_rotation), 0).TransformBy(transform)
            _position = _position.TransformBy(transform)
            _rotation = NormalizeAngle(Math.Atan2(Dir.Y, Dir.X))
            _scale = New Scale3d(_scale.X * Dir.Length, _scale.Y * Dir.Length, _scale.Z * Dir.Length)
        End Sub
    End Class

End Namespace
