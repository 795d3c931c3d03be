' Host stand-in: Autodesk.AutoCAD.EditorInput - the options the editor's prompts take (message,
' keywords, defaults, limits) and the results they give back.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CadHost

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
        Keyword = -5005
        Cancel = -5002
        [Error] = -5001
    End Enum

#Region "Keywords"

    Public Class Keyword
        Friend Sub New(globalName As String, localName As String, displayName As String)
            Me.GlobalName = globalName
            Me.LocalName = localName
            Me.DisplayName = displayName
        End Sub
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property LocalName As String
        Public ReadOnly Property DisplayName As String
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
    End Class

    ''' <summary>The keywords a prompt accepts besides its own kind of input.</summary>
    Public Class KeywordCollection
        Implements IEnumerable

        Private ReadOnly Items As New List(Of Keyword)

        ''' <summary>The keyword an empty answer (Enter) stands for.</summary>
        Public Property [Default] As String = ""

        Public Sub Add(globalName As String)
            Add(globalName, globalName, globalName)
        End Sub

        Public Sub Add(globalName As String, localName As String)
            Add(globalName, localName, localName)
        End Sub

        Public Sub Add(globalName As String, localName As String, displayName As String)
            Items.Add(New Keyword(globalName, localName, displayName))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Keyword
            Get
                Return Items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        ''' <summary>"[A/B/C]", the form the host shows after a prompt's message.</summary>
        Friend Function DisplayList() As String
            Dim Shown As String() = Items.Where(Function(k) k.Visible AndAlso k.Enabled).Select(Function(k) k.DisplayName).ToArray()
            If Shown.Length = 0 Then Return ""
            Return "[" & String.Join("/", Shown) & "]"
        End Function

        ''' <summary>
        ''' The global name of the keyword an answer names: the whole name, local or global ("_" before
        ''' a global name), or an abbreviation that fits one keyword only. Nothing when none fits.
        ''' </summary>
        Friend Function Match(answer As String) As String
            ' A leading "." is ignored, as the host ignores it ("._P" and "_.P" are "_P").
            Dim Text As String = answer.Trim().TrimStart("."c)
            If Text.Length = 0 Then Return Nothing
            Dim Usable As List(Of Keyword) = Items.Where(Function(k) k.Enabled).ToList()
            If Text.StartsWith("_") AndAlso Text.Length > 1 Then
                Dim GlobalText As String = Text.Substring(1).TrimStart("."c)
                Dim ByGlobal As Keyword = Usable.FirstOrDefault(Function(k) String.Equals(k.GlobalName, GlobalText, StringComparison.OrdinalIgnoreCase))
                If ByGlobal IsNot Nothing Then Return ByGlobal.GlobalName
                Dim GlobalPrefix As List(Of Keyword) = Usable.Where(Function(k) k.GlobalName.StartsWith(GlobalText, StringComparison.OrdinalIgnoreCase)).ToList()
                If GlobalPrefix.Count = 1 Then Return GlobalPrefix(0).GlobalName
            End If
            Dim Whole As Keyword = Usable.FirstOrDefault(Function(k) String.Equals(k.LocalName, Text, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(k.GlobalName, Text, StringComparison.OrdinalIgnoreCase))
            If Whole IsNot Nothing Then Return Whole.GlobalName
            ' The capitals of a keyword are its shortest form (eXit -> X).
            Dim ByCapitals As Keyword = Usable.FirstOrDefault(Function(k) String.Equals(New String(k.LocalName.Where(Function(c) Char.IsUpper(c)).ToArray()), Text, StringComparison.OrdinalIgnoreCase))
            If ByCapitals IsNot Nothing Then Return ByCapitals.GlobalName
            Dim Prefix As List(Of Keyword) = Usable.Where(Function(k) k.LocalName.StartsWith(Text, StringComparison.OrdinalIgnoreCase)).ToList()
            If Prefix.Count = 1 Then Return Prefix(0).GlobalName
            Return Nothing
        End Function
    End Class

#End Region

#Region "Options"

    Public MustInherit Class PromptOptions
        Protected Sub New(message As String)
            Me.Message = message
        End Sub
        Public Property Message As String
        Public ReadOnly Property Keywords As New KeywordCollection()

        ''' <summary>The default shown in angle brackets, if the prompt has one.</summary>
        Friend Overridable Function DefaultText() As String
            If Keywords.Default <> "" Then Return Keywords.Default
            Return Nothing
        End Function

        ''' <summary>The prompt as the host shows it: message, keywords and default.</summary>
        Friend Function PromptText() As String
            Dim Text As String = If(Message, "")
            Dim Extra As String = ""
            ' A message that lists its options itself ("... [A/B]") gets no second list.
            If Keywords.Count > 0 AndAlso Not (Text.Contains("[") AndAlso Text.Contains("]")) Then Extra &= " " & Keywords.DisplayList()
            Dim Dflt As String = DefaultText()
            If Dflt IsNot Nothing Then Extra &= " <" & Dflt & ">"
            If Extra.Length = 0 Then
                If Not Text.EndsWith(" ") Then Text &= " "
                Return Text
            End If
            Text = Text.TrimEnd()
            If Text.EndsWith(":") Then Text = Text.Substring(0, Text.Length - 1).TrimEnd()
            Return Text & Extra & ": "
        End Function
    End Class

    Public Class PromptPointOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
    End Class

    Public Class PromptCornerOptions
        Inherits PromptOptions
        Public Sub New(message As String, basePoint As Point3d)
            MyBase.New(message)
            Me.BasePoint = basePoint
        End Sub
        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
        Public Property BasePoint As Point3d
    End Class

    Public MustInherit Class PromptNumericalOptions
        Inherits PromptOptions
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
        Public Property AllowZero As Boolean = True
        Public Property AllowNegative As Boolean = True
        Public Property AllowArbitraryInput As Boolean
        Public Property UseDefaultValue As Boolean
    End Class

    Public Class PromptDoubleOptions
        Inherits PromptNumericalOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Private Value As Double
        Public Property DefaultValue As Double
            Get
                Return Value
            End Get
            Set(v As Double)
                Value = v
                ' Setting DefaultValue also turns UseDefaultValue on in this stub. In the host,
                ' UseDefaultValue must be set to True separately, so code that relies on this
                ' shows no default there.
                UseDefaultValue = True
            End Set
        End Property
        Friend Overrides Function DefaultText() As String
            If UseDefaultValue Then Return Runner.FormatNumber(Value)
            Return MyBase.DefaultText()
        End Function
    End Class

    Public Class PromptDistanceOptions
        Inherits PromptNumericalOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property Only2d As Boolean
        Private Value As Double
        Public Property DefaultValue As Double
            Get
                Return Value
            End Get
            Set(v As Double)
                Value = v
                ' Setting DefaultValue also turns UseDefaultValue on in this stub. The host needs
                ' UseDefaultValue set to True separately before the default is offered.
                UseDefaultValue = True
            End Set
        End Property
        Friend Overrides Function DefaultText() As String
            If UseDefaultValue Then Return Runner.FormatNumber(Value)
            Return MyBase.DefaultText()
        End Function
    End Class

    ''' <summary>An angle prompt: typed in degrees, given back in radians as the host does.</summary>
    Public Class PromptAngleOptions
        Inherits PromptNumericalOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property UseAngleBase As Boolean
        Private Value As Double
        Public Property DefaultValue As Double
            Get
                Return Value
            End Get
            Set(v As Double)
                Value = v
                ' Setting DefaultValue also turns UseDefaultValue on in this stub. The host needs
                ' UseDefaultValue set to True separately.
                UseDefaultValue = True
            End Set
        End Property
        Friend Overrides Function DefaultText() As String
            ' The default is always shown here in decimal degrees; the host formats it in the
            ' drawing's angular units.
            If UseDefaultValue Then Return Runner.FormatNumber(Value * 180.0 / Math.PI)
            Return MyBase.DefaultText()
        End Function
    End Class

    Public Class PromptIntegerOptions
        Inherits PromptNumericalOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property LowerLimit As Integer = Integer.MinValue
        Public Property UpperLimit As Integer = Integer.MaxValue
        Private Value As Integer
        Public Property DefaultValue As Integer
            Get
                Return Value
            End Get
            Set(v As Integer)
                Value = v
                ' Setting DefaultValue also turns UseDefaultValue on in this stub. The host needs
                ' UseDefaultValue set to True separately.
                UseDefaultValue = True
            End Set
        End Property
        Friend Overrides Function DefaultText() As String
            If UseDefaultValue Then Return Value.ToString(Globalization.CultureInfo.InvariantCulture)
            Return MyBase.DefaultText()
        End Function
    End Class

    Public Class PromptStringOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowSpaces As Boolean
        Private Value As String = ""
        Public Property DefaultValue As String
            Get
                Return Value
            End Get
            Set(v As String)
                Value = v
                ' Setting DefaultValue also turns UseDefaultValue on in this stub. The host needs
                ' UseDefaultValue set to True separately.
                UseDefaultValue = True
            End Set
        End Property
        Public Property UseDefaultValue As Boolean
        Friend Overrides Function DefaultText() As String
            If UseDefaultValue AndAlso Value <> "" Then Return Value
            Return MyBase.DefaultText()
        End Function
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
    End Class

    Public Class PromptEntityOptions
        Inherits PromptOptions
        Friend ReadOnly Allowed As New List(Of KeyValuePair(Of Type, Boolean))
        Friend RejectMessage As String = "Invalid selection."
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
        Public Property AllowObjectOnLockedLayer As Boolean
        Public Sub SetRejectMessage(message As String)
            RejectMessage = message
        End Sub
        ''' <summary>Limits the pick to a class (exactly, or it and the classes derived from it).</summary>
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            ' This stub accepts AddAllowedClass at any time and falls back to "Invalid selection."
            ' as the reject message. The host throws when AddAllowedClass is called before
            ' SetRejectMessage, so calling code must call SetRejectMessage first.
            Allowed.Add(New KeyValuePair(Of Type, Boolean)(type, exactMatch))
        End Sub
        Friend Function Accepts(t As Type) As Boolean
            If Allowed.Count = 0 Then Return True
            Return Allowed.Any(Function(a) If(a.Value, a.Key Is t, a.Key.IsAssignableFrom(t)))
        End Function
    End Class

    Public Class PromptNestedEntityOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
    End Class

    Public Class PromptSelectionOptions
        Inherits PromptOptions
        Public Sub New()
            MyBase.New("Select objects:")
        End Sub
        ''' <summary>The prompt while objects are being added (the message).</summary>
        Public Property MessageForAdding As String
            Get
                Return Message
            End Get
            Set(value As String)
                Message = If(String.IsNullOrEmpty(value), "Select objects:", value)
            End Set
        End Property
    End Class

