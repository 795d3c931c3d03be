Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace DotNetSupp

    ''' <summary>Double helpers, as shared members: ToInteger and CheckAdd share their names with GenStrings,
    ''' and a module's members would clash in files that import only the namespace. Those the files also
    ''' call unqualified or as extensions (x.RoundTo(2), x.ToRadians) stand in GenDoubleExt.</summary>
    Public NotInheritable Class GenDouble

        Private Sub New()
        End Sub

        ''' <summary>Two doubles held together.</summary>
        Public Structure DoublePair
            Public Item1 As Double
            Public Item2 As Double
            Public Sub New(ByVal Item1 As Double, ByVal Item2 As Double)
                Me.Item1 = Item1 : Me.Item2 = Item2
            End Sub
        End Structure

        ''' <summary>Three doubles held together.</summary>
        Public Structure DoubleTrio
            Public Item1 As Double
            Public Item2 As Double
            Public Item3 As Double
            Public Sub New(ByVal Item1 As Double, ByVal Item2 As Double, ByVal Item3 As Double)
                Me.Item1 = Item1 : Me.Item2 = Item2 : Me.Item3 = Item3
            End Sub
        End Structure

        Public Shared Function Add(ByVal Value As Double, ByVal Amount As Double) As Double
            Return Value + Amount
        End Function

        Public Shared Function Subtract(ByVal Value As Double, ByVal Amount As Double) As Double
            Return Value - Amount
        End Function

        ''' <summary>The value rounded to the nearest whole number (halves away from zero).</summary>
        Public Shared Function ToInteger(ByVal Value As Double) As Integer
            Return CInt(Math.Round(Value, MidpointRounding.AwayFromZero))
        End Function

        ''' <summary>Adds the value to the list unless it is already there.</summary>
        Public Shared Sub CheckAdd(ByVal Items As List(Of Double), ByVal Value As Double)
            If Items IsNot Nothing AndAlso Not Items.Contains(Value) Then Items.Add(Value)
        End Sub

        ''' <summary>Adds FromVal, FromVal + StepVal, ... up to ToVal (inclusive) to the list.</summary>
        Public Shared Sub AddRange(ByVal Items As List(Of Double), ByVal FromVal As Double, ByVal ToVal As Double, ByVal StepVal As Double)
            If Items Is Nothing OrElse StepVal = 0 Then Exit Sub
            StepVal = Math.Abs(StepVal) * Math.Sign(ToVal - FromVal + 0.0)
            If StepVal = 0 Then Items.Add(FromVal) : Exit Sub
            Dim Cnt As Integer = CInt(Math.Floor((ToVal - FromVal) / StepVal + 0.000000001))
            For I As Integer = 0 To Cnt
                Items.Add(FromVal + I * StepVal)
            Next
        End Sub

        ''' <summary>The mean of the values (0 for none).</summary>
        Public Shared Function Average(ByVal Values As IEnumerable(Of Double)) As Double
            If Values Is Nothing OrElse Not Values.Any Then Return 0
            Return Enumerable.Average(Values)
        End Function

        Public Shared Function Average(ByVal Values As IEnumerable(Of Double), ByVal Weights As IEnumerable(Of Double)) As Double
            Return GenDoubleExt.Average(Values, Weights)
        End Function

        Public Shared Function Between(ByVal Value As Double, ByVal Limit1 As Double, ByVal Limit2 As Double) As Boolean
            Return GenDoubleExt.Between(Value, Limit1, Limit2)
        End Function

        Public Shared Function Closest(ByVal Values As IEnumerable(Of Double), ByVal Value As Double, Optional ByVal Angular As Boolean = False) As Double
            Return GenDoubleExt.Closest(Values, Value, Angular)
        End Function

        Public Shared Function DivideBy(ByVal Value As Double, ByVal Divisor As Double) As Double
            Return GenDoubleExt.DivideBy(Value, Divisor)
        End Function

        Public Shared Function FuzzEqual(ByVal Value1 As Double, ByVal Value2 As Double, ByVal Tolerance As Double) As Boolean
            Return GenDoubleExt.FuzzEqual(Value1, Value2, Tolerance)
        End Function

        Public Shared Function Inverted(ByVal Value As Double) As Double
            Return GenDoubleExt.Inverted(Value)
        End Function

        ''' <summary>True when all the values are equal (a flat, 2D set of elevations).</summary>
        Public Shared Function IsFlat(ByVal Values As IEnumerable(Of Double)) As Boolean
            If Values Is Nothing Then Return True
            Dim First As Double = 0, Has As Boolean = False
            For Each V As Double In Values
                If Not Has Then
                    First = V : Has = True
                ElseIf V <> First Then
                    Return False
                End If
            Next
            Return True
        End Function

        Public Shared Function Maximum(ByVal Values As IEnumerable(Of Double)) As Double
            If Values Is Nothing OrElse Not Values.Any Then Return 0
            Return Values.Max
        End Function

        ''' <summary>The middle value (the mean of the two middle ones for an even count; 0 for none).</summary>
        Public Shared Function Median(ByVal Values As IEnumerable(Of Double)) As Double
            If Values Is Nothing Then Return 0
            Dim Srt() As Double = Values.OrderBy(Function(V) V).ToArray
            If Srt.Length = 0 Then Return 0
            Dim Mid As Integer = Srt.Length \ 2
            If Srt.Length Mod 2 = 1 Then Return Srt(Mid)
            Return (Srt(Mid - 1) + Srt(Mid)) / 2.0
        End Function

        Public Shared Function Minimum(ByVal Values As IEnumerable(Of Double)) As Double
            If Values Is Nothing OrElse Not Values.Any Then Return 0
            Return Values.Min
        End Function

        Public Shared Function MultiplyBy(ByVal Value As Double, ByVal Factor As Double) As Double
            Return GenDoubleExt.MultiplyBy(Value, Factor)
        End Function

        ''' <summary>The value made negative (-|Value|).</summary>
        Public Shared Function Negative(ByVal Value As Double) As Double
            Return -Math.Abs(Value)
        End Function

        Public Shared Function RoundBy(ByVal Value As Double, ByVal Increment As Double) As Double
            Return GenDoubleExt.RoundBy(Value, Increment)
        End Function

        Public Shared Function RoundTo(ByVal Value As Double, ByVal Decimals As Integer) As Double
            Return GenDoubleExt.RoundTo(Value, Decimals)
        End Function

        Public Shared Function ToDegrees(ByVal Radians As Double) As Double
            Return GenDoubleExt.ToDegrees(Radians)
        End Function

        Public Shared Function ToRadians(ByVal Degrees As Double) As Double
            Return GenDoubleExt.ToRadians(Degrees)
        End Function

        Public Shared Function Total(ByVal Values As IEnumerable(Of Double)) As Double
            If Values Is Nothing Then Return 0
            Return Values.Sum
        End Function

        ''' <summary>The percentage by which Actual differs from Target ((Actual - Target) / Target * 100; 0 when Target is 0).</summary>
        Public Shared Function Variance(ByVal Actual As Double, ByVal Target As Double) As Double
            If Target = 0 Then Return 0
            Return (Actual - Target) / Target * 100.0
        End Function

    End Class

    ''' <summary>The double helpers called unqualified or as extension methods (x.RoundTo(2), x.ToRadians, ...).</summary>
    Public Module GenDoubleExt

        <Extension()>
        Public Function Add(ByVal Value As Double, ByVal Amount As Double) As Double
            Return Value + Amount
        End Function

        <Extension()>
        Public Function Subtract(ByVal Value As Double, ByVal Amount As Double) As Double
            Return Value - Amount
        End Function

        ''' <summary>Adds Count copies of the value to the list.</summary>
        <Extension()>
        Public Sub AddValues(ByVal Items As List(Of Double), ByVal Count As Integer, ByVal Value As Double)
            For I As Integer = 1 To Count : Items.Add(Value) : Next
        End Sub

        ''' <summary>The mean of the values weighted by the weights (pairwise; 0 when the weights sum to 0).</summary>
        <Extension()>
        Public Function Average(ByVal Values As IEnumerable(Of Double), ByVal Weights As IEnumerable(Of Double)) As Double
            If Values Is Nothing OrElse Weights Is Nothing Then Return 0
            Dim Sum As Double = 0, Wgt As Double = 0
            Dim V() As Double = Values.ToArray, W() As Double = Weights.ToArray
            For I As Integer = 0 To Math.Min(V.Length, W.Length) - 1
                Sum += V(I) * W(I) : Wgt += W(I)
            Next
            If Wgt = 0 Then Return 0
            Return Sum / Wgt
        End Function

        ''' <summary>True when the value lies between the limits (inclusive, either order).</summary>
        <Extension()>
        Public Function Between(ByVal Value As Double, ByVal Limit1 As Double, ByVal Limit2 As Double) As Boolean
            Return Value >= Math.Min(Limit1, Limit2) AndAlso Value <= Math.Max(Limit1, Limit2)
        End Function

        ''' <summary>True when the value lies between the limits (inclusive, either order).</summary>
        <Extension()>
        Public Function Between(ByVal Value As Integer, ByVal Limit1 As Integer, ByVal Limit2 As Integer) As Boolean
            Return Value >= Math.Min(Limit1, Limit2) AndAlso Value <= Math.Max(Limit1, Limit2)
        End Function

        ''' <summary>The list value nearest to Value; with Angular the values are azimuths in degrees and the
        ''' distance is measured round the circle (359 is next to 1). Value itself for an empty list.</summary>
        <Extension()>
        Public Function Closest(ByVal Values As IEnumerable(Of Double), ByVal Value As Double, Optional ByVal Angular As Boolean = False) As Double
            Dim Best As Double = Value, BestDif As Double = Double.MaxValue
            If Values Is Nothing Then Return Value
            For Each V As Double In Values
                Dim Dif As Double = Math.Abs(V - Value)
                If Angular Then
                    Dif = Dif Mod 360.0
                    If Dif > 180.0 Then Dif = 360.0 - Dif
                End If
                If Dif < BestDif Then BestDif = Dif : Best = V
            Next
            Return Best
        End Function

        ''' <summary>Value / Divisor, or 0 when the divisor is 0.</summary>
        <Extension()>
        Public Function DivideBy(ByVal Value As Double, ByVal Divisor As Double) As Double
            If Divisor = 0 Then Return 0
            Return Value / Divisor
        End Function

        <Extension()>
        Public Function MultiplyBy(ByVal Value As Double, ByVal Factor As Double) As Double
            Return Value * Factor
        End Function

        ''' <summary>True when the two values differ by no more than the tolerance.</summary>
        <Extension()>
        Public Function FuzzEqual(ByVal Value1 As Double, ByVal Value2 As Double, ByVal Tolerance As Double) As Boolean
            Return Math.Abs(Value1 - Value2) <= Math.Abs(Tolerance)
        End Function

        ''' <summary>The value with its sign changed.</summary>
        <Extension()>
        Public Function Inverted(ByVal Value As Double) As Double
            Return -Value
        End Function

        ''' <summary>The value rounded to a multiple of the increment: up for a positive increment,
        ''' down for a negative one (so a box grows with -interval at its low and +interval at its high edge).</summary>
        <Extension()>
        Public Function RoundBy(ByVal Value As Double, ByVal Increment As Double) As Double
            If Increment = 0 Then Return Value
            Dim Inc As Double = Math.Abs(Increment)
            Dim Qt As Double = Value / Inc
            ' Values already on a multiple (within rounding noise) stay there.
            Dim Nr As Double = Math.Round(Qt)
            If Math.Abs(Qt - Nr) < 0.000000001 Then Return Nr * Inc
            If Increment > 0 Then Return Math.Ceiling(Qt) * Inc
            Return Math.Floor(Qt) * Inc
        End Function

        ''' <summary>The value rounded to the number of decimals (halves away from zero).</summary>
        <Extension()>
        Public Function RoundTo(ByVal Value As Double, ByVal Decimals As Integer) As Double
            If Double.IsNaN(Value) OrElse Double.IsInfinity(Value) Then Return Value
            If Decimals < 0 Then
                Dim Fac As Double = Math.Pow(10, -Decimals)
                Return Math.Round(Value / Fac, MidpointRounding.AwayFromZero) * Fac
            End If
            Return Math.Round(Value, Math.Min(Decimals, 15), MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>Radians to degrees.</summary>
        <Extension()>
        Public Function ToDegrees(ByVal Radians As Double) As Double
            Return Radians * 180.0 / Math.PI
        End Function

        ''' <summary>Degrees to radians.</summary>
        <Extension()>
        Public Function ToRadians(ByVal Degrees As Double) As Double
            Return Degrees * Math.PI / 180.0
        End Function

    End Module

    ''' <summary>Integer helpers.</summary>
    Public NotInheritable Class GenInteger

        Private Sub New()
        End Sub

        ''' <summary>Two integers held together (e.g. a first and last index).</summary>
        Public Structure IntegerPair
            Public Item1 As Integer
            Public Item2 As Integer
            Public Sub New(ByVal Item1 As Integer, ByVal Item2 As Integer)
                Me.Item1 = Item1 : Me.Item2 = Item2
            End Sub
        End Structure

        ''' <summary>Two short integers held together.</summary>
        Public Structure Int16Pair
            Public Item1 As Short
            Public Item2 As Short
            Public Sub New(ByVal Item1 As Short, ByVal Item2 As Short)
                Me.Item1 = Item1 : Me.Item2 = Item2
            End Sub
        End Structure

        Public Shared Function Add(ByVal Value As Integer, ByVal Amount As Integer) As Integer
            Return Value + Amount
        End Function

        Public Shared Function Subtract(ByVal Value As Integer, ByVal Amount As Integer) As Integer
            Return Value - Amount
        End Function

        Public Shared Function Between(ByVal Value As Integer, ByVal Limit1 As Integer, ByVal Limit2 As Integer) As Boolean
            Return GenDoubleExt.Between(Value, Limit1, Limit2)
        End Function

        Public Shared Sub CheckAdd(ByVal Items As List(Of Integer), ByVal Value As Integer)
            If Items IsNot Nothing AndAlso Not Items.Contains(Value) Then Items.Add(Value)
        End Sub

        Public Shared Function IsOdd(ByVal Value As Integer) As Boolean
            Return Value Mod 2 <> 0
        End Function

        ''' <summary>Removes repeated values from the list in place (the first of each stays); sorts it when asked.</summary>
        Public Shared Sub PurgeDups(ByVal Items As List(Of Integer), Optional ByVal SortList As Boolean = False)
            If Items Is Nothing Then Exit Sub
            Dim Seen As New HashSet(Of Integer)
            Dim Res As New List(Of Integer)
            For Each V As Integer In Items
                If Seen.Add(V) Then Res.Add(V)
            Next
            If SortList Then Res.Sort()
            Items.Clear() : Items.AddRange(Res)
        End Sub

        ''' <summary>The index of the first pair whose range (Item1 to Item2, inclusive) holds the value, or -1.</summary>
        Public Shared Function RangeOf(ByVal Ranges As List(Of IntegerPair), ByVal Value As Integer) As Integer
            If Ranges Is Nothing Then Return -1
            For I As Integer = 0 To Ranges.Count - 1
                If GenDoubleExt.Between(Value, Ranges(I).Item1, Ranges(I).Item2) Then Return I
            Next
            Return -1
        End Function

        Public Shared Function ToDouble(ByVal Value As Integer) As Double
            Return CDbl(Value)
        End Function

    End Class

    ''' <summary>Single helpers.</summary>
    Public NotInheritable Class GenSingle

        Private Sub New()
        End Sub

        ''' <summary>The single as a double with the digits it shows (0.1F gives 0.1, not 0.100000001490116).</summary>
        Public Shared Function ToDouble(ByVal Value As Single) As Double
            If Single.IsNaN(Value) OrElse Single.IsInfinity(Value) Then Return CDbl(Value)
            Return Double.Parse(Value.ToString("R", CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
        End Function

    End Class

    ''' <summary>Boolean helpers.</summary>
    Public NotInheritable Class GenBoolean

        Private Sub New()
        End Sub

        ''' <summary>Two flags held together (e.g. a file filter's import and export ability).</summary>
        Public Structure BooleanPair
            Public Item1 As Boolean
            Public Item2 As Boolean
            Public Sub New(ByVal Item1 As Boolean, ByVal Item2 As Boolean)
                Me.Item1 = Item1 : Me.Item2 = Item2
            End Sub
        End Structure

        ''' <summary>True when every flag is True (and there is at least one).</summary>
        Public Shared Function AllTrue(ByVal Flags As IEnumerable(Of Boolean)) As Boolean
            If Flags Is Nothing OrElse Not Flags.Any Then Return False
            Return Flags.All(Function(F) F)
        End Function

        ''' <summary>True when every flag is False (and there is at least one).</summary>
        Public Shared Function AllFalse(ByVal Flags As IEnumerable(Of Boolean)) As Boolean
            If Flags Is Nothing OrElse Not Flags.Any Then Return False
            Return Flags.All(Function(F) Not F)
        End Function

        Public Shared Function ToByte(ByVal Value As Boolean) As Byte
            Return If(Value, CByte(1), CByte(0))
        End Function

        ''' <summary>1 for True, 0 for False.</summary>
        Public Shared Function ToInteger(ByVal Value As Boolean) As Integer
            Return If(Value, 1, 0)
        End Function

    End Class

    ''' <summary>Angle helpers: azimuths in degrees clockwise from north, math angles in radians anticlockwise from east.</summary>
    Public Module GenMath

        Public Function Deg2Rad(ByVal Degrees As Double) As Double
            Return Degrees * Math.PI / 180.0
        End Function

        ''' <summary>An azimuth in [0, 360).</summary>
        Public Function AzimuthNormal(ByVal Azimuth As Double) As Double
            Dim Res As Double = Azimuth Mod 360.0
            If Res < 0 Then Res += 360.0
            If Res >= 360.0 Then Res -= 360.0
            Return Res
        End Function

        ''' <summary>The south azimuth (measured from south) of a north azimuth.</summary>
        Public Function AzimuthSouth(ByVal Azimuth As Double) As Double
            Return AzimuthNormal(Azimuth + 180.0)
        End Function

        ''' <summary>A north azimuth in degrees as a math angle in radians, in [0, 2 pi).</summary>
        Public Function Azimuth2Math(ByVal Azimuth As Double) As Double
            Return Deg2Rad(AzimuthNormal(90.0 - Azimuth))
        End Function

        ''' <summary>A math angle in radians as a north azimuth in degrees, in [0, 360).</summary>
        Public Function Math2Azimuth(ByVal Angle As Double) As Double
            Return AzimuthNormal(90.0 - Angle * 180.0 / Math.PI)
        End Function

        ''' <summary>Arc cosine, with the argument clamped to [-1, 1] against rounding.</summary>
        Public Function ArcCosine(ByVal Value As Double) As Double
            Return Math.Acos(Math.Max(-1.0, Math.Min(1.0, Value)))
        End Function

        ''' <summary>Arc sine, with the argument clamped to [-1, 1] against rounding.</summary>
        Public Function ArcSin(ByVal Value As Double) As Double
            Return Math.Asin(Math.Max(-1.0, Math.Min(1.0, Value)))
        End Function

        ''' <summary>The fraction Numerator / Denominator nearest to the value with a denominator below 100000
        ''' (continued fractions), e.g. 0.75 gives 3 / 4. NaN or infinity give 0 / 0.</summary>
        Public Sub RationalEstimate(ByVal Value As Double, ByRef Numerator As Integer, ByRef Denominator As Integer)
            Numerator = 0 : Denominator = 0
            If Double.IsNaN(Value) OrElse Double.IsInfinity(Value) Then Exit Sub
            Dim Sgn As Integer = If(Value < 0, -1, 1)
            Dim X As Double = Math.Abs(Value)
            Dim H0 As Long = 0, H1 As Long = 1, K0 As Long = 1, K1 As Long = 0
            For I As Integer = 1 To 40
                Dim A As Long = CLng(Math.Floor(X))
                Dim H2 As Long = A * H1 + H0, K2 As Long = A * K1 + K0
                If K2 >= 100000 OrElse H2 > Integer.MaxValue Then Exit For
                H0 = H1 : H1 = H2 : K0 = K1 : K1 = K2
                Dim Frc As Double = X - A
                If Frc < 0.000000000001 OrElse Math.Abs(H1 / CDbl(K1) - Math.Abs(Value)) < 0.000000000001 Then Exit For
                X = 1.0 / Frc
            Next
            If K1 = 0 Then Exit Sub
            Numerator = Sgn * CInt(H1) : Denominator = CInt(K1)
        End Sub

        ''' <summary>True when the two values have the same sign (zero counts as positive).</summary>
        Public Function SignCompare(ByVal Value1 As Double, ByVal Value2 As Double) As Boolean
            Return (Value1 >= 0) = (Value2 >= 0)
        End Function

    End Module

End Namespace
