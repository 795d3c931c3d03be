' Host stand-in: Autodesk.AutoCAD.Colors, the drawing colours (index colours, true colours, ByLayer/ByBlock).
Namespace Autodesk.AutoCAD.Colors

    Public Enum ColorMethod As Byte
        ByLayer = 192
        ByBlock = 193
        ByColor = 194
        ByAci = 195
        ByPen = 196
        Foreground = 197
        LayerOff = 198
        LayerFrozen = 199
        None = 200
    End Enum

    ''' <summary>The colour an entity carries: a method with an index or red, green and blue.</summary>
    Public Structure EntityColor
        Private ReadOnly mMethod As ColorMethod
        Private ReadOnly mIndex As Short
        Private ReadOnly mR As Byte
        Private ReadOnly mG As Byte
        Private ReadOnly mB As Byte

        Private Shared ReadOnly Palette As Integer() = BuildPalette()

        Public Sub New(method As ColorMethod)
            mMethod = method
            mIndex = If(method = ColorMethod.ByBlock, 0S, If(method = ColorMethod.ByLayer, 256S, 7S))
        End Sub

        Public Sub New(red As Byte, green As Byte, blue As Byte)
            mMethod = ColorMethod.ByColor
            mR = red
            mG = green
            mB = blue
            mIndex = LookUpAci(red, green, blue)
        End Sub

        ''' <summary>An index colour; 0 is ByBlock and 256 ByLayer.</summary>
        Public Sub New(method As ColorMethod, index As Short)
            If index = 0 Then
                mMethod = ColorMethod.ByBlock
            ElseIf index = 256 Then
                mMethod = ColorMethod.ByLayer
            Else
                mMethod = method
            End If
            mIndex = index
            If index >= 1 AndAlso index <= 255 Then
                Dim Rgb As Integer = Palette(index)
                mR = CByte((Rgb >> 16) And 255)
                mG = CByte((Rgb >> 8) And 255)
                mB = CByte(Rgb And 255)
            End If
        End Sub

        Public ReadOnly Property ColorMethod As ColorMethod
            Get
                Return If(mMethod = 0, ColorMethod.ByLayer, mMethod)
            End Get
        End Property

        Public ReadOnly Property ColorIndex As Short
            Get
                If mMethod = 0 Then Return 256
                Return mIndex
            End Get
        End Property

        Public ReadOnly Property Red As Byte
            Get
                Return mR
            End Get
        End Property

        Public ReadOnly Property Green As Byte
            Get
                Return mG
            End Get
        End Property

        Public ReadOnly Property Blue As Byte
            Get
                Return mB
            End Get
        End Property

        ''' <summary>Red, green and blue as &amp;H00RRGGBB.</summary>
        Public ReadOnly Property TrueColor As Integer
            Get
                Return (CInt(mR) << 16) Or (CInt(mG) << 8) Or mB
            End Get
        End Property

        ''' <summary>The red, green and blue of an index colour, as &amp;H00RRGGBB.</summary>
        Public Shared Function LookUpRgb(colorIndex As Byte) As Integer
            Return Palette(colorIndex)
        End Function

        ''' <summary>The index colour (1 to 255) nearest to red, green and blue.</summary>
        Public Shared Function LookUpAci(red As Byte, green As Byte, blue As Byte) As Byte
            Dim Best As Integer = 7, BestD As Long = Long.MaxValue
            For I As Integer = 1 To 255
                Dim P As Integer = Palette(I)
                Dim Dr As Long = ((P >> 16) And 255) - CInt(red)
                Dim Dg As Long = ((P >> 8) And 255) - CInt(green)
                Dim Db As Long = (P And 255) - CInt(blue)
                Dim D As Long = Dr * Dr + Dg * Dg + Db * Db
                If D < BestD Then
                    BestD = D
                    Best = I
                End If
            Next
            Return CByte(Best)
        End Function

        ''' <summary>The host's 256 index colours: 1 to 9 fixed, 10 to 249 by hue (15 degrees a step of ten),
        ''' each step at five shades, full and half saturation, then six greys.</summary>
        Private Shared Function BuildPalette() As Integer()
            Dim P(255) As Integer
            Dim Fixed As Integer() = {&H0, &HFF0000, &HFFFF00, &HFF00, &HFFFF, &HFF, &HFF00FF, &HFFFFFF, &H808080, &HC0C0C0}
            Array.Copy(Fixed, P, 10)
            Dim Shade As Double() = {1.0, 0.8, 0.6, 0.5, 0.3}
            For I As Integer = 10 To 249
                Dim Hue As Double = ((I - 10) \ 10) * 15.0
                Dim Sub10 As Integer = (I - 10) Mod 10
                Dim V As Double = 255 * Shade(Sub10 \ 2)
                Dim Half As Boolean = (Sub10 Mod 2) = 1
                Dim R As Double = HueChannel(Hue + 120), G As Double = HueChannel(Hue), B As Double = HueChannel(Hue - 120)
                If Half Then
                    R = R + (1 - R) * 0.5 : G = G + (1 - G) * 0.5 : B = B + (1 - B) * 0.5
                End If
                P(I) = (CInt(Math.Floor(R * V)) << 16) Or (CInt(Math.Floor(G * V)) << 8) Or CInt(Math.Floor(B * V))
            Next
            Dim Grey As Integer() = {51, 80, 105, 130, 190, 255}
            For I As Integer = 0 To 5
                P(250 + I) = (Grey(I) << 16) Or (Grey(I) << 8) Or Grey(I)
            Next
            Return P
        End Function

        ''' <summary>One channel of a fully saturated hue: red is HueChannel(h + 120), green h, blue h - 120.</summary>
        Private Shared Function HueChannel(h As Double) As Double
            ' The green channel of hue h (degrees): rises 0..60, full 60..180, falls 180..240, zero after.
            h = ((h Mod 360) + 360) Mod 360
            If h < 60 Then Return h / 60
            If h < 180 Then Return 1
            If h < 240 Then Return (240 - h) / 60
            Return 0
        End Function
    End Structure

    ''' <summary>A drawing colour.</summary>
    Public NotInheritable Class Color
        Private ReadOnly mEnt As EntityColor

        ''' <summary>A ByLayer colour.</summary>
        Public Sub New()
            mEnt = New EntityColor(ColorMethod.ByLayer)
        End Sub

        Private Sub New(ent As EntityColor)
            mEnt = ent
        End Sub

        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Return New Color(New EntityColor(red, green, blue))
        End Function

        ''' <summary>An index colour; index 0 gives ByBlock and 256 ByLayer.</summary>
        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            If colorMethod = ColorMethod.ByLayer Then Return New Color(New EntityColor(ColorMethod.ByLayer))
            If colorMethod = ColorMethod.ByBlock Then Return New Color(New EntityColor(ColorMethod.ByBlock))
            If colorMethod = ColorMethod.None Then Return New Color(New EntityColor(ColorMethod.None))
            If colorIndex < 0 OrElse colorIndex > 256 Then Throw New ArgumentOutOfRangeException(NameOf(colorIndex))
            Return New Color(New EntityColor(colorMethod, colorIndex))
        End Function

        Public ReadOnly Property EntityColor As EntityColor
            Get
                Return mEnt
            End Get
        End Property

        Public ReadOnly Property ColorMethod As ColorMethod
            Get
                Return mEnt.ColorMethod
            End Get
        End Property

        Public ReadOnly Property ColorIndex As Short
            Get
                Return mEnt.ColorIndex
            End Get
        End Property

        Public ReadOnly Property Red As Byte
            Get
                Return mEnt.Red
            End Get
        End Property

        Public ReadOnly Property Green As Byte
            Get
                Return mEnt.Green
            End Get
        End Property

        Public ReadOnly Property Blue As Byte
            Get
                Return mEnt.Blue
            End Get
        End Property

        Public ReadOnly Property ColorValue As System.Drawing.Color
            Get
                Return System.Drawing.Color.FromArgb(mEnt.Red, mEnt.Green, mEnt.Blue)
            End Get
        End Property

        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return ColorMethod = ColorMethod.ByLayer
            End Get
        End Property

        Public ReadOnly Property IsByBlock As Boolean
            Get
                Return ColorMethod = ColorMethod.ByBlock
            End Get
        End Property

        ''' <summary>As the host shows it: BYLAYER, BYBLOCK, the index, or "r,g,b".</summary>
        Public ReadOnly Property ColorNameForDisplay As String
            Get
                Select Case ColorMethod
                    Case ColorMethod.ByLayer : Return "BYLAYER"
                    Case ColorMethod.ByBlock : Return "BYBLOCK"
                    ' Index colours 1 to 7 show their number here, where AutoCAD gives their
                    ' colour names, such as red for 1.
                    Case ColorMethod.ByColor : Return Red & "," & Green & "," & Blue
                    Case Else : Return ColorIndex.ToString()
                End Select
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return ColorNameForDisplay
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim C As Color = TryCast(obj, Color)
            Return C IsNot Nothing AndAlso C.ColorMethod = ColorMethod AndAlso C.ColorIndex = ColorIndex AndAlso
                C.Red = Red AndAlso C.Green = Green AndAlso C.Blue = Blue
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return (CInt(ColorMethod) << 24) Xor mEnt.TrueColor Xor ColorIndex
        End Function
    End Class

    Public Enum TransparencyMethod
        ByLayer = 0
        ByBlock = 1
        ByAlpha = 2
        ErrorValue = 3
    End Enum

    ''' <summary>How see-through an entity or layer is: by layer, by block, or an alpha (0 clear to 255 solid).</summary>
    Public Structure Transparency
        Private ReadOnly mMethod As TransparencyMethod
        Private ReadOnly mAlpha As Byte

        Public Sub New(alpha As Byte)
            mMethod = TransparencyMethod.ByAlpha
            mAlpha = alpha
        End Sub

        Public Sub New(method As TransparencyMethod)
            mMethod = method
            mAlpha = 255
        End Sub

        Public ReadOnly Property Alpha As Byte
            Get
                Return mAlpha
            End Get
        End Property

        Public Shared Operator =(a As Transparency, b As Transparency) As Boolean
            Return a.mMethod = b.mMethod AndAlso (a.mMethod <> TransparencyMethod.ByAlpha OrElse a.mAlpha = b.mAlpha)
        End Operator

        Public Shared Operator <>(a As Transparency, b As Transparency) As Boolean
            Return Not a = b
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Transparency AndAlso DirectCast(obj, Transparency) = Me
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return (CInt(mMethod) << 8) Or mAlpha
        End Function
    End Structure

End Namespace
