' Host stand-in: the runner. It loads the plug-in, starts its IExtensionApplication and runs the
' commands typed at "Command:", as the CAD host does. The editor's prompts read their answers from
' the lines that follow; "(name args ...)" calls a LispFunction; LIST shows entities so a run can be checked.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace CadHost

    Public Module Runner

        ''' <summary>Where the editor's prompts read their answers: the lines after the command.</summary>
        Public Property Input As TextReader = Console.In

        Private ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Transparent As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly LispFunctions As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Instances As New Dictionary(Of Type, Object)
        Private ReadOnly Loaded As New HashSet(Of Assembly)
        ' Answers already typed but not yet read (the rest of a command line, text sent to execute).
        Private ReadOnly Pending As New LinkedList(Of String)
        ' Text sent with SendStringToExecute: it runs once the current command ends.
        Private ReadOnly Queued As New List(Of String)

        ''' <summary>The command running now ("" at the Command: prompt).</summary>
        Public ReadOnly Property CurrentCommand As String = ""

        <STAThread()>
        Public Function Main(args As String()) As Integer
            ' The host is no managed program: the plug-in runs where there is no entry assembly, so
            ' that My.Application.Info describes the plug-in (its DLL and folder), as in the host.
            If Assembly.GetEntryAssembly() IsNot Nothing Then
                Dim Domain As AppDomain = AppDomain.CreateDomain("CadHost", Nothing, AppDomain.CurrentDomain.SetupInformation)
                Domain.SetData("args", args)
                Domain.DoCallBack(Sub() AppDomain.CurrentDomain.SetData("exit", Main(CType(AppDomain.CurrentDomain.GetData("args"), String()))))
                Dim ExitCode As Integer = CInt(Domain.GetData("exit"))
                ' Unloading the domain writes out the settings it changed (Mono's registry), as an exit does.
                AppDomain.Unload(Domain)
                Return ExitCode
            End If
            If args.Length < 1 Then
                Console.Error.WriteLine("usage: CadHost.exe <plug-in dll> [more plug-in dlls]")
                Return 2
            End If
            For Each Arg As String In args
                Try
                    Load(Assembly.LoadFrom(Path.GetFullPath(Arg)))
                Catch ex As System.Exception
                    Dim Inner As System.Exception = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException, ex)
                    Write("; error loading " & Arg & ": " & Inner.Message & vbLf)
                End Try
            Next
            Do
                Dim Line As String = ReadInput("Command: ", False)
                If Line Is Nothing Then Exit Do
                Line = Line.Trim()
                If Line.Length = 0 Then Continue Do
                If Line.ToUpperInvariant() = "QUIT" OrElse Line.ToUpperInvariant() = "EXIT" Then Exit Do
                Execute(Line)
            Loop
            ' The host ends: the plug-in's extension applications are told.
            For Each App As IExtensionApplication In Instances.Values.OfType(Of IExtensionApplication)()
                App.Terminate()
            Next
            Return 0
        End Function

        ''' <summary>Registers the plug-in's commands and starts its extension application (once per assembly).</summary>
        Public Sub Load(plugin As Assembly)
            ' An assembly loads once; loading it again does nothing, as in the host.
            If Not Loaded.Add(plugin) Then Return
            ' As the host does, what the plug-in references is found beside it.
            Dim PluginDir As String = Path.GetDirectoryName(plugin.Location)
            AddHandler AppDomain.CurrentDomain.AssemblyResolve,
                Function(sender As Object, e As ResolveEventArgs) As Assembly
                    Dim Candidate As String = Path.Combine(PluginDir, New AssemblyName(e.Name).Name & ".dll")
                    Return If(File.Exists(Candidate), Assembly.LoadFrom(Candidate), Nothing)
                End Function
            Dim Types As Type()
            Try
                Types = plugin.GetTypes()
            Catch ex As ReflectionTypeLoadException
                Types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
            For Each T As Type In Types
                For Each M As MethodInfo In T.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    For Each A As CommandMethodAttribute In M.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                        Commands(A.GlobalName) = M
                        If (A.Flags And CommandFlags.Transparent) <> 0 Then Transparent.Add(A.GlobalName)
                    Next
                    For Each A As LispFunctionAttribute In M.GetCustomAttributes(GetType(LispFunctionAttribute), False)
                        LispFunctions(A.GlobalName) = M
                    Next
                Next
            Next
            ' The host's user folders are there before the plug-in starts: its plotter configurations
            ' and page setups under the roamable root.
            Directory.CreateDirectory(Path.Combine(CStr(Application.GetSystemVariable("ROAMABLEROOTPREFIX")), "Plotters", "PMP Files"))
            ' The drawing is open before the plug-in starts.
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            For Each T As Type In Types
                If T.IsClass AndAlso Not T.IsAbstract AndAlso GetType(IExtensionApplication).IsAssignableFrom(T) Then
                    Dim App As IExtensionApplication = CType(Activator.CreateInstance(T), IExtensionApplication)
                    Instances(T) = App
                    App.Initialize()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Runs a command line: a Lisp call in parentheses, or a command name whose answers may follow
        ''' on the same line (a space ends an answer, as at the host's command line). Text the command
        ''' sends to execute runs after it.
        ''' </summary>
        Public Sub Execute(line As String)
            RunLine(line)
            While Queued.Count > 0
                For Each Sent As String In Queued.AsEnumerable().Reverse()
                    Pending.AddFirst(Sent)
                Next
                Queued.Clear()
                While Pending.Count > 0
                    Dim Next1 As String = Pending.First.Value
                    Pending.RemoveFirst()
                    Write(If(AtLineStart, "", vbLf) & "Command: " & Next1 & vbLf)
                    If Next1.Trim().Length > 0 Then RunLine(Next1.Trim())
                End While
            End While
        End Sub

        Private Sub RunLine(line As String)
            line = line.Trim()
            ' With no drawing open the host takes only NEW (and QUIT).
            If Application.DocumentManager.MdiActiveDocument Is Nothing AndAlso Not String.Equals(line.TrimStart("_"c, "."c), "NEW", StringComparison.OrdinalIgnoreCase) Then
                Write("No drawing is open: NEW opens one." & vbLf)
                Return
            End If
            If line.StartsWith("(") Then
                RunLisp(line)
                Return
            End If
            Dim Words As String() = line.Split({" "c}, StringSplitOptions.None)
            Dim Name As String = Words(0)
            For I As Integer = Words.Length - 1 To 1 Step -1
                Pending.AddFirst(Words(I))
            Next
            RunCommand(Name)
        End Sub

        Private Sub RunCommand(typed As String)
            Dim Name As String = typed.TrimStart("_"c, "."c)
            Dim Method As MethodInfo = Nothing
            Dim Host As Action = HostCommands.Lookup(Name)
            If Commands.TryGetValue(Name, Method) Then
                RunGuarded(Name, Sub() Method.Invoke(Target(Method), Nothing))
            ElseIf Host IsNot Nothing Then
                RunGuarded(Name, Host)
            ElseIf String.Equals(Name, "LIST", StringComparison.OrdinalIgnoreCase) Then
                RunGuarded("LIST", AddressOf ListEntities)
            ElseIf String.Equals(Name, "NEW", StringComparison.OrdinalIgnoreCase) Then
                NewDrawing()
            ElseIf String.Equals(Name, "CLOSE", StringComparison.OrdinalIgnoreCase) Then
                Application.DocumentManager.CloseActive()
            Else
                Write("Unknown command """ & Name.ToUpperInvariant() & """.  Press F1 for help." & vbLf)
            End If
        End Sub

        ''' <summary>Runs a command at once with the answers given (Editor.Command); answers it leaves are dropped.</summary>
        Friend Sub RunNow(name As String, answers As IList(Of String))
            Dim Before As Integer = Pending.Count
            For I As Integer = answers.Count - 1 To 0 Step -1
                Pending.AddFirst(answers(I))
            Next
            RunCommand(name)
            While Pending.Count > Before
                Pending.RemoveFirst()
            End While
        End Sub

        ' Runs a command between its start and end events; an error ends it as the host reports one.
        Private Function RunGuarded(name As String, body As Action, Optional isCommand As Boolean = True) As Boolean
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim Outer As String = _CurrentCommand
            _CurrentCommand = If(isCommand, name.ToUpperInvariant(), "")
            If isCommand Then Doc.OnCommandWillStart(_CurrentCommand)
            Try
                body()
                If isCommand Then Doc.OnCommandEnded(_CurrentCommand)
                Return True
            Catch ex As System.Exception
                Dim Inner As System.Exception = ex
                While TypeOf Inner Is TargetInvocationException AndAlso Inner.InnerException IsNot Nothing
                    Inner = Inner.InnerException
                End While
                Write("; error: " & Inner.GetType().Name & ": " & Inner.Message & vbLf)
            Finally
                _CurrentCommand = Outer
            End Try
            Return False
        End Function

        Private Function Target(method As MethodInfo) As Object
            If method.IsStatic Then Return Nothing
            Dim Instance As Object = Nothing
            If Not Instances.TryGetValue(method.DeclaringType, Instance) Then
                Instance = Activator.CreateInstance(method.DeclaringType)
                Instances(method.DeclaringType) = Instance
            End If
            Return Instance
        End Function

#Region "Input and output"

        ''' <summary>
        ''' Shows a prompt and takes the next answer: a line already typed, else the next input line.
        ''' Nothing means Escape (a "*cancel*" line, or the end of the input).
        ''' </summary>
        Friend Function ReadInput(prompt As String, Optional inCommand As Boolean = True) As String
            ' The command prompt starts on a line of its own.
            If Not inCommand AndAlso Not AtLineStart Then Write(vbLf)
            Write(prompt)
            Dim Line As String
            Dim Typed As Boolean = False
            If Pending.Count > 0 Then
                Line = Pending.First.Value
                Pending.RemoveFirst()
            Else
                Line = Input.ReadLine()
                Typed = Input Is Console.In AndAlso Not Console.IsInputRedirected
            End If
            If Line Is Nothing Then
                Write(If(inCommand, "*Cancel*", "") & vbLf)
                Return Nothing
            End If
            ' Typed at a terminal the answer is on screen already; read from elsewhere it is echoed.
            If Not Typed Then Console.WriteLine(Line)
            AtLineStart = True
            If String.Equals(Line.Trim(), "*cancel*", StringComparison.OrdinalIgnoreCase) Then
                Write("*Cancel*" & vbLf)
                ' At the command prompt Escape cancels nothing: the prompt comes again.
                Return If(inCommand, Nothing, "")
            End If
            ' 'NAME at a prompt runs a transparent command; what it sends to the command line
            ' answers the prompt, which is asked again.
            If inCommand AndAlso Line.Trim().StartsWith("'") AndAlso Transparent.Contains(Line.Trim().Substring(1)) Then
                RunTransparent(Line.Trim().Substring(1))
                Return ReadInput(prompt, inCommand)
            End If
            Return Line
        End Function

        Private Sub RunTransparent(name As String)
            Dim Method As MethodInfo = Commands(name)
            Dim Outer As String = _CurrentCommand
            _CurrentCommand = Outer & "'" & name.ToUpperInvariant()
            Try
                Method.Invoke(Target(Method), Nothing)
            Catch ex As System.Exception
                Dim Inner As System.Exception = ex
                While TypeOf Inner Is TargetInvocationException AndAlso Inner.InnerException IsNot Nothing
                    Inner = Inner.InnerException
                End While
                Write("; error: " & Inner.GetType().Name & ": " & Inner.Message & vbLf)
            Finally
                _CurrentCommand = Outer
            End Try
            For Each Sent As String In Queued.AsEnumerable().Reverse()
                Pending.AddFirst(Sent)
            Next
            Queued.Clear()
        End Sub

        ''' <summary>Puts the rest of an answer back, to be read by the next prompt.</summary>
        Friend Sub PushBack(text As String)
            Pending.AddFirst(text)
        End Sub

        ''' <summary>Text sent to the command line: each line runs after the current command.</summary>
        Friend Sub Queue(text As String)
            Dim Lines As String() = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
            ' A trailing line break ends the last line; it adds no empty answer.
            Dim Count As Integer = If(Lines.Length > 1 AndAlso Lines(Lines.Length - 1).Length = 0, Lines.Length - 1, Lines.Length)
            For I As Integer = 0 To Count - 1
                Queued.Add(Lines(I))
            Next
        End Sub

        ''' <summary>Writes to the command line (standard output); CR, LF and CRLF each start a new line.</summary>
        Friend Sub Write(text As String)
            If String.IsNullOrEmpty(text) Then Return
            Dim Lines As String = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
            Console.Write(Lines.Replace(vbLf, Environment.NewLine))
            Console.Out.Flush()
            AtLineStart = Lines.EndsWith(vbLf)
        End Sub

        ' Whether the command line's output ends with a line break.
        Private AtLineStart As Boolean = True

        Friend Function FormatNumber(value As Double) As String
            Return value.ToString("0.####", CultureInfo.InvariantCulture)
        End Function

#End Region

#Region "Lisp"

        ' (name args ...): the arguments become a ResultBuffer of TypedValues as the host passes them.
        Private Sub RunLisp(line As String)
            Dim Pos As Integer = 0
            Dim Expr As Object
            Try
                Expr = ReadExpr(line, Pos)
            Catch ex As FormatException
                Write("; error: malformed list on input" & vbLf)
                Return
            End Try
            Dim Items As List(Of Object) = TryCast(Expr, List(Of Object))
            If Items Is Nothing OrElse Items.Count = 0 OrElse Not TypeOf Items(0) Is LispSymbol Then
                Write("; error: bad function: " & line & vbLf)
                Return
            End If
            Dim Name As String = CType(Items(0), LispSymbol).Name
            Dim Method As MethodInfo = Nothing
            If Not LispFunctions.TryGetValue(Name, Method) Then
                Write("; error: no function definition: " & Name.ToUpperInvariant() & vbLf)
                Return
            End If
            Dim Args As New ResultBuffer()
            For I As Integer = 1 To Items.Count - 1
                AddArgument(Args, Items(I))
            Next
            Dim Returned As Object = Nothing
            If RunGuarded(Name, Sub() Returned = Method.Invoke(Target(Method), If(Method.GetParameters().Length = 0, Nothing, New Object() {Args})), isCommand:=False) Then
                Write(LispText(Returned) & vbLf)
            End If
        End Sub

        Private Class LispSymbol
            Public Name As String
        End Class

        Private Function ReadExpr(text As String, ByRef pos As Integer) As Object
            SkipBlanks(text, pos)
            If pos >= text.Length Then Throw New FormatException()
            Dim C As Char = text(pos)
            If C = "'"c Then
                pos += 1
                Return New List(Of Object) From {New LispSymbol With {.Name = "quote"}, ReadExpr(text, pos)}
            End If
            If C = "("c Then
                pos += 1
                Dim Items As New List(Of Object)
                Do
                    SkipBlanks(text, pos)
                    If pos >= text.Length Then Throw New FormatException()
                    If text(pos) = ")"c Then
                        pos += 1
                        Return Items
                    End If
                    Items.Add(ReadExpr(text, pos))
                Loop
            End If
            If C = """"c Then
                Dim Sb As New StringBuilder()
                pos += 1
                While pos < text.Length AndAlso text(pos) <> """"c
                    If text(pos) = "\"c AndAlso pos + 1 < text.Length Then
                        pos += 1
                        Select Case text(pos)
                            Case "n"c : Sb.Append(vbLf)
                            Case "t"c : Sb.Append(vbTab)
                            Case "r"c : Sb.Append(vbCr)
                            Case Else : Sb.Append(text(pos))
                        End Select
                    Else
                        Sb.Append(text(pos))
                    End If
                    pos += 1
                End While
                If pos >= text.Length Then Throw New FormatException()
                pos += 1
                Return Sb.ToString()
            End If
            Dim Start As Integer = pos
            While pos < text.Length AndAlso Not Char.IsWhiteSpace(text(pos)) AndAlso text(pos) <> "("c AndAlso text(pos) <> ")"c
                pos += 1
            End While
            Dim Atom As String = text.Substring(Start, pos - Start)
            Dim Whole As Integer
            If Integer.TryParse(Atom, NumberStyles.Integer, CultureInfo.InvariantCulture, Whole) Then Return Whole
            Dim Real As Double
            If Double.TryParse(Atom, NumberStyles.Float, CultureInfo.InvariantCulture, Real) Then Return Real
            Return New LispSymbol With {.Name = Atom}
        End Function

        Private Sub SkipBlanks(text As String, ByRef pos As Integer)
            While pos < text.Length AndAlso Char.IsWhiteSpace(text(pos))
                pos += 1
            End While
        End Sub

        ' An argument as the host hands it on: text, numbers, a point for a list of two or three
        ' numbers, a list between ListBegin and ListEnd, nil, T; (handent "h") gives the entity's id.
        Private Sub AddArgument(args As ResultBuffer, value As Object)
            If TypeOf value Is String Then
                args.Add(New TypedValue(LispDataType.Text, value))
            ElseIf TypeOf value Is Integer Then
                args.Add(New TypedValue(LispDataType.Int32, value))
            ElseIf TypeOf value Is Double Then
                args.Add(New TypedValue(LispDataType.Double, value))
            ElseIf TypeOf value Is LispSymbol Then
                Select Case CType(value, LispSymbol).Name.ToUpperInvariant()
                    Case "NIL" : args.Add(New TypedValue(LispDataType.Nil))
                    Case "T" : args.Add(New TypedValue(LispDataType.T_atom))
                    Case Else : args.Add(New TypedValue(LispDataType.Nil))
                End Select
            Else
                Dim Items As List(Of Object) = CType(value, List(Of Object))
                If Items.Count > 0 AndAlso TypeOf Items(0) Is LispSymbol Then
                    Select Case CType(Items(0), LispSymbol).Name.ToLowerInvariant()
                        Case "quote"
                            If Items.Count > 1 Then AddArgument(args, Items(1))
                            Return
                        Case "list"
                            Items = Items.Skip(1).ToList()
                        Case "handent"
                            Dim Id As ObjectId = Application.DocumentManager.MdiActiveDocument.Editor.HandleId(CStr(Items(1)))
                            args.Add(If(Id.IsNull, New TypedValue(LispDataType.Nil), New TypedValue(LispDataType.ObjectId, Id)))
                            Return
                    End Select
                End If
                If Items.Count = 0 Then
                    args.Add(New TypedValue(LispDataType.Nil))
                ElseIf (Items.Count = 2 OrElse Items.Count = 3) AndAlso Items.All(Function(v) TypeOf v Is Integer OrElse TypeOf v Is Double) Then
                    Dim N As Double() = Items.Select(Function(v) Convert.ToDouble(v, CultureInfo.InvariantCulture)).ToArray()
                    args.Add(New TypedValue(LispDataType.Point3d, New Point3d(N(0), N(1), If(N.Length = 3, N(2), 0))))
                Else
                    args.Add(New TypedValue(LispDataType.ListBegin))
                    For Each Item As Object In Items
                        AddArgument(args, Item)
                    Next
                    args.Add(New TypedValue(LispDataType.ListEnd))
                End If
            End If
        End Sub

        ' What the function returned, written as Lisp shows it.
        Private Function LispText(value As Object) As String
            If value Is Nothing Then Return "nil"
            If TypeOf value Is ResultBuffer Then
                Dim Parts As New List(Of String)
                For Each Tv As TypedValue In CType(value, ResultBuffer)
                    Select Case Tv.TypeCode
                        Case LispDataType.T_atom : Parts.Add("T")
                        Case LispDataType.Nil : Parts.Add("nil")
                        Case LispDataType.ListBegin : Parts.Add("(")
                        Case LispDataType.ListEnd : Parts.Add(")")
                        Case Else : Parts.Add(LispText(Tv.Value))
                    End Select
                Next
                If Parts.Count = 0 Then Return "nil"
                Dim Joined As String = String.Join(" ", Parts).Replace("( ", "(").Replace(" )", ")")
                Return If(Parts.Count = 1, Joined, If(Joined.StartsWith("("), Joined, "(" & Joined & ")"))
            End If
            If TypeOf value Is String Then Return """" & CStr(value) & """"
            If TypeOf value Is Boolean Then Return If(CBool(value), "T", "nil")
            If TypeOf value Is Double Then Return CDbl(value).ToString("0.0#####", CultureInfo.InvariantCulture)
            If TypeOf value Is Point3d Then
                Dim P As Point3d = CType(value, Point3d)
                Return "(" & FormatNumber(P.X) & " " & FormatNumber(P.Y) & " " & FormatNumber(P.Z) & ")"
            End If
            If TypeOf value Is ObjectId Then Return "<Entity name: " & CType(value, ObjectId).Handle.ToString() & ">"
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

#End Region

        ''' <summary>Starts a new, empty drawing and makes it the current one (as the host's NEW does).</summary>
        Public Function NewDrawing() As Document
            Return Application.DocumentManager.AddNew()
        End Function

#Region "LIST"

        ''' <summary>The host's LIST: each selected entity's handle, type, layer and geometry.</summary>
        Private Sub ListEntities()
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim Res As PromptSelectionResult = Doc.Editor.GetSelection()
            If Res.Status <> PromptStatus.OK Then Return
            Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
                For Each Id As ObjectId In Res.Value.GetObjectIds()
                    Dim Ent As Entity = TryCast(Tr.GetObject(Id, OpenMode.ForRead), Entity)
                    If Ent Is Nothing Then Continue For
                    Write(Describe(Ent) & vbLf)
                Next
                Tr.Commit()
            End Using
        End Sub

        ''' <summary>One entity on one line: handle, DXF type, layer, then its geometry and xdata applications.</summary>
        Public Function Describe(ent As Entity) As String
            Dim Sb As New StringBuilder()
            Sb.Append(ent.Handle.ToString()).Append(" ").Append(ent.ObjectId.ObjectClass.DxfName).Append(" layer=").Append(ent.Layer)
            Dim Props As String() = {"Position", "StartPoint", "EndPoint", "Center", "Radius", "StartAngle", "EndAngle",
                                     "Name", "TextString", "Contents", "Height", "Rotation", "Closed", "Elevation", "Length", "Area"}
            For Each PropName As String In Props
                Dim Prop As PropertyInfo = ent.GetType().GetProperty(PropName, BindingFlags.Public Or BindingFlags.Instance)
                If Prop Is Nothing OrElse Prop.GetIndexParameters().Length > 0 Then Continue For
                Try
                    Dim Value As Object = Prop.GetValue(ent, Nothing)
                    If PropName = "Area" AndAlso TypeOf ent Is Curve AndAlso Not CType(ent, Curve).Closed Then Continue For
                    Sb.Append(" ").Append(PropName).Append("=").Append(ValueText(Value))
                Catch ex As System.Exception
                End Try
            Next
            Dim Pl As Polyline = TryCast(ent, Polyline)
            If Pl IsNot Nothing Then
                Sb.Append(" Vertices=")
                For I As Integer = 0 To Pl.NumberOfVertices - 1
                    Sb.Append(If(I = 0, "", ";")).Append(ValueText(Pl.GetPoint2dAt(I)))
                    Dim Bulge As Double = Pl.GetBulgeAt(I)
                    If Bulge <> 0 Then Sb.Append("b").Append(FormatNumber(Bulge))
                Next
            End If
            Dim Xd As ResultBuffer = ent.XData
            If Xd IsNot Nothing Then
                Dim Apps As New List(Of String)
                For Each Tv As TypedValue In Xd
                    If Tv.TypeCode = 1001 Then Apps.Add(CStr(Tv.Value))
                Next
                If Apps.Count > 0 Then Sb.Append(" xdata=").Append(String.Join(",", Apps))
            End If
            Return Sb.ToString()
        End Function

        Private Function ValueText(value As Object) As String
            If TypeOf value Is Point3d Then
                Dim P As Point3d = CType(value, Point3d)
                Return FormatNumber(P.X) & "," & FormatNumber(P.Y) & "," & FormatNumber(P.Z)
            End If
            If TypeOf value Is Point2d Then
                Dim P As Point2d = CType(value, Point2d)
                Return FormatNumber(P.X) & "," & FormatNumber(P.Y)
            End If
            If TypeOf value Is Double Then Return FormatNumber(CDbl(value))
            If TypeOf value Is String Then Return """" & CStr(value) & """"
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

#End Region

    End Module

End Namespace
