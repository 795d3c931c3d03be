' Host stand-in: Autodesk.AutoCAD.EditorInput.Editor - the command line. Messages go to standard
' output; every prompt shows its text and takes its answer from the runner's next input line.
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CadHost

Namespace Autodesk.AutoCAD.EditorInput

    ''' <summary>
    ''' Imitates the host command line for a console runner. Each prompt prints its text, reads the
    ''' runner's next input line and repeats on input it cannot use. Points, handles, keywords and
    ''' selection words are parsed here and resolved through the Selection helpers. Each accepted
    ''' point becomes LASTPOINT and raises PointMonitor.
    ''' </summary>
    Public Delegate Sub PointMonitorEventHandler(sender As Object, e As PointMonitorEventArgs)

    ''' <summary>The input point the cursor is at, handed to PointMonitor handlers.</summary>
    Public Class InputPointContext
        Private ReadOnly Picked As FullSubentityPath()
        Friend Sub New(rawPoint As Point3d, picked As FullSubentityPath())
            Me.RawPoint = rawPoint
            Me.Picked = picked
        End Sub
        Public ReadOnly Property RawPoint As Point3d
        ''' <summary>The entities under the cursor.</summary>
        Public Function GetPickedEntities() As FullSubentityPath()
            Return Picked
        End Function
    End Class

    Public Class PointMonitorEventArgs
        Inherits EventArgs
        Friend Sub New(context As InputPointContext)
            Me.Context = context
        End Sub
        Public ReadOnly Property Context As InputPointContext
        ''' <summary>Adds a line to the cursor's tooltip: the stand-in prints it.</summary>
        Public Sub AppendToolTipText(value As String)
            Runner.Write("  [tooltip] " & value.Replace(vbCrLf, " | ") & vbLf)
        End Sub
    End Class

    ''' <summary>The command line of a drawing.</summary>
    Public NotInheritable Class Editor

        Private Ucs As Matrix3d = Matrix3d.Identity
        Private Implied As New List(Of ObjectId)
        Private Previous As SelectionSet
        Private ForcedPick As Boolean

        Friend Sub New(doc As Document)
            Document = doc
        End Sub

        Public ReadOnly Property Document As Document

        Public Event PointMonitor As PointMonitorEventHandler

        ''' <summary>Writes a message to the command line ({0} style arguments when given).</summary>
        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            If message Is Nothing Then Return
            If parameter IsNot Nothing AndAlso parameter.Length > 0 Then message = String.Format(message, parameter)
            Runner.Write(message)
        End Sub

        Public Property CurrentUserCoordinateSystem As Matrix3d
            Get
                Return Ucs
            End Get
            Set(value As Matrix3d)
                Ucs = value
            End Set
        End Property

        ''' <summary>The temporary vectors drawn since the last regen (start, end, colour), as a screen shows them.</summary>
        Public ReadOnly Property DrawnVectors As New List(Of Tuple(Of Point3d, Point3d, Integer))

        Public Sub Regen()
            DrawnVectors.Clear()
        End Sub

        ''' <summary>Shows "Command:" again after output from outside a command.</summary>
        Public Sub PostCommandPrompt()
            If Runner.CurrentCommand = "" Then Runner.Write(vbLf & "Command: ")
        End Sub

        ''' <summary>The viewport being worked in: in model space the active viewport record.</summary>
        Public ReadOnly Property CurrentViewportObjectId As ObjectId
            Get
                Dim Db As Database = Document.Database
                Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                    Dim Table As SymbolTable = CType(Tr.GetObject(Db.ViewportTableId, OpenMode.ForRead), SymbolTable)
                    Dim Id As ObjectId = If(Table.Has("*Active"), Table("*Active"), ObjectId.Null)
                    Tr.Commit()
                    Return Id
                End Using
            End Get
        End Property

        Public Sub UpdateScreen()
            ' This only pumps the Windows Forms message queue, whereas the host's UpdateScreen
            ' redraws the drawing display.
            System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>Draws a temporary vector on screen: kept until the next regen.</summary>
        Public Sub DrawVector(from As Point3d, [to] As Point3d, color As Integer, drawHighlighted As Boolean)
            ' The drawHighlighted argument is ignored here, whereas the host draws the vector
            ' highlighted when it is true.
            DrawnVectors.Add(Tuple.Create(from, [to], color))
        End Sub

        Public Sub TurnForcedPickOn()
            ForcedPick = True
        End Sub

        Public Sub TurnForcedPickOff()
            ForcedPick = False
        End Sub

        ''' <summary>Applies running object snaps to a point; without a screen the point stays as it is.</summary>
        Public Function Snap(snapMode As String, input As Point3d) As Point3d
            Return input
        End Function

#Region "View"

        ''' <summary>The current view: centre, size and direction as the view variables hold them.</summary>
        Public Function GetCurrentView() As ViewTableRecord
            Dim View As New ViewTableRecord()
            Dim Ctr As Point3d = CType(Application.GetSystemVariable("VIEWCTR"), Point3d)
            Dim Height As Double = CDbl(Application.GetSystemVariable("VIEWSIZE"))
            View.CenterPoint = New Point2d(Ctr.X, Ctr.Y)
            View.Height = Height
            ' The width is fixed at four thirds of the height, whereas the host's view width
            ' follows the proportions of the real viewport. The view direction is never set from a
            ' variable, despite the summary.
            View.Width = Height * 4.0 / 3.0
            View.ViewTwist = CDbl(Application.GetSystemVariable("VIEWTWIST"))
            Return View
        End Function

        Public Sub SetCurrentView(value As ViewTableRecord)
            Application.SetSystemVariable("VIEWCTR", New Point3d(value.CenterPoint.X, value.CenterPoint.Y, 0))
            Application.SetSystemVariable("VIEWSIZE", value.Height)
            Application.SetSystemVariable("VIEWTWIST", value.ViewTwist)
        End Sub

