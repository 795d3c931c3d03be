' Host stand-in: Autodesk.AutoCAD.DatabaseServices symbol tables and their records, dictionaries,
' xrecords, groups and layouts of the in-memory drawing.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>A named list of records (layers, blocks, styles...), looked up without regard to case.</summary>
    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)

        Friend Records As New List(Of IdSlot)

        Protected Overridable ReadOnly Property ShowErased As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Function Find(name As String) As IdSlot
            If name Is Nothing Then Return Nothing
            For Each S As IdSlot In Records
                If Not S.Removed AndAlso S.Obj IsNot Nothing AndAlso Not S.Obj.IsErased AndAlso
                   String.Equals(DirectCast(S.Obj, SymbolTableRecord).Name, name, StringComparison.OrdinalIgnoreCase) Then Return S
            Next
            Return Nothing
        End Function

        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Dim S As IdSlot = Find(key)
                If S Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound)
                Return New ObjectId(S)
            End Get
        End Property

        Public Function Has(key As String) As Boolean
            Return Find(key) IsNot Nothing
        End Function

        Public Function Has(id As ObjectId) As Boolean
            Return Not id.IsNull AndAlso Records.Contains(id.Slot) AndAlso Not id.IsErased
        End Function

        Public Function Add(value As SymbolTableRecord) As ObjectId
            If value Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NullObjectPointer)
            If String.IsNullOrEmpty(value.Name) AndAlso Not (TypeOf value Is BlockTableRecord) Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidSymbolTableName)
            If Not String.IsNullOrEmpty(value.Name) AndAlso Not value.Name.StartsWith("*") AndAlso Has(value.Name) Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.DuplicateKey)
            If value.Slot IsNot Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.AlreadyInDb)
            If Slot Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotInDatabase)
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            If TypeOf value Is BlockTableRecord AndAlso (String.IsNullOrEmpty(value.Name) OrElse value.Name = "*U") Then
                value.Name = "*U" & Slot.Db.NextAnonymous().ToString()
            End If
            ' A new layer draws Continuous until it is given another linetype.
            Dim Lay As LayerTableRecord = TryCast(value, LayerTableRecord)
            If Lay IsNot Nothing AndAlso Lay.LinetypeSlot Is Nothing Then Lay.LinetypeSlot = Slot.Db.ContinuousLinetype.Slot
            value.OwnerSlot = Slot
            Slot.Db.Hook(value)
            Records.Add(value.Slot)
            Return value.ObjectId
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Dim Ids As New List(Of ObjectId)
            For Each S As IdSlot In Records
                If S.Removed OrElse S.Obj Is Nothing Then Continue For
                If S.Obj.IsErased AndAlso Not ShowErased Then Continue For
                Ids.Add(New ObjectId(S))
            Next
            Return Ids.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        ''' <summary>The same records, erased ones too.</summary>
        Private NotInheritable Class ErasedView
            Inherits SymbolTable
            Public Sub New(source As SymbolTable)
                Records = source.Records
                Slot = source.Slot
            End Sub
            Protected Overrides ReadOnly Property ShowErased As Boolean
                Get
                    Return True
                End Get
            End Property
        End Class
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Private _name As String = ""
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
                If value.TrimStart("*"c).IndexOfAny("<>/\"":;?*|,=`".ToCharArray()) >= 0 Then
                    Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidSymbolTableName)
                End If
                _name = value
            End Set
        End Property
        Public ReadOnly Property IsDependent As Boolean
            Get
                Return _name.Contains("|")
            End Get
        End Property
    End Class

    ' ---- blocks ----

    Public NotInheritable Class BlockTable
        Inherits SymbolTable
    End Class

    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)

        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"

        Friend Entities As New List(Of IdSlot)
        Private _origin As Point3d = Point3d.Origin
        Friend LayoutSlot As IdSlot

        Public Property Origin As Point3d
            Get
                Return _origin
            End Get
            Set(value As Point3d)
                _origin = value
            End Set
        End Property
        Public Property Comments As String = ""
        Public Property PreviewIcon As Drawing.Bitmap
        ''' <summary>The block's draw order table, made when first asked for.</summary>
        Public ReadOnly Property DrawOrderTableId As ObjectId
            Get
                If Slot Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotInDatabase)
                If ExtensionDictionary.IsNull Then CreateExtensionDictionary()
                Dim D As DBDictionary = DirectCast(ExtensionDictionary.Slot.Obj, DBDictionary)
                If D.Contains("ACAD_SORTENTS") Then Return D.GetAt("ACAD_SORTENTS")
                Return D.SetAt("ACAD_SORTENTS", New DrawOrderTable())
            End Get
        End Property
        Public Property PathName As String = ""
        Public Property Units As UnitsValue = UnitsValue.Undefined

        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.StartsWith(ModelSpace, StringComparison.OrdinalIgnoreCase) OrElse Name.StartsWith(PaperSpace, StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return Name.StartsWith("*") AndAlso Not IsLayout
            End Get
        End Property
        Public ReadOnly Property IsFromExternalReference As Boolean
            Get
                Return PathName.Length > 0
            End Get
        End Property
        ''' <summary>The dynamic properties the block declares (read from its drawing file).</summary>
        Friend DynamicNames As New List(Of String)
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return DynamicNames.Count > 0
            End Get
        End Property
        Public Property LayoutId As ObjectId
            Get
                Return New ObjectId(LayoutSlot)
            End Get
            Set(value As ObjectId)
                LayoutSlot = value.Slot
            End Set
        End Property
        Public ReadOnly Property HasAttributeDefinitions As Boolean
            Get
                Return Live().Any(Function(s) TypeOf s.Obj Is AttributeDefinition)
            End Get
        End Property

        Friend Function Live() As IEnumerable(Of IdSlot)
            Return Entities.Where(Function(s) Not s.Removed AndAlso s.Obj IsNot Nothing AndAlso Not s.Obj.IsErased).ToList()
        End Function

        ''' <summary>Adds an entity to the block and the drawing; it takes the drawing's defaults for what it left unset.</summary>
        Public Function AppendEntity(entity As Entity) As ObjectId
            If entity Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NullEntityPointer)
            If entity.Slot IsNot Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.AlreadyInDb)
            If Slot Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotInDatabase)
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            entity.ApplyDefaults(Slot.Db)
            entity.OwnerSlot = Slot
            Slot.Db.Hook(entity)
            Entities.Add(entity.Slot)
            entity.OnAppended()
            Return entity.ObjectId
        End Function

        ''' <summary>Takes an erased or moved entity's slot off the list.</summary>
        Friend Sub Detach(s As IdSlot)
            Entities.Remove(s)
        End Sub

        <IdentityField> Private _showErased As Boolean

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Dim Src As IEnumerable(Of IdSlot) = If(_showErased, Entities, Live())
            Return Src.Select(Function(s) New ObjectId(s)).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        ''' <summary>The block references that insert this block (the layout blocks of nested blocks too when not directOnly).</summary>
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            ' Both arguments are ignored, and only references that insert this block directly are
            ' returned. With directOnly False, AutoCAD also returns references to the blocks that
            ' nest this one.
            Dim C As New ObjectIdCollection()
            If Slot Is Nothing Then Return C
            For Each S As IdSlot In Slot.Db.AllSlots()
                Dim Br As BlockReference = TryCast(S.Obj, BlockReference)
                If Br IsNot Nothing AndAlso Not Br.IsErased AndAlso Br.BlockSlot Is Slot AndAlso Br.OwnerSlot IsNot Nothing Then C.Add(New ObjectId(S))
            Next
            Return C
        End Function

        ''' <summary>The anonymous blocks made from this dynamic block (the stand-in makes none).</summary>
        Public Function GetAnonymousBlockIds() As ObjectIdCollection
            Return New ObjectIdCollection()
        End Function

        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim E As New Extents3d()
                For Each S As IdSlot In Live()
                    Dim Ent As Entity = TryCast(S.Obj, Entity)
                    If Ent Is Nothing Then Continue For
                    Dim X As Extents3d = Ent.ExtentsOrEmpty()
                    If X.IsSet Then E.AddExtents(X)
                Next
                If Not E.IsSet Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidExtents)
                Return E
            End Get
        End Property

        Public Overrides Sub [Erase](erasing As Boolean)
            MyBase.Erase(erasing)
            For Each S As IdSlot In Entities
                If S.Obj IsNot Nothing AndAlso Not S.Removed AndAlso S.Obj.IsErased <> erasing Then S.Obj.Erase(erasing)
            Next
        End Sub
    End Class

    Public Enum UnitsValue
        Undefined = 0
        Inches = 1
        Feet = 2
        Miles = 3
        Millimeters = 4
        Centimeters = 5
        Meters = 6
        Kilometers = 7
        MicroInches = 8
        Mils = 9
        Yards = 10
        Angstroms = 11
        Nanometers = 12
        Microns = 13
        Decimeters = 14
        Dekameters = 15
        Hectometers = 16
        Gigameters = 17
        Astronomical = 18
        LightYears = 19
        Parsecs = 20
        USSurveyFeet = 21
        USSurveyInch = 22
        USSurveyYard = 23
        USSurveyMile = 24
    End Enum

    ' ---- layers ----

    Public NotInheritable Class LayerTable
        Inherits SymbolTable
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Private _color As Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value
            End Set
        End Property
        ''' <summary>
        ''' Any layer can be frozen here, even the current one; AutoCAD refuses to freeze the
        ''' current layer.
        ''' </summary>
        Public Property IsFrozen As Boolean
        Public Property IsOff As Boolean
        Public Property IsLocked As Boolean
        Public Property IsHidden As Boolean
        Public Property IsPlottable As Boolean = True
        Public Property Description As String = ""
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Public Property Transparency As Transparency
        Friend LinetypeSlot As IdSlot
        Public Property LinetypeObjectId As ObjectId
            Get
                Return New ObjectId(LinetypeSlot)
            End Get
            Set(value As ObjectId)
                LinetypeSlot = value.Slot
            End Set
        End Property
    End Class

    ' ---- linetypes ----

    Public NotInheritable Class LinetypeTable
        Inherits SymbolTable
    End Class

    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord
        Friend Dashes As New List(Of LinetypeDash)
        Public Property AsciiDescription As String = ""
        Public Property Comments As String = ""
        Public Property PatternLength As Double
        Public Property NumDashes As Integer
            Get
                Return Dashes.Count
            End Get
            Set(value As Integer)
                While Dashes.Count < value
                    Dashes.Add(New LinetypeDash())
                End While
                If Dashes.Count > value Then Dashes.RemoveRange(value, Dashes.Count - value)
            End Set
        End Property
        Private Function Dash(index As Integer) As LinetypeDash
            If index < 0 OrElse index >= Dashes.Count Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidIndex)
            Return Dashes(index)
        End Function
        Public Function DashLengthAt(index As Integer) As Double
            Return Dash(index).Length
        End Function
        Public Sub SetDashLengthAt(index As Integer, value As Double)
            Dash(index).Length = value
        End Sub
        Public Sub SetShapeStyleAt(index As Integer, value As ObjectId)
            Dash(index).StyleSlot = value.Slot
        End Sub
        Public Sub SetShapeNumberAt(index As Integer, value As Integer)
            Dash(index).ShapeNumber = value
        End Sub
        Public Sub SetShapeOffsetAt(index As Integer, value As Vector2d)
            Dash(index).Offset = value
        End Sub
        Public Sub SetShapeScaleAt(index As Integer, value As Double)
            Dash(index).Scale = value
        End Sub
        Public Sub SetShapeRotationAt(index As Integer, value As Double)
            Dash(index).Rotation = value
        End Sub
        Public Sub SetShapeIsUcsOrientedAt(index As Integer, value As Boolean)
            Dash(index).UcsOriented = value
        End Sub
        Public Sub SetTextAt(index As Integer, value As String)
            Dash(index).Text = value
        End Sub
    End Class

    ''' <summary>One element of a linetype pattern.</summary>
    Friend NotInheritable Class LinetypeDash
        Implements IStatePart
        Friend Length As Double
        Friend StyleSlot As IdSlot
        Friend ShapeNumber As Integer
        Friend Offset As Vector2d
        Friend Scale As Double = 1
        Friend Rotation As Double
        Friend UcsOriented As Boolean
        Friend Text As String = ""
        Public Function CopyPart() As Object Implements IStatePart.CopyPart
            Return MemberwiseClone()
        End Function
    End Class

    ' ---- text styles ----

    Public NotInheritable Class TextStyleTable
        Inherits SymbolTable
    End Class

    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
        Public Property FileName As String = "txt"
        Public Property BigFontFileName As String = ""
        Public Property TextSize As Double
        Public Property PriorSize As Double = 2.5
        Public Property XScale As Double = 1
        Public Property ObliquingAngle As Double
        Public Property IsShapeFile As Boolean
        Public Property Annotative As AnnotativeStates = AnnotativeStates.False
    End Class

    Public Enum AnnotativeStates
        NotApplicable = 0
        [False] = 1
        [True] = 2
    End Enum

    ' ---- registered applications ----

    Public NotInheritable Class RegAppTable
        Inherits SymbolTable
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    ' ---- views, viewports, UCSs, dimension styles ----

    Public MustInherit Class AbstractViewTableRecord
        Inherits SymbolTableRecord
        Public Property CenterPoint As Point2d
        Public Property Height As Double = 1
        Public Property Width As Double = 1
        Public Property Target As Point3d
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property ViewTwist As Double
        ''' <summary>
        ''' Empty in this stub, so the record's UCS never changes; in AutoCAD this sets the view's
        ''' UCS to the world coordinate system.
        ''' </summary>
        Public Sub SetUcsToWorld()
        End Sub
        ''' <summary>
        ''' Ignores all three arguments and stores nothing, whereas AutoCAD sets the view's UCS from
        ''' this origin and these axes.
        ''' </summary>
        Public Sub SetUcs(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
        End Sub
    End Class

    Public NotInheritable Class ViewTable
        Inherits SymbolTable
    End Class

    Public Class ViewTableRecord
        Inherits AbstractViewTableRecord
    End Class

    Public NotInheritable Class ViewportTable
        Inherits SymbolTable
    End Class

    Public Class ViewportTableRecord
        Inherits AbstractViewTableRecord
    End Class

    Public NotInheritable Class DimStyleTable
        Inherits SymbolTable
    End Class

    Public Class DimStyleTableRecord
        Inherits SymbolTableRecord
        Public Property Dimtoh As Boolean = True
        Public Property Dimtih As Boolean = True
        Public Property Dimse1 As Boolean
        Public Property Dimse2 As Boolean
        Public Property Dimsd1 As Boolean
        Public Property Dimsd2 As Boolean
        Public Property Dimtmove As Integer
        Public Property Dimcen As Double = 0.09
        Public Property Dimtad As Integer
        Public Property Dimscale As Double = 1
        Public Property Dimtxt As Double = 0.18
        Public Property Dimasz As Double = 0.18
        Public Property Dimdec As Integer = 4
    End Class

    ' ---- dictionaries and xrecords ----

    Public Structure DBDictionaryEntry
        Private ReadOnly _key As String
        Private ReadOnly _value As ObjectId
        Public Sub New(key As String, value As ObjectId)
            _key = key
            _value = value
        End Sub
        Public ReadOnly Property Key As String
            Get
                Return _key
            End Get
        End Property
        Public ReadOnly Property Value As ObjectId
            Get
                Return _value
            End Get
        End Property
        ''' <summary>Loops over a dictionary may take its entries as DictionaryEntry too.</summary>
        Public Shared Widening Operator CType(entry As DBDictionaryEntry) As DictionaryEntry
            Return New DictionaryEntry(entry._key, entry._value)
        End Operator
    End Structure

    ''' <summary>Objects by name (keys without regard to case), in the order they were set.</summary>
    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable(Of DBDictionaryEntry)

        Friend Entries As New List(Of KeyValuePair(Of String, IdSlot))

        Private Function IndexOf(key As String) As Integer
            For I As Integer = 0 To Entries.Count - 1
                Dim S As IdSlot = Entries(I).Value
                If String.Equals(Entries(I).Key, key, StringComparison.OrdinalIgnoreCase) AndAlso Not S.Removed AndAlso S.Obj IsNot Nothing AndAlso Not S.Obj.IsErased Then Return I
            Next
            Return -1
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Entries.Where(Function(e) Not e.Value.Removed AndAlso e.Value.Obj IsNot Nothing AndAlso Not e.Value.Obj.IsErased).Count()
            End Get
        End Property

        Public Function Contains(key As String) As Boolean
            Return IndexOf(key) >= 0
        End Function
        Public Function Contains(id As ObjectId) As Boolean
            Return Not id.IsNull AndAlso Entries.Any(Function(e) e.Value Is id.Slot) AndAlso Not id.IsErased
        End Function

        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Return GetAt(key)
            End Get
        End Property

        Public Function GetAt(key As String) As ObjectId
            Dim I As Integer = IndexOf(key)
            If I < 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound)
            Return New ObjectId(Entries(I).Value)
        End Function

        ''' <summary>Puts an object under a key, replacing (erasing) what was there; a new object joins the drawing.</summary>
        Public Function SetAt(searchKey As String, newValue As DBObject) As ObjectId
            If Slot Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotInDatabase)
            If newValue Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NullObjectPointer)
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            If newValue.Slot Is Nothing Then Slot.Db.Hook(newValue)
            newValue.OwnerSlot = Slot
            If TypeOf newValue Is Group Then DirectCast(newValue, Group).GroupName = searchKey
            If TypeOf newValue Is Layout Then DirectCast(newValue, Layout).SetNameOnly(searchKey)
            Dim I As Integer = IndexOf(searchKey)
            If I >= 0 Then
                Dim Old As IdSlot = Entries(I).Value
                If Old IsNot newValue.Slot Then
                    If Tr IsNot Nothing Then Tr.Remember(Old.Obj)
                    Old.Obj.Erased = True
                End If
                Entries(I) = New KeyValuePair(Of String, IdSlot)(searchKey, newValue.Slot)
            Else
                Entries.Add(New KeyValuePair(Of String, IdSlot)(searchKey, newValue.Slot))
            End If
            Return newValue.ObjectId
        End Function

        Public Sub Remove(key As String)
            Dim I As Integer = IndexOf(key)
            If I < 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound)
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            Entries.RemoveAt(I)
        End Sub
        Public Sub Remove(id As ObjectId)
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            Entries.RemoveAll(Function(e) e.Value Is id.Slot)
        End Sub

        Public Function NameAt(id As ObjectId) As String
            For Each E As KeyValuePair(Of String, IdSlot) In Entries
                If E.Value Is id.Slot Then Return E.Key
            Next
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound)
        End Function

        Public Sub SetName(oldName As String, newName As String)
            Dim I As Integer = IndexOf(oldName)
            If I < 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound)
            If IndexOf(newName) >= 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.DuplicateKey)
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            Entries(I) = New KeyValuePair(Of String, IdSlot)(newName, Entries(I).Value)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of DBDictionaryEntry) Implements IEnumerable(Of DBDictionaryEntry).GetEnumerator
            Return Entries.Where(Function(e) Not e.Value.Removed AndAlso e.Value.Obj IsNot Nothing AndAlso Not e.Value.Obj.IsErased).
                Select(Function(e) New DBDictionaryEntry(e.Key, New ObjectId(e.Value))).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Data stored in a dictionary: any DXF-coded values.</summary>
    Public Class Xrecord
        Inherits DBObject
        Private _data As TypedValue()
        Public Property Data As ResultBuffer
            Get
                If _data Is Nothing Then Return Nothing
                Return New ResultBuffer(_data)
            End Get
            Set(value As ResultBuffer)
                _data = If(value Is Nothing, Nothing, value.AsArray())
            End Set
        End Property
    End Class

    ' ---- groups ----

    Public Class Group
        Inherits DBObject
        Friend Members As New List(Of IdSlot)
        Friend GroupName As String = ""
        Public Sub New()
        End Sub
        Public Sub New(grpDesc As String, selectable As Boolean)
            Description = grpDesc
            Me.Selectable = selectable
        End Sub
        Public Property Description As String = ""
        Public Property Selectable As Boolean = True
        Public Property Name As String
            Get
                Return GroupName
            End Get
            Set(value As String)
                If OwnerSlot IsNot Nothing AndAlso TypeOf OwnerSlot.Obj Is DBDictionary Then
                    DirectCast(OwnerSlot.Obj, DBDictionary).SetName(GroupName, value)
                End If
                GroupName = value
            End Set
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return GroupName.StartsWith("*")
            End Get
        End Property
        Private Function LiveMembers() As List(Of IdSlot)
            Return Members.Where(Function(s) Not s.Removed AndAlso s.Obj IsNot Nothing AndAlso Not s.Obj.IsErased).ToList()
        End Function
        Public ReadOnly Property NumEntities As Integer
            Get
                Return LiveMembers().Count
            End Get
        End Property
        Public Sub Append(id As ObjectId)
            If id.IsNull Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NullObjectId)
            If Not Members.Contains(id.Slot) Then Members.Add(id.Slot)
        End Sub
        Public Sub Append(ids As ObjectIdCollection)
            For Each Id As ObjectId In ids
                Append(Id)
            Next
        End Sub
        Public Sub Remove(id As ObjectId)
            Members.Remove(id.Slot)
        End Sub
        Public Sub Remove(ids As ObjectIdCollection)
            For Each Id As ObjectId In ids
                Members.Remove(Id.Slot)
            Next
        End Sub
        Public Sub RemoveAt(index As Integer)
            Members.Remove(LiveMembers()(index))
        End Sub
        Public Sub Clear()
            Members.Clear()
        End Sub
        Public Function Has(entity As Entity) As Boolean
            Return entity IsNot Nothing AndAlso entity.Slot IsNot Nothing AndAlso Members.Contains(entity.Slot)
        End Function
        Public Function GetAllEntityIds() As ObjectId()
            Return LiveMembers().Select(Function(s) New ObjectId(s)).ToArray()
        End Function
        Public Sub SetAnonymous()
            If OwnerSlot IsNot Nothing AndAlso TypeOf OwnerSlot.Obj Is DBDictionary AndAlso Not IsAnonymous Then
                Dim NewName As String = "*A" & Slot.Db.NextAnonymous().ToString()
                DirectCast(OwnerSlot.Obj, DBDictionary).SetName(GroupName, NewName)
                GroupName = NewName
            End If
        End Sub
        ''' <summary>
        ''' Does nothing in this stub; in AutoCAD it turns highlighting of the group's entities on
        ''' or off.
        ''' </summary>
        Public Sub SetHighlight(doIt As Boolean)
        End Sub
    End Class

    ' ---- layouts ----

    Public Class PlotSettings
        Inherits DBObject
        Public Sub New()
        End Sub
        Public Sub New(modelType As Boolean)
            Me.ModelType = modelType
        End Sub
        Public Property ModelType As Boolean
        ''' <summary>
        ''' The plot settings here have public setters and apply no checks. In AutoCAD most of these
        ''' are read-only and must be changed through PlotSettingsValidator.
        ''' </summary>
        Public Property PlotRotation As PlotRotation = PlotRotation.Degrees000
        Public Property PlotPaperUnits As PlotPaperUnit = PlotPaperUnit.Millimeters
        Public Property PlotType As PlotType = PlotType.Layout
        Public Property CanonicalMediaName As String = ""
        Public Property PlotConfigurationName As String = "None"
        Public Property CurrentStyleSheet As String = ""
        Public Property PlotCentered As Boolean
        Public Property StdScaleType As StdScaleType = StdScaleType.ScaleToFit
        Public Property PlotWindowArea As Extents2d
        Public Sub CopyFrom(other As PlotSettings)
            If other Is Nothing Then Return
            PlotRotation = other.PlotRotation
            PlotPaperUnits = other.PlotPaperUnits
            PlotType = other.PlotType
            CanonicalMediaName = other.CanonicalMediaName
            PlotConfigurationName = other.PlotConfigurationName
            CurrentStyleSheet = other.CurrentStyleSheet
            PlotCentered = other.PlotCentered
            StdScaleType = other.StdScaleType
        End Sub
    End Class

    Public Enum PlotRotation
        Degrees000 = 0
        Degrees090 = 1
        Degrees180 = 2
        Degrees270 = 3
    End Enum

    Public Enum PlotPaperUnit
        Inches = 0
        Millimeters = 1
        Pixels = 2
    End Enum

    Public Enum PlotType
        Display = 0
        Extents = 1
        Limits = 2
        View = 3
        Window = 4
        Layout = 5
    End Enum

    Public Enum StdScaleType
        ScaleToFit = 0
        StdScale1To1 = 16
    End Enum

    Public Class Layout
        Inherits PlotSettings
        Private _layoutName As String = ""
        Friend BlockSlot As IdSlot
        Public Property LayoutName As String
            Get
                Return _layoutName
            End Get
            Set(value As String)
                If OwnerSlot IsNot Nothing AndAlso TypeOf OwnerSlot.Obj Is DBDictionary AndAlso _layoutName <> "" Then
                    DirectCast(OwnerSlot.Obj, DBDictionary).SetName(_layoutName, value)
                End If
                _layoutName = value
            End Set
        End Property
        Friend Sub SetNameOnly(name As String)
            _layoutName = name
        End Sub
        Public Property TabOrder As Integer
        Public Property Limits As Extents2d = New Extents2d(0, 0, 12, 9)
        Public Property Extents As Extents3d
        Public Property BlockTableRecordId As ObjectId
            Get
                Return New ObjectId(BlockSlot)
            End Get
            Set(value As ObjectId)
                BlockSlot = value.Slot
            End Set
        End Property
        ''' <summary>
        ''' Empty in this stub, so a new layout is left exactly as built; in AutoCAD this sets up a
        ''' new layout, including its paper-space viewport.
        ''' </summary>
        Public Sub Initialize()
        End Sub
    End Class

    ''' <summary>Switches between the layouts of the working drawing.</summary>
    Public NotInheritable Class LayoutManager
        Implements IDisposable
        Private Shared ReadOnly _current As New LayoutManager()
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Current As LayoutManager
            Get
                Return _current
            End Get
        End Property
        Private Shared Function Layouts(db As Database) As DBDictionary
            Return DirectCast(db.LayoutDictionaryId.Slot.Obj, DBDictionary)
        End Function
        ''' <summary>The name of the layout whose space is current; setting it makes that layout current.</summary>
        Public Property CurrentLayout As String
            Get
                Dim Db As Database = HostApplicationServices.WorkingDatabase
                For Each E As DBDictionaryEntry In Layouts(Db)
                    If DirectCast(E.Value.Slot.Obj, Layout).BlockSlot Is Db.CurrentSpaceId.Slot Then Return E.Key
                Next
                Return "Model"
            End Get
            Set(value As String)
                Dim Db As Database = HostApplicationServices.WorkingDatabase
                Dim D As DBDictionary = Layouts(Db)
                If Not D.Contains(value) Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound)
                Db.SetCurrentSpace(DirectCast(D.GetAt(value).Slot.Obj, Layout).BlockSlot)
            End Set
        End Property
        Public Function GetLayoutId(name As String) As ObjectId
            Dim D As DBDictionary = Layouts(HostApplicationServices.WorkingDatabase)
            Return If(D.Contains(name), D.GetAt(name), ObjectId.Null)
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Sets the plot settings the plot engine reads.</summary>
    Public NotInheritable Class PlotSettingsValidator
        Private Shared ReadOnly _current As New PlotSettingsValidator()
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Current As PlotSettingsValidator
            Get
                Return _current
            End Get
        End Property
        Public Sub SetPlotWindowArea(plotSettings As PlotSettings, window As Extents2d)
            plotSettings.PlotWindowArea = window
        End Sub
        Public Sub SetPlotType(plotSettings As PlotSettings, plotType As PlotType)
            plotSettings.PlotType = plotType
        End Sub
        Public Sub SetStdScaleType(plotSettings As PlotSettings, scaleType As StdScaleType)
            plotSettings.StdScaleType = scaleType
        End Sub
        ''' <summary>
        ''' Stores any device name without checking it and keeps the old media when mediaName is
        ''' Nothing. AutoCAD's validator checks the device and media names against the available
        ''' plot configurations.
        ''' </summary>
        Public Sub SetPlotConfigurationName(plotSettings As PlotSettings, plotDeviceName As String, mediaName As String)
            plotSettings.PlotConfigurationName = plotDeviceName
            If mediaName IsNot Nothing Then plotSettings.CanonicalMediaName = mediaName
        End Sub
        Public Sub SetPlotRotation(plotSettings As PlotSettings, plotRotation As PlotRotation)
            plotSettings.PlotRotation = plotRotation
        End Sub
    End Class

    Public Class MlineStyle
        Inherits DBObject
        Private _elements As New MlineStyleElementCollection()
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public ReadOnly Property Elements As MlineStyleElementCollection
            Get
                Return _elements
            End Get
        End Property
        Public Property StartAngle As Double = Math.PI / 2
        Public Property EndAngle As Double = Math.PI / 2
        Public Property StartSquareCap As Boolean
        Public Property EndSquareCap As Boolean
        Public Property StartRoundCap As Boolean
        Public Property EndRoundCap As Boolean
        Public Property StartInnerArcs As Boolean
        Public Property EndInnerArcs As Boolean
        Public Property Filled As Boolean
    End Class

    ''' <summary>Well-known ids of a drawing.</summary>
    Public NotInheritable Class SymbolUtilityServices
        Private Sub New()
        End Sub
        Public Shared Function GetBlockModelSpaceId(db As Database) As ObjectId
            Return db.ModelSpaceId
        End Function
        Public Shared Function GetLinetypeContinuousId(db As Database) As ObjectId
            Return db.ContinuousLinetype
        End Function
        ''' <summary>Replaces each character that a symbol name may not hold by an underscore.</summary>
        Public Shared Function RepairSymbolName(name As String, allowVerticalBar As Boolean) As String
            Dim Bad As String = "<>/\"":;?*,=`" & If(allowVerticalBar, "", "|")
            Return New String(name.Select(Function(c) If(Bad.IndexOf(c) >= 0, "_"c, c)).ToArray())
        End Function
    End Class

End Namespace
