Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>Reads profiles drawn as polylines (X station, Y elevation) for export.</summary>
Public NotInheritable Class SupExtProfile

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Reads the vertices of a profile polyline into VerLst (X station, Y elevation) with its
    ''' extents, length and whether it is closed. When it has three vertices or more (the ones
    ''' that are exported), its colour index (its layer's for ByLayer) and layer name are added to
    ''' ClrLst and LayLst, so those lists stay in step with the exported profiles. Other objects
    ''' give no vertices.
    ''' </summary>
    Public Shared Sub AllVer(ByVal ObjOid As ObjectId, ByVal VerLst As List(Of Point2d), ByVal ClrLst As List(Of Integer), ByVal LayLst As List(Of String),
                             ByRef ObjExt As Extents3d, ByRef MaxLen As Double, ByRef CloAct As Boolean)
        Dim PlnObj As Polyline = TryCast(ObjOid.GetObject(OpenMode.ForRead), Polyline)
        If PlnObj Is Nothing Then Exit Sub
        For VtxIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
            VerLst.Add(PlnObj.GetPoint2dAt(VtxIdx))
        Next
        ObjExt = PlnObj.GeometricExtents
        MaxLen = PlnObj.Length
        CloAct = PlnObj.Closed
        If VerLst.Count > 2 Then
            Dim ClrIdx As Integer = PlnObj.ColorIndex
            If ClrIdx = ColorByLayer Then ClrIdx = CType(PlnObj.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord).Color.ColorIndex
            ClrLst.Add(ClrIdx)
            LayLst.Add(PlnObj.Layer)
        End If
    End Sub

End Class