#End Region

#Region "Results"

    Public Class PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String)
            Me.Status = status
            Me.StringResult = stringResult
        End Sub
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String, value As Point3d)
            MyBase.New(status, stringResult)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Point3d
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String, value As Double)
            MyBase.New(status, stringResult)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Double
    End Class

    Public Class PromptIntegerResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String, value As Integer)
            MyBase.New(status, stringResult)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Integer
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String, id As ObjectId, pickedPoint As Point3d)
            MyBase.New(status, stringResult)
            ObjectId = id
            Me.PickedPoint = pickedPoint
        End Sub
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property PickedPoint As Point3d
    End Class

    ''' <summary>An entity picked inside blocks: the entity, and the block references that hold it.</summary>
    Public Class PromptNestedEntityResult
        Inherits PromptEntityResult
        Private ReadOnly Containers As ObjectId()
        Friend Sub New(status As PromptStatus, stringResult As String, id As ObjectId, pickedPoint As Point3d, containers As ObjectId(), transform As Matrix3d)
            MyBase.New(status, stringResult, id, pickedPoint)
            Me.Containers = containers
            Me.Transform = transform
        End Sub
        Public ReadOnly Property Transform As Matrix3d
        Public Function GetContainers() As ObjectId()
            Return CType(Containers.Clone(), ObjectId())
        End Function
    End Class

    Public Class PromptSelectionResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            MyBase.New(status, "")
            Me.Value = value
        End Sub
        ''' <summary>The objects selected; Nothing when the status is not OK.</summary>
        Public ReadOnly Property Value As SelectionSet
    End Class

#End Region

End Namespace
