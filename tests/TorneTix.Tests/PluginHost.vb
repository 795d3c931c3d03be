Imports System.Windows.Forms

' The host and the plug-in hold one drawing and one command line: tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The plug-in loaded in the host stand-in as the runner loads it, with the command line's
''' output captured so a test can read what a job printed.
''' </summary>
Public Module PluginHost

    Private Started As Boolean

    ''' <summary>Loads TorneTix.dll into the host once: its AppStartup.Initialize runs.</summary>
    Public Function Start() As String
        If Started Then Return ""
        Started = True
        Return Capture(Sub() CadHost.Runner.Load(GetType(TorneTix.AppStartup).Assembly))
    End Function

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
    ''' Runs a job that opens a modal dialog; the dialog is closed as soon as it shows. Returns the
    ''' type of the form that was shown (Nothing when none).
    ''' </summary>
    Public Function ShownDialog(job As Action) As Type
        Dim Shown As Type = Nothing
        Using Closer As New Timer With {.Interval = 200}
            AddHandler Closer.Tick, Sub()
                                        For Each Frm As Form In Application.OpenForms
                                            If Frm.Modal Then
                                                Shown = Frm.GetType()
                                                Frm.Close()
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            Closer.Start()
            Behind(job)
        End Using
        Return Shown
    End Function

End Module
