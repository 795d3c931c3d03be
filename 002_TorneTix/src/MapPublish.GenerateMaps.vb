' Exports entities from chosen layers of the active drawing as one HTML page that draws them on a
' Google map. GenerateMaps collects the entity ids, groups them by layer name, and converts their
' geometry to latitude and longitude through a projection object. It then builds the page in a
' StringBuilder: a fixed header, one drawing statement per entity inside the page's initialize
' function, then a fixed footer. The text is written to the file named in FilNam, which may then
' be opened. It reads the form's controls and the OidLst field and fills OidLst when it is empty.
Imports System.IO.StreamWriter
Imports System.Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Partial Public Class MapPublish
	Inherits System.Windows.Forms.Form

#Region "BuildMaps"

	Private Sub GenerateMaps()
		'------------------------------------------------------------------------------
		'PURPOSE:
		'	Builds a Google Maps application and publishes it on the Web.

		'PARAMETERS:
		'	NONE
		'RETURNS: 	Nothing
		'------------------------------------------------------------------------------
		Dim StrDat As Date = Now
		Dim lOut As String
		Dim lSpa As Single

		' A blank output name jumps straight to e_p, past the Try, so the tabs are never disabled
		' and no file is touched.
		If FilNam.TextLength = 0 Then
			MsgBox("Output file is blank!", MsgBoxStyle.Exclamation, Text)
			GoTo e_p
		End If

		lOut = FilNam.Text

		' The tabs stay disabled while exporting so settings can't change mid-run. They are
		' enabled again when the export ends, even if it fails.
		TabCon.Enabled = False
		Try
		' Lets the form repaint its disabled tabs before the long export starts.
		GenSystem.DoEvents()

		lSpa = CDbl(GeoFpv.Value) / 100

		' Every drawing point written to the page passes through prj.ToLatLon, and the projection
		' is disposed when the export ends.
		Using prj As New ProjectX(DwgCod, "LL84")

		Dim CurDb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database, LnrEnt As Entity

		Using tx As Transaction = CurDb.TransactionManager.StartTransaction

