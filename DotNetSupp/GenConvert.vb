Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace DotNetSupp

    ''' <summary>Conversions: angles (decimal degrees, DMS, bearings), byte order and integer widths.</summary>
    Public Module GenConvert

        ''' <summary>An angle split into degrees, minutes and seconds (all carry the angle's sign).</summary>
        Public Structure DmsData
            Public Degrees As Double
            Public Minutes As Double
            Public Seconds As Double
        End Structure

        ''' <summary>Radians to degrees.</summary>
        Public Function Rad2Deg(ByVal Radians As Double) As Double
            Return Radians * 180.0 / Math.PI
        End Function

        ''' <summary>Decimal degrees split into degrees, minutes and seconds, the seconds rounded to
        ''' Decimals places and carried into minutes and degrees when they reach 60.</summary>
        Public Function Dd2DmsData(ByVal Degrees As Double, Optional ByVal Decimals As Integer = 0) As DmsData
            Dim Sgn As Integer = If(Degrees < 0, -1, 1)
            Dim Abs As Double = Math.Abs(Degrees)
            Dim Dd As Double = Math.Floor(Abs)
            Dim Mm As Double = Math.Floor((Abs - Dd) * 60.0)
            Dim Ss As Double = Math.Round(((Abs - Dd) * 60.0 - Mm) * 60.0, Math.Max(0, Math.Min(Decimals, 10)), MidpointRounding.AwayFromZero)
            If Ss >= 60.0 Then Ss -= 60.0 : Mm += 1
            If Mm >= 60.0 Then Mm -= 60.0 : Dd += 1
            Dim Res As New DmsData
            Res.Degrees = Sgn * Dd : Res.Minutes = Sgn * Mm : Res.Seconds = Sgn * Ss
            Return Res
        End Function

        ''' <summary>Decimal degrees as text D°MM'SS.s" (seconds with Decimals places), e.g. -33.5 gives -33°30'00".</summary>
        Public Function Dd2Dms(ByVal Degrees As Double, Optional ByVal Decimals As Integer = 0) As String
            Dim Dms As DmsData = Dd2DmsData(Math.Abs(Degrees), Decimals)
            Dim SecFmt As String = "00" & If(Decimals > 0, "." & New String("0"c, Decimals), "")
            Return If(Degrees < 0, "-", "") & Dms.Degrees.ToString("0", CultureInfo.InvariantCulture) & "°" &
                Dms.Minutes.ToString("00", CultureInfo.InvariantCulture) & "'" &
                Dms.Seconds.ToString(SecFmt, CultureInfo.InvariantCulture) & """"
        End Function

        ''' <summary>Decimal degrees as the surveyor's DDD.MMSS text (seconds with Decimals more places),
        ''' e.g. 45.5042 gives "45.3015".</summary>
        Public Function Dec2Dms(ByVal Degrees As Double, Optional ByVal Decimals As Integer = 0) As String
            Dim Dms As DmsData = Dd2DmsData(Math.Abs(Degrees), Decimals)
            Dim SecTxt As String = Dms.Seconds.ToString("00" & If(Decimals > 0, "." & New String("0"c, Decimals), ""), CultureInfo.InvariantCulture).Replace(".", "")
            Return If(Degrees < 0, "-", "") & Dms.Degrees.ToString("0", CultureInfo.InvariantCulture) & "." &
                Dms.Minutes.ToString("00", CultureInfo.InvariantCulture) & SecTxt
        End Function

        ''' <summary>An angle as decimal degrees. Reads D°M'S" (also with d/m/s, dashes, colons or blanks
        ''' between the parts, and an optional N/S/E/W where S and W are negative) and the surveyor's
        ''' DDD.MMSS form for a plain number (45.3015 is 45°30'15").</summary>
        Public Function Dms2DD(ByVal Value As String) As Double
            If Value Is Nothing Then Return 0
            Dim Txt As String = Value.Trim.ToUpperInvariant
            If Txt.Length = 0 Then Return 0
            Dim Sgn As Double = 1
            If Txt.StartsWith("-") Then Sgn = -1 : Txt = Txt.Substring(1).Trim
            If Txt.StartsWith("+") Then Txt = Txt.Substring(1).Trim
            If Txt.Length > 0 AndAlso "NSEW".IndexOf(Txt(0)) >= 0 Then
                If Txt(0) = "S"c OrElse Txt(0) = "W"c Then Sgn = -Sgn
                Txt = Txt.Substring(1).Trim
            End If
            If Txt.Length > 0 AndAlso "NSEW".IndexOf(Txt(Txt.Length - 1)) >= 0 Then
                If Txt.EndsWith("S") OrElse Txt.EndsWith("W") Then Sgn = -Sgn
                Txt = Txt.Substring(0, Txt.Length - 1).Trim
            End If
            Dim Parts As MatchCollection = Regex.Matches(Txt, "\d+(?:[.,]\d*)?|[.,]\d+")
            If Parts.Count = 0 Then Return 0
            If Parts.Count = 1 AndAlso Regex.IsMatch(Txt, "^\d*[.,]?\d*$") Then
                ' DDD.MMSS: the digits after the mark are minutes (2), then seconds with decimals.
                Dim Prt() As String = Txt.Replace(",", ".").Split("."c)
                Dim Deg As Double = If(Prt(0).Length > 0, Double.Parse(Prt(0), CultureInfo.InvariantCulture), 0)
                If Prt.Length = 1 OrElse Prt(1).Length = 0 Then Return Sgn * Deg
                Dim Frc As String = Prt(1).PadRight(4, "0"c)
                Dim Mnt As Double = Double.Parse(Frc.Substring(0, 2), CultureInfo.InvariantCulture)
                Dim SecTxt As String = Frc.Substring(2, 2) & If(Frc.Length > 4, "." & Frc.Substring(4), "")
                Dim Sec As Double = Double.Parse(SecTxt, CultureInfo.InvariantCulture)
                Return Sgn * (Deg + Mnt / 60.0 + Sec / 3600.0)
            End If
            Dim Vals(2) As Double
            For I As Integer = 0 To Math.Min(2, Parts.Count - 1)
                Vals(I) = Double.Parse(Parts(I).Value.Replace(",", "."), CultureInfo.InvariantCulture)
            Next
            Return Sgn * (Vals(0) + Vals(1) / 60.0 + Vals(2) / 3600.0)
        End Function

        ''' <summary>Degrees and decimal minutes written DDDMM.mmmm (as GPS receivers do, e.g. 4807.038 is 48°07.038')
        ''' as decimal degrees; a leading or trailing S or W, or a minus, makes it negative.</summary>
        Public Function Dm2DD(ByVal Value As String) As Double
            If Value Is Nothing Then Return 0
            Dim Txt As String = Value.Trim.ToUpperInvariant
            Dim Sgn As Double = 1
            If Txt.EndsWith("S") OrElse Txt.EndsWith("W") OrElse Txt.StartsWith("S") OrElse Txt.StartsWith("W") Then Sgn = -1
            Txt = Txt.Trim("N"c, "S"c, "E"c, "W"c, " "c)
            If Txt.StartsWith("-") Then Sgn = -Sgn : Txt = Txt.Substring(1)
            Dim Raw As Double
            If Not Double.TryParse(Txt, NumberStyles.Float, CultureInfo.InvariantCulture, Raw) Then Return 0
            Dim Deg As Double = Math.Floor(Raw / 100.0)
            Return Sgn * (Deg + (Raw - Deg * 100.0) / 60.0)
        End Function

        ''' <summary>A quadrant bearing (N 45°30'15" E, N45-30-15E, S 10.3000 W ...) as a north azimuth in degrees.</summary>
        Public Function Brg2Az(ByVal Bearing As String) As Double
            If Bearing Is Nothing Then Return 0
            Dim Txt As String = Bearing.Trim.ToUpperInvariant
            If Txt.Length < 2 Then Return Dms2DD(Txt)
            Dim NsC As Char = Txt(0), EwC As Char = Txt(Txt.Length - 1)
            If (NsC <> "N"c AndAlso NsC <> "S"c) OrElse (EwC <> "E"c AndAlso EwC <> "W"c) Then Return Dms2DD(Txt)
            Dim Mid As String = Txt.Substring(1, Txt.Length - 2)
            ' Packed digits (N053015E, as legal descriptions are read) are DDMMSS: read as DD.MMSS.
            If Regex.IsMatch(Mid, "^\d{4,}$") Then Mid = Mid.Insert(2, ".")
            Dim Ang As Double = Math.Abs(Dms2DD(Mid))
            Return QuadrantAzimuth(If(NsC = "N"c, If(EwC = "E"c, 1, 4), If(EwC = "E"c, 2, 3)), Ang)
        End Function

        ''' <summary>A bearing typed as QDD.MMSS (the first digit the quadrant: 1 NE, 2 SE, 3 SW, 4 NW) as a north azimuth in degrees.</summary>
        Public Function BrgQua2Az(ByVal Bearing As String) As Double
            If Bearing Is Nothing Then Return 0
            Dim Txt As String = Bearing.Trim
            If Txt.Length < 2 OrElse Not Char.IsDigit(Txt(0)) Then Return Brg2Az(Txt)
            Dim Qua As Integer = AscW(Txt(0)) - AscW("0"c)
            Return QuadrantAzimuth(Qua, Math.Abs(Dms2DD(Txt.Substring(1))))
        End Function

        Private Function QuadrantAzimuth(ByVal Quadrant As Integer, ByVal Angle As Double) As Double
            Select Case Quadrant
                Case 1 : Return GenMath.AzimuthNormal(Angle)
                Case 2 : Return GenMath.AzimuthNormal(180.0 - Angle)
                Case 3 : Return GenMath.AzimuthNormal(180.0 + Angle)
                Case 4 : Return GenMath.AzimuthNormal(360.0 - Angle)
                Case Else : Return GenMath.AzimuthNormal(Angle)
            End Select
        End Function

        ''' <summary>The value with its byte order reversed (big-endian to little-endian and back).</summary>
        Public Function EndianDouble(ByVal Value As Double) As Double
            Dim Byt() As Byte = BitConverter.GetBytes(Value)
            Array.Reverse(Byt)
            Return BitConverter.ToDouble(Byt, 0)
        End Function

        Public Function EndianSingle(ByVal Value As Single) As Single
            Dim Byt() As Byte = BitConverter.GetBytes(Value)
            Array.Reverse(Byt)
            Return BitConverter.ToSingle(Byt, 0)
        End Function

        Public Function EndianInt32(ByVal Value As Integer) As Integer
            Dim Byt() As Byte = BitConverter.GetBytes(Value)
            Array.Reverse(Byt)
            Return BitConverter.ToInt32(Byt, 0)
        End Function

        Public Function EndianInteger(ByVal Value As Integer) As Integer
            Return EndianInt32(Value)
        End Function

        ''' <summary>The value as a 16-bit integer (rounded; clamped to the Int16 range).</summary>
        Public Function CInt16(ByVal Value As Double) As Short
            Return CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, Math.Round(Value))))
        End Function

        ''' <summary>The value as a 32-bit integer (rounded; clamped to the Int32 range).</summary>
        Public Function CInt32(ByVal Value As Double) As Integer
            Return CInt(Math.Max(Integer.MinValue, Math.Min(Integer.MaxValue, Math.Round(Value))))
        End Function

    End Module

    ''' <summary>Number and angle formats.</summary>
    Public Module GenFormat

        ''' <summary>A format string with Decimals places ("0.000"), with thousands separators when asked ("#,##0.000").</summary>
        Public Function FormatStr(ByVal Decimals As Integer, Optional ByVal Commas As Boolean = False) As String
            Dim Dec As String = If(Decimals > 0, "." & New String("0"c, Decimals), "")
            Return If(Commas, "#,##0", "0") & Dec
        End Function

        ''' <summary>The value with Digits significant digits, without trailing zeros (invariant culture).</summary>
        Public Function FormatSig(ByVal Value As Double, ByVal Digits As Integer) As String
            Dim Txt As String = Value.ToString("G" & Math.Max(1, Math.Min(Digits, 17)).ToString, CultureInfo.InvariantCulture)
            If Txt.Contains("E") Then
                Dim Dec As Decimal
                If Decimal.TryParse(Txt, NumberStyles.Float, CultureInfo.InvariantCulture, Dec) Then Txt = Dec.ToString(CultureInfo.InvariantCulture)
            End If
            Return Txt
        End Function

        ' Degrees, minutes and seconds with the seconds to Decimals places.
        Private Function DmsText(ByVal Degrees As Double, ByVal Decimals As Integer) As String
            Dim Dms As GenConvert.DmsData = GenConvert.Dd2DmsData(Math.Abs(Degrees), Decimals)
            Dim SecFmt As String = "00" & If(Decimals > 0, "." & New String("0"c, Decimals), "")
            Return Dms.Degrees.ToString("0", CultureInfo.InvariantCulture) & "°" &
                Dms.Minutes.ToString("00", CultureInfo.InvariantCulture) & "'" &
                Dms.Seconds.ToString(SecFmt, CultureInfo.InvariantCulture) & """"
        End Function

        ''' <summary>An angle in degrees as D°MM'SS" (seconds to Decimals places), e.g. 45.5042 gives 45°30'15".
        ''' Negative angles keep their sign.</summary>
        Public Function FmtDmsAng(ByVal Degrees As Double, Optional ByVal Decimals As Integer = 0) As String
            Return If(Degrees < 0, "-", "") & DmsText(Degrees, Decimals)
        End Function

        ''' <summary>A north azimuth in degrees as a quadrant bearing "N 45°30'15" E" (seconds to Decimals places).
        ''' Style 1 leaves out the blanks.</summary>
        Public Function FmtBearing(ByVal Azimuth As Double, Optional ByVal Decimals As Integer = 0, Optional ByVal Style As Integer = 0) As String
            Dim Az As Double = GenMath.AzimuthNormal(Azimuth)
            ' Round first so that an azimuth a hair under 90 does not read as S 90°00'00" E.
            Dim Dms As GenConvert.DmsData = GenConvert.Dd2DmsData(Az, Decimals)
            Az = Dms.Degrees + Dms.Minutes / 60.0 + Dms.Seconds / 3600.0
            If Az >= 360.0 Then Az -= 360.0
            Dim Ns As String, Ew As String, Ang As Double
            If Az <= 90.0 Then
                Ns = "N" : Ew = "E" : Ang = Az
            ElseIf Az <= 180.0 Then
                Ns = "S" : Ew = "E" : Ang = 180.0 - Az
            ElseIf Az <= 270.0 Then
                Ns = "S" : Ew = "W" : Ang = Az - 180.0
            Else
                Ns = "N" : Ew = "W" : Ang = 360.0 - Az
            End If
            Dim Spc As String = If(Style = 1, "", " ")
            Return Ns & Spc & DmsText(Ang, Decimals) & Spc & Ew
        End Function

        ''' <summary>A latitude in degrees as 45°30'15" N (seconds to Decimals places).</summary>
        Public Function FmtLatitude(ByVal Latitude As Double, Optional ByVal Decimals As Integer = 0) As String
            Return DmsText(Latitude, Decimals) & If(Latitude < 0, " S", " N")
        End Function

        ''' <summary>A longitude in degrees as 122°30'15" W (seconds to Decimals places).</summary>
        Public Function FmtLongitude(ByVal Longitude As Double, Optional ByVal Decimals As Integer = 0) As String
            Return DmsText(Longitude, Decimals) & If(Longitude < 0, " W", " E")
        End Function

        ''' <summary>A station as hundreds + rest, e.g. 1234.5 gives "12+34.50" with 2 decimals; negative stations keep a minus.</summary>
        Public Function FmtStation(ByVal Station As Double, Optional ByVal Decimals As Integer = 0) As String
            Dim Abs As Double = Math.Round(Math.Abs(Station), Math.Max(0, Decimals), MidpointRounding.AwayFromZero)
            Dim Hun As Double = Math.Floor(Abs / 100.0)
            Dim Rst As Double = Abs - Hun * 100.0
            Dim RstFmt As String = "00" & If(Decimals > 0, "." & New String("0"c, Decimals), "")
            Return If(Station < 0, "-", "") & Hun.ToString("0", CultureInfo.InvariantCulture) & "+" & Rst.ToString(RstFmt, CultureInfo.InvariantCulture)
        End Function

    End Module

End Namespace
