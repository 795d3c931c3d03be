Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Conversions between point lists and Point3dCollection. Called as SupExtPntCollection.Member;
''' the forms called unqualified or as extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtPntCollection

    Private Sub New()
    End Sub

    ''' <summary>The points as a Point3dCollection.</summary>
    Public Shared Function ToCollection(ByVal PntLst As IEnumerable(Of Point3d)) As Point3dCollection
        Return New Point3dCollection(PntLst.ToArray)
    End Function

    ''' <summary>The points of a collection (a Point3dCollection or any list of points) as a list.</summary>
    Public Shared Function ToList3D(ByVal PntCol As IEnumerable) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        For Each UsePnt As Object In PntCol
            RetLst.Add(CType(UsePnt, Point3d))
        Next
        Return RetLst
    End Function

End Class
