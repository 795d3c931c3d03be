' Stand-in for the DemZip helper: "-i source -o target.asc" turns a grid file the plug-in does not read
' itself into an ESRI ASCII grid, handing the work on to gdal_translate (GDAL's command-line tools).
Namespace SupportExec
    Module DemZip
        Function Run(ByVal ArgArr As String()) As Integer
            Dim SrcFil As String = "", TarFil As String = ""
            For ArgInd As Integer = 0 To ArgArr.Length - 2
                If ArgArr(ArgInd) = "-i" Then SrcFil = ArgArr(ArgInd + 1)
                If ArgArr(ArgInd) = "-o" Then TarFil = ArgArr(ArgInd + 1)
            Next
            If SrcFil = "" Or TarFil = "" Then Console.WriteLine("Usage: DemZip -i source -o target.asc") : Return 1
            ' The plug-in reads a six-line header, so the grid must name a no-data value: one is
            ' given only when the source has none.
            Dim RetVal As Integer = Translate(SrcFil, TarFil, "")
            If RetVal = 0 AndAlso Not IO.File.ReadLines(TarFil).Take(6).Any(Function(l) l.StartsWith("NODATA_value", StringComparison.OrdinalIgnoreCase)) Then
                RetVal = Translate(SrcFil, TarFil, " -a_nodata -32767")
            End If
            Return RetVal
        End Function

        Private Function Translate(SrcFil As String, TarFil As String, ExtArg As String) As Integer
            Using GdlPrc As New Diagnostics.Process
                GdlPrc.StartInfo.UseShellExecute = False
                GdlPrc.StartInfo.FileName = "gdal_translate"
                GdlPrc.StartInfo.Arguments = "-q -of AAIGrid -co FORCE_CELLSIZE=TRUE --config GDAL_PAM_ENABLED NO" & ExtArg & " """ & SrcFil & """ """ & TarFil & """"
                GdlPrc.Start()
                GdlPrc.WaitForExit()
                Return GdlPrc.ExitCode
            End Using
        End Function
    End Module
End Namespace
