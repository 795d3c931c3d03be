' Turns a list of AutoCAD polylines into map markup for one of three outputs picked by radio
' buttons on the form: a KML Placemark, Leaflet polyline calls, or Google Maps Polyline objects.
' Each polyline's points are fetched, converted to geographic coordinates by the project object,
' then written with the given colour and the width from LinWid. The result is a text fragment for
' the caller to embed in a larger document, and it is empty when none of the three options is
' checked.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Text

Imports DotNetSupp
Imports TorneTix.Generic

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

#Region "Defined Structures"
    ''' <summary>
    ''' Pairs an overlay string with a zoom range bounded by MinZom and MaxZom.
    ''' </summary>
    Private Structure OverlayData
        Public OvlStr As String
        Public MinZom As Integer
        Public MaxZom As Integer
    End Structure
#End Region
#Region "Helper Functions"
    ''' <summary>
    ''' EntNam is written out only in the KML branch; the script branches ignore it.
    ''' </summary>
    Private Function MultiPoly( _
            ByRef PrjObj As ProjectX, _
            ByVal EntNam As String, _
            ByVal UseCol As Drawing.Color, _
            ByVal PlnLst As List(Of Polyline)) As String

        Dim Resp As New System.Text.StringBuilder
        ' The options are tested in order, so only the first checked output format is produced.
        If OutKml.Checked = True Then
            Resp.AppendLine(StrDup(3, vbTab) & "<Placemark>")
            Resp.AppendLine(StrDup(4, vbTab) & "<name>" & EntNam & "</name>")
            Resp.AppendLine(StrDup(4, vbTab) & "<MultiGeometry>")
            ' Every polyline goes into one MultiGeometry, so all of them share a single name and
            ' style.
            For Each Pn As Polyline In PlnLst
                Dim NurLst As List(Of Point3d) = SupExtCurve.Points(Pn)
                Dim GeoLst As List(Of Point3d) = PrjObj.ToLatLon(NurLst)

                Resp.AppendLine(StrDup(5, vbTab) & "<LineString>")
                Resp.AppendLine(StrDup(6, vbTab) & "<coordinates>")
                For i As Integer = 0 To GeoLst.Count - 1
                    ' KML lists longitude before latitude, which is why the XY formatter is used
                    ' here while both script branches use the YX formatter.
                    Resp.AppendLine(StrDup(7, vbTab) & SupExtPoint3d.ToStringXY(GeoLst(i), ""))
                Next i
                Resp.AppendLine(StrDup(6, vbTab) & "</coordinates>")
                Resp.AppendLine(StrDup(5, vbTab) & "</LineString>")
            Next Pn

            Resp.AppendLine(StrDup(4, vbTab) & "</MultiGeometry>")
            Resp.AppendLine(StrDup(4, vbTab) & "<Style>")
            Resp.AppendLine(StrDup(5, vbTab) & "<LineStyle>")
            ' KML colours are alpha-blue-green-red, unlike the RGB forms used by the script
            ' branches.
            Resp.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(UseCol) & "</color>")
            Resp.AppendLine(StrDup(6, vbTab) & "<width>" & LinWid.Value.ToString & "</width>")
            Resp.AppendLine(StrDup(5, vbTab) & "</LineStyle>")
            Resp.AppendLine(StrDup(4, vbTab) & "</Style>")
            Resp.AppendLine(StrDup(3, vbTab) & "</Placemark>")
        ElseIf OutLea.Checked = True Then
            ' Each polyline becomes its own Leaflet layer added to a variable named map, which the
            ' surrounding script must define.
            For Each Pn As Polyline In PlnLst
                Dim NurLst As List(Of Point3d) = SupExtCurve.Points(Pn)
                Dim GeoLst As List(Of Point3d) = PrjObj.ToLatLon(NurLst)
                Resp.AppendLine(StrDup(3, vbTab) & "L.polyline([")
                For i As Integer = 0 To GeoLst.Count - 1
                    ' A comma follows every point except the last, so three points give commas
                    ' after the first two only.
                    Resp.AppendLine(StrDup(4, vbTab) & "[" & SupExtPoint3d.ToStringYX(GeoLst(i)) & "]" & IIf(i < GeoLst.Count - 1, ",", ""))
                Next i
                Resp.AppendLine(StrDup(4, vbTab) & "],{")
                Resp.AppendLine(StrDup(5, vbTab) & "color: '" & GenColor.ToJavaRGB(UseCol) & "',")
                Resp.AppendLine(StrDup(5, vbTab) & "weight: " & LinWid.Value.ToString & ",")
                Resp.AppendLine(StrDup(5, vbTab) & "opacity: 1.0")
                Resp.AppendLine(StrDup(3, vbTab) & "}).addTo(map);")
            Next Pn
        ElseIf OutGmp.Checked = True Then
            For Each Pn As Polyline In PlnLst
                Dim NurLst As List(Of Point3d) = SupExtCurve.Points(Pn)
                Dim GeoLst As List(Of Point3d) = PrjObj.ToLatLon(NurLst)
                ' PthObj is redeclared on each pass, but setMap attaches the line before the
                ' variable is overwritten.
                Resp.AppendLine(StrDup(4, vbTab) & "var PthObj = new google.maps.Polyline({")
                Resp.AppendLine(StrDup(5, vbTab) & "path: [")
                For i As Integer = 0 To GeoLst.Count - 1
                    Resp.AppendLine(StrDup(6, vbTab) & "new google.maps.LatLng(" & SupExtPoint3d.ToStringYX(GeoLst(i)) & ")" & IIf(i < GeoLst.Count - 1, ",", ""))
                Next i
                Resp.AppendLine(StrDup(5, vbTab) & "],")
                Resp.AppendLine(StrDup(5, vbTab) & "strokeColor: '" & GenColor.ToHtmlRGB(UseCol) & "',")
                Resp.AppendLine(StrDup(5, vbTab) & "strokeOpacity: 1.0,")
                Resp.AppendLine(StrDup(5, vbTab) & "strokeWeight: " & LinWid.Value.ToString)
                Resp.AppendLine(StrDup(4, vbTab) & "});")
                Resp.AppendLine(StrDup(4, vbTab) & "PthObj.setMap(map);")
            Next Pn
        End If

        Return Resp.ToString

    End Function
#End Region
End Class
