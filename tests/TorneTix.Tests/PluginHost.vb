Imports System.Windows.Forms

' The host and the plug-in hold one drawing and one command line: tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The plug-in loaded in the host stand-in as the runner loads it, with the command line's
''' output captured so a test can read what a job printed.
''' </summary>
Public Module PluginHost

    Private Started As Boolean

    ''' <summary>What the plug-in printed when it was loaded.</summary>
    Public LoadOutput As String = ""

    ''' <summary>Loads TorneTix.dll into the host once: its AppStartup.Initialize runs.</summary>
    Public Sub Start()
        If Started Then Return
        Started = True
        LoadOutput = Capture(Sub() CadHost.Runner.Load(GetType(TorneTix.AppStartup).Assembly))
    End Sub

    ''' <summary>Types a command line at "Command:" with the answers that follow it.</summary>
    Public Function Run(command As String, ParamArray answers As String()) As String
        Start()
        CadHost.Runner.Input = New StringReader(String.Join(vbLf, answers) & vbLf)
        Return Capture(Sub() CadHost.Runner.Execute(command))
    End Function

    ''' <summary>Runs what a command calls behind the licence check, with the answers given.</summary>
    Public Function Behind(job As Action, ParamArray answers As String()) As String
        Start()
        CadHost.Runner.Input = New StringReader(String.Join(vbLf, answers) & vbLf)
        Return Capture(job)
    End Function

    ''' <summary>What the action printed on the command line.</summary>
    Public Function Capture(job As Action) As String
        Dim Output As New StringWriter()
        Dim Saved As TextWriter = Console.Out
        Console.SetOut(Output)
        Try
            job()
        Finally
            Console.SetOut(Saved)
        End Try
        Return Output.ToString()
    End Function

    ''' <summary>
    ''' Runs a job that opens a modal dialog. When the dialog shows, drive gets it (to fill its
    ''' controls and press its buttons, as a user would); a dialog still open after that is
    ''' closed. Returns the type of the first dialog shown (Nothing when none).
    ''' </summary>
    Public Function ShownDialog(job As Action, Optional drive As Action(Of Form) = Nothing, Optional answers As String() = Nothing) As Type
        Dim Shown As Type = Nothing, Failure As Exception = Nothing
        Dim Driven As New HashSet(Of Form)
        ' A message box shown while drive works a dialog (Closer's tick has not returned) is
        ' answered by Boxes.
        Dim Driving As Boolean
        Dim IsBox As Func(Of Form, Boolean) = Function(b) Driving AndAlso b.Modal AndAlso b.Visible AndAlso b.GetType().Name = "MessageBoxForm"
        Using Closer As New Timer With {.Interval = 100}, Boxes As New Timer With {.Interval = 150}
            AddHandler Boxes.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(IsBox).ToList().ForEach(Sub(b) b.Close())
            AddHandler Closer.Tick, Sub()
                                        For Each Frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            If Not Frm.Modal OrElse Not Frm.Visible Then Continue For
                                            If Shown Is Nothing Then Shown = Frm.GetType()
                                            If Driven.Add(Frm) AndAlso drive IsNot Nothing Then
                                                ' A form drive can't handle is closed, and the test fails.
                                                Try
                                                    Driving = True : drive(Frm)
                                                Catch ex As Exception
                                                    If Failure Is Nothing Then Failure = ex
                                                    Frm.Close()
                                                Finally
                                                    Driving = False
                                                End Try
                                            Else
                                                Frm.Close()
                                            End If
                                            Exit For
                                        Next
                                    End Sub
            Closer.Start() : Boxes.Start()
            Behind(job, If(answers, New String() {}))
        End Using
        If Failure IsNot Nothing Then Throw New InvalidOperationException("A shown dialog could not be driven: " & Failure.Message, Failure)
        Return Shown
    End Function

    ''' <summary>A control of the form by its designer name, at any depth.</summary>
    Public Function Find(Of T As Control)(form As Control, name As String) As T
        Return CType(form.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>Starts a stand-in server (its exe beside the tests) on a free loopback port and waits until it listens.</summary>
    Public Function StartServer(exe As String, ByRef port As Integer) As Process
        Dim Lsn As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Lsn.Start() : port = CType(Lsn.LocalEndpoint, Net.IPEndPoint).Port : Lsn.Stop()
        Dim Pth As String = Path.Combine(Path.GetDirectoryName(GetType(PluginHost).Assembly.Location), exe)
        Dim Psi As New ProcessStartInfo(Pth, port.ToString()) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            Psi.FileName = Process.GetCurrentProcess().MainModule.FileName
            Psi.Arguments = """" & Pth & """ " & port
        End If
        Dim Srv As Process = Process.Start(Psi)
        Assert.StartsWith("Listening", Srv.StandardOutput.ReadLine())
        Return Srv
    End Function

    ''' <summary>A new empty drawing, made current, as the host's NEW command makes it.</summary>
    Public Function NewDrawing() As Autodesk.AutoCAD.ApplicationServices.Document
        Start()
        Return CadHost.Runner.NewDrawing()
    End Function

End Module
