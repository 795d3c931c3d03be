' Builds KML Placemark text for survey points, polygons and polylines, appending into a
' StringBuilder that the caller owns, with DictionaryColor choosing fill colours from the form's
' options. Each Add method writes one complete Placemark, so the caller must open and close the
' surrounding document and folders itself. Appearance comes from shared form controls: LinWid for
' width, ColAdj for colour adjustment, and KmlPrp for whether names and descriptions are written.
Imports Autodesk.AutoCAD.Geometry

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns Color.Empty unless GeoFno is unchecked. With GeoFal checked it returns black with
    ''' alpha 255*PerFil, for example PerFil 0.5 gives CInt(127.5) = 128. Otherwise, with GeoFda
    ''' checked, it parses "A,R,G,B" from PrpDic(PrpKey), for example "128,255,0,0" gives
    ''' half-transparent red.
    ''' </summary>
    Private Function DictionaryColor(ByVal PrpDic As Dictionary(Of String, String), _
                                     ByVal PrpKey As String, _
                                     Optional ByVal PerFil As Single = 1.0) As Color
        Dim PolyCol As Color = Color.Empty
        If Not GeoFno.Checked Then
            If GeoFal.Checked Then
                ' PolyCol is still Empty here, so R, G and B are 0. A PerFil above 1 pushes alpha
                ' past 255, and FromArgb then throws.
                PolyCol = Color.FromArgb(CInt(255 * PerFil), PolyCol.R, PolyCol.G, PolyCol.B)
            Else
                If GeoFda.Checked AndAlso PrpDic.ContainsKey(PrpKey) Then
                    Dim ColLst As New List(Of String)(PrpDic(PrpKey).Split(","c))
                    ' Anything other than exactly four parts leaves the result Empty. Non-numeric
                    ' parts make CInt throw, and values outside 0 to 255 make FromArgb throw.
                    If ColLst.Count = 4 Then
                        PolyCol = Color.FromArgb(CInt(ColLst(0)), CInt(ColLst(1)), CInt(ColLst(2)), CInt(ColLst(3)))
                    End If
                End If
            End If
        End If
        Return PolyCol
    End Function

    Private Sub EarthAddPoint(ByRef StrBld As Text.StringBuilder, _
                              ByVal SvyPnt As SurveyPoint, _
                              ByVal GeoPnt As Autodesk.AutoCAD.Geometry.Point3d, _
                              ByVal PrpDic As Dictionary(Of String, String))
        ' The point name is XML-escaped. Text inside the CDATA block is HTML, so it is left
        ' unescaped except where ampersands are replaced below.
        StrBld.AppendLine(StrDup(3, ControlChars.Tab) & "<Placemark>")
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "<name>" & System.Security.SecurityElement.Escape(SvyPnt.Point) & "</name>")
        StrBld.Append(StrDup(4, ControlChars.Tab) & "<description><![CDATA[<table>")
        StrBld.Append("<tr><td align='right'>Point:</td><td><b>" & SvyPnt.Point & "</b></td></tr>")
        ' Northing is the drawing Y and Easting is the drawing X. GeoPnt holds the geographic
        ' position, with longitude in X and latitude in Y.
        StrBld.Append("<tr><td align='right'>Northing:</td><td><b>" & SvyPnt.Location.Y.ToString & "</b></td></tr>")
        StrBld.Append("<tr><td align='right'>Easting:</td><td><b>" & SvyPnt.Location.X.ToString & "</b></td></tr>")
        StrBld.Append("<tr><td align='right'>Elevation:</td><td><b>" & SvyPnt.Location.Z.ToString & "</b></td></tr>")
        StrBld.Append("<tr><td align='right'>Description:</td><td><b>" & SvyPnt.RawDescription & "</b></td></tr>")
        StrBld.Append("<tr><td><hr></td><td><hr></td></tr>")
        StrBld.Append("<tr><td align='right'>System:</td><td><b>" & DwgCod & "</b></td></tr>")
        ' The degree sign becomes an HTML entity for the description table. Only a strictly
        ' positive value is labelled N, so a latitude of exactly zero is shown as S.
        StrBld.Append("<tr><td align='right'>Latitude:</td><td><b>" & _
            DotNetSupp.GenFormat.FmtDmsAng(GeoPnt.Y, 2).Replace("°", "&#176;") & _
            IIf(GeoPnt.Y > 0.0, " N", " S") & "</b></td></tr>")
        ' As with latitude, a longitude of 0 is labelled W.
        StrBld.Append("<tr><td align='right'>Longitude:</td><td><b>" & _
            DotNetSupp.GenFormat.FmtDmsAng(GeoPnt.X, 2).Replace("°", "&#176;") & _
            IIf(GeoPnt.X > 0.0, " E", " W") & "</b></td></tr>")
        StrBld.Append("<tr><td><hr></td><td><hr></td></tr>")
        ' In extended properties, "&" in keys becomes "-" and "&" in values becomes "&amp;".
        For Each PrpItm As KeyValuePair(Of String, String) In SvyPnt.Extended
            StrBld.Append("<tr><td align='right'>" & PrpItm.Key.Replace("&", "-") & _
                      ":</td><td><b>" & PrpItm.Value.Replace("&", "&amp;") & "</b></td></tr>")
        Next
        StrBld.Append("</table>]]></description>" & ControlChars.NewLine)
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "<styleUrl>")
        ' Points refer to a shared style by id instead of carrying an inline Style as polygons and
        ' polylines do.
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "#m_ylw-pushpin")
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "</styleUrl>")
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "<Point>")
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "<coordinates>")
        StrBld.AppendLine(StrDup(6, ControlChars.Tab) & GeoPnt.ToStringXY(""))
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "</coordinates>")
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "</Point>")
        StrBld.AppendLine(StrDup(3, ControlChars.Tab) & "</Placemark>")
    End Sub

    Private Sub EarthAddPolygon(ByRef StrBld As Text.StringBuilder, _
                                ByVal GeoPts As List(Of Point3d), _
                                ByVal ColDat As DotNetSupp.GenColor.ColorPair, _
                                ByVal PrpDic As Dictionary(Of String, String))
        StrBld.AppendLine(StrDup(3, ControlChars.Tab) & "<Placemark>")
        If KmlPrp.Checked Then
            ' PrpDic("Name") throws KeyNotFoundException if the key is absent, so callers must
            ' supply it whenever KmlPrp is checked.
            StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "<name>" & System.Security.SecurityElement.Escape(PrpDic("Name")) & "</name>")
            StrBld.Append(StrDup(4, ControlChars.Tab) & "<description><![CDATA[<table>")
            For Each PrpItm As KeyValuePair(Of String, String) In PrpDic
                ' Here "&" in values becomes "+", while keys are written unchanged.
                StrBld.Append("<tr><td align='right' valign='top'>" & PrpItm.Key & _
                    ":</td><td><b>" & PrpItm.Value.Replace("&", "+") & "</b></td></tr>")
            Next
            StrBld.AppendLine("</table>]]></description>")
        End If
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "<Polygon>")
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "<outerBoundaryIs>")
        StrBld.AppendLine(StrDup(6, ControlChars.Tab) & "<LinearRing>")
        StrBld.AppendLine(StrDup(7, ControlChars.Tab) & "<coordinates>")
        ' Vertices are written in list order and no closing vertex is added, so whether the ring
        ' closes depends on the list passed in.
        For IdxPnt As Integer = 0 To GeoPts.Count - 1
            StrBld.AppendLine(StrDup(8, ControlChars.Tab) & GeoPts(IdxPnt).ToStringXY(""))
        Next
        StrBld.AppendLine(StrDup(7, ControlChars.Tab) & "</coordinates>")
        StrBld.AppendLine(StrDup(6, ControlChars.Tab) & "</LinearRing>")
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "</outerBoundaryIs>")
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "</Polygon>")
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "<Style>")
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "<LineStyle>")
        ' Item1 is the outline colour and Item2 the fill. Both are adjusted by ColAdj, then
        ' written in KML's alpha-blue-green-red hex order.
        StrBld.AppendLine(StrDup(6, ControlChars.Tab) & "<color>" & _
                          DotNetSupp.GenColor.ToEarthABGR(DotNetSupp.GenColor.Adjust( _
                          ColDat.Item1, CSng(ColAdj.Value))) & "</color>")
        StrBld.AppendLine(StrDup(6, ControlChars.Tab) & "<width>" & _
                          LinWid.Value.ToString & "</width>")
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "</LineStyle>")
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "<PolyStyle>")
        StrBld.AppendLine(StrDup(6, ControlChars.Tab) & "<color>" & _
                          DotNetSupp.GenColor.ToEarthABGR(DotNetSupp.GenColor.Adjust( _
                          ColDat.Item2, CSng(ColAdj.Value))) & "</color>")
        ' An Empty fill still writes a colour element but adds fill 0, so the polygon is drawn as
        ' an outline only.
        If ColDat.Item2.IsEmpty Then
            StrBld.AppendLine(StrDup(6, ControlChars.Tab) & "<fill>0</fill>")
        End If
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "</PolyStyle>")
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "</Style>")
        StrBld.AppendLine(StrDup(3, ControlChars.Tab) & "</Placemark>")
    End Sub

    Private Sub EarthAddPolyline(ByRef StrBld As Text.StringBuilder, _
                                 ByVal GeoPts As List(Of Point3d), _
                                 ByVal DrwCol As Color, _
                                 ByVal PrpDic As Dictionary(Of String, String))
        StrBld.AppendLine(StrDup(3, ControlChars.Tab) & "<Placemark>")
        If KmlPrp.Checked Then
            StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "<name>" & System.Security.SecurityElement.Escape(PrpDic("Name")) & "</name>")
            ' Unlike the polygon version, this uses AppendLine, so a line break falls inside the
            ' CDATA text before the first row, and "&" in keys is escaped as "&amp;".
            StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "<description><![CDATA[<table>")
            For Each PrpItm As KeyValuePair(Of String, String) In PrpDic
                StrBld.Append("<tr><td align='right' valign='top'>" & PrpItm.Key.Replace("&", "&amp;") & _
                    ":</td><td><b>" & PrpItm.Value.Replace("&", "+") & "</b></td></tr>")
            Next
            StrBld.AppendLine("</table>]]></description>")
        End If
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "<LineString>")
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "<coordinates>")
        ' Each vertex is written on its own line in list order, and nothing checks that at least
        ' two points were passed.
        For IdxPnt As Integer = 0 To GeoPts.Count - 1
            StrBld.AppendLine(StrDup(6, ControlChars.Tab) & GeoPts(IdxPnt).ToStringXY(""))
        Next
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "</coordinates>")
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "</LineString>")
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "<Style>")
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "<LineStyle>")
        ' A polyline has a single colour, and it is adjusted by the same ColAdj value as polygon
        ' outlines.
        StrBld.AppendLine(StrDup(6, ControlChars.Tab) & "<color>" & _
                          DotNetSupp.GenColor.ToEarthABGR(DotNetSupp.GenColor.Adjust( _
                          DrwCol, CSng(ColAdj.Value))) & "</color>")
        StrBld.AppendLine(StrDup(6, ControlChars.Tab) & "<width>" & _
                          LinWid.Value.ToString & "</width>")
        StrBld.AppendLine(StrDup(5, ControlChars.Tab) & "</LineStyle>")
        StrBld.AppendLine(StrDup(4, ControlChars.Tab) & "</Style>")
        StrBld.AppendLine(StrDup(3, ControlChars.Tab) & "</Placemark>")
    End Sub

End Class