#End Region

#Region "Point, distance, angle"

        Public Function GetPoint(message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(message))
        End Function

        ''' <summary>A point typed as x,y[,z], @dx,dy[,dz] or @dist&lt;angle from the last point.</summary>
        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Dim Base As Point3d? = If(options.UseBasePoint, options.BasePoint, CType(Nothing, Point3d?))
            Return AskPoint(options, options.AllowNone, options.AllowArbitraryInput, Base)
        End Function

        Public Function GetCorner(message As String, basePoint As Point3d) As PromptPointResult
            Return GetCorner(New PromptCornerOptions(message, basePoint))
        End Function

        Public Function GetCorner(options As PromptCornerOptions) As PromptPointResult
            Return AskPoint(options, options.AllowNone, options.AllowArbitraryInput, options.BasePoint)
        End Function

        Private Function AskPoint(options As PromptOptions, allowNone As Boolean, arbitrary As Boolean, basePoint As Point3d?) As PromptPointResult
            Do
                Dim Line As String = Runner.ReadInput(options.PromptText())
                If Line Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel, "", Point3d.Origin)
                Dim Text As String = Line.Trim()
                If Text.Length = 0 Then
                    If options.Keywords.Default <> "" Then Return New PromptPointResult(PromptStatus.Keyword, options.Keywords.Default, Point3d.Origin)
                    If allowNone Then Return New PromptPointResult(PromptStatus.None, "", Point3d.Origin)
                    Continue Do
                End If
                Dim Pt As Point3d
                If ParsePoint(Text, basePoint, Pt) Then
                    NotePoint(Pt)
                    Return New PromptPointResult(PromptStatus.OK, "", Pt)
                End If
                Dim Kw As String = options.Keywords.Match(Text)
                If Kw IsNot Nothing Then Return New PromptPointResult(PromptStatus.Keyword, Kw, Point3d.Origin)
                If arbitrary Then Return New PromptPointResult(PromptStatus.Keyword, Text, Point3d.Origin)
                Runner.Write(vbLf & "Point or option keyword required." & vbLf)
            Loop
        End Function

        Public Function GetDistance(message As String) As PromptDoubleResult
            Return GetDistance(New PromptDistanceOptions(message))
        End Function

        ''' <summary>A distance typed as a number, or as one point from the base point, or two points.</summary>
        Public Function GetDistance(options As PromptDistanceOptions) As PromptDoubleResult
            Return AskNumber(options, Function(text As String, ByRef value As Double) As Boolean
                                          If TryNumber(text, value) Then Return True
                                          Dim P1 As Point3d
                                          If Not ParsePoint(text, If(options.UseBasePoint, options.BasePoint, CType(Nothing, Point3d?)), P1) Then Return False
                                          Dim P0 As Point3d = options.BasePoint
                                          If Not options.UseBasePoint Then
                                              P0 = P1
                                              Dim Second As String = Runner.ReadInput("Specify second point: ")
                                              If Second Is Nothing OrElse Not ParsePoint(Second.Trim(), P0, P1) Then Return False
                                          End If
                                          value = If(options.Only2d, New Point2d(P0.X, P0.Y).GetDistanceTo(New Point2d(P1.X, P1.Y)), P0.DistanceTo(P1))
                                          Return True
                                      End Function)
        End Function

        Public Function GetAngle(message As String) As PromptDoubleResult
            Return GetAngle(New PromptAngleOptions(message))
        End Function

        ''' <summary>An angle typed in degrees (or as a point seen from the base point); the result is in radians.</summary>
        Public Function GetAngle(options As PromptAngleOptions) As PromptDoubleResult
            Dim Result As PromptDoubleResult = AskNumber(options, Function(text As String, ByRef value As Double) As Boolean
                                                                      If TryNumber(text, value) Then
                                                                          ' A typed number is read only as plain decimal
                                                                          ' degrees, whereas the host reads angle input in the
                                                                          ' drawing's angle units as AUNITS sets them.
                                                                          value = value * Math.PI / 180.0
                                                                          Return True
                                                                      End If
                                                                      Dim P0 As Point3d = options.BasePoint
                                                                      Dim P1 As Point3d
                                                                      If Not ParsePoint(text, P0, P1) Then Return False
                                                                      If Not options.UseBasePoint Then
                                                                          P0 = P1
                                                                          Dim Second As String = Runner.ReadInput("Specify second point: ")
                                                                          If Second Is Nothing OrElse Not ParsePoint(Second.Trim(), P0, P1) Then Return False
                                                                      End If
                                                                      value = Math.Atan2(P1.Y - P0.Y, P1.X - P0.X)
                                                                      If value < 0 Then value += 2 * Math.PI
                                                                      Return True
                                                                  End Function, isAngle:=True)
            Return Result
        End Function

#End Region

#Region "Numbers and text"

        Public Function GetDouble(message As String) As PromptDoubleResult
            Return GetDouble(New PromptDoubleOptions(message))
        End Function

        Public Function GetDouble(options As PromptDoubleOptions) As PromptDoubleResult
            Return AskNumber(options, Function(text As String, ByRef value As Double) TryNumber(text, value))
        End Function

        Public Function GetInteger(message As String) As PromptIntegerResult
            Return GetInteger(New PromptIntegerOptions(message))
        End Function

        Public Function GetInteger(options As PromptIntegerOptions) As PromptIntegerResult
            Do
                Dim Line As String = Runner.ReadInput(options.PromptText())
                If Line Is Nothing Then Return New PromptIntegerResult(PromptStatus.Cancel, "", 0)
                Dim Text As String = Line.Trim()
                If Text.Length = 0 Then
                    If options.UseDefaultValue Then Return New PromptIntegerResult(PromptStatus.OK, "", options.DefaultValue)
                    If options.Keywords.Default <> "" Then Return New PromptIntegerResult(PromptStatus.Keyword, options.Keywords.Default, 0)
                    If options.AllowNone Then Return New PromptIntegerResult(PromptStatus.None, "", 0)
                    Continue Do
                End If
                Dim Value As Integer
                If Integer.TryParse(Text, NumberStyles.Integer, CultureInfo.InvariantCulture, Value) Then
                    If Not options.AllowZero AndAlso Value = 0 Then
                        Runner.Write(vbLf & "Value must be nonzero." & vbLf)
                    ElseIf Not options.AllowNegative AndAlso Value < 0 Then
                        Runner.Write(vbLf & "Value must be positive." & vbLf)
                    ElseIf Value < options.LowerLimit OrElse Value > options.UpperLimit Then
                        Runner.Write(vbLf & "Value must be between " & options.LowerLimit & " and " & options.UpperLimit & "." & vbLf)
                    Else
                        Return New PromptIntegerResult(PromptStatus.OK, "", Value)
                    End If
                    Continue Do
                End If
                Dim Kw As String = options.Keywords.Match(Text)
                If Kw IsNot Nothing Then Return New PromptIntegerResult(PromptStatus.Keyword, Kw, 0)
                If options.AllowArbitraryInput Then Return New PromptIntegerResult(PromptStatus.Keyword, Text, 0)
                Runner.Write(vbLf & "Requires an integer value or option keyword." & vbLf)
            Loop
        End Function

        Private Delegate Function NumberReader(text As String, ByRef value As Double) As Boolean

        Private Function AskNumber(options As PromptNumericalOptions, reader As NumberReader, Optional isAngle As Boolean = False) As PromptDoubleResult
            Do
                Dim Line As String = Runner.ReadInput(options.PromptText())
                If Line Is Nothing Then Return New PromptDoubleResult(PromptStatus.Cancel, "", 0)
                Dim Text As String = Line.Trim()
                If Text.Length = 0 Then
                    If options.UseDefaultValue Then Return New PromptDoubleResult(PromptStatus.OK, "", DefaultOf(options))
                    If options.Keywords.Default <> "" Then Return New PromptDoubleResult(PromptStatus.Keyword, options.Keywords.Default, 0)
                    If options.AllowNone Then Return New PromptDoubleResult(PromptStatus.None, "", 0)
                    Continue Do
                End If
                Dim Value As Double
                If reader(Text, Value) Then
                    If Not options.AllowZero AndAlso Value = 0 Then
                        Runner.Write(vbLf & "Value must be nonzero." & vbLf)
                    ElseIf Not options.AllowNegative AndAlso Value < 0 AndAlso Not isAngle Then
                        Runner.Write(vbLf & "Value must be positive." & vbLf)
                    Else
                        Return New PromptDoubleResult(PromptStatus.OK, "", Value)
                    End If
                    Continue Do
                End If
                Dim Kw As String = options.Keywords.Match(Text)
                If Kw IsNot Nothing Then Return New PromptDoubleResult(PromptStatus.Keyword, Kw, 0)
                If options.AllowArbitraryInput Then Return New PromptDoubleResult(PromptStatus.Keyword, Text, 0)
                Runner.Write(vbLf & "Requires numeric value or option keyword." & vbLf)
            Loop
        End Function

        Private Shared Function DefaultOf(options As PromptNumericalOptions) As Double
            If TypeOf options Is PromptDoubleOptions Then Return CType(options, PromptDoubleOptions).DefaultValue
            If TypeOf options Is PromptDistanceOptions Then Return CType(options, PromptDistanceOptions).DefaultValue
            If TypeOf options Is PromptAngleOptions Then Return CType(options, PromptAngleOptions).DefaultValue
            Return 0
        End Function

        Public Function GetString(message As String) As PromptResult
            Return GetString(New PromptStringOptions(message))
        End Function

        ''' <summary>Text: the whole line when spaces are allowed, else up to the first space.</summary>
        Public Function GetString(options As PromptStringOptions) As PromptResult
            Dim Line As String = Runner.ReadInput(options.PromptText())
            If Line Is Nothing Then Return New PromptResult(PromptStatus.Cancel, "")
            If Not options.AllowSpaces Then
                Line = Line.TrimStart()
                Dim Cut As Integer = Line.IndexOf(" "c)
                If Cut >= 0 Then
                    Runner.PushBack(Line.Substring(Cut + 1))
                    Line = Line.Substring(0, Cut)
                End If
            End If
            If Line.Length = 0 AndAlso options.UseDefaultValue Then Return New PromptResult(PromptStatus.OK, options.DefaultValue)
            Return New PromptResult(PromptStatus.OK, Line)
        End Function

        Public Function GetKeywords(message As String, ParamArray globalKeywords As String()) As PromptResult
            Dim Options As New PromptKeywordOptions(message)
            For Each Kw As String In globalKeywords
                Options.Keywords.Add(Kw)
            Next
            Return GetKeywords(Options)
        End Function

        ''' <summary>One of the keywords (by name or abbreviation); Enter gives the default keyword.</summary>
        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Do
                Dim Line As String = Runner.ReadInput(options.PromptText())
                If Line Is Nothing Then Return New PromptResult(PromptStatus.Cancel, "")
                Dim Text As String = Line.Trim()
                If Text.Length = 0 Then
                    If options.Keywords.Default <> "" Then Return New PromptResult(PromptStatus.OK, options.Keywords.Default)
                    If options.AllowNone Then Return New PromptResult(PromptStatus.None, "")
                    Continue Do
                End If
                Dim Kw As String = options.Keywords.Match(Text)
                If Kw IsNot Nothing Then Return New PromptResult(PromptStatus.OK, Kw)
                If options.AllowArbitraryInput Then Return New PromptResult(PromptStatus.OK, Text)
                Runner.Write(vbLf & "Invalid option keyword." & vbLf)
            Loop
        End Function

#End Region

#Region "Entities"

        Public Function GetEntity(message As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(message))
        End Function

        ''' <summary>An entity named by its handle (hex), "last", or picked at a point x,y.</summary>
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim Line As String = Runner.ReadInput(options.PromptText())
                If Line Is Nothing Then Return New PromptEntityResult(PromptStatus.Cancel, "", ObjectId.Null, Point3d.Origin)
                Dim Text As String = Line.Trim()
                If Text.Length = 0 Then
                    If options.Keywords.Default <> "" Then Return New PromptEntityResult(PromptStatus.Keyword, options.Keywords.Default, ObjectId.Null, Point3d.Origin)
                    If options.AllowNone Then Return New PromptEntityResult(PromptStatus.None, "", ObjectId.Null, Point3d.Origin)
                    Continue Do
                End If
                Dim Kw As String = options.Keywords.Match(Text)
                If Kw IsNot Nothing Then Return New PromptEntityResult(PromptStatus.Keyword, Kw, ObjectId.Null, Point3d.Origin)
                Dim Picked As Point3d
                Dim Id As ObjectId = PickOne(Text, Picked)
                If Id.IsNull Then
                    Runner.Write(vbLf & "Nothing selected." & vbLf)
                    Continue Do
                End If
                If Not options.Accepts(EntityType(Id)) Then
                    Runner.Write(options.RejectMessage & vbLf)
                    Continue Do
                End If
                Return New PromptEntityResult(PromptStatus.OK, "", Id, Picked)
            Loop
        End Function

        Public Function GetNestedEntity(message As String) As PromptNestedEntityResult
            Return GetNestedEntity(New PromptNestedEntityOptions(message))
        End Function

        ''' <summary>
        ''' An entity, possibly inside a block: "handle" for a top-level one, or "reference>entity"
        ''' (handles) for one inside a block reference, whose transform the result carries.
        ''' </summary>
        Public Function GetNestedEntity(options As PromptNestedEntityOptions) As PromptNestedEntityResult
            Do
                Dim Line As String = Runner.ReadInput(options.PromptText())
                If Line Is Nothing Then Return New PromptNestedEntityResult(PromptStatus.Cancel, "", ObjectId.Null, Point3d.Origin, {}, Matrix3d.Identity)
                Dim Text As String = Line.Trim()
                If Text.Length = 0 Then
                    If options.Keywords.Default <> "" Then Return New PromptNestedEntityResult(PromptStatus.Keyword, options.Keywords.Default, ObjectId.Null, Point3d.Origin, {}, Matrix3d.Identity)
                    If options.AllowNone Then Return New PromptNestedEntityResult(PromptStatus.None, "", ObjectId.Null, Point3d.Origin, {}, Matrix3d.Identity)
                    Continue Do
                End If
                Dim Kw As String = options.Keywords.Match(Text)
                If Kw IsNot Nothing Then Return New PromptNestedEntityResult(PromptStatus.Keyword, Kw, ObjectId.Null, Point3d.Origin, {}, Matrix3d.Identity)
                Dim Parts As String() = Text.Split(">"c)
                Dim Picked As Point3d
                If Parts.Length = 1 Then
                    Dim Id As ObjectId = PickOne(Text, Picked)
                    If Id.IsNull Then
                        Runner.Write(vbLf & "Nothing selected." & vbLf)
                        Continue Do
                    End If
                    Return New PromptNestedEntityResult(PromptStatus.OK, "", Id, Picked, {}, Matrix3d.Identity)
                End If
                Dim Ids As New List(Of ObjectId)
                For Each Part As String In Parts
                    Dim PartId As ObjectId = HandleId(Part.Trim())
                    If PartId.IsNull Then Exit For
                    Ids.Add(PartId)
                Next
                If Ids.Count <> Parts.Length Then
                    Runner.Write(vbLf & "Nothing selected." & vbLf)
                    Continue Do
                End If
                ' Containers run from the innermost reference out; the transform maps the entity to the drawing.
                Dim Xform As Matrix3d = Matrix3d.Identity
                Using Tr As Transaction = Document.Database.TransactionManager.StartTransaction()
                    For I As Integer = 0 To Ids.Count - 2
                        Dim Ref As BlockReference = TryCast(Tr.GetObject(Ids(I), OpenMode.ForRead), BlockReference)
                        If Ref IsNot Nothing Then Xform = Xform * Ref.BlockTransform
                    Next
                    If TypeOf Tr.GetObject(Ids(Ids.Count - 1), OpenMode.ForRead) Is Entity Then Picked = Selection.PickPoint(Ids(Ids.Count - 1)).TransformBy(Xform)
                    Tr.Commit()
                End Using
                Dim Containers As ObjectId() = Ids.Take(Ids.Count - 1).Reverse().ToArray()
                Return New PromptNestedEntityResult(PromptStatus.OK, "", Ids(Ids.Count - 1), Picked, Containers, Xform)
            Loop
        End Function

        ''' <summary>The entity an answer names: a handle, "last", or the one nearest a point.</summary>
        Private Function PickOne(text As String, ByRef picked As Point3d) As ObjectId
            Dim Pt As Point3d
            If ParsePoint(text, Nothing, Pt) Then
                picked = Pt
                NotePoint(Pt)
                Return Selection.Nearest(Document.Database, Pt)
            End If
            Dim Id As ObjectId
            If String.Equals(text, "last", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(text, "l", StringComparison.OrdinalIgnoreCase) Then
                Id = Selection.LastEntity(Document.Database)
            Else
                Id = HandleId(text)
            End If
            ' Only what is drawn can be picked.
            If Id.IsNull OrElse Not GetType(Entity).IsAssignableFrom(EntityType(Id)) Then Return ObjectId.Null
            picked = Selection.PickPoint(Id)
            Return Id
        End Function

        ''' <summary>The id of a handle typed in hexadecimal; Null when the drawing holds none such.</summary>
        Friend Function HandleId(text As String) As ObjectId
            Dim Value As Long
            If Not Long.TryParse(text, NumberStyles.HexNumber, CultureInfo.InvariantCulture, Value) Then Return ObjectId.Null
            Dim Id As ObjectId = ObjectId.Null
            If Not Document.Database.TryGetObjectId(New Handle(Value), Id) Then Return ObjectId.Null
            If Id.IsErased Then Return ObjectId.Null
            Return Id
        End Function

        Private Function EntityType(id As ObjectId) As Type
            Using Tr As Transaction = Document.Database.TransactionManager.StartTransaction()
                Dim T As Type = Tr.GetObject(id, OpenMode.ForRead).GetType()
                Tr.Commit()
                Return T
            End Using
        End Function

