' Stand-in for a serial GPS receiver (a device is not rebuilt): it opens a pseudo-terminal, prints
' the port's name and sends an NMEA GGA sentence there each second for the positions given.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

''' <summary>
''' GpsDevice lat,lon,alt [lat,lon,alt ...] [/dev/ttyUSBname]: sends each position in turn, then
''' stays at the last one. A /dev name is made a link to the terminal (the runtime lists
''' /dev/ttyUSB* as serial ports) and is the name printed. Ends, removing the link, when its
''' standard input closes.
''' </summary>
Public Module Receiver

    <DllImport("libc", SetLastError:=True)> Private Function posix_openpt(flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function grantpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function unlockpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function ptsname(fd As Integer) As IntPtr
    End Function
    <DllImport("libc")> Private Function open(path As String, flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function write(fd As Integer, buf As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Function symlink(target As String, link As String) As Integer
    End Function
    <DllImport("libc")> Private Function unlink(path As String) As Integer
    End Function

    Private Const O_RDWR As Integer = 2, O_NOCTTY As Integer = &H100

    ''' <summary>A GGA sentence (fix quality 1, 8 satellites) with its checksum.</summary>
    Public Function Gga(lat As Double, lon As Double, alt As Double, utc As Date) As String
        Dim Body As String = String.Join(",", "GPGGA", utc.ToString("HHmmss.00", CultureInfo.InvariantCulture),
                                         DegMin(Math.Abs(lat), 2), If(lat >= 0, "N", "S"), DegMin(Math.Abs(lon), 3), If(lon >= 0, "E", "W"),
                                         "1", "08", "0.9", alt.ToString("0.0", CultureInfo.InvariantCulture), "M", "0.0", "M", "", "")
        Dim Sum As Integer = 0
        For Each Ch As Char In Body
            Sum = Sum Xor AscW(Ch)
        Next
        Return "$" & Body & "*" & Sum.ToString("X2") & vbCrLf
    End Function

    ''' <summary>Degrees as NMEA packs them: whole degrees (width digits) then minutes, e.g. 4500.0000.</summary>
    Private Function DegMin(deg As Double, width As Integer) As String
        Dim Whole As Integer = CInt(Math.Floor(deg))
        Return Whole.ToString(New String("0"c, width)) & ((deg - Whole) * 60).ToString("00.000000", CultureInfo.InvariantCulture)
    End Function

    Public Function Main(args As String()) As Integer
        Dim Fixes As New List(Of Double())
        Dim Link As String = Nothing
        For Each Arg As String In args
            If Arg.StartsWith("/") Then
                Link = Arg
            Else
                Fixes.Add(Arg.Split(","c).Select(Function(v) Double.Parse(v, CultureInfo.InvariantCulture)).ToArray())
            End If
        Next
        If Fixes.Count = 0 OrElse Fixes.Any(Function(f) f.Length <> 3) Then
            Console.Error.WriteLine("usage: GpsDevice lat,lon,alt [lat,lon,alt ...] [/dev/ttyUSBname]")
            Return 2
        End If
        Dim Master As Integer = posix_openpt(O_RDWR Or O_NOCTTY)
        If Master < 0 OrElse grantpt(Master) <> 0 OrElse unlockpt(Master) <> 0 Then
            Console.Error.WriteLine("no pseudo-terminal: error " & Marshal.GetLastWin32Error())
            Return 1
        End If
        Dim Port As String = Marshal.PtrToStringAnsi(ptsname(Master))
        ' The device holds its own end open, raw and without echo, so what it sends waits there
        ' for the reader unchanged.
        open(Port, O_RDWR Or O_NOCTTY)
        Process.Start(New ProcessStartInfo("stty", "-F " & Port & " raw -echo") With {.UseShellExecute = False}).WaitForExit()
        If Link IsNot Nothing Then
            unlink(Link)
            If symlink(Port, Link) <> 0 Then
                Console.Error.WriteLine("cannot make the link " & Link)
                Return 1
            End If
            Port = Link
        End If
        Console.WriteLine(Port)
        Console.Out.Flush()
        Dim Closed As New ManualResetEvent(False)
        Dim Watch As New Thread(Sub()
                                    While Console.In.ReadLine() IsNot Nothing
                                    End While
                                    Closed.Set()
                                End Sub) With {.IsBackground = True}
        Watch.Start()
        Dim At As Integer = 0
        Do
            Dim Fix As Double() = Fixes(Math.Min(At, Fixes.Count - 1))
            Dim Bytes As Byte() = Encoding.ASCII.GetBytes(Gga(Fix(0), Fix(1), Fix(2), Date.UtcNow))
            write(Master, Bytes, New IntPtr(Bytes.Length))
            At += 1
        Loop Until Closed.WaitOne(1000)
        If Link IsNot Nothing Then unlink(Link)
        Return 0
    End Function

End Module
