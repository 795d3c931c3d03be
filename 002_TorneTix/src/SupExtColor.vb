' Converts colours between AutoCAD Color objects, index (ACI) numbers, System.Drawing colours,
' OLE-packed RGB integers and text such as names, index numbers or "r,g,b" triples. Index lookups
' go through EntityColor, and its packed RGB results pass through ECL2RGB to reach the OLE byte
' order that VB's RGB and ColorTranslator.FromOle share. ColorByLayer (256) and ColorByBlock (0)
' are the index values AutoCAD reserves for taking the colour from the layer or block.
Imports Autodesk.AutoCAD.Colors
Imports DotNetSupp

Public Module SupExtColor
    Public Const ColorByLayer As Integer = &H100
    Public Const ColorByBlock As Integer = 0

    Public Function Color2System(ByVal ColVal As Autodesk.AutoCAD.Colors.Color) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(ColVal.Red, ColVal.Green, ColVal.Blue)
    End Function

    Public Function System2Color(ByVal ColVal As System.Drawing.Color) As Autodesk.AutoCAD.Colors.Color
        Return Autodesk.AutoCAD.Colors.Color.FromRgb(ColVal.R, ColVal.G, ColVal.B)
    End Function

    Public Function ACI2System(ByVal AciCol As Integer) As System.Drawing.Color
        ' The index is narrowed with CShort, so a value outside Short's range throws an overflow.
        Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(AciCol)).ColorValue
    End Function

    Public Function ByLayerColor() As Autodesk.AutoCAD.Colors.Color
        Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(ColorByLayer))
    End Function

    Public Function ClosestACI(ByVal ChkCol As System.Drawing.Color) As Integer
        ' Pure black short-circuits to index 7 instead of going to LookUpAci. Every other colour
        ' gets whatever index LookUpAci returns for its red, green and blue.
        If ChkCol.R = 0 And ChkCol.G = 0 And ChkCol.B = 0 Then
            Return 7
        Else
            Return EntityColor.LookUpAci(ChkCol.R, ChkCol.G, ChkCol.B)
        End If
    End Function

    Public Function String2System(ByVal ColStr As String) As System.Drawing.Color
        Dim ColInt As Long = 0
        ' A comma string must have exactly three parts. RGB packs them as r + g·256 + b·65536, the
        ' layout FromOle reads. Any other part count leaves 0, which is black.
        If ColStr.Contains(",") Then
            Dim TmpSpl As String() = ColStr.Split(","c)
            If TmpSpl.Length = 3 Then
                ColInt = RGB(CInt(TmpSpl(0)), CInt(TmpSpl(1)), CInt(TmpSpl(2)))
            End If
        Else
            ' Text without a comma is read as an index with CByte, which throws above 255 or on
            ' non-numeric text.
            ColInt = ECL2RGB(EntityColor.LookUpRgb(CByte(ColStr)))
        End If
        Return System.Drawing.ColorTranslator.FromOle(CInt(ColInt))
    End Function

    Public Function String2Index(ByVal ColStr As String) As Integer
        Dim Index As Integer = 7
        If ColStr.IsValid Then
            ' Names match without regard to case. Unrecognised text, a comma string without three
            ' parts and input failing IsValid all keep the default 7.
            Select Case ColStr.ToUpper
                Case "BYBLOCK" : Index = 0
                Case "RED" : Index = 1
                Case "YELLOW" : Index = 2
                Case "GREEN" : Index = 3
                Case "CYAN" : Index = 4
                Case "BLUE" : Index = 5
                Case "MAGENTA" : Index = 6
                Case "WHITE" : Index = 7
                Case "BYLAYER" : Index = ColorByLayer
                Case Else
                    If ColStr.Contains(",") Then
                        Dim TmpSpl As List(Of String) = New List(Of String)(ColStr.Split(","c))
                        If TmpSpl.Count = 3 Then
                            Dim R As Byte = CByte(TmpSpl(0))
                            Dim G As Byte = CByte(TmpSpl(1))
                            Dim B As Byte = CByte(TmpSpl(2))
                            ' CByte limits each part to 0–255 and throws outside that range before
                            ' the lookup.
                            Index = EntityColor.LookUpAci(R, G, B)
                        End If
                    ElseIf IsNumeric(ColStr) Then
                        Index = ColStr.ToInteger
                    End If
            End Select
        End If
        Return Index
    End Function

    Public Function String2Color(ByVal ColStr As String) As Autodesk.AutoCAD.Colors.Color
        Dim NewCol As New Autodesk.AutoCAD.Colors.Color
        ' Four comma parts skip the first and use the last three as red, green and blue. Counts
        ' other than three or four return the Color as newly constructed.
        If ColStr.Contains(",") Then
            Dim TmpSpl As List(Of String) = New List(Of String)(ColStr.Split(","c))
            If TmpSpl.Count = 3 Then
                NewCol = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(CInt(TmpSpl(0))), CByte(CInt(TmpSpl(1))), CByte(CInt(TmpSpl(2))))
            ElseIf TmpSpl.Count = 4 Then
                NewCol = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(CInt(TmpSpl(1))), CByte(CInt(TmpSpl(2))), CByte(CInt(TmpSpl(3))))
            End If
        Else
            ' Text without a comma is parsed as an index number by CShort.
            NewCol = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(ColStr))
        End If
        Return NewCol
    End Function

    Public Function ACI2RGB(ByVal AciCol As Integer) As Long
        ' The index's sign is dropped before lookup, so -1 and 1 give the same RGB. A value above
        ' 255 makes CByte throw.
        Return ECL2RGB(Autodesk.AutoCAD.Colors.EntityColor.LookUpRgb(CByte(Math.Abs(AciCol))))
    End Function

    ''' <summary>
    ''' An index colour's red, green and blue as EntityColor gives them (&amp;H00RRGGBB) turned into
    ''' the OLE order (&amp;H00BBGGRR) that RGB and ColorTranslator.FromOle use.
    ''' </summary>
    Public Function ECL2RGB(ByVal EclVal As Integer) As Long
        ' &H00FF8000 (red FF, green 80, blue 00) becomes &H000080FF.
        Return CLng(EclVal >> 16 And &HFF) Or (CLng(EclVal >> 8 And &HFF) << 8) Or (CLng(EclVal And &HFF) << 16)
    End Function
End Module
