Namespace SupportExec
    Module LasZipCli
        Function Run(ByVal ArgArr As String()) As Integer
            Return 1
        End Function
    End Module
End Namespace
