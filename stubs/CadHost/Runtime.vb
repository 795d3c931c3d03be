' Host stand-in: Autodesk.AutoCAD.Runtime, the plug-in's entry points and command attributes,
' the host's exception with its status, run-time classes and the overrule registry.
Namespace Autodesk.AutoCAD.Runtime

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    <Flags()> Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
        Redraw = 4
        NoPerspective = 8
        NoMultiple = 16
        NoTileMode = 32
        NoPaperSpace = 64
        NoOem = 256
        Undefined = 512
        InProgress = 1024
        Defun = 2048
        Session = 2097152
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property Flags As CommandFlags
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
        Public Sub New(globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName
            Me.Flags = flags
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class LispFunctionAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

    ''' <summary>The host's result codes, carried by its exceptions.</summary>
    Public Enum ErrorStatus
        OK = 0
        NotImplementedYet = 1
        NotApplicable = 2
        InvalidInput = 3
        AmbiguousInput = 4
        AmbiguousOutput = 5
        OutOfMemory = 6
        BufferTooSmall = 7
        InvalidOpenState = 8
        EntityInInactiveLayout = 9
        HandleExists = 10
        NullHandle = 11
        BrokenHandle = 12
        UnknownHandle = 13
        HandleInUse = 14
        NullObjectPointer = 15
        NullObjectId = 16
        NullBlockName = 17
        ContainerNotEmpty = 18
        NullEntityPointer = 20
        IllegalEntityType = 21
        KeyNotFound = 22
        DuplicateKey = 23
        InvalidIndex = 24
        DuplicateIndex = 25
        AlreadyInDb = 26
        OutOfDisk = 27
        DeletedEntry = 28
        NegativeValueNotAllowed = 29
        InvalidExtents = 30
        InvalidAdsName = 31
        InvalidSymbolTableName = 32
        InvalidKey = 33
        WrongObjectType = 34
        WrongDatabase = 35
        NotInDatabase = 36
        AlreadyErased = 37
        UserBreak = 76
        WasErased = 87
        NotOpenForWrite = 88
        WasOpenForRead = 89
        WasOpenForWrite = 90
        FileNotFound = 106
        InvalidDwgVersion = 136
        NoActiveTransactions = 188
        NotTopTransaction = 189
        GeneralModelingFailure = 209
    End Enum

    ''' <summary>The host's exception: a message and the status that caused it.</summary>
    <Serializable()>
    Public Class Exception
        Inherits System.Exception
        Public ReadOnly Property ErrorStatus As ErrorStatus
        Public Sub New()
            Me.New(ErrorStatus.NotApplicable)
        End Sub
        Public Sub New(value As ErrorStatus)
            MyBase.New("e" & value.ToString())
            ErrorStatus = value
        End Sub
        Public Sub New(value As ErrorStatus, message As String)
            MyBase.New(message)
            ErrorStatus = value
        End Sub
    End Class

    ''' <summary>The type codes of the values that pass between Lisp and a LispFunction.</summary>
    Public Enum LispDataType As Short
        None = 5000
        [Double] = 5001
        Point2d = 5002
        Int16 = 5003
        Angle = 5004
        Text = 5005
        ObjectId = 5006
        SelectionSet = 5007
        Orientation = 5008
        Point3d = 5009
        Int32 = 5010
        Void = 5014
        ListBegin = 5016
        ListEnd = 5017
        DottedPair = 5018
        Nil = 5019
        DxfCode = 5020
        T_atom = 5021
        Int64 = 5031
    End Enum

    ''' <summary>
    ''' A run-time class: the host's name for a managed type (AcDbLine for Line) and its DXF name.
    ''' </summary>
    Public NotInheritable Class RXClass
        Private Shared ReadOnly Known As New Dictionary(Of Type, RXClass)
        ' Type name -> (class name, DXF name) where the host's names are not "AcDb" & name / upper name.
        Private Shared ReadOnly Names As New Dictionary(Of String, String())(StringComparer.Ordinal) From {
            {"DBText", {"AcDbText", "TEXT"}}, {"DBPoint", {"AcDbPoint", "POINT"}},
            {"Polyline", {"AcDbPolyline", "LWPOLYLINE"}}, {"Polyline2d", {"AcDb2dPolyline", "POLYLINE"}},
            {"Polyline3d", {"AcDb3dPolyline", "POLYLINE"}}, {"PolyFaceMesh", {"AcDbPolyFaceMesh", "POLYLINE"}},
            {"PolygonMesh", {"AcDbPolygonMesh", "POLYLINE"}}, {"Face", {"AcDbFace", "3DFACE"}},
            {"Solid3d", {"AcDb3dSolid", "3DSOLID"}}, {"BlockReference", {"AcDbBlockReference", "INSERT"}},
            {"MLeader", {"AcDbMLeader", "MULTILEADER"}}, {"Table", {"AcDbTable", "ACAD_TABLE"}},
            {"RasterImage", {"AcDbRasterImage", "IMAGE"}}, {"AttributeReference", {"AcDbAttribute", "ATTRIB"}},
            {"AttributeDefinition", {"AcDbAttributeDefinition", "ATTDEF"}}, {"DBDictionary", {"AcDbDictionary", "DICTIONARY"}},
            {"BlockTableRecord", {"AcDbBlockTableRecord", "BLOCK_RECORD"}}, {"LayerTableRecord", {"AcDbLayerTableRecord", "LAYER"}},
            {"TextStyleTableRecord", {"AcDbTextStyleTableRecord", "STYLE"}}, {"LinetypeTableRecord", {"AcDbLinetypeTableRecord", "LTYPE"}},
            {"RegAppTableRecord", {"AcDbRegAppTableRecord", "APPID"}}, {"ViewTableRecord", {"AcDbViewTableRecord", "VIEW"}},
            {"UcsTableRecord", {"AcDbUCSTableRecord", "UCS"}}, {"DimStyleTableRecord", {"AcDbDimStyleTableRecord", "DIMSTYLE"}},
            {"RotatedDimension", {"AcDbRotatedDimension", "DIMENSION"}}, {"AlignedDimension", {"AcDbAlignedDimension", "DIMENSION"}},
            {"RadialDimension", {"AcDbRadialDimension", "DIMENSION"}}, {"DiametricDimension", {"AcDbDiametricDimension", "DIMENSION"}},
            {"OrdinateDimension", {"AcDbOrdinateDimension", "DIMENSION"}}, {"LineAngularDimension2", {"AcDb2LineAngularDimension", "DIMENSION"}},
            {"Point3AngularDimension", {"AcDb3PointAngularDimension", "DIMENSION"}}, {"SubDMesh", {"AcDbSubDMesh", "MESH"}},
            {"Mline", {"AcDbMline", "MLINE"}}, {"FeatureControlFrame", {"AcDbFcf", "TOLERANCE"}},
            {"PdfReference", {"AcDbPdfReference", "PDFUNDERLAY"}}, {"GeoPositionMarker", {"AcDbGeoPositionMarker", "POSITIONMARKER"}},
            {"ProxyEntity", {"AcDbProxyEntity", "ACAD_PROXY_ENTITY"}}}

        Public ReadOnly Property Name As String
        Public ReadOnly Property DxfName As String
        Friend ReadOnly Property ManagedType As Type

        ''' <summary>
        ''' Names come from the table or are built from the managed type's name, so any Type gets a
        ''' class here, even one the host never registered; AutoCAD instead looks the class up among
        ''' its own registered native run-time classes.
        ''' </summary>
        Private Sub New(t As Type)
            ManagedType = t
            Dim Pair As String() = Nothing
            If Names.TryGetValue(t.Name, Pair) Then
                Name = Pair(0)
                DxfName = Pair(1)
            ElseIf t.Name = "RXObject" Then
                Name = "AcRxObject"
                DxfName = ""
            Else
                Name = "AcDb" & t.Name
                DxfName = t.Name.ToUpperInvariant()
            End If
        End Sub

        ''' <summary>The run-time class of a managed type.</summary>
        Public Shared Function GetClass(t As Type) As RXClass
            If t Is Nothing Then Return Nothing
            SyncLock Known
                Dim Found As RXClass = Nothing
                If Not Known.TryGetValue(t, Found) Then
                    Found = New RXClass(t)
                    Known(t) = Found
                End If
                Return Found
            End SyncLock
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>The root of the host's run-time objects.</summary>
    Public MustInherit Class RXObject
        Implements IDisposable

        Public Shared Function GetClass(t As Type) As RXClass
            Return RXClass.GetClass(t)
        End Function

        Public Function GetRXClass() As RXClass
            Return RXClass.GetClass(Me.GetType())
        End Function

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Disposed
            End Get
        End Property
        Private Disposed As Boolean

        ''' <summary>
        ''' This only records that disposal happened, since this stub wraps nothing; in AutoCAD,
        ''' disposing a wrapper also releases or closes the native object behind it.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            Disposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    ''' <summary>
    ''' An overrule changes how the host treats objects of a class. The stand-in keeps the
    ''' registry so calls succeed; only what is drawn on screen would be affected, and nothing is.
    ''' </summary>
    Public MustInherit Class Overrule
        Inherits RXObject

        Private Shared ReadOnly Registered As New List(Of KeyValuePair(Of RXClass, Overrule))

        ''' <summary>True while overrules are applied.</summary>
        Public Shared Property Overruling As Boolean

        Public Shared Sub AddOverrule(targetClass As RXClass, overrule As Overrule, addAtLast As Boolean)
            If addAtLast Then
                Registered.Add(New KeyValuePair(Of RXClass, Overrule)(targetClass, overrule))
            Else
                Registered.Insert(0, New KeyValuePair(Of RXClass, Overrule)(targetClass, overrule))
            End If
        End Sub

        Public Shared Sub RemoveOverrule(targetClass As RXClass, overrule As Overrule)
            Registered.RemoveAll(Function(p) p.Key Is targetClass AndAlso p.Value Is overrule)
        End Sub
    End Class

End Namespace