#End Region

#Region "Selection"

        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), Nothing)
        End Function

        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), filter)
        End Function

        Public Function GetSelection(options As PromptSelectionOptions) As PromptSelectionResult
            Return GetSelection(options, Nothing)
        End Function

        ''' <summary>
        ''' The objects named on one line: handles, "all", "last", "previous", "w x,y x,y" (window),
        ''' "c x,y x,y" (crossing) or points (the entity nearest each), kept when the filter passes them.
        ''' A pick-first selection, when there is one, is taken without asking.
        ''' </summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            If Implied.Count > 0 Then
                Dim Pre As PromptSelectionResult = Result(Implied, filter)
                Implied.Clear()
                If Pre.Status = PromptStatus.OK Then Return Pre
            End If
            Dim Line As String = Runner.ReadInput(options.PromptText())
            If Line Is Nothing Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
            Dim Tokens As String() = Line.Split({" "c, vbTab, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            If Tokens.Length = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Dim Ids As New List(Of ObjectId)
            Dim Db As Database = Document.Database
            Dim I As Integer = 0
            While I < Tokens.Length
                Dim Tok As String = Tokens(I)
                Dim Pt As Point3d
                Select Case Tok.TrimStart("_"c, "."c).ToUpperInvariant()
                    Case "ALL"
                        Ids.AddRange(Selection.AllEntities(Db))
                    Case "L", "LAST"
                        Dim Last As ObjectId = Selection.LastEntity(Db)
                        If Not Last.IsNull Then Ids.Add(Last)
                    Case "P", "PREVIOUS"
                        If Previous IsNot Nothing Then Ids.AddRange(Previous.GetObjectIds())
                    Case "W", "C"
                        Dim A, B As Point3d
                        If I + 2 < Tokens.Length AndAlso ParsePoint(Tokens(I + 1), Nothing, A) AndAlso ParsePoint(Tokens(I + 2), Nothing, B) Then
                            Ids.AddRange(Selection.InWindow(Db, A, B, Tok.ToUpperInvariant() = "C"))
                            I += 2
                        End If
                    Case Else
                        If ParsePoint(Tok, Nothing, Pt) Then
                            Dim Near As ObjectId = Selection.Nearest(Db, Pt)
                            If Not Near.IsNull Then Ids.Add(Near)
                        Else
                            Dim Id As ObjectId = HandleId(Tok)
                            If Id.IsNull Then
                                Runner.Write("*Invalid selection* " & Tok & vbLf)
                            Else
                                Ids.Add(Id)
                            End If
                        End If
                End Select
                I += 1
            End While
                        Dim Res As PromptSelectionResult = Result(Ids, filter)
            Runner.Write(If(Res.Value Is Nothing, 0, Res.Value.Count).ToString() & " found" & vbLf)
            Return Res
        End Function

        Public Function SelectAll() As PromptSelectionResult
            Return SelectAll(Nothing)
        End Function

        ''' <summary>Every entity of the drawing's layouts that the filter passes.</summary>
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return Result(Selection.AllEntities(Document.Database), filter)
        End Function

        Public Function SelectCrossingWindow(pt1 As Point3d, pt2 As Point3d) As PromptSelectionResult
            Return SelectCrossingWindow(pt1, pt2, Nothing)
        End Function

        Public Function SelectCrossingWindow(pt1 As Point3d, pt2 As Point3d, filter As SelectionFilter) As PromptSelectionResult
            Return Result(Selection.InWindow(Document.Database, pt1, pt2, True), filter)
        End Function

        Public Function SelectWindowPolygon(polygon As Point3dCollection) As PromptSelectionResult
            Return SelectWindowPolygon(polygon, Nothing)
        End Function

        Public Function SelectWindowPolygon(polygon As Point3dCollection, filter As SelectionFilter) As PromptSelectionResult
            Return Result(Selection.InPolygon(Document.Database, polygon), filter)
        End Function

        Public Function SelectFence(fence As Point3dCollection) As PromptSelectionResult
            Return SelectFence(fence, Nothing)
        End Function

        ''' <summary>The entities the fence line crosses, each with the points where it crosses them.</summary>
        Public Function SelectFence(fence As Point3dCollection, filter As SelectionFilter) As PromptSelectionResult
            Dim Crossed As Dictionary(Of ObjectId, List(Of Point3d)) = Selection.Fence(Document.Database, fence)
            Dim Kept As List(Of ObjectId) = Selection.Filtered(Document.Database, Crossed.Keys, filter)
            If Kept.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Dim SetItems As New List(Of SelectedObject)
            For Each Id As ObjectId In Kept
                SetItems.Add(New FenceSelectedObject(Id, Crossed(Id).Select(Function(p) New PickPointDescriptor(p)).ToArray()))
            Next
            Previous = New SelectionSet(SetItems)
            Return New PromptSelectionResult(PromptStatus.OK, Previous)
        End Function

        ''' <summary>The pick-first selection (objects selected before the command).</summary>
        Public Function SelectImplied() As PromptSelectionResult
            Return Result(Implied, Nothing)
        End Function

        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            Implied = If(selectedObjects Is Nothing, New List(Of ObjectId), selectedObjects.ToList())
            Document.OnImpliedSelectionChanged()
        End Sub

        Public Sub SetImpliedSelection(selectionSet As SelectionSet)
            SetImpliedSelection(If(selectionSet Is Nothing, Nothing, selectionSet.GetObjectIds()))
        End Sub

        Private Function Result(ids As IEnumerable(Of ObjectId), filter As SelectionFilter) As PromptSelectionResult
            Dim Kept As List(Of ObjectId) = Selection.Filtered(Document.Database, ids, filter)
            If Kept.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Previous = New SelectionSet(Kept.Select(Function(id) New SelectedObject(id)).ToList())
            Return New PromptSelectionResult(PromptStatus.OK, Previous)
        End Function

