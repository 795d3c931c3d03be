' Supplies the file-type filter labels offered for map import and export. A private sorted
' dictionary maps each label to a BooleanPair, where Item1 marks import support and Item2 marks
' export support. Both public functions rebuild the dictionary on each call and keep the labels
' whose matching flag is set.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenBoolean

Public Module MapSupport
    Private Function MapFiltDict() As SortedDictionary(Of String, BooleanPair)
        ' SortedDictionary keeps the labels in key order, and Add throws on a repeated label, so
        ' each new format needs a distinct label.
        MapFiltDict = New SortedDictionary(Of String, BooleanPair)
        MapFiltDict.Add("Autodesk Breakline File (*.flt)", New BooleanPair(True, True))
        MapFiltDict.Add("Carlson SurvCADD Polyline File (*.pln)", New BooleanPair(True, True))
        MapFiltDict.Add("ContourGPS Export File (*.csv)", New BooleanPair(True, False))
        MapFiltDict.Add("ESRI Generate Polyline File (*.ung;*.lf)", New BooleanPair(True, True))
        MapFiltDict.Add("ESRI Shape File (*.shp)", New BooleanPair(True, True))
        MapFiltDict.Add("GeoJSON Open Standard (*.geojson)", New BooleanPair(True, True))
        MapFiltDict.Add("Geography Markup Language Format (*.gml)", New BooleanPair(True, True))
        MapFiltDict.Add("Golden Software Blanking/Boundary (*.bln)", New BooleanPair(True, True))
        MapFiltDict.Add("GPS Exchange Format (*.gpx)", New BooleanPair(True, True))
        MapFiltDict.Add("Keyhole Markup Language (*.kml;*.kmz)", New BooleanPair(True, False))
        MapFiltDict.Add("LandXML Industry Consortium (*.xml)", New BooleanPair(True, False))
        MapFiltDict.Add("MapInfo Data Interchange Format (*.mif)", New BooleanPair(True, False))
        MapFiltDict.Add("MapInfo Data Primary Format (*.tab)", New BooleanPair(True, False))
        MapFiltDict.Add("Moss/MX Genio String Format (*.gen;*.inp;*.mos)", New BooleanPair(True, True))
        MapFiltDict.Add("Norwegian SOSI Spatial Info (*.sos)", New BooleanPair(True, False))
        MapFiltDict.Add("NovaPoint Survey Data File (*.kof)", New BooleanPair(True, False))
        MapFiltDict.Add("NovaPoint TenTable Ascii File (*.tit)", New BooleanPair(True, False))
        MapFiltDict.Add("Open Street Maps Files (*.osm)", New BooleanPair(True, True))
        MapFiltDict.Add("Ordnance Survey MasterMap Zip (*.gz)", New BooleanPair(True, False))
        MapFiltDict.Add("USGS Digital Line Graph (*.dlg;*.opt)", New BooleanPair(True, False))
        ' These two formats are listed for import only, and only while a debugger is attached.
        If Debugger.IsAttached Then
            MapFiltDict.Add("NovaPoint Point Ascii File (*.lin)", New BooleanPair(True, False))
            MapFiltDict.Add("NovaPoint Horz Alignment Ascii (*.nyl)", New BooleanPair(True, False))
        End If
    End Function

    Public Function MapImportFilters() As List(Of String)
        Dim Element As KeyValuePair(Of String, BooleanPair)
        MapImportFilters = New List(Of String)
        For Each Element In MapFiltDict()
            ' Every entry has Item1 True, so the import list holds all labels. The Sort that
            ' follows uses the same default string comparer as the dictionary, so the import order
            ' matches the export order.
            If Element.Value.Item1 Then MapImportFilters.Add(Element.Key)
        Next : MapImportFilters.Sort()
    End Function

    Public Function MapExportFilters() As List(Of String)
        Dim Element As KeyValuePair(Of String, BooleanPair)
        MapExportFilters = New List(Of String)
        For Each Element In MapFiltDict()
            ' Ten labels have Item2 True, and they come out in the dictionary's key order without
            ' a further sort.
            If Element.Value.Item2 Then MapExportFilters.Add(Element.Key)
        Next
    End Function
End Module
