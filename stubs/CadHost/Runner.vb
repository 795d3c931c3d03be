' Host stand-in: the runner. It loads the plug-in, starts its IExtensionApplication and runs the
' commands typed at "Command:", as the CAD host does.
Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.Runtime

Namespace CadHost

    Public Module Runner

        ''' <summary>Where the editor's prompts read their answers: the lines after the command.</summary>
        Public Property Input As TextReader = Console.In

        Private ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly LispFunctions As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Instances As New Dictionary(Of Type, Object)

        Public Function Main(args As String()) As Integer
            If args.Length < 1 Then
                Console.Error.WriteLine("usage: CadHost.exe <plug-in dll>")
                Return 2
            End If
            Load(Assembly.LoadFrom(Path.GetFullPath(args(0))))
            Do
                Console.Write("Command: ")
                Dim Line As String = Input.ReadLine()
                If Line Is Nothing Then Exit Do
                Console.WriteLine(Line)
                Line = Line.Trim()
                If Line.Length = 0 Then Continue Do
                If Line.ToUpperInvariant() = "QUIT" OrElse Line.ToUpperInvariant() = "EXIT" Then Exit Do
                Execute(Line)
            Loop
            Return 0
        End Function

        ''' <summary>Registers the plug-in's commands and starts its extension application.</summary>
        Public Sub Load(plugin As Assembly)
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
                    Next
                    For Each A As LispFunctionAttribute In M.GetCustomAttributes(GetType(LispFunctionAttribute), False)
                        LispFunctions(A.GlobalName) = M
                    Next
                Next
            Next
            For Each T As Type In Types
                If T.IsClass AndAlso Not T.IsAbstract AndAlso GetType(IExtensionApplication).IsAssignableFrom(T) Then
                    Dim App As IExtensionApplication = CType(Activator.CreateInstance(T), IExtensionApplication)
                    Instances(T) = App
                    App.Initialize()
                End If
            Next
        End Sub

        ''' <summary>Runs a command line: a command name, or a Lisp call in parentheses.</summary>
        Public Sub Execute(line As String)
            If line.StartsWith("(") Then
                Dim Name As String = line.Trim("("c, ")"c).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()
                If Name Is Nothing OrElse Not LispFunctions.ContainsKey(Name) Then
                    Console.WriteLine("; error: no function definition: " & If(Name, "").ToUpperInvariant())
                    Return
                End If
                Console.WriteLine("; error: Lisp arguments are not read yet")
                Return
            End If
            Dim Method As MethodInfo = Nothing
            If Not Commands.TryGetValue(line, Method) Then
                Console.WriteLine("Unknown command """ & line.ToUpperInvariant() & """.  Press F1 for help.")
                Return
            End If
            Try
                Method.Invoke(Target(Method), Nothing)
            Catch ex As TargetInvocationException
                Console.WriteLine("; error: " & ex.InnerException.Message)
            End Try
        End Sub

        Private Function Target(method As MethodInfo) As Object
            If method.IsStatic Then Return Nothing
            Dim Instance As Object = Nothing
            If Not Instances.TryGetValue(method.DeclaringType, Instance) Then
                Instance = Activator.CreateInstance(method.DeclaringType)
                Instances(method.DeclaringType) = Instance
            End If
            Return Instance
        End Function

    End Module

End Namespace
