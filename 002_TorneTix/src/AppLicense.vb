Imports System.Net.NetworkInformation
Imports DotNetSupp

''' <summary>
''' Licence check run at the start of the commands. The licence value is a bit mask with one bit
''' per module (Base 1, Parcels 2, Points 4, Surfaces 8, Alignments 16, Sections 32, GeoTech 64);
''' a command passes the bits it needs. No licence key is issued or accepted in this build: the
''' entered code is stored, but it enables no module, so every check is refused with a message.
''' </summary>
Public Module AppLicense

    ''' <summary>
    ''' Licence levels some commands ask for, as module masks.
    ''' </summary>
    Public Enum CadLicense
        trial = 0
        qualify = 1
        premium = 8
    End Enum

    Private Const LicSec As String = "AppLicense"
    Private Const LicKey As String = "LicCod"

    ' Module mask of the stored code; -1 until the code has been read.
    Private LicVal As Integer = -1

    ''' <summary>
    ''' True when the licence enables every module in ModMsk. When it does not, the refusal is
    ''' written to the command line.
    ''' </summary>
    Public Function SysLicValidate(ByVal ModMsk As Integer) As Boolean
        Dim CurVal As Integer = SysLicValue()
        Dim LicCod As String = StoredCode()
        ' A code enabling no module passes no check, whatever the mask asks for.
        If CurVal <> 0 AndAlso (CurVal And ModMsk) = ModMsk Then Return True
        Dim MsgStr As String
        If LicCod = "" Then
            MsgStr = "DS> MapWorks is not licensed: no licence code has been entered (About, License)."
        Else
            MsgStr = "DS> MapWorks licence code is not valid for this machine (" & GetMacAddress() & ")."
        End If
        Dim ActDoc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If ActDoc IsNot Nothing Then ActDoc.Editor.WriteMessage(vbLf & MsgStr & vbLf)
        Return False
    End Function

    ''' <summary>
    ''' Module mask of the stored licence code. No code is accepted in this build, so the value is 0
    ''' (no module) whether or not a code is stored.
    ''' </summary>
    Public Function SysLicValue() As Integer
        ' No stored code decodes to a module in this build.
        If LicVal < 0 Then LicVal = 0
        Return LicVal
    End Function

    ''' <summary>
    ''' Stores an entered licence code where the check reads it. False when it cannot be stored.
    ''' </summary>
    Public Function SysLicSetCode(ByVal LicCod As String) As Boolean
        Try
            GenRegistry.RegPutValue("MapWorks", LicSec, LicKey, LicCod.Trim)
            LicVal = -1
            Return StoredCode() = LicCod.Trim
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Forgets the value read so far; the next check reads the stored code again.
    ''' </summary>
    Public Sub SysLicValReset()
        LicVal = -1
    End Sub

    ''' <summary>
    ''' Physical address of this machine's first working network adapter (not loopback or tunnel),
    ''' as hex pairs joined by dashes; an empty string when there is none.
    ''' </summary>
    Public Function GetMacAddress() As String
        Dim FstAdr As String = ""
        Try
            For Each NetCrd As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If NetCrd.NetworkInterfaceType = NetworkInterfaceType.Loopback OrElse
                   NetCrd.NetworkInterfaceType = NetworkInterfaceType.Tunnel Then Continue For
                Dim AdrByt As Byte() = NetCrd.GetPhysicalAddress().GetAddressBytes()
                If AdrByt.Length = 0 OrElse Array.TrueForAll(AdrByt, Function(b) b = 0) Then Continue For
                Dim AdrStr As String = String.Join("-", Array.ConvertAll(AdrByt, Function(b) b.ToString("X2")))
                If NetCrd.OperationalStatus = OperationalStatus.Up Then Return AdrStr
                If FstAdr = "" Then FstAdr = AdrStr
            Next
        Catch ex As NetworkInformationException
        End Try
        Return FstAdr
    End Function

    Private Function StoredCode() As String
        Dim RegVal As Object = GenRegistry.RegGetValue("MapWorks", LicSec, LicKey, "")
        If RegVal Is Nothing Then Return ""
        Return CStr(RegVal).Trim
    End Function

End Module
