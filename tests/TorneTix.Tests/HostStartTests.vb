''' <summary>The host stand-in's runner as the plug-in is started in it.</summary>
Public Class HostStartTests

    <Fact>
    Public Sub UnknownCommandIsAnsweredNotThrown()
        Dim Output As New StringWriter()
        Dim Saved As TextWriter = Console.Out
        Console.SetOut(Output)
        Try
            CadHost.Runner.Execute("NoSuchCommand")
        Finally
            Console.SetOut(Saved)
        End Try
        Assert.Contains("Unknown command ""NOSUCHCOMMAND""", Output.ToString())
    End Sub

End Class
