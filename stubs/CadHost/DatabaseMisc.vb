' Host stand-in: Autodesk.AutoCAD.DatabaseServices fields, multiline styles, draw order
' and table styles of the in-memory drawing.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>A field: a code that evaluates to text. Object property fields
    ''' (%&lt;\AcObjProp Object(%&lt;\_ObjId n&gt;%).Prop \f "format"&gt;%) are worked out from the drawing.</summary>
    Public Class Field
        Inherits DBObject
        Private _code As String = ""
        Private _value As String = ""
        Public Sub New()
        End Sub
        Public Sub New(value As String)
            Me.New(value, False)
        End Sub
        Public Sub New(value As String, noEvaluate As Boolean)
            _code = If(value, "")
            If Not noEvaluate Then Evaluate()
        End Sub
        Public Function GetFieldCode() As String
            Return _code
        End Function
        ''' <summary>The text the field shows since its last evaluation.</summary>
        Public Overrides Function ToString() As String
            Return _value
        End Function
        Public Function GetStringValue() As String
            Return _value
        End Function
        Public ReadOnly Property Value As Object
            Get
                Return _value
            End Get
        End Property

        Private Shared ReadOnly ObjProp As New Regex("%<\\AcObjProp(?:\.[0-9.]+)?\s+Object\(%<\\_ObjId\s+(-?\d+)>%\)\.([A-Za-z0-9_.]+)(?:\s+\\f\s+""([^""]*)"")?>%", RegexOptions.IgnoreCase)

        Public Sub Evaluate()
            Dim Db As Database = If(Database, HostApplicationServices.WorkingDatabase)
            _value = ObjProp.Replace(_code, Function(m) PropertyText(Db, Long.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture), m.Groups(2).Value, m.Groups(3).Value))
            ' fields the stand-in cannot work out show as the host shows an unknown field
            _value = Regex.Replace(_value, "%<\\[^%]*>%", "####")
            If Slot IsNot Nothing Then
                For Each S As IdSlot In Slot.Db.AllSlots()
                    If S.Obj.FieldSlot Is Slot Then S.Obj.ShowFieldValue(_value)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Both arguments are ignored in this stub: it always evaluates against the field's own
        ''' database, or the working database when the field has none. The host evaluates against
        ''' the database passed in, and uses the context to choose which fields to evaluate.
        ''' </summary>
        Public Sub Evaluate(context As Integer, db As Database)
            Evaluate()
        End Sub

        ''' <summary>The value of an object's property, formatted as the field asks (%lu2 decimal, %prN places,
        ''' %ct8[f] a conversion factor).</summary>
        Private Shared Function PropertyText(db As Database, objId As Long, prop As String, format As String) As String
            If db Is Nothing Then Return "####"
            Dim Id As ObjectId
            If Not db.TryGetObjectId(New Handle(objId), Id) OrElse Id.IsErased Then Return "####"
            Dim Val As Object = Id.Slot.Obj
            For Each Part As String In prop.Split("."c)
                Dim Pi As Reflection.PropertyInfo = Val.GetType().GetProperty(Part, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
                If Pi Is Nothing Then Return "####"
                Val = Pi.GetValue(Val, Nothing)
            Next
            ' Unit codes such as %lu are not read in this stub. Numbers always come out as fixed
            ' decimals, with four places unless %prN is given and scaled by any %ct8 factor,
            ' whereas the host also formats to its other unit types.
            If TypeOf Val Is Double OrElse TypeOf Val Is Integer OrElse TypeOf Val Is Single Then
                Dim D As Double = Convert.ToDouble(Val, CultureInfo.InvariantCulture)
                Dim Ct As Match = Regex.Match(If(format, ""), "%ct8\[([^\]]+)\]")
                If Ct.Success Then D *= Double.Parse(Ct.Groups(1).Value, NumberStyles.Float, CultureInfo.InvariantCulture)
                Dim Pr As Match = Regex.Match(If(format, ""), "%pr(\d+)")
                Dim Places As Integer = If(Pr.Success, Integer.Parse(Pr.Groups(1).Value, CultureInfo.InvariantCulture), 4)
                Return D.ToString("F" & Places.ToString(CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
            End If
            Return If(Val Is Nothing, "", Convert.ToString(Val, CultureInfo.InvariantCulture))
        End Function
    End Class

    ' ---- multiline styles ----

    Public Class MlineStyleElement
        Implements IStatePart
        Public Sub New(offset As Double, color As Color, linetype As ObjectId)
            Me.Offset = offset
            Me.Color = color
            Me.LinetypeId = linetype
        End Sub
        Public Property Offset As Double
        Public Property Color As Color
        Public Property LinetypeId As ObjectId
        Friend Function CopyPart() As Object Implements IStatePart.CopyPart
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>The lines of a multiline style, kept in order of offset (highest first).</summary>
    Public Class MlineStyleElementCollection
        Implements IEnumerable(Of MlineStyleElement), IStatePart
        Private _items As New List(Of MlineStyleElement)
        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As MlineStyleElement
            Get
                Return _items(index)
            End Get
        End Property
        Public Function Add(newElement As MlineStyleElement, checkIfReferenced As Boolean) As Integer
            Dim At As Integer = _items.FindIndex(Function(e) e.Offset < newElement.Offset)
            If At < 0 Then At = _items.Count
            _items.Insert(At, newElement)
            Return At
        End Function
        Public Sub RemoveAt(index As Integer)
            _items.RemoveAt(index)
        End Sub
        Public Sub Clear()
            _items.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of MlineStyleElement) Implements IEnumerable(Of MlineStyleElement).GetEnumerator
            Return _items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Friend Function CopyPart() As Object Implements IStatePart.CopyPart
            Dim C As New MlineStyleElementCollection()
            C._items = _items.Select(Function(e) DirectCast(e.CopyPart(), MlineStyleElement)).ToList()
            Return C
        End Function
    End Class

    ' ---- draw order ----

    ''' <summary>The order a block's entities are drawn in (the stand-in keeps the order; it draws nothing).</summary>
    Public Class DrawOrderTable
        Inherits DBObject
        Friend Order As New List(Of IdSlot)
        Friend ReadOnly Property BlockSlot As IdSlot
            Get
                ' The table sits in the block's extension dictionary.
                Return OwnerSlot.Obj.OwnerSlot
            End Get
        End Property
        Private Sub Sync()
            Dim Btr As BlockTableRecord = DirectCast(BlockSlot.Obj, BlockTableRecord)
            Dim Live As List(Of IdSlot) = Btr.Live()
            Order.RemoveAll(Function(s) Not Live.Contains(s))
            For Each S As IdSlot In Live
                If Not Order.Contains(S) Then Order.Add(S)
            Next
        End Sub
        Public Sub MoveToBottom(collection As ObjectIdCollection)
            Sync()
            Dim Moved As List(Of IdSlot) = collection.Cast(Of ObjectId)().Select(Function(i) i.Slot).Where(Function(s) Order.Contains(s)).ToList()
            Order.RemoveAll(Function(s) Moved.Contains(s))
            Order.InsertRange(0, Moved)
        End Sub
        Public Sub MoveToTop(collection As ObjectIdCollection)
            Sync()
            Dim Moved As List(Of IdSlot) = collection.Cast(Of ObjectId)().Select(Function(i) i.Slot).Where(Function(s) Order.Contains(s)).ToList()
            Order.RemoveAll(Function(s) Moved.Contains(s))
            Order.AddRange(Moved)
        End Sub
    End Class

    ' ---- table styles ----

    <Flags()> Public Enum TableCopyOptions
        None = 0
        ExpandOrContractTable = 1
        SkipContent = 2
        SkipValue = 4
        SkipField = 8
        SkipFormat = 16
        SkipBlock = 32
        ConvertFormatToOverrides = 64
        SkipCellStyle = 128
        SkipCellState = 256
        SkipMergeState = 512
        SkipBorderState = 1024
        OnlyContentInTargetRange = 2048
        FillTarget = 4096
        OverwriteReadOnlyContent = 8192
        OverwriteReadOnlyFormat = 16384
    End Enum

    Public Class TableStyle
        Inherits DBObject
        Private ReadOnly _height As New Dictionary(Of RowType, Double) From {{RowType.TitleRow, 0.25}, {RowType.HeaderRow, 0.18}, {RowType.DataRow, 0.18}}
        Private ReadOnly _fill As New Dictionary(Of RowType, Color)
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property IsTitleSuppressed As Boolean
        Public Property IsHeaderSuppressed As Boolean
        Public Property HorizontalCellMargin As Double = 0.06
        Public Property VerticalCellMargin As Double = 0.06
        Public Function TextHeight(rowType As RowType) As Double
            Return _height(If(_height.ContainsKey(rowType), rowType, RowType.DataRow))
        End Function
        Public Function BackgroundColor(rowType As RowType) As Color
            Dim C As Color = Nothing
            If _fill.TryGetValue(rowType, C) Then Return C
            Return Color.FromColorIndex(ColorMethod.None, 257)
        End Function
    End Class

End Namespace
