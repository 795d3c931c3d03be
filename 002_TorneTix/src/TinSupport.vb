Imports DotNetSupp.GenBoolean

''' <summary>
''' Record types of the triangulation files and the file filters of the formats TinFile reads and
''' writes. Ids index the point list of the surface and begin at 0.
''' </summary>
Public Module TinSupport
    Public Const TinIds As String = "MapWorks Surface Tin"
    ''' <summary>
    ''' One triangle by the indices of its three corners. A value type: a list indexer hands out a
    ''' copy, so a changed copy must be put back.
    ''' </summary>
    Public Structure TinTriangle
        Dim Id1 As Integer
        Dim Id2 As Integer
        Dim Id3 As Integer
    End Structure
    ''' <summary>
    ''' One edge by the indices of its end points, lower id first. Int is True for an interior
    ''' edge (shared by two triangles) and False for a boundary edge.
    ''' </summary>
    Public Structure TinEdge
        Dim Id1 As UInteger
        Dim Id2 As UInteger
        Dim Int As Boolean
    End Structure
    ''' <summary>
    ''' Header of the old binary surface file (read and written with FileGet/FilePut, like
    ''' GridSupport.GridHeader). Field order and types set the record layout.
    ''' </summary>
    Public Structure OldHeader
        <VBFixedString(20)> Dim HdrStr As String
        Dim HdrVer As Short
        <VBFixedString(80)> Dim DesStr As String
        Dim PrjCod As Integer
        <VBFixedString(30)> Dim CreNam As String   'creator program and user
        Dim DatTim As Date
        Dim EasMin As Double, NorMin As Double
        Dim EasMax As Double, NorMax As Double, ElvMin As Double, ElvMax As Double
        Dim NumPts As Integer, NumEdg As Integer, NumTri As Integer
    End Structure
    ''' <summary>
    ''' Point record of the old binary surface file.
    ''' </summary>
    Public Structure PointD3
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
    End Structure
    ''' <summary>
    ''' Edge record of the old binary surface file.
    ''' </summary>
    Public Structure OldEdge
        Dim Id1 As Integer
        Dim Id2 As Integer
    End Structure
    ''' <summary>
    ''' Triangle record of the old binary surface file.
    ''' </summary>
    Public Structure OldTriangle
        Dim Id1 As Integer
        Dim Id2 As Integer
        Dim Id3 As Integer
    End Structure
    ''' <summary>
    ''' The formats TinFile.Import and TinFile.Export handle, keyed "Description (*.ext)".
    ''' </summary>
    Private Function TinFiltDict() As SortedDictionary(Of String, BooleanPair)
        TinFiltDict = New SortedDictionary(Of String, BooleanPair)
        With TinFiltDict
            '                Import Export
            .Add("Carlson SurvCADD Tin (*.tin)", New BooleanPair(True, False))
            .Add("Comma Separated Tin Points (*.csv)", New BooleanPair(False, True))
            .Add("Drawing Exchange 3DFaces (*.dxf)", New BooleanPair(False, True))
            .Add("ESRI ArcInfo Tin (*.adf)", New BooleanPair(True, False))
            .Add("GoCAD TSurf File (*.ts)", New BooleanPair(True, True))
            .Add("LandXML Surface (*.xml)", New BooleanPair(True, True))
            .Add("MapWorks Smart Interchange Tin (*.itf)", New BooleanPair(True, True))
            .Add(TinIds & " (*.mst)", New BooleanPair(True, True))
            .Add("Nodes Edges Triangles Network (*.net)", New BooleanPair(True, True))
            .Add("TerraModel Surface File (*.trm)", New BooleanPair(True, False))
            .Add("TerraSurveyor Surface File (*.ttm)", New BooleanPair(True, True))
            .Add("Triangle Vertex Text (*.tn3)", New BooleanPair(True, True))
        End With
    End Function
    Public Function TinImportFilters() As List(Of String)
        TinImportFilters = New List(Of String)
        For Each KeyValue As KeyValuePair(Of String, BooleanPair) In TinFiltDict()
            If KeyValue.Value.Item1 Then TinImportFilters.Add(KeyValue.Key)
        Next
        TinImportFilters.Sort()
    End Function
    Public Function TinExportFilters() As List(Of String)
        TinExportFilters = New List(Of String)
        For Each KeyValue As KeyValuePair(Of String, BooleanPair) In TinFiltDict()
            If KeyValue.Value.Item2 Then TinExportFilters.Add(KeyValue.Key)
        Next
    End Function
End Module
