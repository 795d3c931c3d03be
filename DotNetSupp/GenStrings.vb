Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace DotNetSupp

    ''' <summary>String helpers.</summary>
    Public Module GenStrings

        ''' <summary>How ToCase changes the letters; the values 1 to 4 are fixed (callers cast numbers).</summary>
        Public Enum CaseMethod
            None = 0
            Upper = 1
            Lower = 2
            Sentence = 3
            Title = 4
            Proper = 5
            ProperCase = 6
        End Enum

        ''' <summary>Two strings held together.</summary>
        Public Structure StringPair
            Public Item1 As String
            Public Item2 As String
            Public Sub New(ByVal Item1 As String, ByVal Item2 As String)
                Me.Item1 = Item1 : Me.Item2 = Item2
            End Sub
            Public Overrides Function ToString() As String
                Return Item1 & "," & Item2
            End Function
        End Structure

        ' The text of a value that may be Nothing or DBNull.
        Private Function AsText(ByVal Value As Object) As String
            If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return ""
            Return Value.ToString
        End Function

        ''' <summary>True when the string holds something other than blanks (spaces); a line break alone is valid.</summary>
        <Extension()>
        Public Function IsValid(ByVal Value As String) As Boolean
            Return Value IsNot Nothing AndAlso Value.Trim(" "c).Length > 0
        End Function

        ''' <summary>True when the value's text holds something other than blanks (Nothing and DBNull are not valid).</summary>
        Public Function IsValid(ByVal Value As Object) As Boolean
            Return IsValid(AsText(Value))
        End Function

        ''' <summary>True when the string is Nothing, empty or blanks only.</summary>
        <Extension()>
        Public Function IsInvalid(ByVal Value As String) As Boolean
            Return Not IsValid(Value)
        End Function

        Public Function IsInvalid(ByVal Value As Object) As Boolean
            Return Not IsValid(Value)
        End Function

        ' Reads a number written with a dot or a comma as the decimal mark; leading/trailing blanks ignored.
        Private Function ParseDouble(ByVal Value As String, ByRef Result As Double) As Boolean
            If Value Is Nothing Then Return False
            Dim Txt As String = Value.Trim
            If Txt.Length = 0 Then Return False
            ' A station as the station format writes it ("10+50.00") is the number without its plus.
            If RegularExpressions.Regex.IsMatch(Txt, "^-?\d+\+\d+(\.\d*)?$") Then Txt = Txt.Replace("+", "")
            If Double.TryParse(Txt, NumberStyles.Float, CultureInfo.InvariantCulture, Result) Then Return True
            ' One comma and no dot is a decimal comma ("1,5" is 1.5); otherwise commas group thousands.
            If Txt.IndexOf(","c) >= 0 AndAlso Txt.IndexOf(","c) = Txt.LastIndexOf(","c) AndAlso Not Txt.Contains(".") Then
                If Double.TryParse(Txt.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, Result) Then Return True
            End If
            If Double.TryParse(Txt, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, Result) Then Return True
            If Double.TryParse(Txt, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, Result) Then Return True
            Return False
        End Function

        ''' <summary>The number the string holds, or 0 when it holds none.</summary>
        <Extension()>
        Public Function ToDouble(ByVal Value As String) As Double
            Dim Res As Double = 0
            If ParseDouble(Value, Res) Then Return Res
            Return 0
        End Function

        ''' <summary>The number a value holds (a number, a Boolean or text), or 0.</summary>
        Public Function ToDouble(ByVal Value As Object) As Double
            If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return 0
            If TypeOf Value Is String Then Return ToDouble(CStr(Value))
            If TypeOf Value Is Boolean Then Return If(CBool(Value), 1, 0)
            Try
                Return Convert.ToDouble(Value, CultureInfo.InvariantCulture)
            Catch
                Return ToDouble(Value.ToString)
            End Try
        End Function

        ''' <summary>The whole number the string holds (a decimal is rounded), or 0.</summary>
        <Extension()>
        Public Function ToInteger(ByVal Value As String) As Integer
            Dim Res As Double = 0
            If Not ParseDouble(Value, Res) Then Return 0
            If Res > Integer.MaxValue Then Return Integer.MaxValue
            If Res < Integer.MinValue Then Return Integer.MinValue
            Return CInt(Math.Round(Res))
        End Function

        Public Function ToInteger(ByVal Value As Object) As Integer
            If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return 0
            If TypeOf Value Is Boolean Then Return If(CBool(Value), 1, 0)
            If TypeOf Value Is String Then Return ToInteger(CStr(Value))
            Return ToInteger(ToDouble(Value).ToString(CultureInfo.InvariantCulture))
        End Function

        ''' <summary>The single-precision number the string holds, or 0.</summary>
        <Extension()>
        Public Function ToSingle(ByVal Value As String) As Single
            Return CSng(ToDouble(Value))
        End Function

        ''' <summary>The byte the string holds (0 to 255, clamped), or 0.</summary>
        <Extension()>
        Public Function ToByte(ByVal Value As String) As Byte
            Dim Res As Integer = ToInteger(Value)
            Return CByte(Math.Max(0, Math.Min(255, Res)))
        End Function

        ''' <summary>1 for True, 0 for False.</summary>
        <Extension()>
        Public Function ToByte(ByVal Value As Boolean) As Byte
            Return If(Value, CByte(1), CByte(0))
        End Function

        ''' <summary>True for "True", "Yes", "Y", "On", "T" or a non-zero number; False otherwise.</summary>
        <Extension()>
        Public Function ToBoolean(ByVal Value As String) As Boolean
            If Value Is Nothing Then Return False
            Select Case Value.Trim.ToUpperInvariant
                Case "TRUE", "YES", "Y", "ON", "T", ".T."
                    Return True
                Case "FALSE", "NO", "N", "OFF", "F", ".F.", ""
                    Return False
            End Select
            Dim Res As Double
            If ParseDouble(Value, Res) Then Return Res <> 0
            Return False
        End Function

        ''' <summary>The date the string holds, or Date.MinValue.</summary>
        <Extension()>
        Public Function ToDate(ByVal Value As String) As Date
            Dim Res As Date
            If Value Is Nothing Then Return Date.MinValue
            If Date.TryParse(Value.Trim, CultureInfo.CurrentCulture, DateTimeStyles.None, Res) Then Return Res
            If Date.TryParse(Value.Trim, CultureInfo.InvariantCulture, DateTimeStyles.None, Res) Then Return Res
            If Value.Trim.Length = 8 AndAlso Date.TryParseExact(Value.Trim, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, Res) Then Return Res
            Return Date.MinValue
        End Function

        ''' <summary>A slope given as "1:4", "25%" or a plain ratio, as a ratio (rise over run).</summary>
        <Extension()>
        Public Function ToSlope(ByVal Value As String) As Double
            If Not IsValid(Value) Then Return 0
            Dim Txt As String = Value.Trim
            If Txt.EndsWith("%") Then Return ToDouble(Txt.TrimEnd("%"c)) / 100.0
            If Txt.Contains(":") Then
                Dim Prt() As String = Txt.Split(":"c)
                Dim Rise As Double = ToDouble(Prt(0))
                Dim Run As Double = ToDouble(Prt(1))
                If Run = 0 Then Return 0
                Return Rise / Run
            End If
            Return ToDouble(Txt)
        End Function

        ''' <summary>The string in quotes (Quote on both sides).</summary>
        <Extension()>
        Public Function InQuotes(ByVal Value As String, Optional ByVal Quote As String = """") As String
            Return Quote & Value & Quote
        End Function

        ''' <summary>The string without one pair of surrounding quotes (" or ').</summary>
        <Extension()>
        Public Function UnQuote(ByVal Value As String) As String
            If Value Is Nothing Then Return ""
            Dim Txt As String = Value.Trim
            If Txt.Length >= 2 AndAlso ((Txt.StartsWith("""") AndAlso Txt.EndsWith("""")) OrElse (Txt.StartsWith("'") AndAlso Txt.EndsWith("'"))) Then
                Return Txt.Substring(1, Txt.Length - 2)
            End If
            Return Txt
        End Function

        ' The separators a split uses: an empty separator means blanks and dots.
        Private Function Separators(ByVal Sep As String) As String()
            If String.IsNullOrEmpty(Sep) Then Return New String() {" ", ".", vbTab}
            Return New String() {Sep}
        End Function

        ''' <summary>The part after the last separator (an empty separator splits at blanks and dots), or the whole string.</summary>
        <Extension()>
        Public Function SplitLast(ByVal Value As String, ByVal Sep As String) As String
            If Value Is Nothing Then Return ""
            Dim Pos As Integer = -1, Len As Integer = 0
            For Each S As String In Separators(Sep)
                Dim P As Integer = Value.LastIndexOf(S, StringComparison.Ordinal)
                If P > Pos Then Pos = P : Len = S.Length
            Next
            If Pos < 0 Then Return Value
            Return Value.Substring(Pos + Len)
        End Function

        ''' <summary>The part before the first separator (an empty separator splits at blanks and dots), or the whole string.</summary>
        <Extension()>
        Public Function SplitFirst(ByVal Value As String, ByVal Sep As String) As String
            If Value Is Nothing Then Return ""
            Dim Pos As Integer = -1
            For Each S As String In Separators(Sep)
                Dim P As Integer = Value.IndexOf(S, StringComparison.Ordinal)
                If P >= 0 AndAlso (Pos < 0 OrElse P < Pos) Then Pos = P
            Next
            If Pos < 0 Then Return Value
            Return Value.Substring(0, Pos)
        End Function

        ''' <summary>The string cut into pieces of Length characters (the last may be shorter), trimmed if asked.</summary>
        <Extension()>
        Public Function SplitLength(ByVal Value As String, ByVal Length As Integer, Optional ByVal TrimAll As Boolean = False) As List(Of String)
            Dim Res As New List(Of String)
            If Value Is Nothing OrElse Length <= 0 Then Return Res
            For Pos As Integer = 0 To Value.Length - 1 Step Length
                Dim Prt As String = Value.Substring(Pos, Math.Min(Length, Value.Length - Pos))
                Res.Add(If(TrimAll, Prt.Trim, Prt))
            Next
            Return Res
        End Function

        ''' <summary>The items of a separated string as a list (items trimmed).</summary>
        <Extension()>
        Public Function ToList(ByVal Value As String, ByVal Sep As String) As List(Of String)
            Dim Res As New List(Of String)
            If Value Is Nothing Then Return Res
            For Each Itm As String In Value.Split(New String() {Sep}, StringSplitOptions.None)
                Res.Add(Itm.Trim)
            Next
            Return Res
        End Function

        ''' <summary>The text between the first StartTag and the EndTag after it ("" when StartTag is missing;
        ''' to the end when EndTag is missing).</summary>
        <Extension()>
        Public Function Extract(ByVal Value As String, ByVal StartTag As String, ByVal EndTag As String) As String
            If Value Is Nothing OrElse String.IsNullOrEmpty(StartTag) Then Return ""
            Dim Beg As Integer = Value.IndexOf(StartTag, StringComparison.Ordinal)
            If Beg < 0 Then Return ""
            Beg += StartTag.Length
            Dim Fin As Integer = If(String.IsNullOrEmpty(EndTag), -1, Value.IndexOf(EndTag, Beg, StringComparison.Ordinal))
            If Fin < 0 Then Return Value.Substring(Beg)
            Return Value.Substring(Beg, Fin - Beg)
        End Function

        ''' <summary>The string left-justified in Length characters: padded with PadChr or cut.</summary>
        <Extension()>
        Public Function LeftSet(ByVal Value As String, ByVal Length As Integer, Optional ByVal PadChr As String = " ") As String
            If Value Is Nothing Then Value = ""
            If Value.Length >= Length Then Return Value.Substring(0, Math.Max(0, Length))
            Dim Pad As Char = If(String.IsNullOrEmpty(PadChr), " "c, PadChr(0))
            Return Value.PadRight(Length, Pad)
        End Function

        ''' <summary>The last Count characters, padded on the left with PadChr when the string is shorter
        ''' (no padding when PadChr is empty).</summary>
        <Extension()>
        Public Function RightChars(ByVal Value As String, ByVal Count As Integer, Optional ByVal PadChr As String = "") As String
            If Value Is Nothing Then Value = ""
            If Value.Length >= Count Then Return Value.Substring(Value.Length - Count)
            If String.IsNullOrEmpty(PadChr) Then Return Value
            Return Value.PadLeft(Count, PadChr(0))
        End Function

        ''' <summary>Writes NewText into Target from the 1-based column Start, Width characters wide
        ''' (Target is padded with blanks when it is shorter).</summary>
        Public Sub SetMiddle(ByRef Target As String, ByVal Start As Integer, ByVal Width As Integer, ByVal NewText As String)
            If Target Is Nothing Then Target = ""
            If Start < 1 OrElse Width <= 0 Then Exit Sub
            If NewText Is Nothing Then NewText = ""
            Dim Txt As String = NewText.PadRight(Width).Substring(0, Width)
            If Target.Length < Start - 1 + Width Then Target = Target.PadRight(Start - 1 + Width)
            Target = Target.Substring(0, Start - 1) & Txt & Target.Substring(Start - 1 + Width)
        End Sub

        ''' <summary>The string with its letters changed by the method.</summary>
        <Extension()>
        Public Function ToCase(ByVal Value As String, ByVal Method As CaseMethod) As String
            If Value Is Nothing Then Return ""
            Select Case Method
                Case CaseMethod.Upper
                    Return Value.ToUpper
                Case CaseMethod.Lower
                    Return Value.ToLower
                Case CaseMethod.Sentence
                    Dim Low As String = Value.ToLower
                    Dim Sb As New StringBuilder(Low)
                    Dim NewSen As Boolean = True
                    For I As Integer = 0 To Sb.Length - 1
                        If Char.IsLetter(Sb(I)) Then
                            If NewSen Then Sb(I) = Char.ToUpper(Sb(I))
                            NewSen = False
                        ElseIf Sb(I) = "."c OrElse Sb(I) = "!"c OrElse Sb(I) = "?"c Then
                            NewSen = True
                        End If
                    Next
                    Return Sb.ToString
                Case CaseMethod.Title, CaseMethod.Proper, CaseMethod.ProperCase
                    Return CultureInfo.CurrentCulture.TextInfo.ToTitleCase(Value.ToLower)
                Case Else
                    Return Value
            End Select
        End Function

        Public Function ToCase(ByVal Value As String, ByVal Method As Integer) As String
            Return ToCase(Value, CType(Method, CaseMethod))
        End Function

        ''' <summary>The string's characters as a list; with Words the string is split at blanks instead.</summary>
        <Extension()>
        Public Function CharList(ByVal Value As String, Optional ByVal Words As Boolean = False) As List(Of String)
            Dim Res As New List(Of String)
            If Value Is Nothing Then Return Res
            If Words Then
                Res.AddRange(Value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
            Else
                For Each C As Char In Value
                    Res.Add(C.ToString)
                Next
            End If
            Return Res
        End Function

        ''' <summary>How many times Find occurs in the string.</summary>
        <Extension()>
        Public Function CharOccurs(ByVal Value As String, ByVal Find As String) As Integer
            If String.IsNullOrEmpty(Value) OrElse String.IsNullOrEmpty(Find) Then Return 0
            Dim Cnt As Integer = 0, Pos As Integer = Value.IndexOf(Find, StringComparison.Ordinal)
            While Pos >= 0
                Cnt += 1
                Pos = Value.IndexOf(Find, Pos + Find.Length, StringComparison.Ordinal)
            End While
            Return Cnt
        End Function

        ''' <summary>The whole number as a double.</summary>
        <Extension()>
        Public Function ToDouble(ByVal Value As Integer) As Double
            Return CDbl(Value)
        End Function

        ''' <summary>The part at the 0-based index when the string is split at the separator (an empty separator
        ''' splits at blanks and dots, runs counting once); "" past the last part.</summary>
        <Extension()>
        Public Function SplitIndex(ByVal Value As String, ByVal Index As Integer, ByVal Sep As String) As String
            If Value Is Nothing OrElse Index < 0 Then Return ""
            Dim Prt() As String = Value.Split(Separators(Sep), If(String.IsNullOrEmpty(Sep), StringSplitOptions.RemoveEmptyEntries, StringSplitOptions.None))
            If Index >= Prt.Length Then Return ""
            Return Prt(Index)
        End Function

        ''' <summary>Adds the item to the list unless it is already there.</summary>
        <Extension()>
        Public Sub CheckAdd(Of T)(ByVal Items As List(Of T), ByVal Item As T)
            If Items IsNot Nothing AndAlso Not Items.Contains(Item) Then Items.Add(Item)
        End Sub

        ''' <summary>Adds the text to the combo box's items unless it is there already.</summary>
        Public Sub CheckAdd(ByVal Items As System.Windows.Forms.ComboBox, ByVal Item As String)
            GenForms.CheckAdd(Items, Item)
        End Sub

        ''' <summary>True when the list holds the string (case ignored when asked).</summary>
        Public Function Contains(ByVal Items As IEnumerable(Of String), ByVal Item As String, Optional ByVal IgnoreCase As Boolean = False) As Boolean
            If Items Is Nothing Then Return False
            Dim Cmp As StringComparison = If(IgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
            For Each Itm As String In Items
                If String.Equals(Itm, Item, Cmp) Then Return True
            Next
            Return False
        End Function

        ''' <summary>The number of decimals a number's text holds.</summary>
        <Extension()>
        Public Function DecLength(ByVal Value As String) As Integer
            If Value Is Nothing Then Return 0
            Dim Txt As String = Value.Trim
            Dim Exp As Integer = Txt.IndexOfAny(New Char() {"E"c, "e"c})
            If Exp >= 0 Then Txt = Txt.Substring(0, Exp)
            Dim Pos As Integer = Txt.LastIndexOfAny(New Char() {"."c, ","c})
            If Pos < 0 Then Return 0
            Return Txt.Length - Pos - 1
        End Function

        ''' <summary>The items joined with the separator.</summary>
        Public Function Joined(ByVal Items As IEnumerable(Of String), ByVal Sep As String) As String
            If Items Is Nothing Then Return ""
            Return String.Join(Sep, Items)
        End Function

        ''' <summary>The items with their blanks trimmed, the empty ones left out ("a  b" split at blanks gives a, b).</summary>
        Public Function Trimmed(ByVal Items As IEnumerable(Of String)) As List(Of String)
            If Items Is Nothing Then Return New List(Of String)
            Return Items.Select(Function(S) If(S Is Nothing, "", S.Trim)).Where(Function(S) S.Length > 0).ToList
        End Function

        ''' <summary>The digits, signs and decimal marks of the string only.</summary>
        <Extension()>
        Public Function Numbers(ByVal Value As String) As String
            If Value Is Nothing Then Return ""
            Dim Sb As New StringBuilder
            For Each C As Char In Value
                If Char.IsDigit(C) OrElse C = "."c OrElse C = "-"c OrElse C = "+"c Then Sb.Append(C)
            Next
            Return Sb.ToString
        End Function

        ''' <summary>The string without its letters.</summary>
        <Extension()>
        Public Function StripAlpha(ByVal Value As String) As String
            If Value Is Nothing Then Return ""
            Return New String(Value.Where(Function(C) Not Char.IsLetter(C)).ToArray)
        End Function

        ''' <summary>The string without blanks and tabs.</summary>
        <Extension()>
        Public Function StripSpaces(ByVal Value As String) As String
            If Value Is Nothing Then Return ""
            Return Value.Replace(" ", "").Replace(vbTab, "")
        End Function

        ''' <summary>The string with runs of blanks (and tabs) shrunk to one blank.</summary>
        <Extension()>
        Public Function StripDouble(ByVal Value As String) As String
            If Value Is Nothing Then Return ""
            Dim Txt As String = Value.Replace(vbTab, " ")
            While Txt.Contains("  ")
                Txt = Txt.Replace("  ", " ")
            End While
            Return Txt
        End Function

        ''' <summary>The number in the string: everything but digits, the decimal point and a leading minus
        ''' removed; with FirstOnly only the first run of such characters is kept.</summary>
        <Extension()>
        Public Function StripNonNumber(ByVal Value As String, Optional ByVal FirstOnly As Boolean = False) As String
            If Value Is Nothing Then Return ""
            Dim Sb As New StringBuilder
            Dim InNum As Boolean = False
            For I As Integer = 0 To Value.Length - 1
                Dim C As Char = Value(I)
                Dim IsNum As Boolean = Char.IsDigit(C) OrElse C = "."c OrElse
                    (C = "-"c AndAlso Sb.Length = 0 AndAlso I + 1 < Value.Length AndAlso (Char.IsDigit(Value(I + 1)) OrElse Value(I + 1) = "."c))
                If IsNum Then
                    Sb.Append(C) : InNum = True
                ElseIf InNum AndAlso FirstOnly Then
                    Exit For
                End If
            Next
            Return Sb.ToString
        End Function

        ''' <summary>The string with the characters not allowed in names (\/:*?"&lt;&gt;|, control characters) replaced by Replacement.</summary>
        <Extension()>
        Public Function StripSpecial(ByVal Value As String, Optional ByVal Replacement As String = "") As String
            If Value Is Nothing Then Return ""
            Dim Sb As New StringBuilder
            For Each C As Char In Value
                If Char.IsControl(C) OrElse "\/:*?""<>|".IndexOf(C) >= 0 Then
                    Sb.Append(Replacement)
                Else
                    Sb.Append(C)
                End If
            Next
            Return Sb.ToString
        End Function

        ''' <summary>The string cut at its first NUL character (the terminator of a fixed-length field).</summary>
        <Extension()>
        Public Function StripTerminator(ByVal Value As String) As String
            If Value Is Nothing Then Return ""
            Dim Pos As Integer = Value.IndexOf(ChrW(0))
            If Pos >= 0 Then Return Value.Substring(0, Pos)
            Return Value
        End Function

        ''' <summary>The string without the given characters at its end.</summary>
        <Extension()>
        Public Function StripEndingChars(ByVal Value As String, ByVal Chars As String) As String
            If Value Is Nothing Then Return ""
            If String.IsNullOrEmpty(Chars) Then Return Value
            Return Value.TrimEnd(Chars.ToCharArray)
        End Function

        ''' <summary>The string without any of the given characters.</summary>
        <Extension()>
        Public Function RemoveChars(ByVal Value As String, ByVal Chars As String) As String
            If Value Is Nothing Then Return ""
            If String.IsNullOrEmpty(Chars) Then Return Value
            Return New String(Value.Where(Function(C) Chars.IndexOf(C) < 0).ToArray)
        End Function

        ''' <summary>The string with every Find replaced, repeated until none is left (when Replace does not hold Find).</summary>
        <Extension()>
        Public Function ReplaceAll(ByVal Value As String, ByVal Find As String, ByVal Replace As String) As String
            If Value Is Nothing Then Return ""
            If String.IsNullOrEmpty(Find) Then Return Value
            If Replace Is Nothing Then Replace = ""
            If Replace.Contains(Find) Then Return Value.Replace(Find, Replace)
            While Value.Contains(Find)
                Value = Value.Replace(Find, Replace)
            End While
            Return Value
        End Function

        ''' <summary>Writes the text to the file (replacing it).</summary>
        Public Sub SaveFile(ByVal Value As String, ByVal FilNam As String)
            File.WriteAllText(FilNam, If(Value, ""))
        End Sub

        Public Sub SaveFile(ByVal Lines As IEnumerable(Of String), ByVal FilNam As String)
            File.WriteAllLines(FilNam, Lines)
        End Sub

        ''' <summary>The separator a list string uses: its first character that is not a letter, digit or blank ("," when none).</summary>
        <Extension()>
        Public Function SplitChar(ByVal Value As String) As Char
            If Value IsNot Nothing Then
                For Each C As Char In Value
                    If Not Char.IsLetterOrDigit(C) AndAlso C <> " "c Then Return C
                Next
            End If
            Return ","c
        End Function

        ''' <summary>A copy of the list without repeated items (the first of each kept, order kept).</summary>
        Public Function RemoveDups(ByVal Items As List(Of String)) As List(Of String)
            If Items Is Nothing Then Return New List(Of String)
            Return Items.Distinct.ToList
        End Function

        ''' <summary>The string with every character but letters, digits and . - _ replaced by a blank.</summary>
        <Extension()>
        Public Function BlankSpecial(ByVal Value As String) As String
            If Value Is Nothing Then Return ""
            Return New String(Value.Select(Function(C) If(Char.IsLetterOrDigit(C) OrElse C = "."c OrElse C = "-"c OrElse C = "_"c, C, " "c)).ToArray)
        End Function

        ''' <summary>Sorts the list in place: numbers by value first, then the other strings alphabetically.</summary>
        Public Sub SortNumericAlpha(ByVal Items As List(Of String))
            If Items Is Nothing Then Exit Sub
            Items.Sort(AddressOf CompareNumericAlpha)
        End Sub

        Private Function CompareNumericAlpha(ByVal A As String, ByVal B As String) As Integer
            Dim Na, Nb As Double
            Dim IsA As Boolean = ParseDouble(A, Na), IsB As Boolean = ParseDouble(B, Nb)
            If IsA AndAlso IsB Then Return Na.CompareTo(Nb)
            If IsA Then Return -1
            If IsB Then Return 1
            ' Both alphanumeric: compare the runs of digits by value ("P2" before "P10").
            Return NaturalCompare(If(A, ""), If(B, ""))
        End Function

        Private Function NaturalCompare(ByVal A As String, ByVal B As String) As Integer
            Dim Ia As Integer = 0, Ib As Integer = 0
            While Ia < A.Length AndAlso Ib < B.Length
                If Char.IsDigit(A(Ia)) AndAlso Char.IsDigit(B(Ib)) Then
                    Dim Sa As Integer = Ia, Sb As Integer = Ib
                    While Ia < A.Length AndAlso Char.IsDigit(A(Ia)) : Ia += 1 : End While
                    While Ib < B.Length AndAlso Char.IsDigit(B(Ib)) : Ib += 1 : End While
                    Dim Va As Decimal = Decimal.Parse(A.Substring(Sa, Math.Min(Ia - Sa, 28)), CultureInfo.InvariantCulture)
                    Dim Vb As Decimal = Decimal.Parse(B.Substring(Sb, Math.Min(Ib - Sb, 28)), CultureInfo.InvariantCulture)
                    If Va <> Vb Then Return Va.CompareTo(Vb)
                Else
                    Dim C As Integer = String.Compare(A(Ia).ToString, B(Ib).ToString, StringComparison.OrdinalIgnoreCase)
                    If C <> 0 Then Return C
                    Ia += 1 : Ib += 1
                End If
            End While
            Return (A.Length - Ia).CompareTo(B.Length - Ib)
        End Function

    End Module

End Namespace
