' Unpacks a bundled command-line tool from SupportExec.bin into the temp folder, runs it on the
' source file with the -compatible switch to write the target path, waits for it to finish, then
' deletes the extracted executable.
Imports DotNetSupp.GenCompression
Imports DotNetSupp.GenStrings

Public Module LidarConverter
    Public Sub ProcessFile(ByVal SrcFil As String, ByVal TarFil As String)
        Dim ClnStr As String = IO.Path.GetTempPath() & "LasZipCli.exe"
        DecompressFile(My.Application.Info.DirectoryPath() & "\SupportExec.bin", IO.Path.GetFileName(ClnStr), IO.Path.GetTempPath())
        Using TmpPrc As New Process() : With TmpPrc
                With .StartInfo
                    .UseShellExecute = False : .RedirectStandardOutput = True : .CreateNoWindow = True
                    .Arguments = "-i " & InQuotes(SrcFil, """") & " -compatible -o " & InQuotes(TarFil, """")
                    .FileName = ClnStr
                End With
                .Start() : .WaitForExit()
            End With
        End Using
        IO.File.Delete(ClnStr)
    End Sub
End Module
