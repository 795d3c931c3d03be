''' <summary>The plug-in started in the host stand-in, as the README's start command does.</summary>
Public Class HostStartTests

    <Fact>
    Public Sub UnknownCommandIsAnsweredNotThrown()
        Dim Output As String = Run("NoSuchCommand")
        Assert.Contains("Unknown command ""NOSUCHCOMMAND""", Output)
    End Sub

End Class
