' Host stand-in: Autodesk.AutoCAD.EditorInput jigs - an entity or drawing dragged with the cursor.
' Here each answer typed is one click: the sampler takes it, the jig updates or draws once.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CadHost

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum SamplerStatus
        OK = 0
        NoChange = 1
        Cancel = 2
    End Enum

    <Flags()> Public Enum UserInputControls
        Accept3dCoordinates = 128
        AcceptMouseUpAsPoint = 256
        AcceptOtherInputString = 2048
        AnyBlankTerminatesInput = 1024
        DoNotEchoCancelForCtrlC = 4
        DoNotUpdateLastPoint = 8
        GovernedByOrthoMode = 1
        GovernedByUCSDetect = 4096
        InitialBlankTerminatesInput = 512
        NoDwgLimitsChecking = 16
        NoNegativeResponseAccepted = 64
        NoZDirectionOrtho = 8192
        NoZeroResponseAccepted = 32
        NullResponseAccepted = 2
        UseBasePointElevation = 16384
    End Enum

    Public MustInherit Class JigPromptOptions
        Protected Sub New(message As String)
            Me.Message = message
        End Sub
        Public Property Message As String
        Public ReadOnly Property Keywords As New KeywordCollection()
        Public Property UserInputControls As UserInputControls
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean

        Friend Function PromptText() As String
            Dim Text As String = If(Message, "")
            If Keywords.Count = 0 OrElse (Text.Contains("[") AndAlso Text.Contains("]")) Then Return If(Text.EndsWith(" "), Text, Text & " ")
            Text = Text.TrimEnd()
            If Text.EndsWith(":") Then Text = Text.Substring(0, Text.Length - 1).TrimEnd()
            Return Text & " " & Keywords.DisplayList() & ": "
        End Function
    End Class

    Public Class JigPromptPointOptions
        Inherits JigPromptOptions
        Public Sub New()
            MyBase.New("")
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class JigPromptDistanceOptions
        Inherits JigPromptOptions
        Public Sub New()
            MyBase.New("")
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>The input a jig's sampler asks for: each call takes the next answer.</summary>
    Public NotInheritable Class JigPrompts
        Private ReadOnly Ed As Editor
        Friend Sub New(ed As Editor)
            Me.Ed = ed
        End Sub

        ''' <summary>The answer the sampler got last.</summary>
        Friend Property LastResult As PromptResult

        Public Function AcquirePoint(options As JigPromptPointOptions) As PromptPointResult
            Dim Result As PromptPointResult = AskPoint(options)
            LastResult = Result
            Return Result
        End Function

        ''' <summary>A distance: a number, or a point measured from the base point.</summary>
        Public Function AcquireDistance(options As JigPromptDistanceOptions) As PromptDoubleResult
            Do
                Dim Line As String = Runner.ReadInput(options.PromptText())
                If Line Is Nothing Then Return Keep(New PromptDoubleResult(PromptStatus.Cancel, "", 0))
                Dim Text As String = Line.Trim()
                If Text.Length = 0 Then
                    If (options.UserInputControls And UserInputControls.NullResponseAccepted) <> 0 Then Return Keep(New PromptDoubleResult(PromptStatus.None, "", 0))
                    Continue Do
                End If
                Dim Value As Double
                Dim Pt As Point3d
                If Editor.TryNumber(Text, Value) Then
                ElseIf Ed.ParsePoint(Text, If(options.UseBasePoint, options.BasePoint, CType(Nothing, Point3d?)), Pt) Then
                    Value = If(options.UseBasePoint, options.BasePoint.DistanceTo(Pt), 0)
                Else
                    Dim Kw As String = options.Keywords.Match(Text)
                    If Kw IsNot Nothing Then Return Keep(New PromptDoubleResult(PromptStatus.Keyword, Kw, 0))
                    Runner.Write(vbLf & "Requires numeric distance or a point." & vbLf)
                    Continue Do
                End If
                If (options.UserInputControls And UserInputControls.NoZeroResponseAccepted) <> 0 AndAlso Value = 0 Then
                    Runner.Write(vbLf & "Value must be nonzero." & vbLf)
                    Continue Do
                End If
                If (options.UserInputControls And UserInputControls.NoNegativeResponseAccepted) <> 0 AndAlso Value < 0 Then
                    Runner.Write(vbLf & "Value must be positive." & vbLf)
                    Continue Do
                End If
                Return Keep(New PromptDoubleResult(PromptStatus.OK, "", Value))
            Loop
        End Function

        Private Function Keep(Of T As PromptResult)(result As T) As T
            LastResult = result
            Return result
        End Function

        Private Function AskPoint(options As JigPromptOptions) As PromptPointResult
            Do
                Dim Line As String = Runner.ReadInput(options.PromptText())
                If Line Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel, "", Point3d.Origin)
                Dim Text As String = Line.Trim()
                If Text.Length = 0 Then
                    If (options.UserInputControls And UserInputControls.NullResponseAccepted) <> 0 Then Return New PromptPointResult(PromptStatus.None, "", Point3d.Origin)
                    Continue Do
                End If
                Dim Pt As Point3d
                If Ed.ParsePoint(Text, If(options.UseBasePoint, options.BasePoint, CType(Nothing, Point3d?)), Pt) Then
                    Ed.NotePoint(Pt)
                    Return New PromptPointResult(PromptStatus.OK, "", Pt)
                End If
                Dim Kw As String = options.Keywords.Match(Text)
                If Kw IsNot Nothing Then Return New PromptPointResult(PromptStatus.Keyword, Kw, CType(Application.GetSystemVariable("LASTPOINT"), Point3d))
                If (options.UserInputControls And UserInputControls.AcceptOtherInputString) <> 0 Then Return New PromptPointResult(PromptStatus.Keyword, Text, Point3d.Origin)
                Runner.Write(vbLf & "Point or option keyword required." & vbLf)
            Loop
        End Function
    End Class

    ''' <summary>A drag: the sampler reads the input, then the jig shows its result.</summary>
    Public MustInherit Class Jig
        Protected MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus

        Friend Function DoSampler(prompts As JigPrompts) As SamplerStatus
            Return Sampler(prompts)
        End Function

        Friend MustOverride Sub DoUpdate()
    End Class

    ''' <summary>A jig that changes one entity (which the caller adds to the drawing afterwards).</summary>
    Public MustInherit Class EntityJig
        Inherits Jig
        Protected Sub New(entity As Entity)
            Me.Entity = entity
        End Sub
        Protected ReadOnly Property Entity As Entity
        Protected MustOverride Function Update() As Boolean
        Friend Overrides Sub DoUpdate()
            Update()
        End Sub
    End Class

    ''' <summary>A jig that draws what it likes; the stand-in's drawing goes nowhere.</summary>
    Public MustInherit Class DrawJig
        Inherits Jig
        Protected MustOverride Function WorldDraw(draw As GraphicsInterface.WorldDraw) As Boolean
        Friend Overrides Sub DoUpdate()
            ' The Boolean that WorldDraw returns is ignored and every update draws into a fresh
            ' WorldDraw, so nothing drawn is shown; the host calls WorldDraw again each time the
            ' drag display is refreshed.
            WorldDraw(New GraphicsInterface.WorldDraw())
        End Sub
    End Class

End Namespace
