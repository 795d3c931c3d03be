Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module PntCmdUtils

    ''' <summary>
    ''' One point in the duplicate search: its comparison key, id and name.
    ''' </summary>
    Public Structure DupRecType
        Dim KeyStr As String
        Dim PntOid As ObjectId
        Dim PntNam As String
    End Structure

    ''' <summary>
    ''' Orders duplicate records by key (ordinal), then by point name, so equal keys lie together.
    ''' </summary>
    Public Function DupRecComp(ByVal RecOne As DupRecType, ByVal RecTwo As DupRecType) As Integer
        Dim KeyCmp As Integer = String.CompareOrdinal(RecOne.KeyStr, RecTwo.KeyStr)
        If KeyCmp <> 0 Then Return KeyCmp
        Return String.CompareOrdinal(RecOne.PntNam, RecTwo.PntNam)
    End Function

    ''' <summary>
    ''' Writes one end of an inverse to the command line: name, northing, easting and elevation.
    ''' </summary>
    Public Sub InversePoint(ByVal PntNam As String, ByVal PntLoc As Point3d)
        SupExtEditor.EchoString(SupExtEditor.ActEdt(),
            "Point: " & PntNam & "  N: " & PntLoc.Y.ToString("0.0000") & "  E: " & PntLoc.X.ToString("0.0000") &
            "  Z: " & PntLoc.Z.ToString("0.0000"), True)
    End Sub

    ''' <summary>
    ''' Writes the inverse between two points to the command line: direction (an azimuth or a
    ''' bearing, as GenUseAzi says), plan and slope distance, rise and grade.
    ''' </summary>
    Public Sub InverseMiddle(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d)
        Dim DltX As Double = EndPnt.X - BegPnt.X, DltY As Double = EndPnt.Y - BegPnt.Y, DltZ As Double = EndPnt.Z - BegPnt.Z
        Dim HozDis As Double = Math.Sqrt(DltX * DltX + DltY * DltY)
        Dim SlpDis As Double = Math.Sqrt(HozDis * HozDis + DltZ * DltZ)
        Dim AziVal As Double = Math.Atan2(DltX, DltY) * 180.0 / Math.PI
        If AziVal < 0 Then AziVal += 360.0
        Dim DirStr As String
        If MapDefault.GenUseAzi Then
            DirStr = "Azimuth: " & DotNetSupp.GenFormat.FmtDmsAng(AziVal, 0)
        Else
            DirStr = "Bearing: " & DotNetSupp.GenFormat.FmtBearing(AziVal, 0, 0)
        End If
        Dim GrdStr As String = If(HozDis > 0, (DltZ / HozDis * 100.0).ToString("0.00") & "%", "-")
        SupExtEditor.EchoString(SupExtEditor.ActEdt(),
            "   " & DirStr & "  Distance: " & HozDis.ToString("0.0000") & "  Slope Dist: " & SlpDis.ToString("0.0000") &
            "  Rise: " & DltZ.ToString("0.0000") & "  Grade: " & GrdStr, True)
    End Sub

End Module
