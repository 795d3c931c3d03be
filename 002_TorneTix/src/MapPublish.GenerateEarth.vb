' Exports the chosen layers of the active drawing's model space to KML, either as a plain file or
' as a zip archive that also holds the raster images it references. GenerateEarth first builds a
' map from layer name to entity ids, sorted by name, and replaces marked blocks and tables with
' the pieces they explode into. It then reloads the survey points, writes shared styles, and emits
' one KML Folder per layer, choosing each entity's output by its DXF class name. Every coordinate
' passes through one ProjectX instance, from the drawing's coordinate code to "LL84", before it is
' written. The method reads and fills the form-level OidLst and SvyPts, and it hands geometry to
' the EarthAdd* and Multi* helpers, which add the finished KML markup to the builder.
Imports System.IO

Imports DotNetSupp
Imports DotNetSupp.GenColor
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class MapPublish
  Inherits Form

  Private Sub GenerateEarth()

    ' The start time is kept only for the elapsed-seconds echo at the end, which is shown only
    ' while a debugger is attached.
    Dim datSta As DateTime = Now

    Dim strFilNam, strTmpFilNam As String
    Dim dbsMain As Database
    Dim tblLay As LayerTable
    ' Maps each layer name to the ids exported in that layer's Folder. The sorted dictionary makes
    ' the Folders come out ordered by layer name.
    Dim dctLayOid As SortedDictionary(Of String, List(Of ObjectId))
    ' Holds, per layer, the original block and table ids that were exploded. These ids are later
    ' removed from dctLayOid so they are not exported as well as their pieces.
    Dim dctBlkOid As Dictionary(Of String, List(Of ObjectId))
    Dim mdlSpc As BlockTableRecord
    Dim sbrEnt As System.Text.StringBuilder
    Dim lstSlcLay As List(Of ObjectId)
    Dim entTmp As Entity
    Dim objEnt As ObjectId

    With FilNam
      If .TextLength > 0 Then

        strFilNam = FilNam.Text

        ' The tabs are disabled because the DoEvents calls below pump UI messages, and the user
        ' must not start another action mid-export. The Finally block turns them back on whatever
        ' happens.
        TabCon.Enabled = False
        GenSystem.DoEvents()

        Dim strOutDir As String = Nothing
        Try

        ' Not read again anywhere in this method.
        Dim sngGeoFpv As Single = CSng(CDbl(GeoFpv.Value) / 100)

        ' ProjectX converts drawing coordinates to the "LL84" target. Using disposes it once the
        ' whole document has been built.
        Using prjLcl As New ProjectX(DwgCod, "LL84")

          dbsMain = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

          ' Every entity below is opened through this transaction. Commit is never called, so
          ' disposing it at End Using aborts it: the exploded pieces appended to model space and
          ' the block opened for write are rolled back and do not stay in the drawing.
          Using tm = dbsMain.TransactionManager.StartTransaction

            mdlSpc = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)

            ' The initial capacity is 100000 characters. The whole KML text is built in memory and
            ' written to disk in one call at the end.
            sbrEnt = New System.Text.StringBuilder(100000)

            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Evaluating Geometry ... ", False)
            GenSystem.DoEvents()

            lstSlcLay = New List(Of ObjectId)
            dctLayOid = New SortedDictionary(Of String, List(Of ObjectId))

            Dim tblId As ObjectId = dbsMain.LayerTableId
            tblLay = DirectCast(tblId.GetObject(OpenMode.ForRead), LayerTable)

            ' Each selected layer name becomes its LayerTable id. Comparing ids is cheaper than
            ' comparing entity layer names for every model-space object.
            For Each strLay As String In GeoLay.SelectedItems
              lstSlcLay.Add(tblLay.Item(strLay))
            Next

            If lstSlcLay.Count > 0 Then

              ' OidLst is a form-level list. It is filled from model space only when it is empty,
              ' so ids already placed in it are used as they are. The layer filter at the next
              ' loop still drops any id that is not on a chosen layer.
              If OidLst.Count = 0 Then
                For Each objEnt In mdlSpc
                  If lstSlcLay.Contains(DirectCast(objEnt.GetObject(OpenMode.ForRead), Entity).LayerId) Then
                    OidLst.Add(objEnt)
                  End If
                Next
              End If

              For Each objEnt In OidLst
                entTmp = DirectCast(tm.GetObject(objEnt, OpenMode.ForRead), Entity)
                If lstSlcLay.Contains(entTmp.LayerId) Then
                  Dim strLay As String = entTmp.Layer
                  If GenStrings.IsValid(strLay) Then
                    ' The first entity on a layer creates a one-item list. Later entities on that
                    ' layer are appended to the same list.
                    If Not dctLayOid.ContainsKey(strLay) Then
                      dctLayOid.Add(strLay, SupExtObjectId.ToList(entTmp.ObjectId))
                    Else
                      Dim lstObjId As List(Of ObjectId) = dctLayOid.Item(strLay)
                      lstObjId.Add(entTmp.ObjectId)
                      dctLayOid(strLay) = lstObjId
                    End If
                  End If
                End If
              Next

            End If

            dctBlkOid = New Dictionary(Of String, List(Of ObjectId))

            Dim dctBlkCon As New Dictionary(Of String, List(Of ObjectId))

            ' This loop walks all of OidLst without a layer filter. Pieces from blocks on layers
            ' that were not chosen are collected here but dropped at the merge step, because
            ' dctLayOid has no key for those layers.
            For Each objEnt In OidLst

              Dim entObj As Entity = DirectCast(objEnt.GetObject(OpenMode.ForRead), Entity)
              Dim objCol2 As New DBObjectCollection

              ' The DXF class name is used, not a .NET type test, so only exact block references
              ' and tables match here.
              Select Case objEnt.ObjectClass.Name

                Case "AcDbBlockReference"

                  Dim binBlk As BlockReference = DirectCast(entObj, BlockReference)
                  Dim btrBlk As BlockTableRecord = DirectCast(binBlk.BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)

                  ' Only blocks whose definition comment equals this marker string are exploded.
                  ' Other block references stay whole and are handled later as survey-point
                  ' candidates.
                  Select Case btrBlk.Comments

                    Case "MapWorks Surface Geometry Block"
                      ' The reference is upgraded to write before Explode is called. The exploded
                      ' copies are new, non-database objects collected in objCol2.
                      binBlk.UpgradeOpen()
                      entObj.Explode(objCol2)

                  End Select

                ' A Table derives from BlockReference in the AutoCAD API, so it can be exploded
                ' the same way into lines and text.
                Case "AcDbTable"

                  Dim binBlk As BlockReference = DirectCast(entObj, BlockReference)
                  entObj.Explode(objCol2)

              End Select

              If objCol2.Count > 0 Then

                Dim lstObjOid As New List(Of ObjectId)

                ' Each piece must be appended to model space and registered with the transaction
                ' to get an ObjectId that the export loop can open through tm.
                For Each dboEnt As DBObject In objCol2
                  mdlSpc.AppendEntity(DirectCast(dboEnt, Entity))
                  tm.AddNewlyCreatedDBObject(dboEnt, True)
                  lstObjOid.Add(dboEnt.ObjectId)
                Next

                ' The exploded pieces and their source are both recorded under the source entity's
                ' layer, even if the pieces carry other layers. They are then exported in the
                ' source's Folder.
                If Not dctBlkOid.ContainsKey(entObj.Layer) Then
                  Dim lstOid As New List(Of ObjectId)
                  lstOid.Add(objEnt)
                  dctBlkOid.Add(entObj.Layer, lstOid)
                Else
                  dctBlkOid.Item(entObj.Layer).Add(objEnt)
                End If

                If Not dctBlkCon.ContainsKey(entObj.Layer) Then
                  ' On first use the piece list itself becomes the dictionary value. Later blocks
                  ' on the same layer extend that list in place.
                  dctBlkCon.Add(entObj.Layer, lstObjOid)
                Else
                  dctBlkCon.Item(entObj.Layer).AddRange(lstObjOid)
                End If

              End If

            Next

            ' Merge step, part one. Example: if layer A holds {B1, L1} and B1 exploded into {P1,
            ' P2}, removing B1 leaves {L1}.
            If dctBlkOid.Count > 0 Then

              For Each kvpLay As KeyValuePair(Of String, List(Of ObjectId)) In dctBlkOid

                If Not dctLayOid.ContainsKey(kvpLay.Key) Then Continue For
                Dim lstAllOid As List(Of ObjectId) = dctLayOid.Item(kvpLay.Key)

                For Each objEnt In kvpLay.Value
                  If lstAllOid.Contains(objEnt) Then
                    lstAllOid.Remove(objEnt)
                  End If
                Next

                dctLayOid.Item(kvpLay.Key) = lstAllOid

              Next

            End If

            ' Merge step, part two. Continuing the example, the pieces are added and layer A
            ' becomes {L1, P1, P2}. The Contains check keeps an id from being listed twice.
            If dctBlkCon.Count > 0 Then

              For Each kvpLay As KeyValuePair(Of String, List(Of ObjectId)) In dctBlkCon

                If Not dctLayOid.ContainsKey(kvpLay.Key) Then Continue For
                Dim lstAllOid As List(Of ObjectId) = dctLayOid.Item(kvpLay.Key)

                For Each objEnt In kvpLay.Value
                  If Not lstAllOid.Contains(objEnt) Then
                    lstAllOid.Add(objEnt)
                  End If
                Next

                dctLayOid.Item(kvpLay.Key) = lstAllOid

              Next

            End If

            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Evaluating Geometry ... Done.", True)
            GenSystem.DoEvents()

            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Obtaining Survey Points ... ", False)
            GenSystem.DoEvents()

            ' SvyPts is replaced on every run. The block-reference case below looks up insertion
            ' points in it.
            SvyPts = Points.GetAll()

            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Obtaining Survey Points ... Done", True)
            GenSystem.DoEvents()

            '-------------------------------------------------------------------------------
            'write file
            '-------------------------------------------------------------------------------

            sbrEnt.AppendLine("<?xml version='1.0' encoding='UTF-8'?>")
            ' The namespace and element names follow the KML 2.2 schema that Google Earth reads.
            sbrEnt.AppendLine("<kml xmlns='http://earth.google.com/kml/2.2'>")
            sbrEnt.AppendLine(StrDup(1, vbTab) & "<Document>")
            ' Replacing a raw ampersand with a hyphen keeps the document name from breaking the
            ' XML. The layer Folder names get the same treatment.
            sbrEnt.AppendLine(StrDup(2, vbTab) & "<name>" & Path.GetFileNameWithoutExtension(strFilNam).Replace("&", "-") & "</name>")

            ' A normal style and a highlight style are joined by the style map m_ylw-pushpin.
            ' AcDbPoint placemarks refer to that map by its id.
            sbrEnt.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin'>")
            sbrEnt.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
            sbrEnt.AppendLine(StrDup(4, vbTab) & "<scale>1.2</scale>")
            sbrEnt.AppendLine(StrDup(4, vbTab) & "<Icon>")
            sbrEnt.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/shapes/placemark_circle.png</href>")
            sbrEnt.AppendLine(StrDup(4, vbTab) & "</Icon>")
            sbrEnt.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
            sbrEnt.AppendLine(StrDup(2, vbTab) & "</Style>")

            sbrEnt.AppendLine(StrDup(2, vbTab) & "<StyleMap id='m_ylw-pushpin'>")
            sbrEnt.AppendLine(StrDup(3, vbTab) & "<Pair>")
            sbrEnt.AppendLine(StrDup(4, vbTab) & "<key>normal</key>")
            sbrEnt.AppendLine(StrDup(4, vbTab) & "<styleUrl>#s_ylw-pushpin</styleUrl>")
            sbrEnt.AppendLine(StrDup(3, vbTab) & "</Pair>")
            sbrEnt.AppendLine(StrDup(3, vbTab) & "<Pair>")
            sbrEnt.AppendLine(StrDup(4, vbTab) & "<key>highlight</key>")
            sbrEnt.AppendLine(StrDup(4, vbTab) & "<styleUrl>#s_ylw-pushpin_hl</styleUrl>")
            sbrEnt.AppendLine(StrDup(3, vbTab) & "</Pair>")
            sbrEnt.AppendLine(StrDup(2, vbTab) & "</StyleMap>")

            sbrEnt.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin_hl'>")
            sbrEnt.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
            sbrEnt.AppendLine(StrDup(4, vbTab) & "<scale>1.2</scale>")
            sbrEnt.AppendLine(StrDup(4, vbTab) & "<Icon>")
            sbrEnt.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/shapes/placemark_circle_highlight.png</href>")
            sbrEnt.AppendLine(StrDup(4, vbTab) & "</Icon>")
            sbrEnt.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
            sbrEnt.AppendLine(StrDup(2, vbTab) & "</Style>")

            ' Collects the distinct source image paths for GroundOverlays. They are copied into
            ' the archive only when zipped output is chosen.
            Dim lstImgOut As New List(Of String)

            ' The progress total is the number of layer Folders. It advances once per finished
            ' Folder, not once per entity.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing:", dctLayOid.Count)
            GenSystem.DoEvents()

            For Each kvpLay As KeyValuePair(Of String, List(Of ObjectId)) In dctLayOid

              sbrEnt.AppendLine(StrDup(2, vbTab) & "<Folder>")
              sbrEnt.AppendLine(StrDup(3, vbTab) & "<name>" & kvpLay.Key.Replace("&", "-") & "</name>")

              For Each objEnt In kvpLay.Value

                Dim entObj As Entity = DirectCast(tm.GetObject(objEnt, OpenMode.ForRead), Entity)

                Dim strEnt As String = objEnt.ObjectClass.Name
                Dim strDxf As String = objEnt.ObjectClass.DxfName

                SupExtEditor.SetStatus(SupExtEditor.ActEdt(), SupExtObjectId.AsString(objEnt) & " > " & strEnt)
                GenSystem.DoEvents()

                Dim dctExt As New Dictionary(Of String, String)
                ' Name starts as the entity handle. Extended data with a "Name" key overwrites it.
                dctExt.Add("Name", entObj.ObjectId.Handle.ToString)

                ' The extended data is read under the application name "DSMW_XDATA" and passed on
                ' as a key/value dictionary to the EarthAdd* helpers.
                Dim dctXSLst As Dictionary(Of String, String) = SupExtEntity.GetExtended(entObj, "DSMW_XDATA")

                If dctXSLst.Count > 0 Then
                  For Each kvpEio As KeyValuePair(Of String, String) In dctXSLst
                    If Not dctExt.ContainsKey(kvpEio.Key) Then
                      dctExt.Add(kvpEio.Key, kvpEio.Value.Replace("&", "-"))
                    Else
                      dctExt.Item(kvpEio.Key) = kvpEio.Value
                    End If
                    sbrEnt.Append("<tr><td align='right'>" & kvpEio.Key.Replace("&", "&amp;") & ":</td><td><b>" & kvpEio.Value.Replace("&", "&amp;") & "</b></td></tr>")
                  Next
                End If

                Select Case strEnt

                  Case "AcDb3dSolid"

                    ' Solids are exported only when the triangulation helper reports that it can
                    ' run. Otherwise the solid produces no output.
                    If SupExtSolid3d.StlOutCapable() Then

                      Dim sldObj As Solid3d = DirectCast(entObj, Solid3d)

                      Dim lstTri As List(Of Triangle) = SupExtSolid3d.ToTriangles(sldObj)

                      ' At least three triangles are needed before the solid is written as a
                      ' MultiGeometry of one Polygon per triangle.
                      If lstTri.Count >= 3 Then

                        Dim colPol As Color = Adjust(SupExtEntity.TrueColor(entObj), CSng(ColAdj.Value))
                        Dim colLin As Color = Adjust(colPol, 0.95F)

                        sbrEnt.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                        sbrEnt.AppendLine(StrDup(4, vbTab) & "<name>" & sldObj.ObjectId.Handle.ToString & "</name>")
                        sbrEnt.AppendLine(StrDup(4, vbTab) & "<MultiGeometry>")

                        For Each monFac As Triangle In lstTri

                          Dim lstVtx As List(Of Point3d) = prjLcl.ToLatLon(monFac.Points)
                          ' KML LinearRings must end on their first coordinate, so a triangle A,
                          ' B, C is written as A, B, C, A, which is four coordinate lines.
                          lstVtx.Add(lstVtx(0))

                          sbrEnt.AppendLine(StrDup(4, vbTab) & "<Polygon>")
                          sbrEnt.AppendLine(StrDup(5, vbTab) & "<name>" & entObj.Handle.ToString & "</name>")
                          sbrEnt.AppendLine(StrDup(5, vbTab) & "<altitudeMode>absolute</altitudeMode>")
                          sbrEnt.AppendLine(StrDup(5, vbTab) & "<outerBoundaryIs>")
                          sbrEnt.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
                          sbrEnt.AppendLine(StrDup(7, vbTab) & "<coordinates>")

                          For intVtx As Integer = 0 To lstVtx.Count - 1
                            ' Z is formatted to 16 significant digits, while X and Y use
                            ' invariant-culture ToString.
                            sbrEnt.AppendLine(StrDup(8, vbTab) & lstVtx(intVtx).X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & lstVtx(intVtx).Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & GenFormat.FormatSig(lstVtx(intVtx).Z, 16))
                          Next

                          sbrEnt.AppendLine(StrDup(7, vbTab) & "</coordinates>")
                          sbrEnt.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
                          sbrEnt.AppendLine(StrDup(5, vbTab) & "</outerBoundaryIs>")
                          sbrEnt.AppendLine(StrDup(4, vbTab) & "</Polygon>")

                        Next

                        sbrEnt.AppendLine(StrDup(4, vbTab) & "</MultiGeometry>")
                        sbrEnt.AppendLine(StrDup(4, vbTab) & "<Style>")
                        sbrEnt.AppendLine(StrDup(5, vbTab) & "<LineStyle>")
                        ' KML colour values are hexadecimal in alpha, blue, green, red order. The
                        ' edge colour is derived from the fill colour by a further Adjust step.
                        sbrEnt.AppendLine(StrDup(6, vbTab) & "<color>" & ToEarthABGR(colLin) & "</color>")
                        sbrEnt.AppendLine(StrDup(5, vbTab) & "</LineStyle>")
                        sbrEnt.AppendLine(StrDup(5, vbTab) & "<PolyStyle>")
                        sbrEnt.AppendLine(StrDup(6, vbTab) & "<color>" & ToEarthABGR(colPol) & "</color>")
                        sbrEnt.AppendLine(StrDup(5, vbTab) & "</PolyStyle>")
                        sbrEnt.AppendLine(StrDup(4, vbTab) & "</Style>")
                        sbrEnt.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                      End If

                    End If

                  Case "AcDbBlockReference"

                    Dim ptsBlk As Point3d = Nothing

                    ' Opened including erased objects. The result is not used further in this
                    ' case.
                    entTmp = DirectCast(objEnt.GetObject(OpenMode.ForRead, False, True), Entity)

                    If GenStrings.SplitLast(entObj.GetType.ToString, "") = "BlockReference" Then

                      Dim binBlk As BlockReference = DirectCast(objEnt.GetObject(OpenMode.ForRead, False, True), BlockReference)

                      ' A block reference is exported only when its insertion point matches a
                      ' survey point. If nothing matches, IndexOf gives -1 and the block is
                      ' skipped.
                      Dim intBlk As Integer = PointList.IndexOf(SvyPts, binBlk.Position)

                      If intBlk > -1 Then
                        Dim ptvBlk As SurveyPoint = SvyPts.Item(intBlk)
                        ' The point is projected here, and EarthAddPoint receives both the
                        ' matching SurveyPoint and the projected position along with the extended
                        ' data.
                        ptsBlk = prjLcl.ToLatLon(binBlk.Position)
                        EarthAddPoint(sbrEnt, ptvBlk, ptsBlk, dctExt)
                      End If

                    End If

                  Case "AcDbFace"

                    Dim entFac As Face = DirectCast(entObj, Face)

                    Dim lstPts As List(Of Point3d) = SupExtFace.Points(entFac)

                    ' Face vertices keep their Z and are written with altitudeMode absolute, so
                    ' the polygon sits at the drawing's elevations.
                    Dim lstVtx As List(Of Point3d) = prjLcl.ToLatLon(lstPts)

                    Dim colFil As Color = Adjust(SupExtEntity.TrueColor(entObj), CSng(ColAdj.Value))

                    sbrEnt.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "<Polygon>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<name>" & entObj.Handle.ToString & "</name>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<altitudeMode>absolute</altitudeMode>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<outerBoundaryIs>")
                    sbrEnt.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
                    sbrEnt.AppendLine(StrDup(7, vbTab) & "<coordinates>")

                    For intVtx As Integer = 0 To lstVtx.Count - 1
                      sbrEnt.AppendLine(StrDup(8, vbTab) & SupExtPoint3d.ToStringXYZ(lstVtx(intVtx), ""))
                    Next

                    sbrEnt.AppendLine(StrDup(7, vbTab) & "</coordinates>")
                    sbrEnt.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "</outerBoundaryIs>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "</Polygon>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "<Style>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<PolyStyle>")
                    sbrEnt.AppendLine(StrDup(6, vbTab) & "<color>" & ToEarthABGR(colFil) & "</color>")
                    ' The outline element follows the Edges checkbox, converted to a byte for the
                    ' KML boolean field.
                    sbrEnt.AppendLine(StrDup(6, vbTab) & "<outline>" & CStr(GenBoolean.ToByte(GeoEdg.Checked)) & "</outline>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "</PolyStyle>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "</Style>")
                    sbrEnt.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                  Case "AcDbHatch"

                    Dim entHat As Hatch = DirectCast(entObj, Hatch)

                    ' Only SOLID-pattern hatches become filled polygons. Every other pattern is
                    ' exported as line segments through MultiLines.
                    If entHat.PatternName.ToUpper = "SOLID" Then

                      Dim lstPly As List(Of KeyValuePair(Of String, Polyline)) = SupExtHatch.ToPolylines(entHat)

                      Dim colFil As Color = Adjust(SupExtEntity.TrueColor(entObj), CSng(ColAdj.Value))

                      sbrEnt.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                      sbrEnt.AppendLine(StrDup(4, vbTab) & "<Polygon>")
                      sbrEnt.AppendLine(StrDup(5, vbTab) & "<name>" & entObj.Handle.ToString & "</name>")
                      ' The hatch is written without altitudes (ToStringXY) and draped on the
                      ' terrain with clampToGround. tessellate lets long edges follow the ground.
                      sbrEnt.AppendLine(StrDup(6, vbTab) & "<altitudeMode>clampToGround</altitudeMode>")
                      sbrEnt.AppendLine(StrDup(6, vbTab) & "<tessellate>1</tessellate>")

                      For Each kvpCon As KeyValuePair(Of String, Polyline) In lstPly
                        ' Each boundary polyline from ToPolylines is disposed by Using once its
                        ' ring has been written.
                        Using plyCon As Polyline = kvpCon.Value

                          Dim lstPts As List(Of Point3d) = SupExtEntity.Points(plyCon, -1)
                          Dim lstVtx As List(Of Point3d) = prjLcl.ToLatLon(lstPts)
                          ' A boundary keyed "O" is written as the outer ring. Every other key
                          ' becomes an innerBoundaryIs, which shows as a hole in the fill.
                          Dim strBnd As String = IIf(kvpCon.Key = "O", "outer", "inner")

                          sbrEnt.AppendLine(StrDup(5, vbTab) & "<" & strBnd & "BoundaryIs>")
                          sbrEnt.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
                          sbrEnt.AppendLine(StrDup(7, vbTab) & "<coordinates>")

                          For intVtx As Integer = 0 To lstVtx.Count - 1
                            sbrEnt.AppendLine(StrDup(8, vbTab) & SupExtPoint3d.ToStringXY(lstVtx.Item(intVtx), ""))
                          Next

                          sbrEnt.AppendLine(StrDup(7, vbTab) & "</coordinates>")
                          sbrEnt.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
                          sbrEnt.AppendLine(StrDup(5, vbTab) & "</" & strBnd & "BoundaryIs>")

                        End Using
                      Next

                      sbrEnt.AppendLine(StrDup(4, vbTab) & "</Polygon>")

                      sbrEnt.AppendLine(StrDup(5, vbTab) & "<Style>")
                      sbrEnt.AppendLine(StrDup(6, vbTab) & "<LineStyle>")
                      sbrEnt.AppendLine(StrDup(7, vbTab) & "<color>" & ToEarthABGR(colFil) & "</color>")
                      sbrEnt.AppendLine(StrDup(6, vbTab) & "</LineStyle>")
                      sbrEnt.AppendLine(StrDup(6, vbTab) & "<PolyStyle>")
                      sbrEnt.AppendLine(StrDup(7, vbTab) & "<color>" & ToEarthABGR(colFil) & "</color>")
                      sbrEnt.AppendLine(StrDup(6, vbTab) & "</PolyStyle>")
                      sbrEnt.AppendLine(StrDup(5, vbTab) & "</Style>")
                      sbrEnt.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                    Else

                      Dim lstPtv As List(Of Segment) = SupExtHatch.ToSegments(entHat)

                      Dim colFil As Color = Adjust(SupExtEntity.TrueColor(entObj), CSng(ColAdj.Value))

                      sbrEnt.Append(MultiLines(prjLcl, entObj.Handle.ToString, colFil, lstPtv))

                    End If

                  Case "AcDbPoint"

                    Dim entPnt As DBPoint = DirectCast(entObj, DBPoint)

                    Dim ptsNew As Point3d = prjLcl.ToLatLon(entPnt.Position)

                    sbrEnt.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "<styleUrl>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "#m_ylw-pushpin")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "</styleUrl>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "<Point>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                    sbrEnt.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(ptsNew, ""))
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "</Point>")
                    sbrEnt.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                  Case "AcDbPolyline"

                    Dim lstPtv As List(Of Point3d) = SupExtEntity.Points(entObj, -1)

                    If lstPtv.Count > 0 Then

                      Dim lstVtx As List(Of Point3d) = prjLcl.ToLatLon(lstPtv)

                      ' A closed point list is written as a polygon whose fill comes from the
                      ' FILCOL entry of the extended data. An open list is written as a line in
                      ' the entity colour.
                      If SupExtPoint3d.IsClosed(lstPtv) Then

                        Dim colFil As Color = DictionaryColor(dctExt, "FILCOL", 0.5F)
                        Dim colPair As New ColorPair(SupExtEntity.TrueColor(entObj), colFil)

                        EarthAddPolygon(sbrEnt, lstVtx, colPair, dctExt)

                      Else

                        EarthAddPolyline(sbrEnt, lstVtx, SupExtEntity.TrueColor(entObj), dctExt)

                      End If

                    End If

                  Case "AcDbRasterImage"
                    Dim imgRas As RasterImage = DirectCast(entObj, RasterImage)
                    Dim imfRas As RasterImageDef = DirectCast(imgRas.ImageDefId.GetObject(OpenMode.ForRead), RasterImageDef)
                    Dim lstPts As List(Of Point3d) = SupExtRasterRef.Corners(imgRas)
                    Dim lstVtx As List(Of Point3d) = prjLcl.ToLatLon(lstPts)
                    ' KML turns the LatLonBox counterclockwise by its rotation about its centre, so the
                    ' box is the extent of the projected corners turned back by the angle of the
                    ' image's bottom side about the image's centre.
                    Dim dblRot As Double = Math.Atan2(lstVtx(1).Y - lstVtx(0).Y, lstVtx(1).X - lstVtx(0).X)
                    ' Worked example: if the projected corner 0 is (10, 20) and corner 1 is
                    ' (10.001, 20.001), dblRot is atan2(0.001, 0.001), which is 45 degrees. The
                    ' centre is the midpoint between corners 0 and 2.
                    Dim entExt As Extents3d = SupExtPoint3d.Extents(lstVtx.ConvertAll(Function(p) p.TransformBy(Matrix3d.Rotation(-dblRot, Vector3d.ZAxis, lstVtx(0) + (lstVtx(2) - lstVtx(0)) / 2))))
                    Dim strImf As String = imfRas.ActiveFileName
                    ' For zipped output the href is reduced to the bare file name, and each
                    ' distinct source path is listed once so it is copied only once beside
                    ' doc.kml.
                    If KmlZip.Checked Then
                      If Not lstImgOut.Contains(imfRas.ActiveFileName) Then lstImgOut.Add(imfRas.ActiveFileName)
                      strImf = Path.GetFileName(strImf)
                    End If

                    sbrEnt.AppendLine(StrDup(3, vbTab) & "<GroundOverlay>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "<name>" & imgRas.Name & "</name>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "<Icon>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<href>" & strImf & "</href>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "</Icon>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "<LatLonBox>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<north>" & entExt.MaxPoint.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</north>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<south>" & entExt.MinPoint.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</south>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<east>" & entExt.MaxPoint.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</east>")
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<west>" & entExt.MinPoint.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</west>")
                    ' LatLonBox expects its rotation in degrees, so the radian angle is converted.
                    sbrEnt.AppendLine(StrDup(5, vbTab) & "<rotation>" & GenConvert.Rad2Deg(dblRot).ToString(System.Globalization.CultureInfo.InvariantCulture) & "</rotation>")
                    sbrEnt.AppendLine(StrDup(4, vbTab) & "</LatLonBox>")
                    sbrEnt.AppendLine(StrDup(3, vbTab) & "</GroundOverlay>")

                  Case "AcDbSolid"

                    Dim lstPts As List(Of Point3d) = SupExtEntity.Points(entObj, 0)

                    If lstPts.Count > 0 Then

                      Dim lstVtx As List(Of Point3d) = prjLcl.ToLatLon(lstPts)

                      ' The same true colour is passed as both line and fill colour, so the solid
                      ' fill and its outline match.
                      Dim colPair As New ColorPair(SupExtEntity.TrueColor(entObj), SupExtEntity.TrueColor(entObj))

                      EarthAddPolygon(sbrEnt, lstVtx, colPair, dctExt)

                    End If

                  Case "AcDbSubDMesh"

                    Dim entMsh As SubDMesh = DirectCast(entObj, SubDMesh)

                    Dim lstFac As List(Of Face) = SupExtMesh.ToFaces(entMsh)

                    Dim colFil As Color = Adjust(SupExtEntity.TrueColor(entObj), CSng(ColAdj.Value))

                    sbrEnt.Append(MultiFaces(prjLcl, entObj.Handle.ToString, colFil, lstFac))

                    ' The faces from ToFaces are temporary objects outside the database. They are
                    ' disposed only after MultiFaces has built its markup from them.
                    For Each entFac As Face In lstFac
                      entFac.Dispose()
                    Next

                  Case "AcDbText", "AcDbMText"

                    Dim lstPly As List(Of Polyline)

                    ' MText converts straight to outline polylines. Single-line text is first
                    ' turned into a temporary MText, which Using disposes once its polylines are
                    ' made.
                    If TypeOf entObj Is MText Then

                      lstPly = SupExtText.ToPolylines(DirectCast(entObj, MText))

                    Else

                      Dim entCnt As DBText = DirectCast(entObj, DBText)

                      Using entTxtTmp As MText = SupExtText.ToMtext(entCnt)
                        lstPly = SupExtText.ToPolylines(entTxtTmp)
                      End Using

                    End If

                    Dim colFil As Color = Adjust(SupExtEntity.TrueColor(entObj), CSng(ColAdj.Value))

                    sbrEnt.Append(MultiPoly(prjLcl, entObj.Handle.ToString, colFil, lstPly))

                    For Each entPly As Polyline In lstPly
                      entPly.Dispose()
                    Next

                  Case Else

                    ' Every other entity class goes through its point list and, if that list is
                    ' not empty, is written as a polyline in its true colour.
                    Dim lstPts As List(Of Point3d) = SupExtEntity.Points(entObj, -1)

                    If lstPts.Count > 0 Then

                      Dim lstVtx As List(Of Point3d) = prjLcl.ToLatLon(lstPts)

                      EarthAddPolyline(sbrEnt, lstVtx, SupExtEntity.TrueColor(entObj), dctExt)

                    End If

                End Select

              Next

              sbrEnt.AppendLine(StrDup(2, vbTab) & "</Folder>")

              SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
              GenSystem.DoEvents()

            Next

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
            GenSystem.DoEvents()

            sbrEnt.AppendLine(StrDup(1, vbTab) & "</Document>")
            sbrEnt.AppendLine("</kml>")

            ' For zipped output, doc.kml and the copied images go into a new temp folder named by
            ' a GUID. That folder is compressed to the chosen output path and then deleted.
            If KmlZip.Checked Then
              Dim strTmpDir As String = Path.GetTempPath()
              Dim guiFol As Guid = Guid.NewGuid()
              strOutDir = Path.Combine(strTmpDir, guiFol.ToString())
              Directory.CreateDirectory(strOutDir)
              strTmpFilNam = strOutDir & "\doc.kml"
              ' UTF8Encoding(False) writes no byte-order mark, and the text matches the UTF-8
              ' declaration at the top of the document.
              Using stmOut As New StreamWriter(strTmpFilNam, False, New System.Text.UTF8Encoding(False))
                stmOut.Write(sbrEnt.ToString())
                stmOut.Close()
              End Using
              For Each strImf As String In lstImgOut
                Dim strImg As String = Path.GetFileName(strImf)
                File.Copy(strImf, strOutDir & "\" & strImg)
              Next
              GenCompression.CompressZip(strOutDir, strFilNam)
              Directory.Delete(strOutDir, True)
            Else
              Using stmOut As New StreamWriter(strFilNam, False, New System.Text.UTF8Encoding(False))
                stmOut.Write(sbrEnt.ToString())
                stmOut.Close()
              End Using
            End If

            ' Opening the finished file hands it to whatever program the system associates with
            ' its extension.
            If ShoNow.Checked Then
              If File.Exists(strFilNam) Then
                Process.Start(strFilNam)
              End If
            End If

          End Using

        End Using

        Finally
          ' If an exception occurs after the temp folder is made, it is still removed here. After
          ' normal completion the Delete inside the Try has already removed it, so the Exists
          ' check skips this.
          If strOutDir IsNot Nothing AndAlso Directory.Exists(strOutDir) Then
            Directory.Delete(strOutDir, True)
          End If
          TabCon.Enabled = True
          GenSystem.DoEvents()
        End Try

      Else
        ' When no output file name is given, nothing is exported and the tabs are never disabled.
        MsgBox("Output file is blank!", MsgBoxStyle.Exclamation, Text)
      End If

    End With

    If System.Diagnostics.Debugger.IsAttached Then
      SupExtEditor.EchoString(SupExtEditor.ActEdt(), "GEN:" & Now.Subtract(datSta).TotalSeconds.ToString("0.000000"), True)
    End If

  End Sub

End Class
