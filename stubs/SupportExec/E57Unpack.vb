' Stand-in for the E57Unpack helper ("source.e57 --dst folder", which would leave the scan's points
' there as one CSV): no E57 reader is to be had here, so it writes nothing and says so.
Namespace SupportExec
    Module E57Unpack
        Function Run(ByVal ArgArr As String()) As Integer
            Console.WriteLine("E57 unpacking is not available.")
            Return 1
        End Function
    End Module
End Namespace
