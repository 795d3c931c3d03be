' Writes every entity in _EntLst to a file whose format is chosen by the upper-cased extension of
' FilNam, with one Select Case branch per format. Each branch walks _EntLst in order, takes each
' entity's vertices from SupExtEntity.Points and writes them as text lines, except .SHP, which
' goes through the ShapeFile class. The GeoJSON, GPX and OSM branches need a drawing coordinate
' code from Project.DwgCodeGet and project the points to latitude and longitude through ProjectX;
' without a valid code they write nothing and return False. Each loop runs inside ProgressInit,
' one ProgressBump per entity and ProgressStop, and the elapsed time is echoed at the end. An
' extension with no matching Case writes no file but still returns True.
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Math
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetX
Imports ShapeX
Imports DotNetSupp
Imports Projection35
Partial Public Class MapFile

#Region "Mapfile"

#Region "Export"
  '-------------------------------------------------------------------------------------------------------------------------------
  '----- FilNam - Full file name path
  Public Function Export(ByVal FilNam As String) As Boolean
    '-----
    Export = True
    ' The start time is taken before any branch runs, so the closing message covers the whole
    ' export, including the setup work in each branch.
    Dim StartTime As DateTime = Now
    '-----
    EchoString(ActEdt, "DS> Writing Shape File ... ", False)
    GenSystem.DoEvents()
    Dim NamOnly As String = Path.GetFileNameWithoutExtension(FilNam)
    ' The extension is upper-cased because every Case compares against upper-case literals, so
    ' ".bln", ".Bln" and ".BLN" all reach the same branch.
    Dim FilExt As String = Path.GetExtension(FilNam).ToUpper
    '-----
    Select Case FilExt
      '-----
      Case ".BLN"
        ' BLN layout: each entity writes a header line "count,1", then one "x,y" line per vertex,
        ' and Z is dropped. For example, a three-vertex polyline writes "3,1" followed by three
        ' coordinate lines.
        ProgressInit(ActEdt, "Processing: ", _EntLst.Count)
        ' The False argument overwrites any existing file rather than appending to it, and the
        ' text goes out in the system's default ANSI encoding.
        Using OutFil As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
          For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
            Dim TemPts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(CurEnt, 0)
            OutFil.WriteLine(TemPts.Count.ToString & ",1")
            For Each CurPnt As Autodesk.AutoCAD.Geometry.Point3d In TemPts
              ' InvariantCulture keeps the decimal separator a period. In a comma-decimal locale,
              ' 1234.5 would otherwise print as "1234,5" and clash with the comma field separator.
              OutFil.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0},{1}", CurPnt.X, CurPnt.Y))
            Next
            ProgressBump(ActEdt)
          Next
          ProgressStop(ActEdt)
          OutFil.Close()
        End Using
        '-----
      Case ".FLT"
        ' FLT layout: one comment header line, then one "X Y Z" line per vertex. The first vertex
        ' of each entity is prefixed with "S" and the others with a space, which marks where each
        ' breakline starts, so a three-vertex line writes "S…", " …", " …".
        Using OutFil As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
          Dim CurCen As String
          ProgressInit(ActEdt, "Processing: ", _EntLst.Count)
          OutFil.WriteLine("# Autodesk User Defined Breakline File")
          For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
            Dim TemPts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(CurEnt, 0)
            For CurInd As Integer = 0 To TemPts.Count - 1
              Dim CurPnt As Autodesk.AutoCAD.Geometry.Point3d = TemPts(CurInd)
              ' IIf returns Object and evaluates both arguments, so the result is cast back to
              ' String. Both arguments here are literals, so evaluating both has no side effect.
              CurCen = CType(IIf(CurInd = 0, "S", " "), String)
              OutFil.WriteLine(CurCen & String.Format(CultureInfo.InvariantCulture, "{0} {1} {2}", CurPnt.X, CurPnt.Y, CurPnt.Z))
            Next
            ProgressBump(ActEdt)
          Next
          ProgressStop(ActEdt)
          OutFil.Close()
        End Using
        '----- GeoJSON
      Case ".GEOJSON"
        ' Projection to latitude and longitude needs the drawing's coordinate code. When
        ' GenStrings.IsValid rejects it, the Else branch reports the problem and sets Export to
        ' False without creating the file.
        Dim DwgCod As String = Project.DwgCodeGet
        If GenStrings.IsValid(DwgCod) Then
          Dim RecCnt As Integer = 0
          ' The whole GeoJSON text is built in memory with single quotes and written in one go at
          ' the end, where every single quote becomes a double quote.
          Dim OutStr As New StringBuilder(100000)
          '-----
          OutStr.AppendLine("{'type': 'FeatureCollection', 'features': [")
          ' ProjectX is given the drawing code and "LL84" and converts the drawing coordinates.
          ' The Using block disposes it once all entities have been projected.
          Using PrjObj As New ProjectX(DwgCod, "LL84")
            ProgressInit(ActEdt, "Processing: ", _EntLst.Count)
            For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
              Dim XysPts As List(Of Point3d) = SupExtEntity.Points(CurEnt, -1)
              ' Vertex order is made counter-clockwise before projection, which is the winding
              ' GeoJSON's right-hand rule expects for polygon exterior rings. The reversal is
              ' applied to open lines as well.
              If SupExtPoint3d.Clockwise(XysPts) Then XysPts.Reverse()
              ' Each projected point's X is written first and its Y second, giving the [longitude,
              ' latitude] order GeoJSON uses.
              Dim LatLon As List(Of Point3d) = PrjObj.ToLatLon(XysPts)
              Dim DicDat As Dictionary(Of String, String) = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")
              ' The properties come from the entity's extended data. A text-bearing entity also
              ' gets its text under "text". An entity with neither text nor data gets its handle
              ' in hexadecimal, so that no feature has empty properties.
              If SupExtEntity.HasText(CurEnt) Then
                DicDat.Add("text", SupExtEntity.GetText(CurEnt, False))
              ElseIf DicDat.Count = 0 Then
                DicDat.Add("handle", CurEnt.ObjectId.Handle.Value.ToString("X"))
              End If
              '-----
              OutStr.AppendLine(StrDup(1, vbTab) & "{'type': 'Feature', 'geometry': {")
              ' A single projected point becomes a Point. Otherwise IsClosed on the projected list
              ' chooses between a LineString and a Polygon, where a Polygon wraps its one ring in
              ' an extra pair of brackets.
              If LatLon.Count = 1 Then
                OutStr.AppendLine(StrDup(2, vbTab) & "'type': 'Point', 'coordinates':")
                OutStr.AppendLine(StrDup(3, vbTab) & "[" & LatLon(0).X.ToString(CultureInfo.InvariantCulture) & ", " & LatLon(0).Y.ToString(CultureInfo.InvariantCulture) & "]")
              Else
                If Not SupExtPoint3d.IsClosed(LatLon) Then
                  OutStr.AppendLine(StrDup(2, vbTab) & "'type': 'LineString', 'coordinates': [")
                Else
                  OutStr.AppendLine(StrDup(2, vbTab) & "'type': 'Polygon', 'coordinates': [[")
                End If
                For CurInd As Integer = 0 To LatLon.Count - 1
                  OutStr.Append(StrDup(3, vbTab) & "[" & LatLon(CurInd).X.ToString(CultureInfo.InvariantCulture) & ", " & LatLon(CurInd).Y.ToString(CultureInfo.InvariantCulture) & "]")
                  ' Every coordinate pair except the last is followed by a comma. With three
                  ' points, the lines end ",", "," and "".
                  OutStr.AppendLine(CType(IIf(CurInd < LatLon.Count - 1, ",", ""), String))
                Next
                ' IsClosed is evaluated again on the same unchanged list, so the closing bracket
                ' count always matches the opening one chosen above ("]" for a line, "]]" for a
                ' polygon).
                If Not SupExtPoint3d.IsClosed(LatLon) Then
                  OutStr.AppendLine(StrDup(2, vbTab) & "]")
                Else
                  OutStr.AppendLine(StrDup(2, vbTab) & "]]")
                End If
              End If
              ' This line closes the geometry object and opens the properties object on the same
              ' line.
              OutStr.AppendLine(StrDup(2, vbTab) & "},'properties': {")
              '-----
              Dim ProCnt As Integer = 0
              ' ProCnt counts the pairs written so far, so the comparison with DicDat.Count leaves
              ' the last property without a trailing comma. An empty dictionary writes
              ' "properties: {}".
              For Each DicPar As KeyValuePair(Of String, String) In DicDat
                ProCnt += 1
                ' A comma goes between pairs only, as between the coordinates above.
                OutStr.AppendLine(StrDup(3, vbTab) & "'" & System.Web.HttpUtility.JavaScriptStringEncode(DicPar.Key) & "': '" & System.Web.HttpUtility.JavaScriptStringEncode(DicPar.Value) & "'" & CType(IIf(ProCnt < DicDat.Count, ",", ""), String))
              Next
              '-----
              OutStr.AppendLine(StrDup(2, vbTab) & "}")
              OutStr.AppendLine(StrDup(1, vbTab) & "}")
              ' RecCnt counts the features written, and a separator line with a comma follows
              ' every feature except the last. With three entities, commas follow only the first
              ' and the second.
              RecCnt += 1
              If RecCnt < _EntLst.Count Then OutStr.AppendLine(StrDup(1, vbTab) & ",")
              ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
          End Using
          ' This closes the features array and the outer FeatureCollection object that was opened
          ' before the loop.
          OutStr.AppendLine("]}")
          ' The file is written as UTF-8 without a byte order mark.
          Using OutFil As New StreamWriter(FilNam, False, New System.Text.UTF8Encoding(False))
            ' Every literal in this buffer uses single quotes and is turned into double quotes
            ' here, all in one pass. Text and attribute values were escaped as they were added, so
            ' a quote inside one is written as \u0027 or \" and keeps its string whole.
            OutFil.Write(OutStr.ToString.Replace("'", """"))
            OutFil.Close()
            Export = True
          End Using
        Else
          ' The message and the False result go back to the closing block, which then echoes the
          ' error text instead of the timing.
          EchoString(ActEdt, "Drawing System Not Set, File Not Created !!!", True)
          Export = False
        End If
        '----- GML
      Case ".GML"
        ' GML coordinates are not projected. They stay in drawing units and are labelled with the
        ' EPSG code from Project.DwgCodeGet.
        Dim OutFil As String = FilNam
        ' The extents of all exported entities give the boundedBy envelope, which is written with
        ' three dimensions.
        Dim ExtPnt As Extents3d = SupExtEntity.Extents(_EntLst)
        Dim EpsCod As String = Project.DwgCodeGet
        Dim OutStr As New StringBuilder(100000)
        Dim TmpStr As New StringBuilder(1000)
        '-----
        Dim XsdNam As String = Path.ChangeExtension(OutFil, ".xsd")
        Dim XsdNamOnly As String = Path.GetFileNameWithoutExtension(XsdNam)
        Dim TypNam As String = Path.GetFileNameWithoutExtension(OutFil).Replace(" ", "_")
        '-----
        OutStr.AppendLine(StrDup(0, vbTab) & "<?xml version='1.0' encoding='UTF-8'?>")
        ' Attribute values in these literals use single quotes. They all become double quotes in
        ' the single Replace applied just before the file is written.
        OutStr.AppendLine(StrDup(0, vbTab) & "<gml:FeatureCollection xmlns:xsi='http://www.w3c.org/2001/XMLSchema-instance' xsi:schemaLocation='" & XsdNamOnly & ".xsd' xmlns:ogr='http://ogr.maptools.org/' xmlns:gml='http://www.opengis.net/gml'>")
        OutStr.AppendLine(StrDup(1, vbTab) & "<gml:boundedBy>")
        OutStr.AppendLine(StrDup(2, vbTab) & "<gml:Envelope srsName='EPSG:" & EpsCod & "' srsDimension='3'>")
        OutStr.AppendLine(StrDup(3, vbTab) & String.Format(CultureInfo.InvariantCulture, "<gml:lowerCorner>{0} {1} {2}</gml:lowerCorner>", ExtPnt.MinPoint.X, ExtPnt.MinPoint.Y, ExtPnt.MinPoint.Z))
        OutStr.AppendLine(StrDup(3, vbTab) & String.Format(CultureInfo.InvariantCulture, "<gml:upperCorner>{0} {1} {2}</gml:upperCorner>", ExtPnt.MaxPoint.X, ExtPnt.MaxPoint.Y, ExtPnt.MaxPoint.Z))
        OutStr.AppendLine(StrDup(2, vbTab) & "</gml:Envelope>")
        OutStr.AppendLine(StrDup(1, vbTab) & "</gml:boundedBy>")
        '-----
        ProgressInit(ActEdt, "Exporting: ", _EntLst.Count)
        For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
          Dim EntPts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(CurEnt, 0)
          '-----
          OutStr.AppendLine(StrDup(1, vbTab) & "<gml:featureMember>")
          If EntPts.Count = 1 Then
            ' The gml:id is the entity handle's Long value converted with CStr, so it is written
            ' in decimal, unlike the hexadecimal handle used in GeoJSON.
            OutStr.AppendLine(StrDup(2, vbTab) & "<gml:Point gml:id='" & CStr(CurEnt.ObjectId.Handle.Value) & "' srsName='http://www.opengis.net/def/crs/EPSG/0/" & EpsCod & "'>")
            OutStr.AppendLine(StrDup(3, vbTab) & String.Format(CultureInfo.InvariantCulture, "<gml:pos srsDimension='3'>{0} {1} {2}</gml:pos>", EntPts(0).X, EntPts(0).Y, EntPts(0).Z))
            OutStr.AppendLine(StrDup(2, vbTab) & "</gml:Point>")
          Else
            ' The posList is one space-separated run of "X Y Z" triples. The space is added only
            ' before the second and later triples, so two points give "x1 y1 z1 x2 y2 z2".
            Dim PntStr As String = ""
            For LinInd As Integer = 0 To EntPts.Count - 1
              PntStr &= IIf(LinInd > 0, " ", "")
              PntStr &= String.Format(CultureInfo.InvariantCulture, "{0} {1} {2}", EntPts(LinInd).X, EntPts(LinInd).Y, EntPts(LinInd).Z)
            Next
            OutStr.AppendLine(StrDup(2, vbTab) & "<gml:curveProperty>")
            OutStr.AppendLine(StrDup(3, vbTab) & "<gml:LineString gml:id='" & CStr(CurEnt.ObjectId.Handle.Value) & "' srsName='EPSG:" & EpsCod & "' srsDimension='3'>")
            OutStr.AppendLine(StrDup(4, vbTab) & "<gml:posList>" & PntStr.Trim & "</gml:posList>")
            OutStr.AppendLine(StrDup(3, vbTab) & "</gml:LineString>")
            OutStr.AppendLine(StrDup(2, vbTab) & "</gml:curveProperty>")
          End If
          OutStr.AppendLine(StrDup(1, vbTab) & "</gml:featureMember>")
          '-----
          ProgressBump(ActEdt)
        Next
        '-----
        OutStr.AppendLine(StrDup(0, vbTab) & "</gml:FeatureCollection>")
        ProgressStop(ActEdt)
        '-----
        IO.File.WriteAllText(OutFil, OutStr.ToString.Replace("'", """"))
        '----- GPX
      Case ".GPX"
        ' Like GeoJSON, GPX needs the drawing code to convert to latitude and longitude, and it
        ' writes no file when the code is invalid.
        Dim DwgCod As String = Project.DwgCodeGet
        If GenStrings.IsValid(DwgCod) Then
          Using OutFil As New StreamWriter(FilNam, False, New System.Text.UTF8Encoding(False))
            Using PrjObj As New ProjectX(DwgCod, "LL84")
              OutFil.WriteLine("<?xml version='1.0' encoding='utf-8'?>")
              OutFil.WriteLine("<gpx version='1.1' creator='AlreMex MapWorks http://www.alremex.example " & My.Application.Info.Version.ToString & "'>")
              ProgressInit(ActEdt, "Processing: ", _EntLst.Count)
              For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
                Dim XysPts As List(Of Point3d) = SupExtEntity.Points(CurEnt, 0)
                Dim LatLon As List(Of Point3d) = PrjObj.ToLatLon(XysPts)
                ' The time stamp is taken once per entity, so all track points of one entity carry
                ' the same time. The "Z" in the format string is written as a literal letter.
                Dim TimStr As String = Now.ToString("yyyy-MM-ddTHH:mm:ssZ")
                Dim DicDat As Dictionary(Of String, String) = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")
                ' A single point becomes a waypoint with its latitude from Y and its longitude
                ' from X, and with no elevation element.
                If LatLon.Count = 1 Then
                  OutFil.WriteLine("  <wpt lat='" & LatLon(0).Y.ToString(CultureInfo.InvariantCulture) & "' lon='" & LatLon(0).X.ToString(CultureInfo.InvariantCulture) & "'></wpt>")
                Else
                  OutFil.WriteLine("  <trk>")
                  ' The track is named by the entity's handle, so a track can be traced back to
                  ' its drawing object.
                  OutFil.WriteLine("    <name>" & CurEnt.ObjectId.Handle.ToString() & "</name>")
                  OutFil.WriteLine("    <trkseg>")
                  For Each LatPnt As Point3d In LatLon
                    OutFil.Write("      <trkpt lat='" & LatPnt.Y.ToString(CultureInfo.InvariantCulture) & "' lon='" & LatPnt.X.ToString(CultureInfo.InvariantCulture) & "'>")
                    OutFil.Write("<ele>" & LatPnt.Z.ToString(CultureInfo.InvariantCulture) & "</ele>")
                    OutFil.Write("<time>" & TimStr & "</time>")
                    OutFil.WriteLine("</trkpt>")
                  Next
                  ' Extended data goes inside trkseg, after the points. Each key becomes an
                  ' element name and each value is XML-escaped by SecurityElement.Escape.
                  If DicDat.Count > 0 Then
                    OutFil.WriteLine("      <extensions>")
                    For Each DicPar As KeyValuePair(Of String, String) In DicDat
                      OutFil.Write("    <" & DicPar.Key & ">")
                      OutFil.Write(System.Security.SecurityElement.Escape(DicPar.Value))
                      OutFil.WriteLine("</" & DicPar.Key & ">")
                    Next
                    OutFil.WriteLine("      </extensions>")
                  End If
                  OutFil.WriteLine("    </trkseg>")
                  OutFil.WriteLine("  </trk>")
                End If
                ProgressBump(ActEdt)
              Next
              OutFil.WriteLine("</gpx>")
              ProgressStop(ActEdt)
            End Using
            OutFil.Close()
            Export = True
          End Using
        Else
          EchoString(ActEdt, "Drawing System Not Set, File Not Created !!!", True)
          Export = False
        End If
        '-----
      Case ".LF"
        ' LF layout: each entity writes its handle (Long value, decimal), then its vertices, then
        ' "END". Each coordinate is rounded to two decimals, so 12.3456 is written as "12.35".
        Using OutFil As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
          ProgressInit(ActEdt, "Processing: ", _EntLst.Count)
          For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
            Dim TemPts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(CurEnt, 0)
            OutFil.WriteLine(CurEnt.ObjectId.Handle.Value.ToString)
            For Each CurPnt As Autodesk.AutoCAD.Geometry.Point3d In TemPts
              OutFil.WriteLine(String.Format("  {0}  {1}  {2}", CurPnt.X.ToString("0.00", CultureInfo.InvariantCulture), CurPnt.Y.ToString("0.00", CultureInfo.InvariantCulture), CurPnt.Z.ToString("0.00", CultureInfo.InvariantCulture)))
            Next
            OutFil.WriteLine("END")
            ProgressBump(ActEdt)
          Next
          ProgressStop(ActEdt)
          OutFil.Close()
        End Using
        '-----
      Case ".MIF"
        Dim AttLst As New List(Of String)
        Dim AttDic As New Dictionary(Of String, Integer)
        ' The Bounds header uses the extents returned by SupExtEditor.Extents for the editor, not
        ' extents computed from _EntLst.
        Dim EntExt As Extents3d = SupExtEditor.Extents(ActEdt)
        '-----
        Using OutFil As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
          OutFil.WriteLine("VERSION 300")
          ' InQuotes with a double-quote character wraps each header value, giving lines such as
          ' Charset "WindowsLatin1".
          OutFil.WriteLine("Charset " & DotNetSupp.GenStrings.InQuotes("WindowsLatin1", """"))
          OutFil.WriteLine("DELIMITER " & DotNetSupp.GenStrings.InQuotes(",", """"))
          OutFil.WriteLine("CoordSys Nonearth")
          OutFil.WriteLine("Units " & DotNetSupp.GenStrings.InQuotes("Feet", """"))
          OutFil.WriteLine(String.Format(CultureInfo.InvariantCulture, "Bounds ({0},{1}) ({2},{3})", EntExt.MinPoint.X, EntExt.MinPoint.Y, EntExt.MaxPoint.X, EntExt.MaxPoint.Y))
          OutFil.WriteLine("Columns " & CType(AttDic.Count, String))
          For Each CurAtt As KeyValuePair(Of String, Integer) In AttDic
            OutFil.WriteLine(String.Format("  {0} char({1})", CurAtt.Key, CurAtt.Value))
          Next
          OutFil.WriteLine("DATA")
          '-----
          ProgressInit(ActEdt, "Processing: ", _EntLst.Count)
          For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
            Dim TemPts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(CurEnt, 0)
            ' The entity type is chosen by vertex count: one vertex makes POINT and two make LINE.
            ' With three or more, matching first and last vertices (within 1e-8) give a one-ring
            ' REGION with a count line, otherwise a PLINE whose count is on the same line.
            If TemPts.Count = 1 Then
              OutFil.WriteLine(String.Format(CultureInfo.InvariantCulture, "POINT {0} {1}", TemPts(0).X, TemPts(0).Y))
            ElseIf TemPts.Count = 2 Then
              OutFil.WriteLine(String.Format(CultureInfo.InvariantCulture, "LINE {0} {1} {2} {3}", TemPts(0).X, TemPts(0).Y, TemPts(1).X, TemPts(1).Y))
            Else
              If SupExtMath.PntEqual(TemPts(0), TemPts(TemPts.Count - 1), False, 0.00000001) Then
                OutFil.WriteLine("REGION 1")
                OutFil.WriteLine(TemPts.Count)
              Else
                OutFil.WriteLine("PLINE " & CType(TemPts.Count, String))
              End If
              For Each CurPnt As Autodesk.AutoCAD.Geometry.Point3d In TemPts
                OutFil.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0} {1}", CurPnt.X, CurPnt.Y))
              Next
            End If
            ProgressBump(ActEdt)
          Next
          ProgressStop(ActEdt)
          OutFil.Close()
        End Using
        '-----
        Dim AttFil As String = Path.ChangeExtension(FilNam, ".mid")
        Using OutFil As New StreamWriter(AttFil, False, System.Text.Encoding.Default)
          If AttDic.Count > 0 Then
            For Each CurLin As String In AttLst
              OutFil.WriteLine(CurLin)
            Next
          End If
          OutFil.Close()
        End Using
        '-----
      Case ".MOS"
        ' RecCnt is advanced for every entity, including those with no points, so each record
        ' number stays tied to the entity's position in _EntLst.
        Dim RecCnt As Integer = 0
        Using OutFil As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
          OutFil.WriteLine("MOSS")
          OutFil.WriteLine("GENIO," & Path.GetFileNameWithoutExtension(FilNam))
          OutFil.WriteLine("017,NORM")
          OutFil.WriteLine("001FORMAT(3D23.17)")
          OutFil.WriteLine("003,ORDR,4=1,1,2,3,")
          '-----
          ProgressInit(ActEdt, "Exporting: ", _EntLst.Count)
          For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
            Dim TemPts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(CurEnt, 0)
            If TemPts.Count > 0 Then
              Dim YYYStr As String = ""
              Dim XXXStr As String = ""
              Dim ZZZStr As String = ""
              ' The record number is the list index in hexadecimal, so the eleventh entity (RecCnt
              ' 10) gets record "A".
              Dim RecNbr As String = Hex(RecCnt)
              OutFil.WriteLine("080," & RecNbr & ",7=3")
              For Each CurPnt As Autodesk.AutoCAD.Geometry.Point3d In TemPts
                ' E16 formatting with E changed to D gives a double-precision exponent, so 1234.5
                ' becomes "1.2345000000000000D+003", 23 characters wide. X, Y and Z are joined
                ' with no separator between them.
                YYYStr = CurPnt.Y.ToString("E16", CultureInfo.InvariantCulture).Replace("E", "D")
                XXXStr = CurPnt.X.ToString("E16", CultureInfo.InvariantCulture).Replace("E", "D")
                ZZZStr = CurPnt.Z.ToString("E16", CultureInfo.InvariantCulture).Replace("E", "D")
                OutFil.WriteLine(XXXStr & YYYStr & ZZZStr)
              Next
              ' The record's closing line has zero X and Y. ZZZStr is not reset, so this line
              ' carries the last vertex's Z.
              YYYStr = (0).ToString("E16", CultureInfo.InvariantCulture).Replace("E", "D")
              XXXStr = (0).ToString("E16", CultureInfo.InvariantCulture).Replace("E", "D")
              OutFil.WriteLine(XXXStr & YYYStr & ZZZStr)
            End If
            ProgressBump(ActEdt)
            RecCnt += 1
          Next
          ProgressStop(ActEdt)
          ' "999" and "FINISH" end the file after all records have been written.
          OutFil.WriteLine("999")
          OutFil.WriteLine("FINISH")
          OutFil.Close()
        End Using
        '-----
      Case ".OSM"
        Dim DwgCod As String = Project.DwgCodeGet
        If GenStrings.IsValid(DwgCod) Then
          Dim DwgLev As String = ""
          ' Ways and nodes get negative ids counting down from -1, in two separate counters, so
          ' way and node ids advance independently.
          Dim RecNbr As Integer = -1
          Dim NodNbr As Integer = -1
          Dim DwgExt As New Extents3d
          Dim OutStr As New StringBuilder(100000)
          Dim NodLst As New Dictionary(Of Integer, Point3d)
          '-----
          Dim CurUsr As String = CStr(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("USERS1"))
          If IsInvalid(CurUsr) Then
            CurUsr = CStr(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("LOGINNAME"))
          End If
          '-----
          Using PrjObj As New ProjectX(DwgCod, "LL84")
            '-----
            OutStr.AppendLine("<?xml version='1.0' encoding='UTF-8'?>")
            OutStr.AppendLine("<osm version='0.6' generator='AlreMex MapWorks http://www.alremex.example " & My.Application.Info.Version.ToString & "'>")
            ' The bounds and the node list are only known once every entity has been processed, so
            ' LATMIN, LONMIN, LATMAX, LONMAX and NODELIST are placeholders that are replaced
            ' afterwards.
            OutStr.AppendLine(" <bounds minlat='LATMIN' minlon='LONMIN' maxlat='LATMAX' maxlon='LONMAX'/>")
            OutStr.AppendLine("NODELIST")
            '-----
            ProgressInit(ActEdt, "Processing: ", _EntLst.Count)
            For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
              Dim XysPts As List(Of Point3d) = SupExtEntity.Points(CurEnt, 0)
              Dim LatLon As List(Of Point3d) = PrjObj.ToLatLon(XysPts)
              Dim CurDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")
              '-----
              DwgLev = Now.ToString("yyyy-MM-ddTHH:mm:ssZ")
              ' The first object's extents start the bounds, so they hold only the objects' own.
              If RecNbr = -1 Then DwgExt = SupExtPoint3d.Extents(LatLon) Else DwgExt.AddExtents(SupExtPoint3d.Extents(LatLon))
              '-----
              If LatLon.Count > 1 Then
                OutStr.AppendLine(" <way id='" & RecNbr.ToString & "' visible='true' version='1' changeset='-1' timestamp='" & DwgLev & "' user='" & CurUsr & "' uid='-1'>")
                For Each LatPnt As Point3d In LatLon
                  OutStr.AppendLine("  <nd ref='" & NodNbr.ToString & "'/>")
                  ' Every vertex becomes a new node, even when its coordinates repeat, so the
                  ' first and last vertices of a closed outline get two distinct node ids.
                  NodLst.Add(NodNbr, LatPnt)
                  NodNbr -= 1
                Next
                If CurDic.Count > 0 Then
                  For Each CurPar As KeyValuePair(Of String, String) In CurDic
                    OutStr.AppendLine("  <tag k='" & System.Security.SecurityElement.Escape(CurPar.Key) & "' v='" & System.Security.SecurityElement.Escape(CurPar.Value) & "'/>")
                  Next
                End If
                OutStr.AppendLine(" </way>")
              End If
              '-----
              ProgressBump(ActEdt)
              ' RecNbr drops for every entity, including those skipped as ways. If a point comes
              ' first and a line second, the line's way id is -2.
              RecNbr -= 1
            Next
            OutStr.AppendLine("</osm>")
            ProgressStop(ActEdt)
          End Using
          '-----
          Dim OutTxt As String = OutStr.ToString
          ' Bounds X holds longitude and Y holds latitude, matching the order of the projected
          ' points.
          OutTxt = OutTxt.Replace("LONMIN", DwgExt.MinPoint.X.ToString(CultureInfo.InvariantCulture))
          OutTxt = OutTxt.Replace("LATMIN", DwgExt.MinPoint.Y.ToString(CultureInfo.InvariantCulture))
          OutTxt = OutTxt.Replace("LONMAX", DwgExt.MaxPoint.X.ToString(CultureInfo.InvariantCulture))
          OutTxt = OutTxt.Replace("LATMAX", DwgExt.MaxPoint.Y.ToString(CultureInfo.InvariantCulture))
          '-----
          Dim NodStr As String = ""
          DwgLev = Now.ToString("yyyy-MM-ddTHH:mm:ssZ")
          For Each CurNod As KeyValuePair(Of Integer, Point3d) In NodLst
            NodStr &= " <node id='" & CType(CurNod.Key, String) & "' visible='true' version='2' changeset='-1' timestamp='" & DwgLev & "' user='" & CurUsr & "' uid='-1' lat='" & CurNod.Value.Y.ToString(CultureInfo.InvariantCulture) & "' lon='" & CurNod.Value.X.ToString(CultureInfo.InvariantCulture) & "'/>" & vbCrLf
          Next
          ' The last vbCrLf is removed because the NODELIST line keeps its own line break after
          ' the Replace, so no blank line is left.
          If NodStr.Length >= 2 Then NodStr = NodStr.Substring(0, NodStr.Length - 2)
          OutTxt = OutTxt.Replace("NODELIST", NodStr)
          '-----
          Using OutFil As New StreamWriter(FilNam, False, New System.Text.UTF8Encoding(False))
            OutFil.Write(OutTxt)
            OutFil.Close()
            Export = True
          End Using
          '-----
          Export = True
        Else
          EchoString(ActEdt, "Drawing System Not Set, File Not Created !!!", True)
          Export = False
        End If
        '-----
      Case ".PLN"
        ' PLN layout: each entity writes "POLYLINE," and its colour index, then one "x,y,z" line
        ' per vertex.
        Using OutFil As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
          ProgressInit(ActEdt, "Processing: ", _EntLst.Count)
          For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
            Dim TemPts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(CurEnt, 0)
            OutFil.WriteLine("POLYLINE," & CType(CurEnt.ColorIndex, String))
            For Each CurPnt As Autodesk.AutoCAD.Geometry.Point3d In TemPts
              OutFil.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0},{1},{2}", CurPnt.X, CurPnt.Y, CurPnt.Z))
            Next
            ProgressBump(ActEdt)
          Next
          ProgressStop(ActEdt)
          OutFil.Close()
        End Using
        '-----
      Case ".SHP"
        '-----
        Dim LayNam As String = ""
        ' The WKT text for the drawing code is written to a .prj file beside each shapefile, but
        ' only when it passes IsValid.
        Dim PrjStr As String = (Project.WktInfo(Project.DwgCodeGet))
        '-----
        Dim RecDic As New Dictionary(Of String, List(Of ObjectId))
        Dim GeoDic As New Dictionary(Of ObjectId, List(Of Point3d))
        '-----
        'PROCESS
        For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
          ' Entities are grouped by geometry: "N" for one point, "P" for closed and "L" for open.
          ' Entities with no points go into no group, so they are never exported.
          Dim XysPts As List(Of Point3d) = SupExtEntity.Points(CurEnt, -1)
          '-----
          If XysPts.Count = 1 Then
            LayNam = "N"
          ElseIf XysPts.Count > 1 Then
            If SupExtEntity.IsClosed(CurEnt) Then
              LayNam = "P"
            Else
              LayNam = "L"
            End If
          End If
          '-----
          If XysPts.Count > 0 Then
            GeoDic.Add(CurEnt.ObjectId, XysPts)
            If Not RecDic.ContainsKey(LayNam) Then RecDic.Add(LayNam, New List(Of ObjectId))
            RecDic(LayNam).Add(CurEnt.ObjectId)
          End If
        Next
        '-----
        'SHAPE FILE
        For Each RecLyr As KeyValuePair(Of String, List(Of ObjectId)) In RecDic
          '-----
          Dim ShpTyp As Integer = 0
          ' The points of all entities in a group are pooled for the flatness test, so a single
          ' non-flat entity makes the whole group 3D.
          Dim GeoPts As New List(Of Point3d)
          For Each RecId As ObjectId In RecLyr.Value
            GeoPts.AddRange(GeoDic(RecId))
          Next
          Dim DimStr As String = CType(IIf(SupExtPoint3d.IsFlat(GeoPts, -1), "2", "3"), String)
          '----
          Select Case RecLyr.Key & DimStr
            Case "N2" : ShpTyp = 1
            Case "N3" : ShpTyp = 11
            Case "L2" : ShpTyp = 3
            Case "L3" : ShpTyp = 13
            Case "P2" : ShpTyp = 5
            Case "P3" : ShpTyp = 15
          End Select
          '-----
          Dim DirNam As String = Path.GetDirectoryName(FilNam)
          Dim BasNam As String = Path.GetFileNameWithoutExtension(FilNam) & "_"
          ' Each group gets its own file named from the output name, so "roads.shp" with open 2D
          ' lines becomes "roads_L2.shp".
          Dim SavNam As String = DirNam & "\" & BasNam & RecLyr.Key & DimStr & ".shp"
          '-----
          SetStatus(ActEdt, BasNam)
          '-----
          Dim RecPro As New Dictionary(Of ObjectId, Dictionary(Of String, String))
          Dim ProFld As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
          '-----
          For Each RecId As ObjectId In RecLyr.Value
            ' GetObject needs an open AutoCAD transaction, which must already be active when
            ' Export is called.
            Dim CurEnt As Entity = CType(RecId.GetObject(OpenMode.ForRead), Entity)
            Dim NamDes As GenStrings.StringPair = GenFigures.GetNameDesc(CurEnt)
            Dim ProPar As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            ' Attributes come from the entity's first data table, if it has one, plus _NAME_,
            ' _DESC_ and _ELEV_. Field names are compared without regard to case.
            Dim ProTbl As List(Of String) = EntityData.TableList(RecId)
            If ProTbl.Count > 0 Then
              ProPar = EntityData.GetDataDict(RecId, ProTbl(0))
            End If
            ProPar.Add("_NAME_", NamDes.Item1)
            ProPar.Add("_DESC_", NamDes.Item2)
            ProPar.Add("_ELEV_", SupExtEntity.GetElevation(CurEnt).ToString(CultureInfo.InvariantCulture))
            RecPro.Add(RecId, ProPar)
            For Each CurPar As KeyValuePair(Of String, String) In ProPar
              ' ProFld collects every value per upper-cased field name across the group, so
              ' FieldAnalyze can derive each field's definition from all the values it must hold.
              If Not ProFld.ContainsKey(CurPar.Key.ToUpper) Then ProFld.Add(CurPar.Key.ToUpper, New List(Of String))
              Dim AttLst As List(Of String) = ProFld.Item(CurPar.Key.ToUpper)
              AttLst.Add(CurPar.Value)
              ProFld.Item(CurPar.Key.ToUpper) = AttLst
            Next
          Next
          Dim FldDef As List(Of DotNetSupp.GenDataTable.DataField) = DotNetSupp.GenDataTable.FieldAnalyze(ProFld)
          '-----
          Using OutShp As New ShapeFile
            OutShp.Create(SavNam, CType(ShpTyp, ShapeSupport.ShapeType))
            For Each CurFld As DotNetSupp.GenDataTable.DataField In FldDef
              ' Names are cut to 10 characters, the dBASE field-name limit that shapefile
              ' attribute tables follow.
              If CurFld.FldNam.Length > 10 Then CurFld.FldNam = CurFld.FldNam.Substring(0, 10)
              OutShp.AddField(CurFld)
            Next
            ProgressInit(ActEdt, "Processing:", RecLyr.Value.Count)
            For Each RecId As ObjectId In RecLyr.Value
              Dim TemPts As List(Of Point3d) = GeoDic(RecId)
              If TemPts.Count = 1 Then
                OutShp.WritePoint(TemPts(0))
              Else
                ' A multi-vertex entity is written as a single part, a list holding one point
                ' list.
                Dim GeoLst As New List(Of List(Of Point3d))({TemPts})
                OutShp.WritePoints(GeoLst)
              End If
              ' Each record's attributes are written right after its geometry, in the same RecLyr
              ' order, so shapes and attribute rows stay aligned.
              OutShp.WriteData(RecPro(RecId))
              ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
          End Using
          '-----
          If GenStrings.IsValid(PrjStr) Then
            Dim PrjNam As String = Path.ChangeExtension(SavNam, ".prj")
            File.WriteAllText(PrjNam, PrjStr)
          End If
          '-----
        Next
        SetStatus(ActEdt, "")
        '-----
      Case ".TXT"
        ' TXT layout: each entity is one WKT-style line, either POINT (x y z) or LINESTRING with
        ' commas between vertices.
        Using OutFil As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
          ProgressInit(ActEdt, "Exporting: ", _EntLst.Count)
          For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In _EntLst
            Dim TemPts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(CurEnt, 0)
            If TemPts.Count = 1 Then
              OutFil.WriteLine(String.Format(CultureInfo.InvariantCulture, "POINT ({0} {1} {2})", TemPts(0).X, TemPts(0).Y, TemPts(0).Z))
            Else
              Dim TxtStr As String = "LINESTRING ("
              For PntInd As Integer = 0 To TemPts.Count - 1
                TxtStr &= String.Format(CultureInfo.InvariantCulture, "{0} {1} {2}", TemPts(PntInd).X, TemPts(PntInd).Y, TemPts(PntInd).Z)
                TxtStr &= IIf(PntInd < TemPts.Count - 1, ",", "")
              Next
              TxtStr &= ")"
              OutFil.WriteLine(TxtStr)
            End If
            ProgressBump(ActEdt)
          Next
          ProgressStop(ActEdt)
          OutFil.Close()
        End Using
        '-----
    End Select
    '-----
    If Export Then
      ' The elapsed time is written with three decimals followed by the literal word, such as
      ' "2.345 Seconds".
      EchoString(ActEdt, "DS> Writing Map File ... " & Now.Subtract(StartTime).TotalSeconds.ToString("0.000 Seconds"), True)
      GenSystem.DoEvents()
    Else
      EchoString(ActEdt, "DS> Writing Map File ... Error Occurred!", True)
      GenSystem.DoEvents()
    End If
    '-----
  End Function

#End Region

#End Region

End Class
