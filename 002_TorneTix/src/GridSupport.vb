' Builds the list of grid file formats this program can read or write and picks a grid output
' variant. GrdFiltDict holds every format description with an import flag and an export flag.
' GrdImportFilters and GrdExportFilters both read that table. GridHeader lays out the fixed-length
' header fields of a grid file.
Imports DotNetSupp.GenBoolean

Public Module GridSupport
    Public Const GrdIds As String = "MapWorks Surface Grid"
    ''' <summary>
    ''' Returns a new dictionary on each call, keyed by the filter text. Item1 of each pair marks
    ''' import support and Item2 marks export support. Add throws on a duplicate key, so each
    ''' description must be unique, as with the two different "*.grd" entries.
    ''' </summary>
    Private Function GrdFiltDict() As SortedDictionary(Of String, BooleanPair)
        GrdFiltDict = New SortedDictionary(Of String, BooleanPair)
        With GrdFiltDict
            '                Import Export
            .Add("Carlson SurvCADD Grid (*.grd)", New BooleanPair(True, True))
            .Add("Comma Separate ASCII (*.csv)", New BooleanPair(False, True))
            .Add("Drawing Exchange File (*.dxf)", New BooleanPair(False, True))
            .Add("ENVI Raster Band Interleaved (*.bil)", New BooleanPair(True, True))
            .Add("Erdas Imagine Raster Image (*.img)", New BooleanPair(True, True))
            .Add("ESRI ArcInfo Interchange File (*.e00)", New BooleanPair(True, False))
            .Add("ESRI ArcView Ascii Grid (*.asc)", New BooleanPair(True, True))
            .Add("ESRI ArcView Grid Float (*.flt)", New BooleanPair(True, True))
            .Add("ESRI ArcGrid Floating Point (w001001.adf)", New BooleanPair(True, False))
            .Add("GeoReferenced Tagged Image Format (*.tif)", New BooleanPair(True, True))
            .Add("Grid Exchange File (*.gxf)", New BooleanPair(True, True))
            ' The key is built from GrdIds, so changing that constant also changes this filter's
            ' text.
            .Add(GrdIds & " (*.msg)", New BooleanPair(True, True))
            .Add("NGA Digital Terrain Elev Level 0 (*.dt0)", New BooleanPair(True, False))
            .Add("NGA Digital Terrain Elev Level 1 (*.dt1)", New BooleanPair(True, False))
            .Add("NGA Digital Terrain Elev Level 2 (*.dt2)", New BooleanPair(True, False))
            .Add("SAGA Binary Grid (*.sdat)", New BooleanPair(True, True))
            .Add("Surfer Ascii/Binary Grid (*.grd)", New BooleanPair(True, True))
            .Add("USGS Digital Elevation Model (*.dem)", New BooleanPair(True, False))
            .Add("VTP Binary Terrain (*.bt)", New BooleanPair(True, True))
        End With
    End Function
    Public Function GrdImportFilters() As List(Of String)
        GrdImportFilters = New List(Of String)
        ' Keeps only the formats whose import flag is set.
        For Each KeyValue As KeyValuePair(Of String, BooleanPair) In GrdFiltDict()
            If KeyValue.Value.Item1 Then GrdImportFilters.Add(KeyValue.Key)
        Next
        GrdImportFilters.Sort()
    End Function
    Public Function GrdExportFilters() As List(Of String)
        GrdExportFilters = New List(Of String)
        ' The SortedDictionary already returns its keys in order, so the export list comes out
        ' ordered even without a Sort call.
        For Each KeyValue As KeyValuePair(Of String, BooleanPair) In GrdFiltDict()
            If KeyValue.Value.Item2 Then GrdExportFilters.Add(KeyValue.Key)
        Next
    End Function
    Public Function GrdOutputOption(ByVal FltStr As String) As Integer
        'Option=0->nothing; FltNdx=1->Carlson; 2->Ascii; 3->Binary
        GrdOutputOption = 0
        ' The check ignores case because both sides are compared in upper case. For example,
        ' "Surfer Ascii/Binary Grid (*.grd)" has no "CARLSON" but does have "ASCII", so the result
        ' is 2. Any filter without "*.grd" returns 0.
        If FltStr.ToUpper.Contains("*.GRD") Then 'choice depends on if carlson prefix
            If FltStr.ToUpper.Contains("CARLSON") Then
                GrdOutputOption = 1
            ElseIf FltStr.ToUpper.Contains("ASCII") Then
                GrdOutputOption = 2
            Else
                GrdOutputOption = 3
            End If
        End If
    End Function
    Public Structure GridHeader
        ''' <summary>
        ''' VBFixedString sets the string lengths for VB file I/O, which keeps the byte layout
        ''' fixed.
        ''' </summary>
        <VBFixedString(21)> Dim HdrStr As String
        Dim HdrVer As Short
        <VBFixedString(80)> Dim DesStr As String
        Dim PrjCod As Integer
        <VBFixedString(30)> Dim CreNam As String   'creator program and user
        Dim DatTim As Date
        Dim EasMin As Double, NorMin As Double
        Dim EasMax As Double, NorMax As Double, ElvMin As Double, ElvMax As Double
        Dim NumRow As Integer, NumCol As Integer
        Dim CelWid As Double, CelHgt As Double
        Dim Rotate As Double 'in rads
        Dim NulVal As Double
    End Structure
End Module
