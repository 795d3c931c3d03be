' Builds a single HTML page that shows drawing geometry on a Leaflet web map and writes it to the
' path typed in FilNam. Model-space entities on the layers picked in GeoLay are grouped by layer
' name in sorted order. Each group is then walked and every entity is turned into script or markup
' by its type and the chosen output mode, with drawing coordinates converted to latitude/longitude
' through a ProjectX instance. Page layout, header and footer text, colours, zoom limits and tile
' layers all come from the form's controls. OidLst is form-level state that this method fills only
' when it is empty.
Imports Globals = TorneTix.Generic.Globals
Imports System.IO
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

#Region "Layouts"

    ''' <summary>
    ''' Runs only when the output file box has text; otherwise it shows a warning. The timing echo
    ''' at the end runs in both cases, but only under a debugger.
    ''' </summary>
    Private Sub GenerateLeaf()
        ' Start time for the elapsed-seconds echo at the end of the method.
        Dim Beg As DateTime = Now
        If FilNam.TextLength > 0 Then
            Dim DwgFil As String = FilNam.Text

            ' Tabs stay disabled while the page is built and are re-enabled when it ends, even if
            ' it fails. DoEvents lets the form repaint before the long loop starts.
            Me.TabCon.Enabled = False
            Try
            DotNetSupp.GenSystem.DoEvents()
            Dim GeoMin As Single = CDbl(GeoFpv.Value) / 100

            ' ProLat projects from DwgCod to the "LL84" code. Its ToLatLon is used for the map
            ' centre, block positions and entity points, and the Using disposes it after the file
            ' is written.
            Using ProLat As New ProjectX(DwgCod, "LL84")
                Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
                ' Every object in the method is opened for read through this transaction. It is
                ' never committed, so disposing it at End Using aborts it and leaves the drawing
                ' unchanged.
                Using CurTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                    ' The centre of the active editor's view becomes the map's starting point. It
                    ' is later written with ToStringYX, the [latitude, longitude] order that
                    ' Leaflet's setView takes.
                    Dim Center As Point3d = ProLat.ToLatLon(SupExtEditor.Center(SupExtEditor.ActEdt))
                    Dim Headre As String
                    ' A large initial capacity keeps the builder from regrowing many times while
                    ' the whole page is assembled in memory before one write.
                    Dim Buffer As New Text.StringBuilder(100000)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Geometry ... ", False)
                    DotNetSupp.GenSystem.DoEvents()
                    Dim LayLst As New List(Of ObjectId)
                    ' A SortedDictionary keys the groups by layer name, so the entities are
                    ' emitted layer by layer in sorted name order, not in model-space order.
                    Dim DicOve As New SortedDictionary(Of String, List(Of ObjectId))
                    Dim LayTbl As LayerTable = CType(CurDwg.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                    Dim LydNam As String
                    ' Only layer names selected in the list count. Their ObjectIds are what the
                    ' LayerId checks below compare against.
                    For Each LydNam In Me.GeoLay.SelectedItems
                        LayLst.Add(LayTbl(LydNam).GetObject(OpenMode.ForRead).ObjectId)
                    Next
                    If LayLst.Count > 0 Then
                        ' OidLst is filled from model space only when it is empty. A list that is
                        ' already filled is reused as it is, and the layer check at the next loop
                        ' still drops entries whose layer is not selected now.
                        If OidLst.Count = 0 Then
                            Dim BlkRec As BlockTableRecord = SupExtDatabase.ModelSpace(CurDwg, OpenMode.ForRead)
                            Dim LastOid As ObjectId
                            For Each LastOid In BlkRec
                                ' Opening goes through the transaction started above, which is the
                                ' top transaction. Every model-space item is read as an Entity so
                                ' that its LayerId can be tested.
                                Dim Sobj As Entity = LastOid.GetObject(OpenMode.ForRead)
                                If LayLst.Contains(Sobj.LayerId) Then OidLst.Add(LastOid)
                            Next
                        End If
                        Dim LstOid As ObjectId
                        For Each LstOid In OidLst
                            Dim Sobj As Entity = CurTrn.GetObject(LstOid, OpenMode.ForRead)
                            If LayLst.Contains(Sobj.LayerId) Then
                                Dim LayNam As String = Sobj.Layer
                                ' Entities whose layer name fails IsValid are left out of every
                                ' group.
                                If DotNetSupp.GenStrings.IsValid(LayNam) Then
                                    ' The first entity of a layer creates the list; later ones are
                                    ' appended. For example, three entities on "ROADS" give one
                                    ' key holding three ids in OidLst order.
                                    If Not DicOve.ContainsKey(LayNam) Then
                                        DicOve.Add(LayNam, SupExtObjectId.ToList(Sobj.ObjectId))
                                    Else
                                        Dim LstPtr As List(Of ObjectId) = DicOve.Item(LayNam)
                                        LstPtr.Add(Sobj.ObjectId)
                                        DicOve.Item(LayNam) = LstPtr
                                    End If
                                End If
                            End If
                        Next
                    End If
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Geometry ... Done.", True)
                    DotNetSupp.GenSystem.DoEvents()
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Survey Points ... ", False)
                    DotNetSupp.GenSystem.DoEvents()
                    ' The survey points are fetched once. They let a block sitting exactly on a
                    ' survey point position be told apart from symbol blocks.
                    Dim PtsLst As List(Of SurveyPoint) = Points.GetAll
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Survey Points ... Done", True)
                    DotNetSupp.GenSystem.DoEvents()

                    ' Placeholders in the header text are replaced before use. For a drawing named
                    ' Site.dwg, "{FileName} {LongDate}" becomes "Site" followed by today's date in
                    ' the long date format.
                    Headre = Me.HdrTxt.Text
                    Headre = Headre.Replace("{FileName}", IO.Path.GetFileNameWithoutExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt)))
                    Headre = Headre.Replace("{LongDate}", Format(Now, "Long Date"))
                    Headre = Headre.Replace("{LongTime}", Format(Now, "Long Time"))

                    ' StrDup(n, vbTab) only indents the output by n tabs, so the page source stays
                    ' readable; it does not change how the page behaves.
                    Buffer.AppendLine(StrDup(0, vbTab) & "<html>")
                    Buffer.AppendLine(StrDup(1, vbTab) & "<head>")
                    Buffer.AppendLine(StrDup(2, vbTab) & "<title>" & IO.Path.GetFileNameWithoutExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt)) & "</title>")
                    Buffer.AppendLine(StrDup(2, vbTab) & "<link rel='stylesheet' href='http://cdn.leafletjs.com/leaflet-0.7.3/leaflet.css' />")
                    Buffer.AppendLine(StrDup(2, vbTab) & "<style rel='stylesheet' type='text/css'>")
                    Buffer.AppendLine(StrDup(3, vbTab) & "body {background-color:black; margin:0px; padding:0px; width:100%; height:100%}")
                    Buffer.AppendLine(StrDup(3, vbTab) & "a {color: inherit; text-decoration: inherit;}")
                    Buffer.AppendLine(StrDup(3, vbTab) & ".PagBox {position:absolute; top:0px; left:0px; right:0px; bottom:0px; min-width:200px}")
                    ' Layout: the header and footer have fixed pixel heights, and ConBox spans the
                    ' gap between them with one extra pixel on each side. With HdrHgt 40 and
                    ' FtrHgt 30, ConBox gets top:41px and bottom:31px.
                    Buffer.AppendLine(StrDup(3, vbTab) & ".HdrBox {position:absolute; width:100%; height:" & Format(Me.HdrHgt.Value, "0") & "px; background-color:" & DotNetSupp.GenColor.ToHtmlRGB(Me.HdrBak.BackColor) & "; color:" & DotNetSupp.GenColor.ToHtmlRGB(Me.HdrFor.BackColor) & "; text-align:center;}")
                    Buffer.AppendLine(StrDup(3, vbTab) & ".ConBox {position:absolute; width:100%; top:" & Format(Me.HdrHgt.Value + 1, "0") & "px; bottom:" & Format(Me.FtrHgt.Value + 1, "0") & "px; background-color:white;}")
                    ' IndWid splits ConBox into percentages. With IndWid 20, the left index pane
                    ' is 20% wide and the map pane is 80% wide, starting at left 20%.
                    Buffer.AppendLine(StrDup(3, vbTab) & ".ConLft {position:absolute; width:" & Format(Me.IndWid.Value, "") & "%; height:100%; background-color:" & DotNetSupp.GenColor.ToHtmlRGB(Me.IndBak.BackColor) & "; color:" & DotNetSupp.GenColor.ToHtmlRGB(Me.IndFor.BackColor) & "; overflow:auto; overflow-x:hidden; text-align:center;}")
                    Buffer.AppendLine(StrDup(3, vbTab) & ".ConRgt {position:absolute; width:" & Format(100 - CDbl(Me.IndWid.Value), "") & "%; left:" & Format(Me.IndWid.Value, "") & "%; height:100%; background-color:white;}")
                    Buffer.AppendLine(StrDup(3, vbTab) & ".FtrBox {position:absolute; width:100%; height:" & Format(Me.FtrHgt.Value, "0") & "px; background-color:" & DotNetSupp.GenColor.ToHtmlRGB(Me.FtrBak.BackColor) & "; color:" & DotNetSupp.GenColor.ToHtmlRGB(Me.FtrFor.BackColor) & "; bottom:0px; text-align:center;}")
                    Buffer.AppendLine(StrDup(3, vbTab) & "<!-- body, div, table, span {font-family:" & Me.FntNam.Text & "; font-size:" & Me.FntSiz.Text & ";}-->")
                    Buffer.AppendLine(StrDup(2, vbTab) & "</style>")
                    Buffer.AppendLine(StrDup(1, vbTab) & "</head>")
                    Buffer.AppendLine(StrDup(1, vbTab) & "<body>")
                    Buffer.AppendLine(StrDup(2, vbTab) & "<div class='PagBox'>")
                    Buffer.AppendLine(StrDup(3, vbTab) & "<div class='HdrBox'>")
                    Buffer.AppendLine(StrDup(4, vbTab) & Headre)
                    Buffer.AppendLine(StrDup(3, vbTab) & "</div>")
                    Buffer.AppendLine(StrDup(3, vbTab) & "<div class='ConBox'>")
                    ' The navigation pane is the element that the click handler near the end of
                    ' the script listens on. It reads pid, latlon and zoom attributes from the
                    ' clicked element.
                    Buffer.AppendLine(StrDup(4, vbTab) & "<div id='navigation' class='ConLft'>")
                    Buffer.AppendLine(StrDup(4, vbTab) & "<!--MENU-->")
                    Buffer.AppendLine(StrDup(4, vbTab) & "</div>")
                    Buffer.AppendLine(StrDup(4, vbTab) & "<div id='map' class='ConRgt'></div>")
                    Buffer.AppendLine(StrDup(3, vbTab) & "</div>")
                    Buffer.AppendLine(StrDup(3, vbTab) & "<div class='FtrBox'>")
                    Buffer.AppendLine(StrDup(4, vbTab) & Me.FtrTxt.Text)
                    Buffer.AppendLine(StrDup(3, vbTab) & "</div>")
                    Buffer.AppendLine(StrDup(2, vbTab) & "</div>")

                    ' Attribution link template whose two placeholders are filled just below. Its
                    ' attributes use double quotes because the result is put inside single quotes
                    ' in the addAttribution call.
                    Dim ProLnk As String = "<a target=""blank"" href=""http://www.vendor.example/{LnkWrd}.htm"">{PrdNam}</a>"

                    ProLnk = ProLnk.Replace("{LnkWrd}", "mapworks")
                    ProLnk = ProLnk.Replace("{PrdNam}", "MapWorks")


                    Buffer.AppendLine(StrDup(2, vbTab) & "<script src='http://cdn.leafletjs.com/leaflet-0.7.3/leaflet.js'></script>")
                    Buffer.AppendLine(StrDup(2, vbTab) & "<script>")
                    ' Starts the map at the converted view centre, with the initial zoom taken as
                    ' typed in ZomIni.
                    Buffer.AppendLine(StrDup(3, vbTab) & "var map = L.map('map').setView([" & Center.ToStringYX & "], " & Me.ZomIni.Text & ");")
                    Buffer.AppendLine(StrDup(3, vbTab) & "map.attributionControl.addAttribution('" & ProLnk & "');")

                    ' "<None>" means no base tile layer. Otherwise GetTileLayer returns a
                    ' ready-made script fragment in OvlStr, which is appended as it is.
                    If Not Me.LeaBak.Text = "<None>" Then
                        Dim TilLay As MapPublish.OverlayData = Me.GetTileLayer(Me.LeaBak.Text)
                        Buffer.AppendLine(TilLay.OvlStr)
                    End If
                    ' Overlay rows count only when column 0 is ticked. Column 1 holds the layer
                    ' name passed to GetTileLayer, and overlays are added after the base layer in
                    ' row order.
                    For Ndx As Integer = 0 To Me.LeaOvl.RowCount - 1
                        If Me.LeaOvl.Item(0, Ndx).Value = True Then
                            Dim Overlay As MapPublish.OverlayData = Me.GetTileLayer(Me.LeaOvl.Item(1, Ndx).Value)
                            Buffer.AppendLine(Overlay.OvlStr)
                        End If
                    Next
                    Buffer.AppendLine(StrDup(3, vbTab) & "map.options.minZoom = " & Me.MinZom)
                    Buffer.AppendLine(StrDup(3, vbTab) & "map.options.maxZoom = " & Me.MaxZom)
                    ' The markers array is read by the navigation handler below, which opens the
                    ' popup of the marker whose title equals the clicked element's pid.
                    Buffer.AppendLine(StrDup(3, vbTab) & "var markers = [];")

                    ' The outer loop walks layers in sorted order; the inner loop walks each
                    ' layer's entities in the order they were grouped.
                    For Each siz As KeyValuePair(Of String, List(Of ObjectId)) In DicOve
                        For Each rec As ObjectId In siz.Value
                            Dim ent As Entity = CurTrn.GetObject(rec, OpenMode.ForRead)
                            ' The case is chosen by the runtime type name that SplitLast returns,
                            ' so a block reference matches "BlockReference". Types without their
                            ' own case fall to Case Else.
                            Select Case DotNetSupp.GenStrings.SplitLast(ent.GetType.ToString, "")
                                Case "BlockReference"
                                    ' The block is reopened with forceOpenOnLockedLayer set to
                                    ' True, so blocks on locked layers still open.
                                    Dim BlkRef As BlockReference = CurTrn.GetObject(rec, OpenMode.ForRead, False, True)
                                    ' IndexOf looks for a survey point at the block's insertion
                                    ' point and returns -1 when there is none. Symbol rows are
                                    ' tried only in that case.
                                    Dim PtsIdx As Integer = PointList.IndexOf(PtsLst, BlkRef.Position)
                                    If PtsIdx > -1 Then
                                        Dim ThsPnt As SurveyPoint = PtsLst.Item(PtsIdx)
                                    Else
                                        Dim Handled As Boolean = False
                                        Dim BlkNam As String = BlkRef.Name.ToUpper
                                        ' The upper bound of RowCount - 2 leaves out the grid's
                                        ' final row, which is the blank entry row when the grid
                                        ' lets users add rows.
                                        For RcdNdx As Integer = 0 To Me.KmlGrd.RowCount - 2
                                            ' Block names are compared without regard to case, and
                                            ' the first matching row wins. The symbol rows, set on
                                            ' the KML page, are written as KML placemarks, so they
                                            ' match only for KML output; inside this page's script
                                            ' they would stop the map.
                                            If Me.OutKml.Checked AndAlso System.Convert.ToString(Me.KmlGrd.Item("BlkNam", RcdNdx).Value).ToUpper = BlkNam Then
                                                ' The insertion point is converted to
                                                ' latitude/longitude. ImgFil gives the icon href,
                                                ' ImgScl its scale, and ImgCol decides whether a
                                                ' colour tint is written.
                                                Dim BlkPos As Point3d = ProLat.ToLatLon(BlkRef.Position)
                                                Dim IcoSrc As String = Me.KmlGrd.Item("ImgFil", RcdNdx).Value
                                                Dim IcoScl As Single = Me.KmlGrd.Item("ImgScl", RcdNdx).Value
                                                Dim RotBlk As Boolean = Me.KmlGrd.Item("ImgCol", RcdNdx).Value

                                                Buffer.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                                Buffer.AppendLine(StrDup(4, vbTab) & "<name></name>")

                                                ' Values come first from the block's extended data
                                                ' under "DSMW_XDATA", then from its hyperlinks keyed
                                                ' by display string. A key that already exists keeps
                                                ' its value, so extended data wins over a hyperlink
                                                ' with the same name.
                                                Dim ValDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(BlkRef, "DSMW_XDATA")
                                                Dim Lnk As HyperLink
                                                For Each Lnk In BlkRef.Hyperlinks
                                                    If Not ValDic.ContainsKey(Lnk.DisplayString) Then ValDic.Add(Lnk.DisplayString, Lnk.Name)
                                                Next
                                                ' The description table is written only when at
                                                ' least one value was found. Each pair becomes one
                                                ' row with the key as label and the value in bold.
                                                If ValDic.Count > 0 Then
                                                    Buffer.Append(StrDup(4, vbTab) & "<description><![CDATA[<table>")
                                                    Dim Txt1 As String
                                                    Dim Kvp As KeyValuePair(Of String, String)
                                                    For Each Kvp In ValDic
                                                        Txt1 = ""
                                                        Dim Txt2 As String = Kvp.Key
                                                        Dim Txt3 As String = Kvp.Value
                                                        Buffer.Append("<tr><td " & Txt1 & ">" & Txt2 & ":</td><td><b>" & Txt3 & "</b></td></tr>")
                                                    Next
                                                    Buffer.Append("</table>]]></description>" & vbCrLf)
                                                End If

                                                Buffer.AppendLine(StrDup(5, vbTab) & "<Style>")
                                                Buffer.AppendLine(StrDup(6, vbTab) & "<IconStyle>")
                                                If RotBlk Then
                                                    ' The entity's true colour is shifted by ColAdj and
                                                    ' written in ABGR order, the byte order KML uses for
                                                    ' colours.
                                                    Buffer.AppendLine(StrDup(6, vbTab) & "<color>" & DotNetSupp.GenColor.ToEarthABGR(DotNetSupp.GenColor.Adjust(SupExtEntity.TrueColor(ent), Me.ColAdj.Value)) & "</color>")
                                                    Buffer.AppendLine(StrDup(6, vbTab) & "<colorMode>normal</colorMode>")
                                                End If
                                                ' Drawing rotation is counterclockwise radians,
                                                ' while a KML heading is clockwise degrees. A
                                                ' rotation of π/2 gives 90°, which becomes heading
                                                ' 270; a rotation of 0 gives 360, the same heading
                                                ' as 0.
                                                Dim BlkAng As Double = 360 - DotNetSupp.GenConvert.Rad2Deg(BlkRef.Rotation)
                                                Buffer.AppendLine(StrDup(7, vbTab) & "<scale>" & IcoScl.ToString & "</scale>")
                                                Buffer.AppendLine(StrDup(7, vbTab) & "<heading>" & BlkAng.ToString & "</heading>")
                                                Buffer.AppendLine(StrDup(7, vbTab) & "<Icon>")
                                                Buffer.AppendLine(StrDup(8, vbTab) & "<href>" & IcoSrc & "</href>")
                                                Buffer.AppendLine(StrDup(7, vbTab) & "</Icon>")
                                                Buffer.AppendLine(StrDup(6, vbTab) & "</IconStyle>")
                                                Buffer.AppendLine(StrDup(5, vbTab) & "</Style>")
                                                Buffer.AppendLine(StrDup(4, vbTab) & "<Point>")
                                                Buffer.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                                                ' KML coordinates are longitude first, so the
                                                ' converted point is written X then Y, the reverse
                                                ' of the Leaflet calls.
                                                Buffer.AppendLine(StrDup(6, vbTab) & BlkPos.ToStringXY(""))
                                                Buffer.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                                                Buffer.AppendLine(StrDup(4, vbTab) & "</Point>")
                                                Buffer.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                                                ' Marks the block as handled and stops at the first
                                                ' matching row, so later rows with the same block
                                                ' name are never used.
                                                Handled = True
                                                Exit For
                                            End If
                                        Next
                                        ' Blocks that match no survey point and no symbol row are
                                        ' exploded into polylines, which are disposed once the
                                        ' loop over them ends.
                                        If Not Handled Then
                                            Dim Pls As List(Of Polyline) = SupExtBlockRef.ToPolylines(BlkRef, True)
                                            For Each Pln As Polyline In Pls
                                                Pln.Dispose()
                                            Next
                                        End If
                                    End If
                                Case "DBText", "MText"
                                    Dim PlyLst As List(Of Polyline)
                                    ' MText is outlined directly. DBText is first turned into a
                                    ' temporary MText inside Using, so that copy is disposed as
                                    ' soon as its outlines exist.
                                    If TypeOf ent Is MText Then
                                        PlyLst = SupExtText.ToPolylines(CType(ent, MText))
                                    Else
                                        Dim DbTxt As DBText = ent
                                        Using MulTxt As MText = SupExtText.ToMtext(DbTxt)
                                            PlyLst = SupExtText.ToPolylines(MulTxt)
                                        End Using
                                    End If
                                    Dim Colour As Drawing.Color = DotNetSupp.GenColor.Adjust(SupExtEntity.TrueColor(ent), Me.ColAdj.Value)
                                    ' The entity handle is passed to MultiPoly along with the
                                    ' adjusted colour and the outlines; MultiPoly returns the
                                    ' script text that is appended.
                                    Buffer.Append(Me.MultiPoly(ProLat, CType(ent, DBObject).Handle.ToString, Colour, PlyLst))
                                    ' The outline polylines are disposed only after MultiPoly has
                                    ' returned, because its text must be built from them first.
                                    For Each Pln As Polyline In PlyLst
                                        Pln.Dispose()
                                    Next
                                Case "DBPoint"
                                Case "Hatch"
                                    Dim Hat As Hatch = ent
                                    ' The pattern name is compared without regard to case.
                                    ' Non-solid hatches are reduced to line segments and written
                                    ' by MultiLines in the adjusted colour.
                                    If Hat.PatternName.ToUpper = "SOLID" Then
                                        Dim Pls As List(Of KeyValuePair(Of String, Polyline)) = SupExtHatch.ToPolylines(Hat)
                                    Else
                                        Dim Segs As List(Of Segment) = SupExtHatch.ToSegments(Hat)
                                        Dim Colour As Drawing.Color = DotNetSupp.GenColor.Adjust(SupExtEntity.TrueColor(ent), Me.ColAdj.Value)
                                        Buffer.Append(Me.MultiLines(ProLat, CType(ent, DBObject).Handle.ToString, Colour, Segs))
                                    End If
                                Case "Parcel"
                                Case "ParcelSegment"
                                Case Else
                                    ' Every other entity type is reduced to a point list. An empty
                                    ' list writes nothing, and the points are converted to
                                    ' latitude/longitude once, before the output mode is chosen.
                                    Dim Pts As List(Of Point3d) = SupExtEntity.Points(ent, -1)
                                    If Pts.Count > 0 Then
                                        Dim LatLon As List(Of Point3d) = ProLat.ToLatLon(Pts)
                                        If OutKml.Checked Then
                                        ElseIf OutLea.Checked Then
                                            Buffer.AppendLine(StrDup(3, vbTab) & "L.polyline([")
                                            For Ndx As Integer = 0 To LatLon.Count - 1
                                                ' A comma follows every vertex but the last, so the
                                                ' JavaScript array stays valid. Three vertices get
                                                ' ",", "," and then nothing.
                                                Buffer.AppendLine(StrDup(4, vbTab) & "[" & LatLon.Item(Ndx).ToStringYX & "]" & IIf(Ndx < LatLon.Count - 1, ",", ""))
                                            Next
                                            Buffer.AppendLine(StrDup(4, vbTab) & "],{")
                                            Buffer.AppendLine(StrDup(5, vbTab) & "color: '" & DotNetSupp.GenColor.ToJavaRGB(DotNetSupp.GenColor.Adjust(SupExtEntity.TrueColor(ent), Me.ColAdj.Value)) & "',")
                                            Buffer.AppendLine(StrDup(5, vbTab) & "weight: " & Me.LinWid.Value.ToString & ",")
                                            Buffer.AppendLine(StrDup(5, vbTab) & "opacity: 1.0")
                                            Buffer.AppendLine(StrDup(3, vbTab) & "}).addTo(map);")
                                        ElseIf OutGmp.Checked Then
                                            Buffer.AppendLine(StrDup(4, vbTab) & "var PthObj = new google.maps.Polyline({")
                                            Buffer.AppendLine(StrDup(5, vbTab) & "path: [")
                                            For Ndx As Integer = 0 To LatLon.Count - 1
                                                Buffer.AppendLine(StrDup(6, vbTab) & "new google.maps.LatLng(" & LatLon.Item(Ndx).ToStringYX & ")" & IIf(Ndx < LatLon.Count - 1, ",", ""))
                                            Next
                                            Buffer.AppendLine(StrDup(5, vbTab) & "],")
                                            Buffer.AppendLine(StrDup(5, vbTab) & "strokeColor: '" & DotNetSupp.GenColor.ToHtmlRGB(DotNetSupp.GenColor.Adjust(SupExtEntity.TrueColor(ent), Me.ColAdj.Value)) & "',")
                                            Buffer.AppendLine(StrDup(5, vbTab) & "strokeOpacity: 1.0,")
                                            Buffer.AppendLine(StrDup(5, vbTab) & "strokeWeight: " & Me.LinWid.Value.ToString)
                                            Buffer.AppendLine(StrDup(4, vbTab) & "});")
                                            Buffer.AppendLine(StrDup(4, vbTab) & "PthObj.setMap(map);")
                                        End If
                                    End If
                            End Select
                        Next
                    Next

                    ' A click anywhere on the map opens one shared popup showing the clicked
                    ' coordinates.
                    Buffer.AppendLine(StrDup(3, vbTab) & "var popup = L.popup();")
                    Buffer.AppendLine(StrDup(3, vbTab) & "function onMapClick(e) {")
                    Buffer.AppendLine(StrDup(4, vbTab) & "popup")
                    Buffer.AppendLine(StrDup(5, vbTab) & ".setLatLng(e.latlng)")
                    Buffer.AppendLine(StrDup(5, vbTab) & ".setContent(e.latlng.toString())")
                    Buffer.AppendLine(StrDup(5, vbTab) & ".openOn(map);")
                    Buffer.AppendLine(StrDup(3, vbTab) & "}")
                    Buffer.AppendLine(StrDup(3, vbTab) & "map.on('click', onMapClick);")
                    ' The handler acts only when the clicked element has both latlon and zoom. The
                    ' "lat,lon" string is split into a two-item array for setView, and the zoom
                    ' text is parsed as an integer.
                    Buffer.AppendLine(StrDup(3, vbTab) & "document.getElementById('navigation').onclick = function(e) {")
                    Buffer.AppendLine(StrDup(4, vbTab) & "var pid = e.target.getAttribute('pid');")
                    Buffer.AppendLine(StrDup(4, vbTab) & "var pos = e.target.getAttribute('latlon');")
                    Buffer.AppendLine(StrDup(4, vbTab) & "var zoom = e.target.getAttribute('zoom');")
                    Buffer.AppendLine(StrDup(4, vbTab) & "if (pos && zoom) {")
                    Buffer.AppendLine(StrDup(5, vbTab) & "var loc = pos.split(',');")
                    Buffer.AppendLine(StrDup(5, vbTab) & "var z = parseInt(zoom);")
                    Buffer.AppendLine(StrDup(5, vbTab) & "map.setView(loc, z, {animation: true});")
                    ' Each marker whose title equals pid opens its popup. Returning false then
                    ' stops the click's default action, such as following a link.
                    Buffer.AppendLine(StrDup(5, vbTab) & "for (var i in markers){")
                    Buffer.AppendLine(StrDup(6, vbTab) & "var markerID = markers[i].options.title;")
                    Buffer.AppendLine(StrDup(6, vbTab) & "if (markerID == pid){markers[i].openPopup();};")
                    Buffer.AppendLine(StrDup(5, vbTab) & "}")
                    Buffer.AppendLine(StrDup(5, vbTab) & "return false;")
                    Buffer.AppendLine(StrDup(4, vbTab) & "}")
                    Buffer.AppendLine(StrDup(3, vbTab) & "}")
                    Buffer.AppendLine(StrDup(2, vbTab) & "</script>")
                    Buffer.AppendLine(StrDup(1, vbTab) & "</body>")
                    Buffer.AppendLine(StrDup(0, vbTab) & "</html>")

                    ' Append is False, so an existing file is overwritten. The text is written in
                    ' Encoding.Default, the system's ANSI code page, not UTF-8.
                    Using SW As New StreamWriter(DwgFil, False, System.Text.Encoding.Default)
                        SW.Write(Buffer.ToString)
                        SW.Close()
                    End Using
                    ' When ShoNow is ticked, the page is opened through the shell with the default
                    ' handler for its extension, usually a web browser.
                    If Me.ShoNow.Checked Then
                        If File.Exists(DwgFil) Then System.Diagnostics.Process.Start(DwgFil)
                    End If
                End Using
            End Using

            Finally
            ' Runs on success and on failure, so the tabs never stay disabled; DoEvents repaints
            ' the form at once.
            Me.TabCon.Enabled = True
            DotNetSupp.GenSystem.DoEvents()
            End Try
        Else
            MsgBox("Output file is blank!", MsgBoxStyle.Exclamation, Me.Text)
        End If
        ' Elapsed seconds are shown with six decimals, for example "GEN:2.500000", but only when a
        ' debugger is attached.
        If Debugger.IsAttached Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "GEN:" & Now.Subtract(Beg).TotalSeconds.ToString("0.000000"), True)

    End Sub

#End Region

End Class