#Region "Initialize"
			' The map opens centred on the active view's centre, converted to latitude and
			' longitude.
			Dim MedPnt As Point3d = prj.ToLatLon(SupExtEditor.Center(SupExtEditor.ActEdt))

			Dim sbr As New StringBuilder(100000)

			SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Geometry ... ", False) : GenSystem.DoEvents()

			' llLst holds the layer ids chosen in GeoLay. ltLst maps each layer name to its entity
			' ids and is sorted by name, so the page draws entities layer by layer in name order.
			Dim llLst As New List(Of ObjectId), ltLst As New SortedDictionary(Of String, List(Of ObjectId))
			Dim lyTab As LayerTable = CurDb.LayerTableId.GetObject(OpenMode.ForRead)
			For Each Itm As String In GeoLay.SelectedItems
				llLst.Add(lyTab(Itm).GetObject(OpenMode.ForRead).ObjectId)
			Next
			If llLst.Count > 0 Then
				' An id list already in OidLst is used as it is, and model space is scanned only
				' when the list is empty. Because OidLst is a field, a list filled here stays
				' filled for later runs.
				If OidLst.Count = 0 Then
					For Each EnaOid As ObjectId In SupExtDatabase.ModelSpace(CurDb, OpenMode.ForRead)
						Dim EnaEnt As Entity = EnaOid.GetObject(OpenMode.ForRead)
						If llLst.Contains(EnaEnt.LayerId) Then OidLst.Add(EnaOid)
					Next
				End If

				For Each SelOid As ObjectId In OidLst
					Dim SelEnt As Entity = tx.GetObject(SelOid, OpenMode.ForRead)
					' Ids in OidLst are filtered by layer again, since the list may have been
					' filled before the layer choice changed.
					If llLst.Contains(SelEnt.LayerId) Then
						Dim SelLay As String = SelEnt.Layer
						If SelLay.IsValid Then
							If Not ltLst.ContainsKey(SelLay) Then
								' The first entity seen on a layer starts that layer's list, and
								' later ones are appended to it.
								ltLst.Add(SelLay, SupExtObjectId.ToList(SelEnt.ObjectId))
							Else
								Dim LayLst As List(Of ObjectId) = ltLst(SelLay)
								LayLst.Add(SelEnt.ObjectId)
								ltLst(SelLay) = LayLst
							End If
						End If
					End If
				Next
			End If
			SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Geometry ... Done.", True) : GenSystem.DoEvents()

			SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Survey Points ... ", False) : GenSystem.DoEvents()
			Dim lclPnts As List(Of SurveyPoint) = Points.GetAll
			SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Survey Points ... Done", True) : GenSystem.DoEvents()

			sbr.AppendLine("<html>")
			sbr.AppendLine(StrDup(1, ChrW(9)) & "<head>")
			sbr.AppendLine(StrDup(2, ChrW(9)) & "<title>" & System.IO.Path.GetFileNameWithoutExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt)) & "</title>")
			sbr.AppendLine(StrDup(2, ChrW(9)) & "<style>html, body, #map-canvas {margin: 0; padding: 0; height: 100%;}</style>")
			sbr.AppendLine(StrDup(3, ChrW(9)) & "<script src='https://maps.googleapis.com/maps/api/js?key=" & GmpKey.Text & "&sensor=false'></script>")
			sbr.AppendLine(StrDup(2, ChrW(9)) & "<script>")
			sbr.AppendLine(StrDup(3, ChrW(9)) & "function initialize() {")
			' Coordinates use InvariantCulture so the decimal separator is always a dot in
			' JavaScript. LatLng takes latitude first, so a centre with X = -122.5 and Y = 37.7 is
			' written as LatLng(37.7, -122.5).
			sbr.AppendLine(StrDup(4, ChrW(9)) & "var mapOptions = {zoom: " & ZomIni.Text & ", center: new google.maps.LatLng(" & MedPnt.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & MedPnt.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "), mapTypeId: google.maps.MapTypeId." & SplitFirst(GmpOpt.Text, "") & "};")
			sbr.AppendLine(StrDup(4, ChrW(9)) & "var map = new google.maps.Map(document.getElementById('map-canvas'), mapOptions);")

			Dim jObj As ObjectId
			For Each klp As KeyValuePair(Of String, List(Of ObjectId)) In ltLst
				For Each jObj In klp.Value
					LnrEnt = tx.GetObject(jObj, OpenMode.ForRead)
					' Cases are matched on the short class name, so the full runtime type name is
					' cut down to its last part, for example BlockReference.
					Select Case SplitLast(LnrEnt.GetType.ToString, "")
						Case "BlockReference"
							Dim brEnt As BlockReference = tx.GetObject(jObj, OpenMode.ForRead, False, True)
							' A block placed exactly on a survey point is looked up in the survey
							' list. Only blocks that miss it are checked against the symbol rows.
							Dim idPnt As Integer = lclPnts.IndexOf(brEnt.Position)
							Dim LclPnt As SurveyPoint = Nothing
							If idPnt > -1 Then
								LclPnt = lclPnts(idPnt)
							Else
								Dim KmlFnd As Boolean = False, BrnNam As String = brEnt.Name.ToUpper
								' The loop stops before the last grid row, so an empty grid or one
								' with a single row writes no symbol. Names are compared
								' upper-cased, so the match ignores case. The symbol rows, set on
								' the KML page, are written as KML placemarks, so they match only
								' for KML output; inside this page's script they would stop the map.
								For KmlIdx As Integer = 0 To KmlGrd.RowCount - 2
									If OutKml.Checked AndAlso System.Convert.ToString(KmlGrd.Item("BlkNam", KmlIdx).Value).ToUpper = BrnNam Then
										Dim Ptc As Point3d = prj.ToLatLon(brEnt.Position)
										Dim Img As String = KmlGrd.Item("ImgFil", KmlIdx).Value
										Dim Scl As Single = KmlGrd.Item("ImgScl", KmlIdx).Value
										Dim Col As Boolean = KmlGrd.Item("ImgCol", KmlIdx).Value
										sbr.AppendLine(StrDup(3, ChrW(9)) & "<Placemark>")
										sbr.AppendLine(StrDup(4, ChrW(9)) & "<name></name>")
										Dim xDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(brEnt, "DSMW_XDATA")
										For Each lHyp As HyperLink In brEnt.Hyperlinks
											' Xdata entries come first. A hyperlink whose display
											' string is already a key is skipped, so on duplicates
											' the xdata value wins.
											If Not xDic.ContainsKey(lHyp.DisplayString) Then xDic.Add(lHyp.DisplayString, lHyp.Name)
										Next
										If xDic.Count > 0 Then
											sbr.Append(StrDup(4, ChrW(9)) & "<description><![CDATA[<table>")
											For Each Fld As KeyValuePair(Of String, String) In xDic
												Dim ExtStr As String = ""
												Dim JavKey As String = Fld.Key
												sbr.Append("<tr><td " & ExtStr & ">" & JavKey & ":</td><td><b>" & Fld.Value & "</b></td></tr>")
											Next
											sbr.Append("</table>]]></description>" & vbCrLf)
										End If
										sbr.AppendLine(StrDup(5, ChrW(9)) & "<Style>")
										sbr.AppendLine(StrDup(6, ChrW(9)) & "<IconStyle>")
										If Col Then
											' The entity's colour is shifted by the ColAdj amount
											' and then written in the ABGR hex order that KML
											' expects.
											sbr.AppendLine(StrDup(6, ChrW(9)) & "<color>" & GenColor.ToEarthABGR(GenColor.Adjust(SupExtEntity.TrueColor(LnrEnt), ColAdj.Value)) & "</color>")
											sbr.AppendLine(StrDup(6, ChrW(9)) & "<colorMode>normal</colorMode>")
										End If
										' Block rotation is counterclockwise in radians, and the
										' heading is clockwise in degrees. A rotation of pi/2
										' gives 90 degrees, which becomes a heading of 270.
										Dim Hdg As Double = 360 - GenConvert.Rad2Deg(brEnt.Rotation)
										sbr.AppendLine(StrDup(7, ChrW(9)) & "<scale>" & Scl.ToString & "</scale>")
										sbr.AppendLine(StrDup(7, ChrW(9)) & "<heading>" & Hdg.ToString & "</heading>")
										sbr.AppendLine(StrDup(7, ChrW(9)) & "<Icon>")
										sbr.AppendLine(StrDup(8, ChrW(9)) & "<href>" & Img & "</href>")
										sbr.AppendLine(StrDup(7, ChrW(9)) & "</Icon>")
										sbr.AppendLine(StrDup(6, ChrW(9)) & "</IconStyle>")
										sbr.AppendLine(StrDup(5, ChrW(9)) & "</Style>")
										sbr.AppendLine(StrDup(4, ChrW(9)) & "<Point>")
										sbr.AppendLine(StrDup(5, ChrW(9)) & "<coordinates>")
										sbr.AppendLine(StrDup(6, ChrW(9)) & Ptc.ToStringXY(""))
										sbr.AppendLine(StrDup(5, ChrW(9)) & "</coordinates>")
										sbr.AppendLine(StrDup(4, ChrW(9)) & "</Point>")
										sbr.AppendLine(StrDup(3, ChrW(9)) & "</Placemark>")

										KmlFnd = True
										Exit For
									End If
								Next
								' A block that matches no symbol row is turned into polylines
								' instead of an icon.
								If KmlFnd = False Then
									For Each pLn As Polyline In SupExtBlockRef.ToPolylines(brEnt, True)
										pLn.Dispose()
									Next
								End If
							End If
						Case "DBText", "MText"
							Dim txCol As List(Of Polyline)
							' DBText is first turned into a temporary MText, disposed by the Using
							' block, so that one routine can outline both kinds of text.
							If TypeOf LnrEnt Is MText Then
								txCol = SupExtText.ToPolylines(CType(LnrEnt, MText))
							Else
								Dim dbTxt As DBText = CType(LnrEnt, DBText)
								Using MtxObj As MText = SupExtText.ToMtext(dbTxt)
									txCol = SupExtText.ToPolylines(MtxObj)
								End Using
							End If
							Dim Col As Color = GenColor.Adjust(SupExtEntity.TrueColor(LnrEnt), ColAdj.Value)
							' MultiPoly receives the entity handle and the adjusted colour along
							' with the text outlines. The outlines are disposed only after it
							' returns.
							sbr.Append(MultiPoly(prj, LnrEnt.Handle.ToString, Col, txCol))
							For Each pLn As Polyline In txCol
								pLn.Dispose()
							Next
						Case "DBPoint"
						Case "Hatch"
							Dim hLn As Hatch = LnrEnt
							' Pattern names are compared upper-cased, so any spelling of SOLID
							' takes this branch.
							If hLn.PatternName.ToUpper = "SOLID" Then
								Dim hCol As List(Of KeyValuePair(Of String, Polyline)) = SupExtHatch.ToPolylines(hLn)
							Else
								' Any other pattern is broken into its line segments, and
								' MultiLines draws them in the adjusted hatch colour.
								Dim hSeg As List(Of Segment) = SupExtHatch.ToSegments(hLn)
								Dim hCol As Color = GenColor.Adjust(SupExtEntity.TrueColor(LnrEnt), ColAdj.Value)
								sbr.Append(MultiLines(prj, LnrEnt.Handle.ToString, hCol, hSeg))
							End If
						Case "Parcel"
						Case "ParcelSegment"
						Case Else
							' An entity that yields no points writes nothing.
							Dim Nodes As List(Of Point3d) = SupExtEntity.Points(LnrEnt, -1)
							If Nodes.Count > 0 Then
								Dim latLongParms As List(Of Point3d) = prj.ToLatLon(Nodes)

								If OutKml.Checked Then

								ElseIf OutLea.Checked Then
									sbr.AppendLine(StrDup(3, ChrW(9)) & "L.polyline([")
									For nxPnt As Integer = 0 To latLongParms.Count - 1
										' Every point but the last is followed by a comma, so
										' three points put commas after the first two. Y is
										' written before X to match the latitude-first order of
										' Leaflet.
										sbr.AppendLine(StrDup(4, ChrW(9)) & "[" & SupExtPoint3d.ToStringYX(latLongParms(nxPnt)) & "]" & IIf(nxPnt < latLongParms.Count - 1, ",", ""))
									Next
									sbr.AppendLine(StrDup(4, ChrW(9)) & "],{")
									sbr.AppendLine(StrDup(5, ChrW(9)) & "color: '" & GenColor.ToJavaRGB(GenColor.Adjust(SupExtEntity.TrueColor(LnrEnt), ColAdj.Value)) & "',")
									' The stroke width comes straight from the LinWid control, for
									' Leaflet and Google output alike.
									sbr.AppendLine(StrDup(5, ChrW(9)) & "weight: " & LinWid.Value.ToString & ",")
									sbr.AppendLine(StrDup(5, ChrW(9)) & "opacity: 1.0")
									sbr.AppendLine(StrDup(3, ChrW(9)) & "}).addTo(map);")
								ElseIf OutGmp.Checked Then
									sbr.AppendLine(StrDup(4, ChrW(9)) & "var PthObj = new google.maps.Polyline({")
									sbr.AppendLine(StrDup(5, ChrW(9)) & "path: [")

									For nxPnt As Integer = 0 To latLongParms.Count - 1
										' Each Google polyline reuses the name PthObj and is
										' attached to the map at once, so reusing the variable
										' does not lose earlier lines.
										sbr.AppendLine(StrDup(6, ChrW(9)) & "new google.maps.LatLng(" & SupExtPoint3d.ToStringYX(latLongParms(nxPnt)) & ")" & IIf(nxPnt < latLongParms.Count - 1, ",", ""))
									Next
									sbr.AppendLine(StrDup(5, ChrW(9)) & "],")
									sbr.AppendLine(StrDup(5, ChrW(9)) & "strokeColor: '" & GenColor.ToHtmlRGB(GenColor.Adjust(SupExtEntity.TrueColor(LnrEnt), ColAdj.Value)) & "',")
									sbr.AppendLine(StrDup(5, ChrW(9)) & "strokeOpacity: 1.0,")
									sbr.AppendLine(StrDup(5, ChrW(9)) & "strokeWeight: " & LinWid.Value.ToString)
									sbr.AppendLine(StrDup(4, ChrW(9)) & "});")
									sbr.AppendLine(StrDup(4, ChrW(9)) & "PthObj.setMap(map);")
								End If
							End If
					End Select
				Next
			Next

			' Closes initialize, which the page runs on window load, after the document is ready.
			sbr.AppendLine(StrDup(3, ChrW(9)) & "}")
			sbr.AppendLine(StrDup(3, ChrW(9)) & "google.maps.event.addDomListener(window, 'load', initialize);")
			sbr.AppendLine(StrDup(2, ChrW(9)) & "</script>")
			sbr.AppendLine(StrDup(1, ChrW(9)) & "</head>")
			sbr.AppendLine(StrDup(1, ChrW(9)) & "<body>")
			sbr.AppendLine(StrDup(2, ChrW(9)) & "<div id='map-canvas'></div>")
			sbr.AppendLine(StrDup(1, ChrW(9)) & "</body>")
			sbr.AppendLine("</html>")
#End Region

			' False overwrites any existing file, and Encoding.Default writes in the system's ANSI
			' code page.
			Using SW As New System.IO.StreamWriter(lOut, False, System.Text.Encoding.Default)
				SW.Write(sbr.ToString)
				SW.Close()
			End Using
			If ShoNow.Checked Then
				' The page opens in whatever program the system associates with the file's
				' extension.
				If System.IO.File.Exists(lOut) Then Process.Start(lOut)
			End If
		End Using
		End Using
		Finally
		' Runs on success or failure, so the settings tabs become usable again.
		TabCon.Enabled = True
		GenSystem.DoEvents()
		End Try

' Elapsed time in seconds is echoed only while a debugger is attached, and also after the
' blank-name exit.
e_p:	If Debugger.IsAttached Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "GEN:" & Now.Subtract(StrDat).TotalSeconds.ToString("0.000000"), True)
	End Sub
#End Region
End Class