#End Region

#Region "Jigs"

        ''' <summary>
        ''' Runs a jig: its sampler takes one answer from the input (as a click would give); on a
        ''' usable answer the jig updates its entity or draws once. The result carries the status.
        ''' </summary>
        Public Function Drag(jig As Jig) As PromptResult
            Dim Prompts As New JigPrompts(Me)
            Dim Status As SamplerStatus = jig.DoSampler(Prompts)
            Dim Last As PromptResult = Prompts.LastResult
            If Last Is Nothing Then Return New PromptResult(PromptStatus.Error, "")
            If Last.Status <> PromptStatus.OK Then Return New PromptResult(Last.Status, Last.StringResult)
            If Status = SamplerStatus.Cancel Then Return New PromptResult(PromptStatus.Cancel, "")
            ' The update runs for every sampler status except Cancel, NoChange included, whereas
            ' the host calls Update only after the sampler returns OK.
            jig.DoUpdate()
            Return New PromptResult(PromptStatus.OK, Last.StringResult)
        End Function

#End Region

#Region "Input parsing"

        ''' <summary>
        ''' Reads x,y[,z]; @dx,dy[,dz] and @dist&lt;angle are taken from the base point (or the last point).
        ''' </summary>
        Friend Function ParsePoint(text As String, basePoint As Point3d?, ByRef pt As Point3d) As Boolean
            Dim T As String = text.Trim()
            If T.Length = 0 Then Return False
            Dim Relative As Boolean = T.StartsWith("@")
            If Relative Then T = T.Substring(1)
            Dim From As Point3d = If(basePoint, CType(Application.GetSystemVariable("LASTPOINT"), Point3d))
            If Relative AndAlso T.Length = 0 Then
                pt = From
                Return True
            End If
            ' Only the relative form is polar here. The host also accepts an absolute dist<angle
            ' without @, which this code rejects because it falls through to the comma split and
            ' fails.
            If Relative AndAlso T.Contains("<") Then
                Dim Polar As String() = T.Split("<"c)
                Dim Dist, Ang As Double
                If Polar.Length <> 2 OrElse Not TryNumber(Polar(0), Dist) OrElse Not TryNumber(Polar(1), Ang) Then Return False
                Ang = Ang * Math.PI / 180.0
                pt = New Point3d(From.X + Dist * Math.Cos(Ang), From.Y + Dist * Math.Sin(Ang), From.Z)
                Return True
            End If
            Dim Parts As String() = T.Split(","c)
            If Parts.Length < 2 OrElse Parts.Length > 3 Then Return False
            Dim X, Y As Double, Z As Double = 0
            If Not TryNumber(Parts(0), X) OrElse Not TryNumber(Parts(1), Y) Then Return False
            If Parts.Length = 3 AndAlso Not TryNumber(Parts(2), Z) Then Return False
            If Relative Then
                pt = New Point3d(From.X + X, From.Y + Y, From.Z + Z)
            Else
                pt = New Point3d(X, Y, Z)
            End If
            Return True
        End Function

        Friend Shared Function TryNumber(text As String, ByRef value As Double) As Boolean
            Return Double.TryParse(text.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, value)
        End Function

        ''' <summary>A point was given: it becomes LASTPOINT and the cursor is there (PointMonitor).</summary>
        Friend Sub NotePoint(pt As Point3d)
            Application.SetSystemVariable("LASTPOINT", pt)
            Dim Handlers As PointMonitorEventHandler = PointMonitorEvent
            If Handlers Is Nothing Then Return
            Dim Under As New List(Of FullSubentityPath)
            Dim Near As ObjectId = Selection.Nearest(Document.Database, pt)
            If Not Near.IsNull Then Under.Add(New FullSubentityPath(New ObjectId() {Near}, New SubentityId(SubentityType.Null, IntPtr.Zero)))
            Handlers.Invoke(Me, New PointMonitorEventArgs(New InputPointContext(pt, Under.ToArray())))
        End Sub

#End Region

    End Class

End Namespace
