Imports Autodesk.AutoCAD.Geometry

Partial Public Module TriangleList

    ''' <summary>
    ''' Gives each point of PntLst the elevation of the first triangle of TriLst enclosing it in
    ''' plan (IncEdg counts points on a triangle's edge as inside), or -32767 where none does, as
    ''' the surfaces' ElevationAt do. The count and order of the points are kept.
    ''' </summary>
    Public Sub ElevatePoints(ByVal TriLst As List(Of Triangle), ByVal PntLst As List(Of Point3d), Optional ByVal IncEdg As Boolean = False)
        For PntIdx As Integer = 0 To PntLst.Count - 1
            Dim CurPnt As Point3d = PntLst(PntIdx)
            Dim NewElv As Double = -32767.0
            For Each CurTri As Triangle In TriLst
                If CurTri.Encloses(CurPnt, IncEdg) Then
                    NewElv = CurTri.ElevationAt(CurPnt)
                    Exit For
                End If
            Next
            PntLst(PntIdx) = New Point3d(CurPnt.X, CurPnt.Y, NewElv)
        Next
    End Sub

End Module
