' Stand-in for the helper programs that SupportExec.bin packs: the archive holds this program under
' each helper's name, and it does the work of the name it is started as.
Namespace SupportExec
    Module SupportExec
        Function Main(ByVal ArgArr As String()) As Integer
            Select Case IO.Path.GetFileNameWithoutExtension(Reflection.Assembly.GetEntryAssembly.Location).ToUpperInvariant
                Case "LASZIPCLI" : Return LasZipCli.Run(ArgArr)
                Case "DSDBSJET" : Return DsDbsJet.Run(ArgArr)
                Case "DEMZIP" : Return DemZip.Run(ArgArr)
                Case "E57UNPACK" : Return E57Unpack.Run(ArgArr)
            End Select
            Return 1
        End Function
    End Module
End Namespace
