' Host stand-in: Autodesk.AutoCAD.DatabaseServices entities - Entity (layer, colour, linetype, extents,
' transforms, explode, intersections), proxy entities, points, text, blocks and their attributes.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' Imitates the AutoCAD entity classes. Each entity keeps its layer, colour, linetype and
    ''' similar settings as plain fields, and subclasses supply edge segments from which extents,
    ''' planes and intersections are worked out. Before every change, an entity hands its current
    ''' state to the running transaction so that the change can be undone.
    ''' </summary>
    Public Enum LineWeight
        LineWeight000 = 0
        LineWeight005 = 5
        LineWeight009 = 9
        LineWeight013 = 13
        LineWeight015 = 15
        LineWeight018 = 18
        LineWeight020 = 20
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight035 = 35
        LineWeight040 = 40
        LineWeight050 = 50
        LineWeight053 = 53
        LineWeight060 = 60
        LineWeight070 = 70
        LineWeight080 = 80
        LineWeight090 = 90
        LineWeight100 = 100
        LineWeight106 = 106
        LineWeight120 = 120
        LineWeight140 = 140
        LineWeight158 = 158
        LineWeight200 = 200
        LineWeight211 = 211
        ByLayer = -1
        ByBlock = -2
        ByLineWeightDefault = -3
    End Enum

    Public Enum Visibility
        Visible = 0
        Invisible = 1
    End Enum

    Public MustInherit Class Entity
        Inherits DBObject

        Private _layer As String
        Private _color As Color = Color.FromColorIndex(ColorMethod.ByLayer, 256)
        Private _linetype As String
        Private _linetypeScale As Double = 1
        Private _lineWeight As LineWeight = LineWeight.ByLayer
        Private _visible As Boolean = True
        Private _transparency As Transparency = New Transparency(TransparencyMethod.ByLayer)
        Private _plotStyle As String = "ByLayer"

        ''' <summary>Sets what the entity left unset from the drawing's current settings.</summary>
        Friend Sub ApplyDefaults(db As Database)
            If _layer Is Nothing Then _layer = DirectCast(db.Clayer.Slot.Obj, LayerTableRecord).Name
            If _linetype Is Nothing Then _linetype = DirectCast(db.Celtype.Slot.Obj, LinetypeTableRecord).Name
        End Sub

        ''' <summary>Called once the entity has its id (polylines then give their vertices theirs).</summary>
        Friend Overridable Sub OnAppended()
        End Sub

        ''' <summary>Keeps the state before a change for the running transaction to undo.</summary>
        Friend Sub Touch()
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
        End Sub

        Public Sub SetDatabaseDefaults()
            SetDatabaseDefaults(If(Database, HostApplicationServices.WorkingDatabase))
        End Sub

        Public Sub SetDatabaseDefaults(sourceDatabase As Database)
            If sourceDatabase Is Nothing Then Return
            Touch()
            _layer = DirectCast(sourceDatabase.Clayer.Slot.Obj, LayerTableRecord).Name
            _linetype = DirectCast(sourceDatabase.Celtype.Slot.Obj, LinetypeTableRecord).Name
            _color = sourceDatabase.Cecolor
            _linetypeScale = sourceDatabase.Celtscale
            _lineWeight = sourceDatabase.Celweight
            SetTextStyleOf(sourceDatabase.Textstyle)
        End Sub

        Friend Sub CopyEntityProperties(other As Entity)
            If other Is Nothing Then Return
            _layer = other._layer
            _color = other._color
            _linetype = other._linetype
            _linetypeScale = other._linetypeScale
            _lineWeight = other._lineWeight
            _visible = other._visible
            _transparency = other._transparency
            _plotStyle = other._plotStyle
        End Sub

        ' ---- properties ----

        Private Function Db() As Database
            Return If(Database, HostApplicationServices.WorkingDatabase)
        End Function

        Public Property Layer As String
            Get
                Return If(_layer, "0")
            End Get
            Set(value As String)
                Dim D As Database = Database
                If D IsNot Nothing AndAlso D.LayerByName(value) Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound)
                Touch()
                If D IsNot Nothing Then value = D.LayerByName(value).Name
                _layer = value
            End Set
        End Property
        Public Property LayerId As ObjectId
            Get
                Dim D As Database = Db()
                If D Is Nothing Then Return ObjectId.Null
                Dim S As IdSlot = DirectCast(D.LayerTableSlot.Obj, SymbolTable).Find(Layer)
                Return New ObjectId(S)
            End Get
            Set(value As ObjectId)
                If value.IsNull OrElse Not TypeOf value.Slot.Obj Is LayerTableRecord Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
                Touch()
                _layer = DirectCast(value.Slot.Obj, LayerTableRecord).Name
            End Set
        End Property
        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                Touch()
                _color = value
            End Set
        End Property
        Public Property ColorIndex As Integer
            Get
                Return _color.ColorIndex
            End Get
            Set(value As Integer)
                Touch()
                If value = 256 Then
                    _color = Color.FromColorIndex(ColorMethod.ByLayer, 256)
                ElseIf value = 0 Then
                    _color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
                Else
                    _color = Color.FromColorIndex(ColorMethod.ByAci, CShort(value))
                End If
            End Set
        End Property
        Public ReadOnly Property EntityColor As EntityColor
            Get
                Return _color.EntityColor
            End Get
        End Property
        Public Property Linetype As String
            Get
                Return If(_linetype, "ByLayer")
            End Get
            Set(value As String)
                Dim D As Database = Database
                If D IsNot Nothing Then
                    Dim S As IdSlot = DirectCast(D.LinetypeTableSlot.Obj, SymbolTable).Find(value)
                    If S Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound)
                    value = DirectCast(S.Obj, SymbolTableRecord).Name
                End If
                Touch()
                _linetype = value
            End Set
        End Property
        Public Property LinetypeId As ObjectId
            Get
                Dim D As Database = Db()
                If D Is Nothing Then Return ObjectId.Null
                Return New ObjectId(DirectCast(D.LinetypeTableSlot.Obj, SymbolTable).Find(Linetype))
            End Get
            Set(value As ObjectId)
                If value.IsNull OrElse Not TypeOf value.Slot.Obj Is LinetypeTableRecord Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
                Touch()
                _linetype = DirectCast(value.Slot.Obj, LinetypeTableRecord).Name
            End Set
        End Property
        Public Property LinetypeScale As Double
            Get
                Return _linetypeScale
            End Get
            Set(value As Double)
                Touch()
                _linetypeScale = value
            End Set
        End Property
        Public Property LineWeight As LineWeight
            Get
                Return _lineWeight
            End Get
            Set(value As LineWeight)
                Touch()
                _lineWeight = value
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                Touch()
                _visible = value
            End Set
        End Property
        Public Property Transparency As Transparency
            Get
                Return _transparency
            End Get
            Set(value As Transparency)
                Touch()
                _transparency = value
            End Set
        End Property
        Public ReadOnly Property BlockId As ObjectId
            Get
                Return OwnerId
            End Get
        End Property
        Public ReadOnly Property BlockName As String
            Get
                If OwnerSlot Is Nothing OrElse Not TypeOf OwnerSlot.Obj Is BlockTableRecord Then Return ""
                Return DirectCast(OwnerSlot.Obj, BlockTableRecord).Name
            End Get
        End Property

        Friend Function IsOnLockedLayer() As Boolean
            Dim D As Database = Database
            If D Is Nothing Then Return False
            Dim L As LayerTableRecord = D.LayerByName(Layer)
            Return L IsNot Nothing AndAlso L.IsLocked
        End Function

        ''' <summary>The text style an entity uses, where it has one.</summary>
        Friend Overridable Function TextStyleOf() As ObjectId
            Return ObjectId.Null
        End Function
        Friend Overridable Sub SetTextStyleOf(id As ObjectId)
        End Sub

        ' ---- geometry ----

        ''' <summary>Edges the entity is drawn with: used for extents and intersections.</summary>
        Friend Overridable Function EdgeSegs() As List(Of Seg)
            Return New List(Of Seg)
        End Function

        ''' <summary>The box around the entity, unset when it has none.</summary>
        Friend Overridable Function ExtentsOrEmpty() As Extents3d
            Dim E As New Extents3d()
            For Each X As Seg In EdgeSegs()
                For Each P As Point3d In X.Samples()
                    E.AddPoint(P)
                Next
            Next
            Return E
        End Function

        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim E As Extents3d = ExtentsOrEmpty()
                If Not E.IsSet Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidExtents)
                Return E
            End Get
        End Property

        Public ReadOnly Property Bounds As Extents3d?
            Get
                Dim E As Extents3d = ExtentsOrEmpty()
                If Not E.IsSet Then Return Nothing
                Return E
            End Get
        End Property

        Public Overridable Sub TransformBy(transform As Matrix3d)
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub

        Public Function GetTransformedCopy(transform As Matrix3d) As Entity
            Dim C As Entity = DirectCast(Clone(), Entity)
            C.TransformBy(transform)
            Return C
        End Function

        ''' <summary>The simpler entities this one is made of; False where it has none.</summary>
        Public Overridable Function Explode(entitySet As DBObjectCollection) As Boolean
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
        End Function

        Public Sub ExplodeToOwnerSpace()
            If OwnerSlot Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotInDatabase)
            Dim Col As New DBObjectCollection()
            Explode(Col)
            Dim Btr As BlockTableRecord = DirectCast(OwnerSlot.Obj, BlockTableRecord)
            For Each O As DBObject In Col
                Btr.AppendEntity(DirectCast(O, Entity))
            Next
        End Sub

        ''' <summary>Points where this entity's edges meet another's (in 3d; extended as asked).</summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            IntersectInto(entityPointer, intersectType, points, False)
        End Sub
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As Long, otherGraphicSystemMarker As Long)
            IntersectInto(entityPointer, intersectType, points, False)
        End Sub
        ''' <summary>
        ''' The projectionPlane argument is never passed on; only the fact that one was given sets
        ''' the projection flag. AutoCAD projects both entities onto that plane before it intersects
        ''' them.
        ''' </summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, projectionPlane As Plane, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            IntersectInto(entityPointer, intersectType, points, True)
        End Sub
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, projectionPlane As Plane, points As Point3dCollection, thisGraphicSystemMarker As Long, otherGraphicSystemMarker As Long)
            IntersectInto(entityPointer, intersectType, points, True)
        End Sub

        Private Sub IntersectInto(other As Entity, mode As Intersect, points As Point3dCollection, project As Boolean)
            Dim Mine As List(Of Seg) = EdgeSegs(), Theirs As List(Of Seg) = other.EdgeSegs()
            Dim ExtMe As Boolean = mode = Intersect.ExtendThis OrElse mode = Intersect.ExtendBoth
            Dim ExtOther As Boolean = mode = Intersect.ExtendArgument OrElse mode = Intersect.ExtendBoth
            Dim Found As New List(Of Point3d)
            For I As Integer = 0 To Mine.Count - 1
                For J As Integer = 0 To Theirs.Count - 1
                    Dim Ea As Boolean = ExtMe AndAlso (Mine(I).IsArc OrElse I = 0 OrElse I = Mine.Count - 1)
                    Dim Eb As Boolean = ExtOther AndAlso (Theirs(J).IsArc OrElse J = 0 OrElse J = Theirs.Count - 1)
                    Dim Hits As New List(Of Point3d)
                    Geo.Intersect(Mine(I), Theirs(J), Ea, Eb, project, Hits)
                    For Each H As Point3d In Hits
                        ' an extended middle piece only reaches out at the curve's own ends
                        If Ea AndAlso Not Mine(I).IsArc AndAlso Mine.Count > 1 Then
                            Dim F As Double = Mine(I).ClosestFrac(H, True)
                            If (I = 0 AndAlso F > 1 + 0.000000001) OrElse (I = Mine.Count - 1 AndAlso I > 0 AndAlso F < -0.000000001) Then Continue For
                        End If
                        If Eb AndAlso Not Theirs(J).IsArc AndAlso Theirs.Count > 1 Then
                            Dim F As Double = Theirs(J).ClosestFrac(H, True)
                            If (J = 0 AndAlso F > 1 + 0.000000001) OrElse (J = Theirs.Count - 1 AndAlso J > 0 AndAlso F < -0.000000001) Then Continue For
                        End If
                        If Not Found.Any(Function(q) q.DistanceTo(H) < 0.0000000001) Then Found.Add(H)
                    Next
                Next
            Next
            For Each P As Point3d In Found
                points.Add(P)
            Next
        End Sub

        Friend Links As New List(Of HyperLink)
        ''' <summary>The entity's hyperlinks (kept with the entity).</summary>
        Public ReadOnly Property Hyperlinks As HyperLinkCollection
            Get
                Return New HyperLinkCollection(Me)
            End Get
        End Property

        Public Overridable ReadOnly Property IsPlanar As Boolean
            Get
                Return PlaneOfSegs() IsNot Nothing
            End Get
        End Property

        Public Overridable Function GetPlane() As Plane
            Dim P As Plane = PlaneOfSegs()
            If P Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
            Return P
        End Function

        Friend Function PlaneOfSegs() As Plane
            Dim S As List(Of Seg) = EdgeSegs()
            If S.Count = 0 Then Return Nothing
            Dim N As Vector3d = Curve.PlaneNormal(S)
            Dim P0 As Point3d = S(0).P0
            For Each X As Seg In S
                For Each P As Point3d In {X.P0, X.P1}
                    If Math.Abs((P - P0).DotProduct(N)) > 0.000001 * Math.Max(1, P.GetAsVector().Length) Then Return Nothing
                Next
            Next
            Return New Plane(P0, N)
        End Function

        ''' <summary>Joins a curve that meets this one end to end (lines and polylines become one polyline).</summary>
        Public Overridable Sub JoinEntity(secondaryEntity As Entity)
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub

        ''' <summary>
        ''' Highlight, Unhighlight, Draw and RecordGraphicsModified have empty bodies here, so
        ''' nothing on screen changes. AutoCAD highlights, unhighlights or redraws the entity, or
        ''' marks its graphics for regeneration.
        ''' </summary>
        Public Sub Highlight()
        End Sub
        Public Sub Unhighlight()
        End Sub
        Public Sub Draw()
        End Sub
        Public Sub RecordGraphicsModified(setModified As Boolean)
        End Sub

    End Class

    ' ------------------------------------------------------------------------------------------------

    Public Class HyperLink
        Implements IDisposable, IStatePart
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property SubLocation As String = ""
        Public ReadOnly Property DisplayString As String
            Get
                Return If(Description.Length > 0, Description, Name)
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Friend Function CopyPart() As Object Implements IStatePart.CopyPart
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>The hyperlinks of one entity; adding or removing changes the entity.</summary>
    Public Class HyperLinkCollection
        Implements IEnumerable(Of HyperLink), IEnumerable, IDisposable
        Private ReadOnly _owner As Entity
        Friend Sub New(owner As Entity)
            _owner = owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _owner.Links.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As HyperLink
            Get
                Return _owner.Links(index)
            End Get
        End Property
        Public Sub Add(value As HyperLink)
            _owner.Touch()
            _owner.Links.Add(New HyperLink With {.Name = value.Name, .Description = value.Description, .SubLocation = value.SubLocation})
        End Sub
        Public Sub RemoveAt(index As Integer)
            _owner.Touch()
            _owner.Links.RemoveAt(index)
        End Sub
        Public Sub Remove(value As HyperLink)
            Dim At As Integer = _owner.Links.FindIndex(Function(h) h Is value OrElse (h.Name = value.Name AndAlso h.SubLocation = value.SubLocation))
            If At >= 0 Then RemoveAt(At)
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of HyperLink) Implements IEnumerable(Of HyperLink).GetEnumerator
            Return _owner.Links.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Enum SubentityType
        Null = 0
        Face = 1
        Edge = 2
        Vertex = 3
    End Enum

    Public Structure SubentityId
        Private ReadOnly _type As SubentityType
        Private ReadOnly _index As IntPtr
        Public Sub New(type As SubentityType, index As IntPtr)
            _type = type
            _index = index
        End Sub
        Public ReadOnly Property Type As SubentityType
            Get
                Return _type
            End Get
        End Property
    End Structure

    ''' <summary>The path to a picked entity: the ids from the outermost insert down to it.</summary>
    Public Structure FullSubentityPath
        Private ReadOnly _ids As ObjectId()
        Private ReadOnly _sub As SubentityId
        Public Sub New(objectIds As ObjectId(), subentId As SubentityId)
            _ids = If(objectIds, New ObjectId() {})
            _sub = subentId
        End Sub
        Public Function GetObjectIds() As ObjectId()
            Return DirectCast(If(_ids, New ObjectId() {}).Clone(), ObjectId())
        End Function
    End Structure

    ' ------------------------------------------------------------------------------------------------

    ''' <summary>
    ''' An entity of a class whose program is not loaded (DXF name ACAD_PROXY_ENTITY): the drawing
    ''' keeps only the graphics it was saved with, and it explodes into copies of them.
    ''' </summary>
    Public Class ProxyEntity
        Inherits Entity
        Private ReadOnly Held As New List(Of Entity)
        ''' <summary>A proxy holding these graphics, as a drawing read without their program holds one.</summary>
        Public Sub New(graphics As IEnumerable(Of Entity))
            Held.AddRange(graphics)
        End Sub
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Return Held.SelectMany(Function(g) g.EdgeSegs()).ToList()
        End Function
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each G As Entity In Held
                entitySet.Add(DirectCast(G.Clone(), Entity))
            Next
            Return True
        End Function
    End Class

    Public Class DBPoint
        Inherits Entity
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
        Private _position As Point3d
        Public Property Position As Point3d
            Get
                Return _position
            End Get
            Set(value As Point3d)
                Touch()
                _position = value
            End Set
        End Property
        Public Property Thickness As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Return New Extents3d(_position, _position)
        End Function
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Line(_position, _position, 0, 0)}
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            _position = _position.TransformBy(transform)
            Normal = Normal.TransformBy(transform).GetNormal()
        End Sub
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            Return False
        End Function
    End Class

    ' ---- text ----

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    Public Enum AttachmentPoint
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        BaseLeft = 10
        BaseCenter = 11
        BaseRight = 12
        BaseAlign = 13
        BottomAlign = 14
        MiddleAlign = 15
        TopAlign = 16
        BaseFit = 17
        BottomFit = 18
        MiddleFit = 19
        TopFit = 20
        BaseMid = 21
        BottomMid = 22
        MiddleMid = 23
        TopMid = 24
    End Enum

    Public Enum FlowDirection
        NotSet = 0
        LeftToRight = 1
        RightToLeft = 2
        TopToBottom = 3
        BottomToTop = 4
        ByStyle = 5
    End Enum

    ''' <summary>One line of text.</summary>
    Public Class DBText
        Inherits Entity
        Private _text As String = ""
        Private _position As Point3d
        Private _alignment As Point3d
        Private _height As Double = 0.2
        Private _rotation As Double
        Private _h As TextHorizontalMode = TextHorizontalMode.TextLeft
        Private _v As TextVerticalMode = TextVerticalMode.TextBase
        Friend StyleSlot As IdSlot
        Public Property TextString As String
            Get
                Return _text
            End Get
            Set(value As String)
                Touch()
                _text = If(value, "")
            End Set
        End Property
        Public Property Position As Point3d
            Get
                Return _position
            End Get
            Set(value As Point3d)
                Touch()
                _position = value
            End Set
        End Property
        Public Property AlignmentPoint As Point3d
            Get
                Return _alignment
            End Get
            Set(value As Point3d)
                Touch()
                _alignment = value
            End Set
        End Property
        Public Property Height As Double
            Get
                Return _height
            End Get
            Set(value As Double)
                Touch()
                _height = value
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
        Public Property HorizontalMode As TextHorizontalMode
            Get
                Return _h
            End Get
            Set(value As TextHorizontalMode)
                Touch()
                _h = value
            End Set
        End Property
        Public Property VerticalMode As TextVerticalMode
            Get
                Return _v
            End Get
            Set(value As TextVerticalMode)
                Touch()
                _v = value
            End Set
        End Property
        Public Property Justify As AttachmentPoint
            Get
                Select Case _h
                    Case TextHorizontalMode.TextAlign : Return AttachmentPoint.BaseAlign
                    Case TextHorizontalMode.TextFit : Return AttachmentPoint.BaseFit
                    Case TextHorizontalMode.TextMid : Return AttachmentPoint.BaseMid
                End Select
                Dim Row As Integer = If(_v = TextVerticalMode.TextTop, 0, If(_v = TextVerticalMode.TextVerticalMid, 1, If(_v = TextVerticalMode.TextBottom, 2, 3)))
                Return CType(1 + Row * 3 + CInt(_h), AttachmentPoint)
            End Get
            Set(value As AttachmentPoint)
                Touch()
                Select Case value
                    Case AttachmentPoint.BaseAlign, AttachmentPoint.BottomAlign, AttachmentPoint.MiddleAlign, AttachmentPoint.TopAlign
                        _h = TextHorizontalMode.TextAlign : _v = TextVerticalMode.TextBase
                    Case AttachmentPoint.BaseFit, AttachmentPoint.BottomFit, AttachmentPoint.MiddleFit, AttachmentPoint.TopFit
                        _h = TextHorizontalMode.TextFit : _v = TextVerticalMode.TextBase
                    Case AttachmentPoint.BaseMid, AttachmentPoint.BottomMid, AttachmentPoint.MiddleMid, AttachmentPoint.TopMid
                        _h = TextHorizontalMode.TextMid : _v = TextVerticalMode.TextBase
                    Case Else
                        Dim K As Integer = CInt(value) - 1
                        _h = CType(K Mod 3, TextHorizontalMode)
                        Select Case K \ 3
                            Case 0 : _v = TextVerticalMode.TextTop
                            Case 1 : _v = TextVerticalMode.TextVerticalMid
                            Case 2 : _v = TextVerticalMode.TextBottom
                            Case Else : _v = TextVerticalMode.TextBase
                        End Select
                End Select
            End Set
        End Property
        Public ReadOnly Property IsDefaultAlignment As Boolean
            Get
                Return _h = TextHorizontalMode.TextLeft AndAlso _v = TextVerticalMode.TextBase
            End Get
        End Property
        ''' <summary>Places the text where its alignment puts it (the alignment point for non-default justification).</summary>
        Public Sub AdjustAlignment(alignmentDb As Database)
            ' The alignmentDb argument is ignored, and the width comes from TextWidth rather than
            ' from the style's font, whereas AutoCAD measures with the database's text style.
            ' Align and Fit fall to the left case with Dy 0, so Position simply becomes
            ' AlignmentPoint. AutoCAD instead fits the text between the two points.
            If IsDefaultAlignment Then Return
            Dim W As Double = TextWidth()
            Dim Dx As Double = Select_(_h, 0, -W / 2, -W, -W / 2)
            Dim Dy As Double = If(_v = TextVerticalMode.TextTop, -_height, If(_v = TextVerticalMode.TextVerticalMid, -_height / 2, If(_v = TextVerticalMode.TextBottom, _height * 0.3, 0)))
            Dim Dir As New Vector3d(Math.Cos(_rotation), Math.Sin(_rotation), 0)
            Dim Up As New Vector3d(-Math.Sin(_rotation), Math.Cos(_rotation), 0)
            _position = _alignment + Dir * Dx + Up * Dy
        End Sub
        Private Shared Function Select_(h As TextHorizontalMode, left As Double, center As Double, right As Double, mid As Double) As Double
            Select Case h
                Case TextHorizontalMode.TextCenter : Return center
                Case TextHorizontalMode.TextRight : Return right
                Case TextHorizontalMode.TextMid : Return mid
                Case Else : Return left
            End Select
        End Function
        Public Property WidthFactor As Double = 1
        Public Property Oblique As Double
        Public Property Thickness As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property TextStyleId As ObjectId
            Get
                If StyleSlot Is Nothing AndAlso Database IsNot Nothing Then Return Database.Textstyle
                Return New ObjectId(StyleSlot)
            End Get
            Set(value As ObjectId)
                Touch()
                StyleSlot = value.Slot
            End Set
        End Property
        Public ReadOnly Property TextStyleName As String
            Get
                Dim Id As ObjectId = TextStyleId
                Return If(Id.IsNull, "Standard", DirectCast(Id.Slot.Obj, SymbolTableRecord).Name)
            End Get
        End Property
        Friend Overrides Function TextStyleOf() As ObjectId
            Return TextStyleId
        End Function
        Friend Overrides Sub SetTextStyleOf(id As ObjectId)
            StyleSlot = id.Slot
        End Sub
        Friend Overrides Sub ShowFieldValue(value As String)
            _text = If(value, "")
        End Sub
        ''' <summary>Width of the text as the stand-in measures it: 0.8 of the height a character.</summary>
        Friend Function TextWidth() As Double
            Return _text.Length * _height * 0.8 * WidthFactor
        End Function
        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Dim Dir As New Vector3d(Math.Cos(_rotation), Math.Sin(_rotation), 0)
            Dim Up As New Vector3d(-Math.Sin(_rotation), Math.Cos(_rotation), 0)
            Return ExtentsOf({_position, _position + Dir * TextWidth(), _position + Up * _height, _position + Dir * TextWidth() + Up * _height})
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim Dir As Vector3d = New Vector3d(Math.Cos(_rotation), Math.Sin(_rotation), 0).TransformBy(transform)
            Dim Up As Vector3d = New Vector3d(-Math.Sin(_rotation), Math.Cos(_rotation), 0).TransformBy(transform)
            _position = _position.TransformBy(transform)
            _alignment = _alignment.TransformBy(transform)
            _height *= Up.Length
            _rotation = NormalizeAngle(Math.Atan2(Dir.Y, Dir.X))
            Normal = Normal.TransformBy(transform).GetNormal()
        End Sub
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>Text of several lines with formatting codes.</summary>
    Public Class MText
        Inherits Entity
        Private _contents As String = ""
        Private _location As Point3d
        Private _textHeight As Double = 0.2
        Private _width As Double
        Private _rotation As Double
        Private _attachment As AttachmentPoint = AttachmentPoint.TopLeft
        Friend StyleSlot As IdSlot
        Public Property Contents As String
            Get
                Return _contents
            End Get
            Set(value As String)
                Touch()
                _contents = If(value, "")
            End Set
        End Property
        ''' <summary>The contents without formatting codes.</summary>
        Public ReadOnly Property Text As String
            Get
                Return PlainText(_contents)
            End Get
        End Property
        Friend Shared Function PlainText(s As String) As String
            If s Is Nothing Then Return ""
            Dim Sb As New Text.StringBuilder()
            Dim I As Integer = 0
            While I < s.Length
                Dim C As Char = s(I)
                If C = "\"c AndAlso I + 1 < s.Length Then
                    Dim K As Char = s(I + 1)
                    Select Case K
                        Case "P"c
                            Sb.Append(vbCr & vbLf)
                            I += 2
                        Case "~"c
                            Sb.Append(" "c)
                            I += 2
                        Case "\"c, "{"c, "}"c
                            Sb.Append(K)
                            I += 2
                        Case "L"c, "l"c, "O"c, "o"c, "K"c, "k"c
                            I += 2
                        Case "S"c
                            Dim E As Integer = s.IndexOf(";"c, I)
                            Dim Part As String = If(E < 0, s.Substring(I + 2), s.Substring(I + 2, E - I - 2))
                            Sb.Append(Part.Replace("#", "/").Replace("^", "/"))
                            I = If(E < 0, s.Length, E + 1)
                        Case Else
                            Dim E As Integer = s.IndexOf(";"c, I)
                            I = If(E < 0, s.Length, E + 1)
                    End Select
                ElseIf C = "{"c OrElse C = "}"c Then
                    I += 1
                Else
                    Sb.Append(C)
                    I += 1
                End If
            End While
            Return Sb.ToString()
        End Function
        Public Property Location As Point3d
            Get
                Return _location
            End Get
            Set(value As Point3d)
                Touch()
                _location = value
            End Set
        End Property
        Public Property TextHeight As Double
            Get
                Return _textHeight
            End Get
            Set(value As Double)
                Touch()
                _textHeight = value
            End Set
        End Property
        Public Property Width As Double
            Get
                Return _width
            End Get
            Set(value As Double)
                Touch()
                _width = value
            End Set
        End Property
        Public Property Height As Double
        Public Property Rotation As Double
            Get
                Return _rotation
            End Get
            Set(value As Double)
                Touch()
                _rotation = value
            End Set
        End Property
        Public Property Attachment As AttachmentPoint
            Get
                Return _attachment
            End Get
            Set(value As AttachmentPoint)
                Touch()
                _attachment = value
            End Set
        End Property
        Public Property Direction As Vector3d
            Get
                Return New Vector3d(Math.Cos(_rotation), Math.Sin(_rotation), 0)
            End Get
            Set(value As Vector3d)
                Rotation = Math.Atan2(value.Y, value.X)
            End Set
        End Property
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property FlowDirection As FlowDirection = FlowDirection.LeftToRight
        Public Property LineSpacingFactor As Double = 1
        Public Property BackgroundFill As Boolean
        Public Property UseBackgroundColor As Boolean
        Public Property BackgroundScaleFactor As Double = 1.5
        Public Property TextStyleId As ObjectId
            Get
                If StyleSlot Is Nothing AndAlso Database IsNot Nothing Then Return Database.Textstyle
                Return New ObjectId(StyleSlot)
            End Get
            Set(value As ObjectId)
                Touch()
                StyleSlot = value.Slot
            End Set
        End Property
        Friend Overrides Function TextStyleOf() As ObjectId
            Return TextStyleId
        End Function
        Friend Overrides Sub SetTextStyleOf(id As ObjectId)
            StyleSlot = id.Slot
        End Sub
        Friend Overrides Sub ShowFieldValue(value As String)
            _contents = If(value, "")
        End Sub
        Private Function Lines() As String()
            Return Text.Split({vbCr & vbLf, vbLf}, StringSplitOptions.None)
        End Function
        ''' <summary>Width as the stand-in measures it: the longest line at 0.8 of the height a character (wrapped at Width).</summary>
        Public ReadOnly Property ActualWidth As Double
            Get
                Dim W As Double = Lines().Max(Function(l) l.Length) * _textHeight * 0.8
                Return If(_width > 0, Math.Min(W, _width), W)
            End Get
        End Property
        Public ReadOnly Property ActualHeight As Double
            Get
                Dim Count As Integer = 0
                For Each L As String In Lines()
                    Dim W As Double = L.Length * _textHeight * 0.8
                    Count += If(_width > 0 AndAlso W > _width, CInt(Math.Ceiling(W / _width)), 1)
                Next
                ' Height is estimated rather than measured from the font. Each extra line adds 5/3
                ' of the text height times LineSpacingFactor: two lines at height 0.2 with factor
                ' 1 give 0.2 + 0.333 = 0.533. AutoCAD measures the laid-out text.
                Return _textHeight + (Count - 1) * _textHeight * 1.6666666666666667 * LineSpacingFactor
            End Get
        End Property
        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Dim W As Double = ActualWidth, H As Double = ActualHeight
            Dim K As Integer = CInt(_attachment) - 1
            Dim Col As Integer = K Mod 3, Row As Integer = Math.Min(2, K \ 3)
            Dim Dir As Vector3d = Direction
            Dim Up As New Vector3d(-Math.Sin(_rotation), Math.Cos(_rotation), 0)
            Dim TopLeft As Point3d = _location - Dir * (W * Col / 2) + Up * (H * Row / 2)
            Return ExtentsOf({TopLeft, TopLeft + Dir * W, TopLeft - Up * H, TopLeft + Dir * W - Up * H})
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim Dir As Vector3d = Direction.TransformBy(transform)
            Dim Up As Vector3d = New Vector3d(-Math.Sin(_rotation), Math.Cos(_rotation), 0).TransformBy(transform)
            _location = _location.TransformBy(transform)
            _textHeight *= Up.Length
            _width *= Dir.Length
            _rotation = NormalizeAngle(Math.Atan2(Dir.Y, Dir.X))
        End Sub
        ''' <summary>One line of text for each line of the contents.</summary>
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            ' Lines are split only at paragraph breaks and stacked down from Location as though
            ' the text were attached top left, so Attachment and Width wrapping are not applied.
            ' AutoCAD explodes the text as it is laid out, with its wrapping and attachment.
            Dim Up As New Vector3d(-Math.Sin(_rotation), Math.Cos(_rotation), 0)
            Dim I As Integer = 0
            For Each L As String In Lines()
                Dim T As New DBText() With {.TextString = L, .Height = _textHeight, .Rotation = _rotation}
                T.CopyEntityProperties(Me)
                T.StyleSlot = StyleSlot
                T.Position = _location - Up * (_textHeight + I * _textHeight * 1.6666666666666667 * LineSpacingFactor)
                entitySet.Add(T)
                I += 1
            Next
            Return True
        End Function
    End Class

    ' ---- blocks and attributes ----

    ''' <summary>An insert of a block: position, rotation, scale and its attributes.</summary>
    Public Class BlockReference
        Inherits Entity
        Friend BlockSlot As IdSlot
        Private _position As Point3d
        Private _rotation As Double
        Private _scale As New Scale3d(1)
        Private _normal As Vector3d = Vector3d.ZAxis
        Friend Attributes As New List(Of AttributeReference)
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            _position = position
            BlockSlot = blockTableRecord.Slot
        End Sub
        Public Property Position As Point3d
            Get
                Return _position
            End Get
            Set(value As Point3d)
                Touch()
                Dim Move As Matrix3d = Matrix3d.Displacement(value - _position)
                _position = value
                MoveAttributes(Move)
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
        Public Property Normal As Vector3d
            Get
                Return _normal
            End Get
            Set(value As Vector3d)
                Touch()
                _normal = value.GetNormal()
            End Set
        End Property
        Public Property BlockTableRecord As ObjectId
            Get
                Return New ObjectId(BlockSlot)
            End Get
            Set(value As ObjectId)
                Touch()
                BlockSlot = value.Slot
            End Set
        End Property
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return BlockSlot IsNot Nothing AndAlso BlockSlot.Obj IsNot Nothing AndAlso DirectCast(BlockSlot.Obj, BlockTableRecord).IsDynamicBlock
            End Get
        End Property
        Private _dynamic As DynamicBlockReferencePropertyCollection
        ''' <summary>The block's dynamic properties, kept with this insert (each starts at 0).</summary>
        Public ReadOnly Property DynamicBlockReferencePropertyCollection As DynamicBlockReferencePropertyCollection
            Get
                If _dynamic Is Nothing Then
                    _dynamic = New DynamicBlockReferencePropertyCollection()
                    If IsDynamicBlock Then _dynamic.AddRange(DirectCast(BlockSlot.Obj, BlockTableRecord).DynamicNames.Select(Function(n) New DynamicBlockReferenceProperty(Me, n)))
                End If
                Return _dynamic
            End Get
        End Property
        ''' <summary>A property set gives the insert its own anonymous copy of the block, as the host does.</summary>
        Friend Sub OwnBlock()
            Dim Blk As BlockTableRecord = DirectCast(BlockSlot.Obj, BlockTableRecord)
            If Blk.IsAnonymous OrElse Slot Is Nothing Then Return
            Dim Copy As New BlockTableRecord() With {.Name = "*U", .Origin = Blk.Origin, .DynamicNames = Blk.DynamicNames}
            DirectCast(Slot.Db.BlockTableSlot.Obj, BlockTable).Add(Copy)
            For Each S As IdSlot In Blk.Live()
                Copy.AppendEntity(DirectCast(S.Obj.Clone(), Entity))
            Next
            Touch()
            BlockSlot = Copy.Slot
        End Sub
        Public Overridable ReadOnly Property Name As String
            Get
                Return If(BlockSlot Is Nothing OrElse BlockSlot.Obj Is Nothing, "", DirectCast(BlockSlot.Obj, BlockTableRecord).Name)
            End Get
        End Property
        Private Sub MoveAttributes(m As Matrix3d)
            For Each A As AttributeReference In Attributes
                A.TransformBy(m)
            Next
        End Sub
        ''' <summary>Block coordinates to world: scale, rotate about the normal, move to the position.</summary>
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim Origin As Point3d = If(BlockSlot Is Nothing, Point3d.Origin, DirectCast(BlockSlot.Obj, BlockTableRecord).Origin)
                Dim M As Matrix3d = Matrix3d.Displacement(Point3d.Origin - Origin)
                M = New Matrix3d({_scale.X, 0, 0, 0, 0, _scale.Y, 0, 0, 0, 0, _scale.Z, 0, 0, 0, 0, 1}) * M
                M = Matrix3d.Rotation(_rotation, Vector3d.ZAxis, Point3d.Origin) * M
                If Not IsZ(_normal) Then M = OcsToWcs(_normal) * M
                Return Matrix3d.Displacement(_position - Point3d.Origin) * M
            End Get
        End Property
        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property
        Friend Overrides Sub OnAppended()
            For Each A As AttributeReference In Attributes
                If A.Slot Is Nothing Then
                    A.OwnerSlot = Slot
                    Slot.Db.Hook(A)
                End If
            Next
        End Sub
        Public Overrides Function Clone() As Object
            Dim C As BlockReference = DirectCast(MyBase.Clone(), BlockReference)
            C.Attributes = New List(Of AttributeReference)
            For Each A As AttributeReference In Attributes
                If Not A.IsErased Then C.Attributes.Add(DirectCast(A.Clone(), AttributeReference))
            Next
            Return C
        End Function
        Friend Function BlockEntities() As List(Of Entity)
            Dim L As New List(Of Entity)
            If BlockSlot Is Nothing OrElse BlockSlot.Obj Is Nothing Then Return L
            For Each S As IdSlot In DirectCast(BlockSlot.Obj, BlockTableRecord).Live()
                If TypeOf S.Obj Is Entity AndAlso Not TypeOf S.Obj Is AttributeDefinition Then L.Add(DirectCast(S.Obj, Entity))
            Next
            Return L
        End Function
        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Dim M As Matrix3d = BlockTransform
            Dim L As New List(Of Seg)
            For Each E As Entity In BlockEntities()
                For Each X As Seg In E.EdgeSegs()
                    L.Add(X.Transformed(M))
                Next
            Next
            Return L
        End Function
        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Dim M As Matrix3d = BlockTransform
            Dim E As New Extents3d()
            For Each Ent As Entity In BlockEntities()
                Dim X As Extents3d
                If TypeOf Ent Is Curve Then
                    X = ExtentsOf(Ent.EdgeSegs().SelectMany(Function(s) s.Transformed(M).Samples()))
                Else
                    X = Ent.ExtentsOrEmpty()
                    X.TransformBy(M)
                End If
                If X.IsSet Then E.AddExtents(X)
            Next
            For Each A As AttributeReference In Attributes
                If A.IsErased OrElse A.Invisible Then Continue For
                Dim X As Extents3d = A.ExtentsOrEmpty()
                If X.IsSet AndAlso A.TextString.Length > 0 Then E.AddExtents(X)
            Next
            Return E
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim Dir As Vector3d = New Vector3d(Math.Cos(_rotation), Math.Sin(_rotation), 0).TransformBy(transform)
            Dim Sx As Double = New Vector3d(_scale.X, 0, 0).TransformBy(transform).Length
            Dim F As Double = If(_scale.X = 0, 1, Sx / Math.Abs(_scale.X))
            _position = _position.TransformBy(transform)
            _rotation = NormalizeAngle(Math.Atan2(Dir.Y, Dir.X))
            _scale = New Scale3d(_scale.X * F, _scale.Y * F, _scale.Z * F)
            _normal = _normal.TransformBy(transform).GetNormal()
            For Each A As AttributeReference In Attributes
                Dim Tr As Transaction = A.TopTransactionOf()
                If Tr IsNot Nothing Then Tr.Remember(A)
                A.TransformBy(transform)
            Next
        End Sub
        ''' <summary>The block's entities placed as this insert places them.</summary>
        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            Dim M As Matrix3d = BlockTransform
            For Each E As Entity In BlockEntities()
                Dim C As Entity = DirectCast(E.Clone(), Entity)
                If C.Layer = "0" AndAlso E.Database IsNot Nothing Then C.Layer = Layer
                C.TransformBy(M)
                entitySet.Add(C)
            Next
            Return True
        End Function
    End Class

    Public Class DynamicBlockReferencePropertyCollection
        Inherits List(Of DynamicBlockReferenceProperty)
    End Class

    Public Class DynamicBlockReferenceProperty
        Private ReadOnly _owner As BlockReference
        Private _value As Object = 0.0
        Friend Sub New(owner As BlockReference, name As String)
            _owner = owner
            PropertyName = name
        End Sub
        Public Property PropertyName As String = ""
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                ' The new value is only stored, and the entities copied into the anonymous block
                ' keep their shape. AutoCAD reshapes the insert's block geometry to match the new
                ' property value.
                _owner.OwnBlock()
                _value = value
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
        Public Property Description As String = ""
    End Class

    ''' <summary>The attributes of a block reference, by id.</summary>
    Public Class AttributeCollection
        Implements IEnumerable(Of ObjectId), IEnumerable
        Private ReadOnly _owner As BlockReference
        Friend Sub New(owner As BlockReference)
            _owner = owner
        End Sub
        Private Function Live() As List(Of AttributeReference)
            Return _owner.Attributes.Where(Function(a) Not a.IsErased).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Live().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return Live()(index).ObjectId
            End Get
        End Property
        Public Function AppendAttribute(attributeToAppend As AttributeReference) As ObjectId
            _owner.Touch()
            attributeToAppend.OwnerSlot = _owner.Slot
            _owner.Attributes.Add(attributeToAppend)
            If _owner.Slot IsNot Nothing AndAlso attributeToAppend.Slot Is Nothing Then
                attributeToAppend.ApplyDefaults(_owner.Slot.Db)
                _owner.Slot.Db.Hook(attributeToAppend)
            End If
            Return attributeToAppend.ObjectId
        End Function
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Live().Select(Function(a) a.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class AttributeDefinition
        Inherits DBText
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, prompt As String, style As ObjectId)
            Me.Position = position
            TextString = text
            Me.Tag = tag
            Me.Prompt = prompt
            If Not style.IsNull Then TextStyleId = style
        End Sub
        Public Property Tag As String = ""
        Public Property Prompt As String = ""
        Public Property Constant As Boolean
        Public Property Invisible As Boolean
        Public Property Verifiable As Boolean
        Public Property Preset As Boolean
        Public Property LockPositionInBlock As Boolean
        Public Property FieldLength As Integer
    End Class

    Public Class AttributeReference
        Inherits DBText
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, style As ObjectId)
            Me.Position = position
            TextString = text
            Me.Tag = tag
            If Not style.IsNull Then TextStyleId = style
        End Sub
        Public Property Tag As String = ""
        Public Property Invisible As Boolean
        Public Property LockPositionInBlock As Boolean
        Public Property FieldLength As Integer
        ''' <summary>Takes the definition's tag, text and look, placed by the reference's transform.</summary>
        Public Sub SetAttributeFromBlock(attDef As AttributeDefinition, blockTransform As Matrix3d)
            Touch()
            CopyEntityProperties(attDef)
            Tag = attDef.Tag
            TextString = attDef.TextString
            Height = attDef.Height
            Rotation = attDef.Rotation
            HorizontalMode = attDef.HorizontalMode
            VerticalMode = attDef.VerticalMode
            WidthFactor = attDef.WidthFactor
            Oblique = attDef.Oblique
            StyleSlot = attDef.StyleSlot
            Invisible = attDef.Invisible
            LockPositionInBlock = attDef.LockPositionInBlock
            FieldLength = attDef.FieldLength
            Position = attDef.Position
            AlignmentPoint = attDef.AlignmentPoint
            If attDef.HasFields Then
                ' the definition's field goes with the attribute (in the definition's drawing)
                Dim Fd As New Field(DirectCast(attDef.FieldSlot.Obj, Field).GetFieldCode(), True)
                attDef.Database.Hook(Fd)
                FieldSlot = Fd.Slot
            End If
            TransformBy(blockTransform)
        End Sub
        Public Sub SetAttributeFromBlock(blockTransform As Matrix3d)
            TransformBy(blockTransform)
        End Sub
    End Class

End Namespace
