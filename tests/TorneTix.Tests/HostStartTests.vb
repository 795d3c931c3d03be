''' <summary>The plug-in started in the host stand-in, as the README's start command does.</summary>
Public Class HostStartTests

    <Fact>
    Public Sub StartPrintsLoadMessageAndAnswersUnknownCommands()
        Start()
        Assert.Contains("DS> AlreMex MapWorks ", LoadOutput)
        Assert.Contains("(64bit) for AutoCAD Loaded.", LoadOutput)
        Assert.Contains("Unknown command ""NOSUCHCOMMAND""", Run("NoSuchCommand"))
    End Sub

    <Fact>
    Public Sub GatedCommandIsRefusedByTheLicenceCheck()
        Dim Output As String = Run("AliCnvEnt")
        Assert.Contains("MapWorks is not licensed", Output)
    End Sub

End Class
