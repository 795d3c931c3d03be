Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>Helpers for regions.</summary>
Public NotInheritable Class SupExtRegion

    Private Sub New()
    End Sub

    ''' <summary>The region's loops as polylines (new, not in a drawing), from its exploded edges.</summary>
    Public Shared Function ToPolylines(ByVal RegObj As Region) As DBObjectCollection
        Dim EdgCol As New DBObjectCollection
        RegObj.Explode(EdgCol)
        Dim CrvLst As New List(Of Curve)
        For Each EdgObj As DBObject In EdgCol
            If TypeOf EdgObj Is Curve Then
                CrvLst.Add(CType(EdgObj, Curve))
            ElseIf TypeOf EdgObj Is Region Then
                ' A region made of several loops explodes into one region a loop.
                For Each SubObj As DBObject In ToPolylines(CType(EdgObj, Region))
                    CrvLst.Add(CType(SubObj, Curve))
                Next
            End If
        Next
        Dim RetCol As New DBObjectCollection
        For Each PlnObj As Polyline In SupExtPolyline.JoinCurves(CrvLst)
            RetCol.Add(PlnObj)
        Next
        Return RetCol
    End Function

End Class
