' Part of the stand-in web servers (TerrainTiles, MapImages, GeoServices): the loop that serves their loopback port.
Imports System.Net

Friend Module LoopbackServer

    ''' <summary>
    ''' Listens on 127.0.0.1 and the port given on the command line, says so on one line, and hands each request
    ''' to answer; a request that answer fails on is reported on the error stream.
    ''' </summary>
    Friend Function Serve(name As String, args As String(), answer As Action(Of HttpListenerContext)) As Integer
        Dim Port As Integer
        If args.Length < 1 OrElse Not Integer.TryParse(args(0), Port) Then
            Console.Error.WriteLine("usage: " & name & " <port>")
            Return 1
        End If
        Using Lsn As New HttpListener()
            Lsn.Prefixes.Add("http://127.0.0.1:" & Port & "/")
            Lsn.Start()
            Console.WriteLine("Listening on port " & Port)
            Console.Out.Flush()
            Do
                Dim Ctx As HttpListenerContext = Lsn.GetContext()
                Try
                    answer(Ctx)
                Catch ex As Exception
                    Console.Error.WriteLine(ex.Message)
                End Try
            Loop
        End Using
    End Function

End Module
