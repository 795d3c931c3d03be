' Host stand-in: Autodesk.AutoCAD.DatabaseServices.Database - the in-memory drawing: its tables, dictionaries,
' drawing variables, handles, events, and the copying of objects between drawings.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum FileOpenMode
        OpenForReadAndReadShare = 1
        OpenForReadAndWriteNoShare = 2
        OpenForReadAndAllShare = 3
        OpenTryForReadShare = 4
    End Enum

    Public Enum DwgVersion
        AC1009 = 16
        AC1800 = 25
        AC1800a = 24
        AC1012 = 19
        AC1014 = 21
        AC1015 = 23
        AC1018 = 25
        AC1021 = 27
        AC1024 = 29
        AC1027 = 31
        AC1032 = 33
        Current = 33
        Newest = 33
        MC0To0 = 0
    End Enum

    Public Enum MeasurementValue
        English = 0
        Metric = 1
    End Enum

    Public Class Database
        Implements IDisposable

        Private ReadOnly _slots As New Dictionary(Of Long, IdSlot)
        Private _nextHandle As Long = 1
        Private _nextAnonymous As Integer = 1
        Private ReadOnly _tm As TransactionManager
        Private _disposed As Boolean

        Friend BlockTableSlot, LayerTableSlot, LinetypeTableSlot, TextStyleTableSlot, RegAppTableSlot As IdSlot
        Friend ViewTableSlot, ViewportTableSlot, DimStyleTableSlot As IdSlot
        Friend NodSlot As IdSlot

        Public Event ObjectOpenedForModify As ObjectEventHandler

        ''' <summary>A new drawing with the host's defaults (layer 0, Standard styles, model and paper space).</summary>
        Public Sub New()
            Me.New(True, False)
        End Sub

        ''' <summary>
        ''' Both arguments are ignored here, and the default tables, layer 0, Standard styles and
        ''' model and paper space are always built. In AutoCAD, buildDefaultDrawing False gives an
        ''' empty drawing meant to be filled by ReadDwgFile.
        ''' </summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            _tm = New TransactionManager(Me)
            BuildTables()
            If HostApplicationServices.WorkingDatabase Is Nothing Then HostApplicationServices.WorkingDatabase = Me
        End Sub

        ' ---- slots and handles ----

        ''' <summary>Gives a new object its handle and id in this drawing.</summary>
        Friend Sub Hook(obj As DBObject)
            Dim S As New IdSlot With {.Db = Me, .HandleValue = _nextHandle, .Obj = obj}
            _nextHandle += 1
            _slots(S.HandleValue) = S
            obj.Slot = S
            Dim Tr As Transaction = _tm.TopTransaction
            If Tr IsNot Nothing AndAlso Not Tr.Created.Contains(S) Then Tr.Created.Add(S)
        End Sub

        ''' <summary>Takes an object out of the drawing (its addition was undone).</summary>
        Friend Sub Unhook(s As IdSlot)
            s.Removed = True
            If s.Obj IsNot Nothing Then
                s.Obj.Erased = True
                Dim Owner As IdSlot = s.Obj.OwnerSlot
                If Owner IsNot Nothing AndAlso TypeOf Owner.Obj Is BlockTableRecord Then DirectCast(Owner.Obj, BlockTableRecord).Detach(s)
            End If
            _slots.Remove(s.HandleValue)
        End Sub

        Friend Function AllSlots() As List(Of IdSlot)
            Return _slots.Values.Where(Function(s) Not s.Removed AndAlso s.Obj IsNot Nothing).ToList()
        End Function

        Friend Function NextAnonymous() As Integer
            _nextAnonymous += 1
            Return _nextAnonymous - 1
        End Function

        ''' <summary>Keeps the next handle above one read from a file.</summary>
        Friend Sub HookWithHandle(obj As DBObject, handle As Long)
            If handle <= 0 OrElse _slots.ContainsKey(handle) Then
                Hook(obj)
                Return
            End If
            Dim S As New IdSlot With {.Db = Me, .HandleValue = handle, .Obj = obj}
            _slots(handle) = S
            obj.Slot = S
            If handle >= _nextHandle Then _nextHandle = handle + 1
        End Sub

        Public ReadOnly Property Handseed As Handle
            Get
                Return New Handle(_nextHandle)
            End Get
        End Property

        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            Dim S As IdSlot = Nothing
            If _slots.TryGetValue(objHandle.Value, S) AndAlso Not S.Removed Then Return New ObjectId(S)
            If createIfNotFound Then Return ObjectId.Null
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.UnknownHandle)
        End Function

        Public Function TryGetObjectId(objHandle As Handle, ByRef id As ObjectId) As Boolean
            Dim S As IdSlot = Nothing
            If _slots.TryGetValue(objHandle.Value, S) AndAlso Not S.Removed Then
                id = New ObjectId(S)
                Return True
            End If
            id = ObjectId.Null
            Return False
        End Function

        Friend Function OpenDirect(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            If Not id.IsValid Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.WasErased)
            Dim Obj As DBObject = id.Slot.Obj
            If Obj.IsErased AndAlso Not openErased Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.WasErased)
            If mode = OpenMode.ForWrite Then Obj.WriteEnabled = True
            Obj.ReadEnabled = True
            Return Obj
        End Function

        Friend Function HasRegApp(name As String) As Boolean
            Return DirectCast(RegAppTableSlot.Obj, RegAppTable).Has(name)
        End Function
        Friend Sub RaiseOpenedForModify(obj As DBObject)
            RaiseEvent ObjectOpenedForModify(Me, New ObjectEventArgs(obj))
        End Sub

        ' ---- the default drawing ----

        Private Function NewOwned(Of T As DBObject)(obj As T, owner As IdSlot) As T
            obj.OwnerSlot = owner
            Hook(obj)
            Return obj
        End Function

        Private Sub AddRecord(table As IdSlot, rec As SymbolTableRecord)
            rec.OwnerSlot = table
            Hook(rec)
            DirectCast(table.Obj, SymbolTable).Records.Add(rec.Slot)
        End Sub

        Private Sub BuildTables()
            BlockTableSlot = NewOwned(New BlockTable(), Nothing).Slot
            LayerTableSlot = NewOwned(New LayerTable(), Nothing).Slot
            LinetypeTableSlot = NewOwned(New LinetypeTable(), Nothing).Slot
            TextStyleTableSlot = NewOwned(New TextStyleTable(), Nothing).Slot
            RegAppTableSlot = NewOwned(New RegAppTable(), Nothing).Slot
            ViewTableSlot = NewOwned(New ViewTable(), Nothing).Slot
            ViewportTableSlot = NewOwned(New ViewportTable(), Nothing).Slot
            DimStyleTableSlot = NewOwned(New DimStyleTable(), Nothing).Slot
            NodSlot = NewOwned(New DBDictionary(), Nothing).Slot

            For Each Lt As String In {"ByBlock", "ByLayer", "Continuous"}
                Dim R As New LinetypeTableRecord() With {.Name = Lt}
                If Lt = "Continuous" Then R.AsciiDescription = "Solid line"
                AddRecord(LinetypeTableSlot, R)
            Next
            Dim Zero As New LayerTableRecord() With {.Name = "0"}
            Zero.LinetypeSlot = ContinuousLinetype.Slot
            AddRecord(LayerTableSlot, Zero)
            AddRecord(TextStyleTableSlot, New TextStyleTableRecord() With {.Name = "Standard", .FileName = "txt"})
            AddRecord(RegAppTableSlot, New RegAppTableRecord() With {.Name = "ACAD"})
            AddRecord(DimStyleTableSlot, New DimStyleTableRecord() With {.Name = "Standard"})
            AddRecord(ViewportTableSlot, New ViewportTableRecord() With {.Name = "*Active"})

            Dim Nod As DBDictionary = DirectCast(NodSlot.Obj, DBDictionary)
            For Each Key As String In {"ACAD_GROUP", "ACAD_LAYOUT", "ACAD_MLINESTYLE", "ACAD_MLEADERSTYLE", "ACAD_TABLESTYLE", "ACAD_PLOTSETTINGS", "ACAD_IMAGE_DICT"}
                Dim D As DBDictionary = NewOwned(New DBDictionary(), NodSlot)
                Nod.Entries.Add(New KeyValuePair(Of String, IdSlot)(Key, D.Slot))
            Next
            Dim Ms As New MlineStyle() With {.Name = "Standard"}
            AddToDictionary("ACAD_MLINESTYLE", "Standard", Ms)
            Dim Ts As New TableStyle() With {.Name = "Standard"}
            AddToDictionary("ACAD_TABLESTYLE", "Standard", Ts)

            Dim Model As New BlockTableRecord() With {.Name = BlockTableRecord.ModelSpace}
            AddRecord(BlockTableSlot, Model)
            Dim Paper As New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace}
            AddRecord(BlockTableSlot, Paper)
            Dim ModelLayout As New Layout() With {.ModelType = True, .TabOrder = 0}
            ModelLayout.BlockSlot = Model.Slot
            AddToDictionary("ACAD_LAYOUT", "Model", ModelLayout)
            Model.LayoutSlot = ModelLayout.Slot
            Dim PaperLayout As New Layout() With {.TabOrder = 1}
            PaperLayout.BlockSlot = Paper.Slot
            AddToDictionary("ACAD_LAYOUT", "Layout1", PaperLayout)
            Paper.LayoutSlot = PaperLayout.Slot

            _clayer = LayerZero.Slot
            _textstyle = DirectCast(TextStyleTableSlot.Obj, SymbolTable).Find("Standard")
            _celtype = ByLayerLinetype.Slot
            _dimstyle = DirectCast(DimStyleTableSlot.Obj, SymbolTable).Find("Standard")
            _currentSpace = Model.Slot
            _cmlstyle = Ms.Slot
            _tablestyle = Ts.Slot
        End Sub

        Private Sub AddToDictionary(dictName As String, key As String, obj As DBObject)
            Dim Nod As DBDictionary = DirectCast(NodSlot.Obj, DBDictionary)
            Dim D As DBDictionary = DirectCast(Nod.GetAt(dictName).Slot.Obj, DBDictionary)
            obj.OwnerSlot = D.Slot
            Hook(obj)
            If TypeOf obj Is Layout Then DirectCast(obj, Layout).SetNameOnly(key)
            D.Entries.Add(New KeyValuePair(Of String, IdSlot)(key, obj.Slot))
        End Sub

        Private Function NodEntry(name As String) As ObjectId
            Dim Nod As DBDictionary = DirectCast(NodSlot.Obj, DBDictionary)
            Return If(Nod.Contains(name), Nod.GetAt(name), ObjectId.Null)
        End Function

        ' ---- tables and dictionaries ----

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return _tm
            End Get
        End Property
        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return New ObjectId(BlockTableSlot)
            End Get
        End Property
        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return New ObjectId(LayerTableSlot)
            End Get
        End Property
        Public ReadOnly Property LinetypeTableId As ObjectId
            Get
                Return New ObjectId(LinetypeTableSlot)
            End Get
        End Property
        Public ReadOnly Property TextStyleTableId As ObjectId
            Get
                Return New ObjectId(TextStyleTableSlot)
            End Get
        End Property
        Public ReadOnly Property RegAppTableId As ObjectId
            Get
                Return New ObjectId(RegAppTableSlot)
            End Get
        End Property
        Public ReadOnly Property ViewTableId As ObjectId
            Get
                Return New ObjectId(ViewTableSlot)
            End Get
        End Property
        Public ReadOnly Property ViewportTableId As ObjectId
            Get
                Return New ObjectId(ViewportTableSlot)
            End Get
        End Property
        Public ReadOnly Property DimStyleTableId As ObjectId
            Get
                Return New ObjectId(DimStyleTableSlot)
            End Get
        End Property
        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
            Get
                Return New ObjectId(NodSlot)
            End Get
        End Property
        Public ReadOnly Property GroupDictionaryId As ObjectId
            Get
                Return NodEntry("ACAD_GROUP")
            End Get
        End Property
        Public ReadOnly Property LayoutDictionaryId As ObjectId
            Get
                Return NodEntry("ACAD_LAYOUT")
            End Get
        End Property
        Public ReadOnly Property MLStyleDictionaryId As ObjectId
            Get
                Return NodEntry("ACAD_MLINESTYLE")
            End Get
        End Property

        Friend ReadOnly Property ModelSpaceId As ObjectId
            Get
                Return New ObjectId(DirectCast(BlockTableSlot.Obj, SymbolTable).Find(BlockTableRecord.ModelSpace))
            End Get
        End Property
        Friend ReadOnly Property PaperSpaceId As ObjectId
            Get
                Return New ObjectId(DirectCast(BlockTableSlot.Obj, SymbolTable).Find(BlockTableRecord.PaperSpace))
            End Get
        End Property
        Public ReadOnly Property LayerZero As ObjectId
            Get
                Return New ObjectId(DirectCast(LayerTableSlot.Obj, SymbolTable).Find("0"))
            End Get
        End Property
        Public ReadOnly Property ContinuousLinetype As ObjectId
            Get
                Return New ObjectId(DirectCast(LinetypeTableSlot.Obj, SymbolTable).Find("Continuous"))
            End Get
        End Property
        Public ReadOnly Property ByLayerLinetype As ObjectId
            Get
                Return New ObjectId(DirectCast(LinetypeTableSlot.Obj, SymbolTable).Find("ByLayer"))
            End Get
        End Property
        Public ReadOnly Property ByBlockLinetype As ObjectId
            Get
                Return New ObjectId(DirectCast(LinetypeTableSlot.Obj, SymbolTable).Find("ByBlock"))
            End Get
        End Property

        ''' <summary>The layer record of a name, or Nothing.</summary>
        Friend Function LayerByName(name As String) As LayerTableRecord
            Dim S As IdSlot = DirectCast(LayerTableSlot.Obj, SymbolTable).Find(name)
            Return If(S Is Nothing, Nothing, DirectCast(S.Obj, LayerTableRecord))
        End Function

        ' ---- drawing variables ----

        Private _clayer, _textstyle, _celtype, _dimstyle, _currentSpace, _cmlstyle, _tablestyle, _mleaderstyle As IdSlot

        Public Property Clayer As ObjectId
            Get
                Return New ObjectId(_clayer)
            End Get
            Set(value As ObjectId)
                If value.IsNull OrElse value.Database IsNot Me OrElse Not TypeOf value.Slot.Obj Is LayerTableRecord Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
                _clayer = value.Slot
            End Set
        End Property
        Public Property Textstyle As ObjectId
            Get
                Return New ObjectId(_textstyle)
            End Get
            Set(value As ObjectId)
                _textstyle = value.Slot
            End Set
        End Property
        Public Property Celtype As ObjectId
            Get
                Return New ObjectId(_celtype)
            End Get
            Set(value As ObjectId)
                _celtype = value.Slot
            End Set
        End Property
        Public Property Dimstyle As ObjectId
            Get
                Return New ObjectId(_dimstyle)
            End Get
            Set(value As ObjectId)
                _dimstyle = value.Slot
            End Set
        End Property
        Public Property CmlstyleID As ObjectId
            Get
                Return New ObjectId(_cmlstyle)
            End Get
            Set(value As ObjectId)
                _cmlstyle = value.Slot
            End Set
        End Property
        Public Property Tablestyle As ObjectId
            Get
                Return New ObjectId(_tablestyle)
            End Get
            Set(value As ObjectId)
                _tablestyle = value.Slot
            End Set
        End Property
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return New ObjectId(_currentSpace)
            End Get
        End Property
        Friend Sub SetCurrentSpace(blockSlot As IdSlot)
            _currentSpace = blockSlot
        End Sub
        Public Property TileMode As Boolean
            Get
                Return _currentSpace Is ModelSpaceId.Slot
            End Get
            Set(value As Boolean)
                _currentSpace = If(value, ModelSpaceId.Slot, PaperSpaceId.Slot)
            End Set
        End Property

        Public Property Cecolor As Color = Color.FromColorIndex(ColorMethod.ByLayer, 256)
        Public Property Celweight As LineWeight = LineWeight.ByLayer
        Public Property Celtscale As Double = 1
        Public Property Ltscale As Double = 1
        Public Property Textsize As Double = 0.2
        Public Property Dimscale As Double = 1
        Public Property Pdmode As Integer
        Public Property Pdsize As Double
        Public Property Elevation As Double
        Public Property Insbase As Point3d
        Public Property Thickness As Double
        Public Property Angbase As Double
        Public Property Angdir As Boolean
        Public Property Aunits As Integer
        Public Property Auprec As Integer
        Public Property Lunits As Integer = 2
        Public Property Luprec As Integer = 4
        Public Property Insunits As UnitsValue = UnitsValue.Undefined
        Public Property Measurement As MeasurementValue = MeasurementValue.English
        Public Property Pline As Boolean
        Public Property Plinegen As Boolean
        Public Property Extmin As Point3d = New Point3d(1.0E+20, 1.0E+20, 1.0E+20)
        Public Property Extmax As Point3d = New Point3d(-1.0E+20, -1.0E+20, -1.0E+20)
        Public Property Limmin As Point2d
        Public Property Limmax As Point2d = New Point2d(12, 9)
        Public Property ThumbnailBitmap As Drawing.Bitmap
        Public Property FingerprintGuid As String = Guid.NewGuid().ToString("B").ToUpperInvariant()
        Public Property SummaryInfo As DatabaseSummaryInfo = New DatabaseSummaryInfo()
        Private ReadOnly _layerFilters As New LayerManager.LayerFilterTree(New LayerManager.LayerFilter() With {.Name = "All"}, Nothing)
        Public Property LayerFilters As LayerManager.LayerFilterTree
            Get
                Return _layerFilters
            End Get
            Set(value As LayerManager.LayerFilterTree)
                If value Is _layerFilters Then Return
                _layerFilters.Root.NestedFilters.Clear()
                If value Is Nothing Then Return
                For Each F As LayerManager.LayerFilter In value.Root.NestedFilters
                    _layerFilters.Root.NestedFilters.Add(F)
                Next
            End Set
        End Property
        Public Property Filename As String = ""

        ''' <summary>Sets Extmin/Extmax from the entities of the current space.</summary>
        Public Sub UpdateExt(doBestFit As Boolean)
            ' doBestFit is ignored here. The extents are always the union of the extents of the
            ' live entities of the current space.
            Dim Btr As BlockTableRecord = DirectCast(_currentSpace.Obj, BlockTableRecord)
            Dim E As New Extents3d()
            For Each S As IdSlot In Btr.Live()
                Dim X As Extents3d = DirectCast(S.Obj, Entity).ExtentsOrEmpty()
                If X.IsSet Then E.AddExtents(X)
            Next
            If E.IsSet Then
                Extmin = E.MinPoint
                Extmax = E.MaxPoint
            Else
                Extmin = New Point3d(1.0E+20, 1.0E+20, 1.0E+20)
                Extmax = New Point3d(-1.0E+20, -1.0E+20, -1.0E+20)
            End If
        End Sub

        ''' <summary>Keeps in the collection only the ids that nothing refers to (and so may be erased).</summary>
        Public Sub Purge(ids As ObjectIdCollection)
            Dim Used As HashSet(Of IdSlot) = UsedSlots()
            For I As Integer = ids.Count - 1 To 0 Step -1
                If Used.Contains(ids(I).Slot) Then ids.RemoveAt(I)
            Next
        End Sub

        ''' <summary>Records in use: layers, linetypes, styles and blocks named by live objects, and the fixed ones.</summary>
        Private Function UsedSlots() As HashSet(Of IdSlot)
            Dim Used As New HashSet(Of IdSlot) From {LayerZero.Slot, ContinuousLinetype.Slot, ByLayerLinetype.Slot, ByBlockLinetype.Slot,
                _clayer, _textstyle, _celtype, _dimstyle, ModelSpaceId.Slot, PaperSpaceId.Slot}
            Dim Layers As SymbolTable = DirectCast(LayerTableSlot.Obj, SymbolTable)
            Dim Ltypes As SymbolTable = DirectCast(LinetypeTableSlot.Obj, SymbolTable)
            Dim Styles As SymbolTable = DirectCast(TextStyleTableSlot.Obj, SymbolTable)
            For Each S As IdSlot In AllSlots()
                If S.Obj.IsErased Then Continue For
                Dim Ent As Entity = TryCast(S.Obj, Entity)
                If Ent IsNot Nothing Then
                    Dim Owner As IdSlot = Ent.OwnerSlot
                    If Owner Is Nothing OrElse Owner.Obj.IsErased Then Continue For
                    Used.Add(Layers.Find(Ent.Layer))
                    Used.Add(Ltypes.Find(Ent.Linetype))
                    If TypeOf Ent Is BlockReference Then Used.Add(DirectCast(Ent, BlockReference).BlockSlot)
                    Dim St As ObjectId = Ent.TextStyleOf()
                    If Not St.IsNull Then Used.Add(St.Slot)
                End If
                Dim Lay As LayerTableRecord = TryCast(S.Obj, LayerTableRecord)
                If Lay IsNot Nothing AndAlso Lay.LinetypeSlot IsNot Nothing Then Used.Add(Lay.LinetypeSlot)
            Next
            Used.Remove(Nothing)
            Return Used
        End Function

        ' ---- files ----

        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            ' The open mode, code-page flag and password are ignored here, and the file is parsed
            ' as DXF text through DxfFile. AutoCAD reads the binary DWG format here.
            ReadDrawingFile(fileName)
        End Sub
        Public Sub ReadDwgFile(fileName As String, shareMode As IO.FileShare, allowCPConversion As Boolean, password As String)
            ReadDrawingFile(fileName)
        End Sub

        Private Sub ReadDrawingFile(fileName As String)
            If Not IO.File.Exists(fileName) Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.FileNotFound)
            DxfFile.Read(Me, fileName)
            Me.Filename = IO.Path.GetFullPath(fileName)
        End Sub

        ''' <summary>
        ''' The requested version is ignored here, and the DXF is always written in the one form
        ''' that DxfFile produces. AutoCAD writes it in the version asked for.
        ''' </summary>
        Public Sub DxfOut(fileName As String, precision As Integer, dwgVersion As DwgVersion)
            DxfFile.Write(Me, fileName, precision)
        End Sub
        ''' <summary>
        ''' The thumbnail flag is ignored here, and no preview image is written.
        ''' </summary>
        Public Sub DxfOut(fileName As String, precision As Integer, saveThumbnailImage As Boolean)
            DxfFile.Write(Me, fileName, precision)
        End Sub

        ''' <summary>Saves the drawing. The stand-in keeps drawings as plain DXF, also under a .dwg name.</summary>
        Public Sub SaveAs(fileName As String, version As DwgVersion)
            ' The version argument is ignored as well, and precision 16 is always used. AutoCAD
            ' saves in the requested DWG format.
            DxfFile.Write(Me, fileName, 16)
            Me.Filename = IO.Path.GetFullPath(fileName)
        End Sub
        Public Sub SaveAs(fileName As String, bBakAndRename As Boolean, version As DwgVersion, security As Object)
            SaveAs(fileName, version)
        End Sub
        Public Sub Save()
            If String.IsNullOrEmpty(Filename) Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.FileNotFound)
            SaveAs(Filename, DwgVersion.Current)
        End Sub

        ''' <summary>
        ''' An empty body in this stub. In AutoCAD this loads every object still on disk into memory
        ''' and, with closeFile True, releases the input file.
        ''' </summary>
        Public Sub CloseInput(closeFile As Boolean)
        End Sub

        ''' <summary>Reads the linetype definitions named (or all for "*") from a .lin file.</summary>
        Public Sub LoadLineTypeFile(ltName As String, fileName As String)
            Dim Path As String = fileName
            If Not IO.File.Exists(Path) Then Path = HostApplicationServices.Current.FindFile(fileName, Me)
            Dim Table As LinetypeTable = DirectCast(LinetypeTableSlot.Obj, LinetypeTable)
            Dim Lines As String() = IO.File.ReadAllLines(Path)
            Dim Found As Boolean = False
            For I As Integer = 0 To Lines.Length - 2
                Dim L As String = Lines(I).Trim()
                If Not L.StartsWith("*") Then Continue For
                Dim Head As String() = L.Substring(1).Split({","c}, 2)
                Dim Nm As String = Head(0).Trim()
                If ltName <> "*" AndAlso Not String.Equals(Nm, ltName, StringComparison.OrdinalIgnoreCase) Then Continue For
                If Table.Has(Nm) Then
                    If ltName <> "*" Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.DuplicateKey)
                    Continue For
                End If
                Dim Rec As New LinetypeTableRecord() With {.Name = Nm, .AsciiDescription = If(Head.Length > 1, Head(1).Trim(), "")}
                Dim Def As String = Lines(I + 1).Trim()
                If Def.StartsWith("A,", StringComparison.OrdinalIgnoreCase) Then Def = Def.Substring(2)
                Dim Total As Double = 0
                Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                ' elements are split at commas outside [...]; a [...] element puts text or a shape on the dash before it
                For Each M As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(Def, "\[[^\]]*\]|[^,]+")
                    Dim Part As String = M.Value.Trim()
                    Dim V As Double
                    If Part.StartsWith("[") AndAlso Rec.NumDashes > 0 Then
                        Dim K As Integer = Rec.NumDashes - 1
                        Dim Items As String() = Part.Trim("["c, "]"c).Split(","c)
                        If Items(0).Trim().StartsWith("""") Then
                            Rec.SetTextAt(K, Items(0).Trim().Trim(""""c))
                        Else
                            ' A shape element gets shape number 0 here. In AutoCAD it gets the
                            ' number of the named shape from the shape file of its style.
                            Rec.SetShapeNumberAt(K, 0)
                        End If
                        If Items.Length > 1 Then
                            Dim St As IdSlot = DirectCast(TextStyleTableSlot.Obj, SymbolTable).Find(Items(1).Trim())
                            If St IsNot Nothing Then Rec.SetShapeStyleAt(K, New ObjectId(St))
                        End If
                        Dim Ox As Double = 0, Oy As Double = 0
                        For Each Item As String In Items.Skip(2)
                            Dim Kv As String() = Item.Split("="c)
                            If Kv.Length <> 2 OrElse Not Double.TryParse(Kv(1).Trim().TrimEnd("d"c, "D"c), Globalization.NumberStyles.Float, Inv, V) Then Continue For
                            Select Case Kv(0).Trim().ToUpperInvariant()
                                Case "S" : Rec.SetShapeScaleAt(K, V)
                                Case "R", "A", "U" : Rec.SetShapeRotationAt(K, V * Math.PI / 180)
                                Case "X" : Ox = V
                                Case "Y" : Oy = V
                            End Select
                        Next
                        Rec.SetShapeOffsetAt(K, New Vector2d(Ox, Oy))
                    ElseIf Double.TryParse(Part, Globalization.NumberStyles.Float, Inv, V) Then
                        Rec.NumDashes += 1
                        Rec.SetDashLengthAt(Rec.NumDashes - 1, V)
                        Total += Math.Abs(V)
                    End If
                Next
                Rec.PatternLength = Total
                Table.Add(Rec)
                Found = True
            Next
            If Not Found AndAlso ltName <> "*" Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound)
        End Sub

        ' ---- copying between drawings ----

        ''' <summary>A copy of an entity of another drawing for this drawing: its layer, linetype, text
        ''' style, block and registered applications are brought over by name (kept where they exist).</summary>
        Friend Function CopyEntity(src As Entity) As Entity
            Dim C As Entity = DirectCast(src.Clone(), Entity)
            Dim SrcDb As Database = src.Database
            If SrcDb IsNot Nothing AndAlso SrcDb IsNot Me Then
                BringRecord(SrcDb.LayerTableSlot, LayerTableSlot, src.Layer)
                BringRecord(SrcDb.LinetypeTableSlot, LinetypeTableSlot, src.Linetype)
                For Each App As String In src.XDataApplicationNames
                    BringRecord(SrcDb.RegAppTableSlot, RegAppTableSlot, App)
                Next
                Dim St As ObjectId = src.TextStyleOf()
                If Not St.IsNull Then
                    Dim Name As String = DirectCast(St.Slot.Obj, SymbolTableRecord).Name
                    BringRecord(SrcDb.TextStyleTableSlot, TextStyleTableSlot, Name)
                    C.SetTextStyleOf(New ObjectId(DirectCast(TextStyleTableSlot.Obj, SymbolTable).Find(Name)))
                End If
                If src.HasFields Then
                    Dim Fd As New Field(DirectCast(src.FieldSlot.Obj, Field).GetFieldCode(), True)
                    Hook(Fd)
                    C.FieldSlot = Fd.Slot
                End If
                Dim Br As BlockReference = TryCast(C, BlockReference)
                If Br IsNot Nothing AndAlso Br.BlockSlot IsNot Nothing Then
                    Br.BlockSlot = CopyBlock(DirectCast(Br.BlockSlot.Obj, BlockTableRecord)).Slot
                End If
            End If
            Return C
        End Function

        Private Sub BringRecord(fromTable As IdSlot, toTable As IdSlot, name As String)
            If String.IsNullOrEmpty(name) Then Return
            Dim Dst As SymbolTable = DirectCast(toTable.Obj, SymbolTable)
            If Dst.Has(name) Then Return
            Dim Src As IdSlot = DirectCast(fromTable.Obj, SymbolTable).Find(name)
            If Src Is Nothing Then Return
            Dim C As SymbolTableRecord = DirectCast(Src.Obj.Clone(), SymbolTableRecord)
            Dim Lay As LayerTableRecord = TryCast(C, LayerTableRecord)
            If Lay IsNot Nothing Then
                Dim LtName As String = If(Lay.LinetypeSlot Is Nothing, "Continuous", DirectCast(Lay.LinetypeSlot.Obj, SymbolTableRecord).Name)
                BringRecord(Src.Db.LinetypeTableSlot, LinetypeTableSlot, LtName)
                Lay.LinetypeSlot = DirectCast(LinetypeTableSlot.Obj, SymbolTable).Find(LtName)
            End If
            Dst.Add(C)
        End Sub

        ''' <summary>The block of this drawing with the source block's name, copied over when missing.</summary>
        Private Function CopyBlock(src As BlockTableRecord) As BlockTableRecord
            If src.Database Is Me Then Return src
            Dim Table As BlockTable = DirectCast(BlockTableSlot.Obj, BlockTable)
            Dim Existing As IdSlot = If(src.IsAnonymous, Nothing, Table.Find(src.Name))
            If Existing IsNot Nothing Then Return DirectCast(Existing.Obj, BlockTableRecord)
            Dim Blk As New BlockTableRecord() With {.Name = If(src.IsAnonymous, "*U", src.Name), .Origin = src.Origin, .Comments = src.Comments}
            Table.Add(Blk)
            For Each S As IdSlot In src.Live()
                Blk.AppendEntity(CopyEntity(DirectCast(S.Obj, Entity)))
            Next
            Return Blk
        End Function

        ''' <summary>Makes (or refills) a block of this drawing from another drawing's model space.</summary>
        Public Function Insert(blockName As String, dataBase As Database, preserveSourceDatabase As Boolean) As ObjectId
            ' preserveSourceDatabase is ignored here, and entities are always cloned through
            ' CopyEntity, so the source drawing is left as it was. In AutoCAD, with False, objects
            ' may be taken from the source drawing instead of copied.
            Dim Table As BlockTable = DirectCast(BlockTableSlot.Obj, BlockTable)
            Dim Blk As BlockTableRecord
            Dim Existing As IdSlot = Table.Find(blockName)
            If Existing IsNot Nothing Then
                Blk = DirectCast(Existing.Obj, BlockTableRecord)
                Dim Tr As Transaction = _tm.TopTransaction
                If Tr IsNot Nothing Then Tr.Remember(Blk)
                For Each S As IdSlot In Blk.Live()
                    S.Obj.Erase()
                Next
            Else
                Blk = New BlockTableRecord() With {.Name = blockName}
                Table.Add(Blk)
            End If
            Dim Model As BlockTableRecord = DirectCast(dataBase.ModelSpaceId.Slot.Obj, BlockTableRecord)
            For Each S As IdSlot In Model.Live()
                Blk.AppendEntity(CopyEntity(DirectCast(S.Obj, Entity)))
            Next
            Blk.DynamicNames = Model.DynamicNames.ToList()
            Return Blk.ObjectId
        End Function

        ''' <summary>A new drawing made of one block's entities, in its model space.</summary>
        Public Function Wblock(blockId As ObjectId) As Database
            Dim Db As New Database(True, True)
            Dim Model As BlockTableRecord = DirectCast(Db.ModelSpaceId.Slot.Obj, BlockTableRecord)
            Dim Src As BlockTableRecord = DirectCast(blockId.Slot.Obj, BlockTableRecord)
            Dim Back As Matrix3d = Matrix3d.Displacement(Point3d.Origin - Src.Origin)
            For Each S As IdSlot In Src.Live()
                Dim C As Entity = Db.CopyEntity(DirectCast(S.Obj, Entity))
                If Not Src.Origin.IsEqualTo(Point3d.Origin) Then C.TransformBy(Back)
                Model.AppendEntity(C)
            Next
            Return Db
        End Function

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _disposed
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            _disposed = True
            If HostApplicationServices.WorkingDatabase Is Me Then HostApplicationServices.WorkingDatabase = Nothing
        End Sub
    End Class

    ''' <summary>The drawing's properties (title, author...).</summary>
    Public Class DatabaseSummaryInfo
        Public Property Title As String = ""
        Public Property Subject As String = ""
        Public Property Author As String = ""
        Public Property Keywords As String = ""
        Public Property Comments As String = ""
        Public Property LastSavedBy As String = ""
        Public Property RevisionNumber As String = ""
        Public Property HyperlinkBase As String = ""
        Friend ReadOnly Custom As New Dictionary(Of String, String)
    End Class

    Public Class DatabaseSummaryInfoBuilder
        Private ReadOnly _info As New DatabaseSummaryInfo()
        Public Sub New()
        End Sub
        Public Sub New(info As DatabaseSummaryInfo)
            _info.Title = info.Title
            _info.Subject = info.Subject
            _info.Author = info.Author
            _info.Keywords = info.Keywords
            _info.Comments = info.Comments
            _info.LastSavedBy = info.LastSavedBy
            _info.RevisionNumber = info.RevisionNumber
            _info.HyperlinkBase = info.HyperlinkBase
            For Each Kv As KeyValuePair(Of String, String) In info.Custom
                _info.Custom(Kv.Key) = Kv.Value
            Next
        End Sub
        Public Property Title As String
            Get
                Return _info.Title
            End Get
            Set(value As String)
                _info.Title = value
            End Set
        End Property
        Public Property Subject As String
            Get
                Return _info.Subject
            End Get
            Set(value As String)
                _info.Subject = value
            End Set
        End Property
        Public Property Author As String
            Get
                Return _info.Author
            End Get
            Set(value As String)
                _info.Author = value
            End Set
        End Property
        Public Property Keywords As String
            Get
                Return _info.Keywords
            End Get
            Set(value As String)
                _info.Keywords = value
            End Set
        End Property
        Public Property Comments As String
            Get
                Return _info.Comments
            End Get
            Set(value As String)
                _info.Comments = value
            End Set
        End Property
        Public Property LastSavedBy As String
            Get
                Return _info.LastSavedBy
            End Get
            Set(value As String)
                _info.LastSavedBy = value
            End Set
        End Property
        Public Property RevisionNumber As String
            Get
                Return _info.RevisionNumber
            End Get
            Set(value As String)
                _info.RevisionNumber = value
            End Set
        End Property
        Public Property HyperlinkBase As String
            Get
                Return _info.HyperlinkBase
            End Get
            Set(value As String)
                _info.HyperlinkBase = value
            End Set
        End Property
        Public ReadOnly Property CustomPropertyTable As IDictionary
            Get
                Return New CustomTable(_info.Custom)
            End Get
        End Property

        ''' <summary>The custom properties as the host hands them: a dictionary of strings.</summary>
        Private NotInheritable Class CustomTable
            Inherits DictionaryBase
            Private ReadOnly _target As Dictionary(Of String, String)
            Public Sub New(target As Dictionary(Of String, String))
                _target = target
                For Each Kv As KeyValuePair(Of String, String) In target
                    Dictionary.Add(Kv.Key, Kv.Value)
                Next
            End Sub
            Protected Overrides Sub OnSetComplete(key As Object, oldValue As Object, newValue As Object)
                _target(CStr(key)) = CStr(newValue)
            End Sub
            Protected Overrides Sub OnInsertComplete(key As Object, value As Object)
                _target(CStr(key)) = CStr(value)
            End Sub
            Protected Overrides Sub OnRemoveComplete(key As Object, value As Object)
                _target.Remove(CStr(key))
            End Sub
            Protected Overrides Sub OnClearComplete()
                _target.Clear()
            End Sub
        End Class
    End Class

End Namespace
