' Host stand-in: Autodesk.AutoCAD.DatabaseServices core - ids, handles, the in-memory drawing database,
' transactions (undone when disposed without Commit), objects, xdata and extension dictionaries.
Imports System.Reflection
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    ''' <summary>A drawing's object handle: a 64-bit number shown in hexadecimal.</summary>
    Public Structure Handle
        Implements IEquatable(Of Handle)
        Private ReadOnly _value As Long
        Public Sub New(value As Long)
            _value = value
        End Sub
        Public ReadOnly Property Value As Long
            Get
                Return _value
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return _value.ToString("X")
        End Function
        Public Overloads Function Equals(other As Handle) As Boolean Implements IEquatable(Of Handle).Equals
            Return _value = other._value
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Handle AndAlso DirectCast(obj, Handle)._value = _value
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return _value.GetHashCode()
        End Function
        Public Shared Operator =(a As Handle, b As Handle) As Boolean
            Return a._value = b._value
        End Operator
        Public Shared Operator <>(a As Handle, b As Handle) As Boolean
            Return a._value <> b._value
        End Operator
    End Structure

    ''' <summary>The place an object holds in its database; an ObjectId points at it.</summary>
    Friend NotInheritable Class IdSlot
        Friend Db As Database
        Friend HandleValue As Long
        Friend Obj As DBObject
        Friend Removed As Boolean
    End Class

    Public Structure ObjectId
        Implements IEquatable(Of ObjectId), IComparable(Of ObjectId)
        Friend ReadOnly Slot As IdSlot
        Friend Sub New(slot As IdSlot)
            Me.Slot = slot
        End Sub
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Slot Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Slot IsNot Nothing AndAlso Not Slot.Removed AndAlso Slot.Obj IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Slot IsNot Nothing AndAlso (Slot.Removed OrElse Slot.Obj Is Nothing OrElse Slot.Obj.IsErased)
            End Get
        End Property
        Public ReadOnly Property IsEffectivelyErased As Boolean
            Get
                If IsErased Then Return True
                Dim Owner As ObjectId = Slot.Obj.OwnerId
                If Owner.IsNull OrElse Owner = Me Then Return False
                Return Owner.IsEffectivelyErased
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return If(Slot Is Nothing, New Handle(0), New Handle(Slot.HandleValue))
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return If(Slot Is Nothing, Nothing, Slot.Db)
            End Get
        End Property
        ''' <summary>
        ''' Always the same database as Database here; in AutoCAD, OriginalDatabase can differ from
        ''' Database for objects that came from an external reference.
        ''' </summary>
        Public ReadOnly Property OriginalDatabase As Database
            Get
                Return Database
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                If Slot Is Nothing OrElse Slot.Obj Is Nothing Then Return Nothing
                Return RXClass.GetClass(Slot.Obj.GetType())
            End Get
        End Property
        ''' <summary>
        ''' Gives the object's handle value in this stub; in AutoCAD, OldIdPtr and OldId give the
        ''' address of the native object id, not the handle.
        ''' </summary>
        Public ReadOnly Property OldIdPtr As IntPtr
            Get
                Return New IntPtr(If(Slot Is Nothing, 0L, Slot.HandleValue))
            End Get
        End Property
        Public ReadOnly Property OldId As Long
            Get
                Return If(Slot Is Nothing, 0L, Slot.HandleValue)
            End Get
        End Property
        ''' <summary>Opens the object in the top transaction (or directly when none is running).</summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            Return GetObject(mode, False, False)
        End Function
        Public Function GetObject(mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(mode, openErased, False)
        End Function
        Public Function GetObject(mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If Slot Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NullObjectId)
            Dim Tr As Transaction = Slot.Db.TransactionManager.TopTransaction
            If Tr IsNot Nothing Then Return Tr.GetObject(Me, mode, openErased, forceOpenOnLockedLayer)
            ' With no transaction running, this stub opens the object directly; in AutoCAD,
            ' ObjectId.GetObject goes through the top transaction and throws NoActiveTransactions
            ' when none is running.
            Return Slot.Db.OpenDirect(Me, mode, openErased)
        End Function
        <Obsolete("Use a transaction.")>
        Public Function Open(mode As OpenMode) As DBObject
            Return GetObject(mode, False, False)
        End Function
        <Obsolete("Use a transaction.")>
        Public Function Open(mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(mode, openErased, False)
        End Function
        Public Overloads Function Equals(other As ObjectId) As Boolean Implements IEquatable(Of ObjectId).Equals
            Return Slot Is other.Slot
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso DirectCast(obj, ObjectId).Slot Is Slot
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return If(Slot Is Nothing, 0, Slot.GetHashCode())
        End Function
        Public Function CompareTo(other As ObjectId) As Integer Implements IComparable(Of ObjectId).CompareTo
            Return OldId.CompareTo(other.OldId)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & OldId.ToString() & ")"
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Slot Is b.Slot
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Slot IsNot b.Slot
        End Operator
        Public Shared Operator <(a As ObjectId, b As ObjectId) As Boolean
            Return a.OldId < b.OldId
        End Operator
        Public Shared Operator >(a As ObjectId, b As ObjectId) As Boolean
            Return a.OldId > b.OldId
        End Operator
    End Structure

    Public Class ObjectIdCollection
        Inherits System.Collections.ObjectModel.Collection(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As IEnumerable(Of ObjectId))
            For Each Id As ObjectId In ids
                Add(Id)
            Next
        End Sub
        Public Shadows Function Add(value As ObjectId) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function
        Public Sub AddRange(ids As IEnumerable(Of ObjectId))
            For Each Id As ObjectId In ids
                MyBase.Add(Id)
            Next
        End Sub
        Public Sub CopyTo(array As ObjectId(), index As Integer)
            For I As Integer = 0 To Count - 1
                array(index + I) = Item(I)
            Next
        End Sub
        Public Function ToArray() As ObjectId()
            Dim A(Count - 1) As ObjectId
            CopyTo(A, 0)
            Return A
        End Function
    End Class

    Public Class DBObjectCollection
        Inherits System.Collections.ObjectModel.Collection(Of DBObject)
        Implements IDisposable
        Public Shadows Function Add(value As DBObject) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function
        Public Sub AddRange(values As IEnumerable(Of DBObject))
            For Each Obj As DBObject In values
                MyBase.Add(Obj)
            Next
        End Sub
        Public Sub CopyTo(array As DBObject(), index As Integer)
            For I As Integer = 0 To Count - 1
                array(index + I) = Item(I)
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The host's services for the drawing in work.</summary>
    Public Class HostApplicationServices
        Private Shared _working As Database
        Private Shared ReadOnly _current As New HostApplicationServices()
        Public Shared Property WorkingDatabase As Database
            Get
                Return _working
            End Get
            Set(value As Database)
                _working = value
            End Set
        End Property
        Public Shared ReadOnly Property Current As HostApplicationServices
            Get
                Return _current
            End Get
        End Property
        ''' <summary>The host's registry key under HKEY_CURRENT_USER.</summary>
        Public ReadOnly Property UserRegistryProductRootKey As String
            Get
                ' A fixed key in this stub; in AutoCAD this key depends on the installed product
                ' and release.
                Return "Software\CadHost\R1.0\CadHost:409"
            End Get
        End Property
        ''' <summary>Finds a support file: as given, beside the drawing, in the working folder or beside the host.</summary>
        Friend Function FindFile(fileName As String, database As Database) As String
            If String.IsNullOrEmpty(fileName) Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.FileNotFound)
            Dim Tries As New List(Of String) From {fileName}
            If database IsNot Nothing AndAlso Not String.IsNullOrEmpty(database.Filename) Then
                Tries.Add(IO.Path.Combine(IO.Path.GetDirectoryName(database.Filename), IO.Path.GetFileName(fileName)))
            End If
            Tries.Add(IO.Path.Combine(Environment.CurrentDirectory, IO.Path.GetFileName(fileName)))
            Tries.Add(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, IO.Path.GetFileName(fileName)))
            For Each T As String In Tries
                If IO.File.Exists(T) Then Return IO.Path.GetFullPath(T)
            Next
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.FileNotFound)
        End Function
    End Class

    ' ------------------------------------------------------------------------------------------------
    ' Transactions
    ' ------------------------------------------------------------------------------------------------

    Public Class TransactionManager
        Friend ReadOnly Db As Database
        Friend ReadOnly Stack As New List(Of Transaction)
        Friend Sub New(db As Database)
            Me.Db = db
        End Sub
        Public Overridable Function StartTransaction() As Transaction
            Dim Tr As New Transaction(Me)
            Stack.Add(Tr)
            Return Tr
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(Stack.Count = 0, Nothing, Stack(Stack.Count - 1))
            End Get
        End Property
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Dim Tr As Transaction = TopTransaction
            If Tr Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NoActiveTransactions)
            Return Tr.GetObject(id, mode, openErased)
        End Function
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            Dim Tr As Transaction = TopTransaction
            If Tr Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NoActiveTransactions)
            Tr.AddNewlyCreatedDBObject(obj, add)
        End Sub
    End Class

    ''' <summary>A unit of work. Objects opened for write are copied first; Dispose without Commit
    ''' puts them back and removes the objects added in it.</summary>
    Public Class Transaction
        Implements IDisposable
        Private ReadOnly _manager As TransactionManager
        Friend ReadOnly Saved As New Dictionary(Of DBObject, DBObject)
        Friend ReadOnly Opened As New List(Of DBObject)
        Friend ReadOnly Created As New List(Of IdSlot)
        Private _ended As Boolean
        Friend Sub New(manager As TransactionManager)
            _manager = manager
        End Sub
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return _manager
            End Get
        End Property
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function
        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If id.IsNull Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NullObjectId)
            If Not id.IsValid Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.WasErased)
            Dim Obj As DBObject = id.Slot.Obj
            If Obj.IsErased AndAlso Not openErased Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.WasErased)
            ' An entity on a locked layer opened for write fails here with InvalidOpenState;
            ' AutoCAD reports this case with OnLockedLayer.
            If mode = OpenMode.ForWrite AndAlso Not forceOpenOnLockedLayer AndAlso TypeOf Obj Is Entity AndAlso DirectCast(Obj, Entity).IsOnLockedLayer() Then
                Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidOpenState)
            End If
            If Not Opened.Contains(Obj) Then Opened.Add(Obj)
            If mode = OpenMode.ForWrite Then
                Remember(Obj)
                Obj.WriteEnabled = True
                id.Slot.Db.RaiseOpenedForModify(Obj)
            End If
            Obj.ReadEnabled = True
            Return Obj
        End Function
        ''' <summary>Keeps the state an object had before this transaction first changed it.</summary>
        Friend Sub Remember(obj As DBObject)
            If Not Saved.ContainsKey(obj) Then Saved(obj) = obj.Snapshot()
        End Sub
        Public Overridable Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then
                If Not Opened.Contains(obj) Then Opened.Add(obj)
                obj.WriteEnabled = True
                obj.ReadEnabled = True
                If obj.Slot IsNot Nothing AndAlso Not Created.Contains(obj.Slot) Then Created.Add(obj.Slot)
            ElseIf obj.Slot IsNot Nothing Then
                obj.Slot.Db.Unhook(obj.Slot)
            End If
        End Sub
        ''' <summary>
        ''' This stub commits whatever its position in the stack, so a nested transaction's changes
        ''' pass to the one just below it; AutoCAD only lets the top transaction commit and throws
        ''' NotTopTransaction otherwise.
        ''' </summary>
        Public Overridable Sub Commit()
            If _ended Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotTopTransaction)
            _ended = True
            Dim Stack As List(Of Transaction) = _manager.Stack
            Dim At As Integer = Stack.IndexOf(Me)
            If At > 0 Then
                ' a nested transaction hands what it changed to the one around it
                Dim Outer As Transaction = Stack(At - 1)
                For Each Kv As KeyValuePair(Of DBObject, DBObject) In Saved
                    If Not Outer.Saved.ContainsKey(Kv.Key) Then Outer.Saved(Kv.Key) = Kv.Value
                Next
                For Each O As DBObject In Opened
                    If Not Outer.Opened.Contains(O) Then Outer.Opened.Add(O)
                Next
                Outer.Created.AddRange(Created)
            Else
                For Each O As DBObject In Opened
                    O.WriteEnabled = False
                    O.ReadEnabled = False
                Next
            End If
            Stack.Remove(Me)
        End Sub
        Public Overridable Sub Abort()
            If _ended Then Return
            _ended = True
            ' objects added here leave the drawing; changed ones get their first state back
            For Each S As IdSlot In Created
                S.Db.Unhook(S)
            Next
            For Each Kv As KeyValuePair(Of DBObject, DBObject) In Saved
                Kv.Key.Restore(Kv.Value)
            Next
            _manager.Stack.Remove(Me)
            ' objects stay open while a transaction around this one runs
            If _manager.Stack.Count = 0 Then
                For Each O As DBObject In Opened
                    O.WriteEnabled = False
                    O.ReadEnabled = False
                Next
            End If
        End Sub
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _ended
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not _ended Then
                ' the transactions started inside this one end first
                Dim Stack As List(Of Transaction) = _manager.Stack
                Dim At As Integer = Stack.IndexOf(Me)
                If At >= 0 Then
                    For I As Integer = Stack.Count - 1 To At + 1 Step -1
                        Stack(I).Abort()
                    Next
                End If
                Abort()
            End If
        End Sub
    End Class

    ' ------------------------------------------------------------------------------------------------
    ' Objects
    ' ------------------------------------------------------------------------------------------------

    ''' <summary>Marks a field a snapshot leaves alone (the object's identity).</summary>
    <AttributeUsage(AttributeTargets.Field)>
    Friend NotInheritable Class IdentityFieldAttribute
        Inherits Attribute
    End Class

    ''' <summary>Held parts (vertices, cells...) that a snapshot copies one by one.</summary>
    Friend Interface IStatePart
        Function CopyPart() As Object
    End Interface

    Public Class ObjectEventArgs
        Inherits EventArgs
        Private ReadOnly _obj As DBObject
        Public Sub New(obj As DBObject)
            _obj = obj
        End Sub
        Public ReadOnly Property DBObject As DBObject
            Get
                Return _obj
            End Get
        End Property
    End Class
    Public Delegate Sub ObjectEventHandler(sender As Object, e As ObjectEventArgs)

    Public MustInherit Class DBObject
        Inherits RXObject

        <IdentityField> Friend Slot As IdSlot
        <IdentityField> Friend WriteEnabled As Boolean
        <IdentityField> Friend ReadEnabled As Boolean
        Friend Erased As Boolean
        Friend OwnerSlot As IdSlot
        Friend ExtDictSlot As IdSlot
        ''' <summary>Xdata by registered application, in the order the applications were attached.</summary>
        Friend XDataApps As New List(Of KeyValuePair(Of String, TypedValue()))

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return New ObjectId(Slot)
            End Get
        End Property
        Public ReadOnly Property Id As ObjectId
            Get
                Return New ObjectId(Slot)
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return If(Slot Is Nothing, New Handle(0), New Handle(Slot.HandleValue))
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return If(Slot Is Nothing, Nothing, Slot.Db)
            End Get
        End Property
        Public Property OwnerId As ObjectId
            Get
                Return New ObjectId(OwnerSlot)
            End Get
            Set(value As ObjectId)
                OwnerSlot = value.Slot
            End Set
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Erased
            End Get
        End Property
        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return WriteEnabled OrElse Slot Is Nothing
            End Get
        End Property

        ''' <summary>Names the host writes for this kind of object (class name and DXF name).</summary>
        Friend Overridable ReadOnly Property DxfName As String
            Get
                Return RXClass.GetClass(Me.GetType()).DxfName
            End Get
        End Property

        Public Sub UpgradeOpen()
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            WriteEnabled = True
        End Sub
        Public Sub DowngradeOpen()
            WriteEnabled = False
            ReadEnabled = True
        End Sub
        Public Sub Close()
            WriteEnabled = False
            ReadEnabled = False
        End Sub
        Public Sub Cancel()
            Close()
        End Sub

        Friend Function TopTransactionOf() As Transaction
            If Slot Is Nothing Then Return Nothing
            Return Slot.Db.TransactionManager.TopTransaction
        End Function

        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Overridable Sub [Erase](erasing As Boolean)
            If Slot Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotInDatabase)
            If Erased = erasing Then Return
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            Erased = erasing
        End Sub

        ' ---- xdata ----

        ''' <summary>All xdata: each application's 1001 name followed by its values. Setting it replaces the
        ''' data of each application named; an application given with no values loses its data.</summary>
        Public Property XData As ResultBuffer
            Get
                If XDataApps.Count = 0 Then Return Nothing
                Dim Rb As New ResultBuffer()
                For Each Kv As KeyValuePair(Of String, TypedValue()) In XDataApps
                    Rb.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), Kv.Key))
                    For Each Tv As TypedValue In Kv.Value
                        Rb.Add(Tv)
                    Next
                Next
                Return Rb
            End Get
            Set(value As ResultBuffer)
                If value Is Nothing Then Return
                Dim App As String = Nothing
                Dim Values As New List(Of TypedValue)
                For Each Tv As TypedValue In value
                    If Tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                        If App IsNot Nothing Then SetAppXData(App, Values)
                        App = CStr(Tv.Value)
                        Values = New List(Of TypedValue)
                    ElseIf App Is Nothing Then
                        Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
                    ElseIf Tv.TypeCode < 1000 Then
                        Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
                    ElseIf Tv.TypeCode = DxfCode.ExtendedDataHandle AndAlso TypeOf Tv.Value Is Handle Then
                        ' As the host gives it back: a handle in xdata reads as its hex text.
                        Values.Add(New TypedValue(Tv.TypeCode, Tv.Value.ToString()))
                    Else
                        Values.Add(Tv)
                    End If
                Next
                ' This stub puts no limit on the size of an object's xdata; AutoCAD throws
                ' XdataSizeExceeded once an object's xdata passes its fixed size limit.
                If App IsNot Nothing Then SetAppXData(App, Values)
            End Set
        End Property

        Private Sub SetAppXData(app As String, values As List(Of TypedValue))
            If Database IsNot Nothing AndAlso Not Database.HasRegApp(app) Then
                Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound)
            End If
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            Dim At As Integer = XDataApps.FindIndex(Function(k) String.Equals(k.Key, app, StringComparison.OrdinalIgnoreCase))
            If values.Count = 0 Then
                If At >= 0 Then XDataApps.RemoveAt(At)
            ElseIf At >= 0 Then
                XDataApps(At) = New KeyValuePair(Of String, TypedValue())(XDataApps(At).Key, values.ToArray())
            Else
                XDataApps.Add(New KeyValuePair(Of String, TypedValue())(app, values.ToArray()))
            End If
        End Sub

        ''' <summary>The xdata of one application (its 1001 name first), or Nothing.</summary>
        Public Function GetXDataForApplication(applicationName As String) As ResultBuffer
            For Each Kv As KeyValuePair(Of String, TypedValue()) In XDataApps
                If String.Equals(Kv.Key, applicationName, StringComparison.OrdinalIgnoreCase) Then
                    Dim Rb As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), Kv.Key))
                    For Each Tv As TypedValue In Kv.Value
                        Rb.Add(Tv)
                    Next
                    Return Rb
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>Names of the applications that hold xdata on this object.</summary>
        Friend ReadOnly Property XDataApplicationNames As String()
            Get
                Return XDataApps.Select(Function(k) k.Key).ToArray()
            End Get
        End Property

        ' ---- fields ----

        Friend FieldSlot As IdSlot

        Public ReadOnly Property HasFields As Boolean
            Get
                Return FieldSlot IsNot Nothing AndAlso Not FieldSlot.Removed AndAlso FieldSlot.Obj IsNot Nothing AndAlso Not FieldSlot.Obj.IsErased
            End Get
        End Property
        Public Function GetField() As ObjectId
            Return If(HasFields, New ObjectId(FieldSlot), ObjectId.Null)
        End Function
        ''' <summary>
        ''' The property name is ignored here, and the object's single field is returned; in AutoCAD
        ''' the field set for that property is returned.
        ''' </summary>
        Public Function GetField(propertyName As String) As ObjectId
            Return GetField()
        End Function
        ''' <summary>Attaches a field (it joins the drawing with the object) and shows its value.</summary>
        Public Function SetField(field As Field) As ObjectId
            Return SetField("TEXT", field)
        End Function
        ''' <summary>
        ''' This stub keeps one field per object whatever the property name, so setting a second
        ''' field replaces the first; in AutoCAD each property name can hold its own field.
        ''' </summary>
        Public Function SetField(propertyName As String, field As Field) As ObjectId
            If Slot Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotInDatabase)
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            If field.Slot Is Nothing Then Slot.Db.Hook(field)
            field.OwnerSlot = Slot
            FieldSlot = field.Slot
            ShowFieldValue(field.GetStringValue())
            Return field.ObjectId
        End Function
        ''' <summary>Text objects show their field's value as their text.</summary>
        Friend Overridable Sub ShowFieldValue(value As String)
        End Sub

        Public Property Annotative As AnnotativeStates = AnnotativeStates.False

        ' ---- extension dictionary ----

        Public ReadOnly Property ExtensionDictionary As ObjectId
            Get
                If ExtDictSlot IsNot Nothing AndAlso ExtDictSlot.Removed Then Return ObjectId.Null
                Return New ObjectId(ExtDictSlot)
            End Get
        End Property
        Public Sub CreateExtensionDictionary()
            If Slot Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotInDatabase)
            If Not ExtensionDictionary.IsNull Then Return
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then Tr.Remember(Me)
            Dim D As New DBDictionary()
            D.OwnerSlot = Slot
            Slot.Db.Hook(D)
            ExtDictSlot = D.Slot
        End Sub

        ''' <summary>Trades places in the database with another object: each takes the other's id.</summary>
        Public Sub SwapIdWith(otherId As ObjectId, swapXdata As Boolean, swapExtDict As Boolean)
            If Slot Is Nothing OrElse otherId.IsNull OrElse Not otherId.IsValid Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
            Dim Other As DBObject = otherId.Slot.Obj
            Dim Tr As Transaction = TopTransactionOf()
            If Tr IsNot Nothing Then
                Tr.Remember(Me)
                Tr.Remember(Other)
            End If
            Dim MySlot As IdSlot = Slot
            Dim OtherSlot As IdSlot = Other.Slot
            MySlot.Obj = Other
            OtherSlot.Obj = Me
            Slot = OtherSlot
            Other.Slot = MySlot
            Dim O As IdSlot = OwnerSlot
            OwnerSlot = Other.OwnerSlot
            Other.OwnerSlot = O
            If Not swapXdata Then
                Dim X = XDataApps
                XDataApps = Other.XDataApps
                Other.XDataApps = X
            End If
            If Not swapExtDict Then
                Dim E As IdSlot = ExtDictSlot
                ExtDictSlot = Other.ExtDictSlot
                Other.ExtDictSlot = E
            End If
        End Sub

        ''' <summary>A copy of the object, not in any database.</summary>
        Public Overridable Function Clone() As Object
            Dim C As DBObject = Snapshot()
            C.Slot = Nothing
            C.OwnerSlot = Nothing
            C.ExtDictSlot = Nothing
            C.WriteEnabled = False
            C.ReadEnabled = False
            C.Erased = False
            Return C
        End Function

        Public Sub SetPropertiesFrom(other As Entity)
            If TypeOf Me Is Entity Then DirectCast(Me, Entity).CopyEntityProperties(other)
        End Sub

        ' ---- snapshots for undo ----

        Private Shared ReadOnly FieldCache As New Dictionary(Of Type, FieldInfo())

        Private Shared Function StateFields(t As Type) As FieldInfo()
            SyncLock FieldCache
                Dim F As FieldInfo() = Nothing
                If FieldCache.TryGetValue(t, F) Then Return F
                Dim L As New List(Of FieldInfo)
                Dim Cur As Type = t
                While Cur IsNot Nothing AndAlso Cur IsNot GetType(Object)
                    For Each Fi As FieldInfo In Cur.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                        If Fi.GetCustomAttributes(GetType(IdentityFieldAttribute), False).Length = 0 AndAlso
                           Not GetType([Delegate]).IsAssignableFrom(Fi.FieldType) Then L.Add(Fi)
                    Next
                    Cur = Cur.BaseType
                End While
                F = L.ToArray()
                FieldCache(t) = F
                Return F
            End SyncLock
        End Function

        ''' <summary>Copies a held value so the copy and the original can change apart.</summary>
        Friend Shared Function CopyState(v As Object) As Object
            If v Is Nothing Then Return Nothing
            If TypeOf v Is IStatePart Then Return DirectCast(v, IStatePart).CopyPart()
            If TypeOf v Is Array Then
                Dim A As Array = DirectCast(DirectCast(v, Array).Clone(), Array)
                For I As Integer = 0 To A.Length - 1
                    Dim E As Object = A.GetValue(I)
                    If TypeOf E Is IStatePart OrElse TypeOf E Is Array OrElse TypeOf E Is Collections.IList Then A.SetValue(CopyState(E), I)
                Next
                Return A
            End If
            Dim T As Type = v.GetType()
            If T.IsGenericType AndAlso (T.GetGenericTypeDefinition() Is GetType(List(Of )) OrElse T.GetGenericTypeDefinition() Is GetType(Dictionary(Of ,))) Then
                Dim C As Object = Activator.CreateInstance(T, v)
                If TypeOf C Is Collections.IList Then
                    Dim L As Collections.IList = DirectCast(C, Collections.IList)
                    For I As Integer = 0 To L.Count - 1
                        If TypeOf L(I) Is IStatePart OrElse TypeOf L(I) Is Array Then L(I) = CopyState(L(I))
                    Next
                End If
                Return C
            End If
            If TypeOf v Is ResultBuffer Then Return New ResultBuffer(DirectCast(v, ResultBuffer).AsArray())
            Return v
        End Function

        Friend Function Snapshot() As DBObject
            Dim C As DBObject = DirectCast(MemberwiseClone(), DBObject)
            For Each Fi As FieldInfo In StateFields(Me.GetType())
                Fi.SetValue(C, CopyState(Fi.GetValue(Me)))
            Next
            Return C
        End Function

        Friend Sub Restore(saved As DBObject)
            For Each Fi As FieldInfo In StateFields(Me.GetType())
                Fi.SetValue(Me, Fi.GetValue(saved))
            Next
        End Sub
    End Class

    ' ------------------------------------------------------------------------------------------------
    ' Typed values and result buffers
    ' ------------------------------------------------------------------------------------------------

    Public Enum DxfCode
        Invalid = -9999
        XDictionary = -6
        PReactors = -5
        [Operator] = -4
        XDataStart = -3
        FirstEntityId = -2
        HeaderId = -2
        [End] = -1
        Start = 0
        Text = 1
        XRefPath = 1
        ShapeName = 2
        BlockName = 2
        AttributeTag = 2
        SymbolTableName = 2
        MlineStyleName = 2
        SymbolTableRecordName = 2
        AttributePrompt = 3
        DimStyleName = 3
        LinetypeProse = 3
        TextFontFile = 3
        Description = 3
        DimPostString = 3
        TextBigFontFile = 4
        DimensionAlternativePrefixSuffix = 4
        CLShapeName = 4
        SymbolTableRecordComments = 4
        Handle = 5
        DimensionBlock = 5
        LinetypeName = 6
        DimBlk1 = 6
        TextStyleName = 7
        DimBlk2 = 7
        LayerName = 8
        CLShapeText = 9
        XCoordinate = 10
        YCoordinate = 20
        ZCoordinate = 30
        Elevation = 38
        Thickness = 39
        Real = 40
        TxtSize = 40
        ViewportHeight = 40
        TxtStyleXScale = 41
        ViewWidth = 41
        TxtStylePSize = 42
        ViewLensLength = 42
        ViewFrontClip = 43
        ViewBackClip = 44
        ShapeXOffset = 44
        ShapeYOffset = 45
        ViewHeight = 45
        ShapeScale = 46
        PixelScale = 47
        LinetypeScale = 48
        DashLength = 49
        MlineOffset = 49
        LinetypeElement = 49
        Angle = 50
        ViewportSnapAngle = 50
        ViewportTwist = 51
        Visibility = 60
        LayerLinetype = 61
        Color = 62
        HasSubentities = 66
        ViewportVisibility = 67
        ViewportActive = 68
        ViewportNumber = 69
        Int16 = 70
        ViewMode = 71
        TxtStyleFlags = 71
        RegAppFlags = 71
        CircleSides = 72
        LinetypeAlign = 72
        ViewportZoom = 73
        LinetypePdc = 73
        ViewportIcon = 74
        ViewportSnap = 75
        ViewportGrid = 76
        ViewportSnapStyle = 77
        ViewportSnapPair = 78
        Int32 = 90
        Subclass = 100
        EmbeddedObjectStart = 101
        ControlString = 102
        DimVarHandle = 105
        UcsOrg = 110
        UcsOrientationX = 111
        UcsOrientationY = 112
        XReal = 140
        ViewBrightness = 141
        ViewContrast = 142
        Int64 = 160
        XInt16 = 170
        NormalX = 210
        NormalY = 220
        NormalZ = 230
        XXInt16 = 270
        Int8 = 280
        RenderMode = 281
        Bool = 290
        XTextString = 300
        BinaryChunk = 310
        ArbitraryHandle = 320
        SoftPointerId = 330
        HardPointerId = 340
        SoftOwnershipId = 350
        HardOwnershipId = 360
        LineWeight = 370
        PlotStyleNameType = 380
        PlotStyleNameId = 390
        ExtendedInt16 = 400
        LayoutName = 410
        ColorRgb = 420
        ColorName = 430
        Alpha = 440
        GradientObjType = 450
        GradientPatType = 451
        GradientTintType = 452
        GradientColCount = 453
        GradientAngle = 460
        GradientShift = 461
        GradientTintVal = 462
        GradientColVal = 463
        GradientName = 470
        Comment = 999
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataBinaryChunk = 1004
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataWorldXCoordinate = 1011
        ExtendedDataWorldXDisp = 1012
        ExtendedDataWorldXDir = 1013
        ExtendedDataYCoordinate = 1020
        ExtendedDataWorldYCoordinate = 1021
        ExtendedDataWorldYDisp = 1022
        ExtendedDataWorldYDir = 1023
        ExtendedDataZCoordinate = 1030
        ExtendedDataWorldZCoordinate = 1031
        ExtendedDataWorldZDisp = 1032
        ExtendedDataWorldZDir = 1033
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
        ExtendedDataHardPointer = 1005
    End Enum

    Public Structure TypedValue
        Implements IEquatable(Of TypedValue)
        Private ReadOnly _code As Short
        Private ReadOnly _value As Object
        Public Sub New(typeCode As Integer)
            _code = CShort(typeCode)
        End Sub
        Public Sub New(typeCode As Integer, value As Object)
            _code = CShort(typeCode)
            _value = value
        End Sub
        Public ReadOnly Property TypeCode As Short
            Get
                Return _code
            End Get
        End Property
        Public ReadOnly Property Value As Object
            Get
                Return _value
            End Get
        End Property
        Public Overloads Function Equals(other As TypedValue) As Boolean Implements IEquatable(Of TypedValue).Equals
            Return _code = other._code AndAlso Object.Equals(_value, other._value)
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is TypedValue AndAlso Equals(DirectCast(obj, TypedValue))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return _code.GetHashCode() Xor If(_value Is Nothing, 0, _value.GetHashCode())
        End Function
        Public Shared Operator =(a As TypedValue, b As TypedValue) As Boolean
            Return a.Equals(b)
        End Operator
        Public Shared Operator <>(a As TypedValue, b As TypedValue) As Boolean
            Return Not a.Equals(b)
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & _code.ToString() & "," & If(_value Is Nothing, "", _value.ToString()) & ")"
        End Function
    End Structure

    Public Class ResultBuffer
        Implements IEnumerable(Of TypedValue), IEnumerable, IDisposable
        Private ReadOnly _values As New List(Of TypedValue)
        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As TypedValue())
            If values IsNot Nothing Then _values.AddRange(values)
        End Sub
        Public Sub Add(value As TypedValue)
            _values.Add(value)
        End Sub
        Public Sub Add(value As Object)
            _values.Add(DirectCast(value, TypedValue))
        End Sub
        Public Function AsArray() As TypedValue()
            Return _values.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator(Of TypedValue) Implements IEnumerable(Of TypedValue).GetEnumerator
            Return _values.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _values.GetEnumerator()
        End Function
        ''' <summary>
        ''' Disposing does nothing here, so the buffer stays usable afterwards; in AutoCAD,
        ''' disposing a ResultBuffer frees its native storage.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim O As ResultBuffer = TryCast(obj, ResultBuffer)
            Return O IsNot Nothing AndAlso O._values.SequenceEqual(_values)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return _values.Count
        End Function
        Public Overrides Function ToString() As String
            Return "(" & String.Join("", _values.Select(Function(v) v.ToString())) & ")"
        End Function
    End Class

    ' ------------------------------------------------------------------------------------------------
    ' Extents
    ' ------------------------------------------------------------------------------------------------

    Public Structure Extents3d
        Private _min As Point3d
        Private _max As Point3d
        Private _set As Boolean
        Public Sub New(min As Point3d, max As Point3d)
            _min = min
            _max = max
            _set = True
        End Sub
        Public ReadOnly Property MinPoint As Point3d
            Get
                Return _min
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return _max
            End Get
        End Property
        Friend ReadOnly Property IsSet As Boolean
            Get
                Return _set
            End Get
        End Property
        Public Sub AddPoint(pt As Point3d)
            If Not _set Then
                _min = pt
                _max = pt
                _set = True
            Else
                _min = New Point3d(Math.Min(_min.X, pt.X), Math.Min(_min.Y, pt.Y), Math.Min(_min.Z, pt.Z))
                _max = New Point3d(Math.Max(_max.X, pt.X), Math.Max(_max.Y, pt.Y), Math.Max(_max.Z, pt.Z))
            End If
        End Sub
        Public Sub AddExtents(src As Extents3d)
            If Not src._set Then Return
            AddPoint(src._min)
            AddPoint(src._max)
        End Sub
        Public Sub [Set](min As Point3d, max As Point3d)
            _min = min
            _max = max
            _set = True
        End Sub
        Public Sub TransformBy(mat As Matrix3d)
            If Not _set Then Return
            Dim Corners As New List(Of Point3d)
            For Each X As Double In {_min.X, _max.X}
                For Each Y As Double In {_min.Y, _max.Y}
                    For Each Z As Double In {_min.Z, _max.Z}
                        Corners.Add(New Point3d(X, Y, Z).TransformBy(mat))
                    Next
                Next
            Next
            _set = False
            For Each P As Point3d In Corners
                AddPoint(P)
            Next
        End Sub
        Public Function IsEqualTo(other As Extents3d) As Boolean
            Return _min.IsEqualTo(other._min) AndAlso _max.IsEqualTo(other._max)
        End Function
        Public Function IsEqualTo(other As Extents3d, tol As Tolerance) As Boolean
            Return _min.IsEqualTo(other._min, tol) AndAlso _max.IsEqualTo(other._max, tol)
        End Function
        Public Shared Operator =(a As Extents3d, b As Extents3d) As Boolean
            Return a._min = b._min AndAlso a._max = b._max
        End Operator
        Public Shared Operator <>(a As Extents3d, b As Extents3d) As Boolean
            Return Not (a = b)
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Extents3d AndAlso DirectCast(obj, Extents3d) = Me
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return _min.GetHashCode() Xor _max.GetHashCode()
        End Function
        Public Overrides Function ToString() As String
            Return "(" & _min.ToString() & "," & _max.ToString() & ")"
        End Function
    End Structure

    Public Structure Extents2d
        Private _min As Point2d
        Private _max As Point2d
        Private _set As Boolean
        Public Sub New(min As Point2d, max As Point2d)
            _min = min
            _max = max
            _set = True
        End Sub
        Public Sub New(minX As Double, minY As Double, maxX As Double, maxY As Double)
            Me.New(New Point2d(minX, minY), New Point2d(maxX, maxY))
        End Sub
        Public ReadOnly Property MinPoint As Point2d
            Get
                Return _min
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point2d
            Get
                Return _max
            End Get
        End Property
        ''' <summary>Grows the box to take the point (an empty box becomes the point).</summary>
        Public Sub AddPoint(pt As Point2d)
            If Not _set Then
                _min = pt
                _max = pt
                _set = True
                Return
            End If
            _min = New Point2d(Math.Min(_min.X, pt.X), Math.Min(_min.Y, pt.Y))
            _max = New Point2d(Math.Max(_max.X, pt.X), Math.Max(_max.Y, pt.Y))
        End Sub
    End Structure

End Namespace
