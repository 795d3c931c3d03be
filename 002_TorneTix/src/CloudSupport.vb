' Provides point-cloud file-format support: a table of format filter labels flagged for import and
' export, a point record, a lookup from class numbers to names, extraction of a class from a
' packed byte, and an opaque colour built from a point's RGB fields. The import and export lists
' are rebuilt from the same table on every call, so both always follow it.
Option Strict On
Option Explicit On
Imports System.Windows.Forms
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Threading.Thread
Imports DotNetSupp.GenBoolean

Public Module CloudSupport


    ''' <summary>
    ''' A new dictionary is built on each call. Item1 marks a format as importable and Item2 as
    ''' exportable. Keys are the display labels, and Add throws if a label is added twice.
    ''' </summary>
    Private Function CldFiltDict() As SortedDictionary(Of String, BooleanPair)

        CldFiltDict = New SortedDictionary(Of String, BooleanPair)
        ' E57 and PCG are flagged import-only, so they appear in CldImportFilters but never in
        ' CldExportFilters.
        CldFiltDict.Add("ASTM E57 Point Cloud (*.e57)", New BooleanPair(True, False))
        CldFiltDict.Add("Autodesk Point Cloud File (*.pcg)", New BooleanPair(True, False))
        CldFiltDict.Add("Comma Separated X,Y,Z Values (*.csv)", New BooleanPair(True, True))
        CldFiltDict.Add("Generic XYZ Mass Points (*.xyz)", New BooleanPair(True, True))
        CldFiltDict.Add("Generic XYZc Mass Points (*.xyzc)", New BooleanPair(True, True))
        CldFiltDict.Add("Generic XYZi Mass Points (*.xyzi)", New BooleanPair(True, True))
        CldFiltDict.Add("Leica Cyclone Point Scan (*.pts)", New BooleanPair(True, True))
        CldFiltDict.Add("Lidar Light Detection And Ranging (*.las)", New BooleanPair(True, True))
        CldFiltDict.Add("LasZip Compressed Lidar (*.laz)", New BooleanPair(True, True))
        CldFiltDict.Add("Mass Points Binary (*.mpb)", New BooleanPair(True, True))
        CldFiltDict.Add("Point Cloud Data Ascii (*.pcd)", New BooleanPair(True, True))
        CldFiltDict.Add("Topcon Point Cloud File (*.cl3)", New BooleanPair(True, True))

        Return CldFiltDict

    End Function


    Public Function CldImportFilters() As List(Of String)

        CldImportFilters = New List(Of String)

        For Each KvpObj In CldFiltDict()
            If KvpObj.Value.Item1 Then CldImportFilters.Add(KvpObj.Key)
        Next

        CldImportFilters.Sort()

    End Function

    ''' <summary>
    ''' Unlike the import list, this list is not sorted again and keeps the dictionary's key order.
    ''' </summary>
    Public Function CldExportFilters() As List(Of String)

        CldExportFilters = New List(Of String)

        For Each KvpObj In CldFiltDict()
            If KvpObj.Value.Item2 Then CldExportFilters.Add(KvpObj.Key)
        Next

    End Function

    ''' <summary>
    ''' The constructor sets S to 1. It leaves I, R, G and B at zero, so such a point has no
    ''' intensity and its colour reads as black.
    ''' </summary>
    Public Structure CloudPoint

        Dim S As Byte
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim I As Short
        Dim C As Short
        Dim R As Byte
        Dim G As Byte
        Dim B As Byte

        ''' <summary>
        ''' Arguments come as class, northing, easting, elevation, but easting goes to X and
        ''' northing to Y; for example New(2, 5000.0, 300.0, 12.0) gives X=300, Y=5000, Z=12.
        ''' </summary>
        Sub New(ByVal ClsVal As Short, ByVal NorVal As Double, _
                ByVal EasVal As Double, ByVal ElvVal As Double)

            S = CByte(1)
            C = ClsVal
            X = EasVal
            Y = NorVal
            Z = ElvVal

        End Sub

    End Structure

    ''' <summary>
    ''' Only 0 to 18 have labels; any other byte, 19 to 255, yields "Undefined Class".
    ''' </summary>
    Public Function CldClassString(ByVal ClaNum As Byte) As String

        CldClassString = ""

        Select Case ClaNum

            Case 0 : CldClassString = "Created, never classified"
            Case 1 : CldClassString = "Unclassified"
            Case 2 : CldClassString = "Ground"
            Case 3 : CldClassString = "Low vegetation"
            Case 4 : CldClassString = "Medium vegetation"
            Case 5 : CldClassString = "High vegetation"
            Case 6 : CldClassString = "Buildings"
            Case 7 : CldClassString = "Low point"
            Case 8 : CldClassString = "Model key point"
            Case 9 : CldClassString = "Water"
            Case 10 : CldClassString = "Rail"
            Case 11 : CldClassString = "Road Surface"
            Case 12 : CldClassString = "Reserved"
            Case 13 : CldClassString = "Wire - Guard (Shield)"
            Case 14 : CldClassString = "Wire - Conductor (Phase)"
            Case 15 : CldClassString = "Transmission Tower"
            Case 16 : CldClassString = "Wire-Structure Connector (Insulator)"
            Case 17 : CldClassString = "Bridge Deck"
            Case 18 : CldClassString = "High Noise"
            Case Else : CldClassString = "Undefined Class"

        End Select

    End Function

    ''' <summary>
    ''' BitArray indexes bit 0 as the least significant bit, so only the low five bits survive and
    ''' the result is always 0 to 31. For example, 165 (binary 10100101) has low bits 00101, which
    ''' gives 5.
    ''' </summary>
    Public Function ClassValue(ByVal BitCod As Byte) As Byte

        Dim CloCls As Byte = 0
        Dim ByteArray(0) As Byte
        ByteArray(0) = BitCod
        Dim ClsBits As BitArray = New BitArray(ByteArray)
        If ClsBits(0) Then CloCls += CByte(1)
        If ClsBits(1) Then CloCls += CByte(2)
        If ClsBits(2) Then CloCls += CByte(4)
        If ClsBits(3) Then CloCls += CByte(8)
        If ClsBits(4) Then CloCls += CByte(16)
        ClassValue = CloCls

    End Function

    ''' <summary>
    ''' Alpha is fixed at 255, so the colour is always fully opaque.
    ''' </summary>
    Public Function CloudColor(ByRef ChkRec As CloudPoint) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(255, ChkRec.R, ChkRec.G, ChkRec.B)
    End Function

    ''' <summary>
    ''' An unset FactorMode variable holds None, since None is the zero value.
    ''' </summary>
    Public Enum FactorMode

        None
        Add
        Subtract
        Multiply
        Divide
        Invert

    End Enum


End Module
