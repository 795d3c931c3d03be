Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class SurWebElev

    ''' <summary>
    ''' Builds the mesh of points sampled on a rectangular grid: each cell of four neighbouring grid
    ''' points becomes a four-sided face. Points are placed in rows and columns by their distinct
    ''' Y and X values; when they do not fill such a grid, the mesh is left empty.
    ''' </summary>
    Private Sub ApplyOrtho(ByVal MshObj As SubDMesh, ByVal PntLst As List(Of Point3d))
        Dim XvlLst As New SortedSet(Of Double), YvlLst As New SortedSet(Of Double)
        For Each CurPnt As Point3d In PntLst
            XvlLst.Add(Math.Round(CurPnt.X, 6))
            YvlLst.Add(Math.Round(CurPnt.Y, 6))
        Next
        Dim ColNum As Integer = XvlLst.Count, RowNum As Integer = YvlLst.Count
        If ColNum < 2 OrElse RowNum < 2 Then Exit Sub
        Dim ColIdx As New Dictionary(Of Double, Integer), RowIdx As New Dictionary(Of Double, Integer)
        For Each XvlVal As Double In XvlLst : ColIdx.Add(XvlVal, ColIdx.Count) : Next
        For Each YvlVal As Double In YvlLst : RowIdx.Add(YvlVal, RowIdx.Count) : Next
        Dim NodIdx(RowNum - 1, ColNum - 1) As Integer
        For RowItr As Integer = 0 To RowNum - 1
            For ColItr As Integer = 0 To ColNum - 1
                NodIdx(RowItr, ColItr) = -1
            Next
        Next
        For PntIdx As Integer = 0 To PntLst.Count - 1
            NodIdx(RowIdx(Math.Round(PntLst(PntIdx).Y, 6)), ColIdx(Math.Round(PntLst(PntIdx).X, 6))) = PntIdx
        Next
        Dim FacLst As New List(Of Integer)
        For RowItr As Integer = 0 To RowNum - 2
            For ColItr As Integer = 0 To ColNum - 2
                Dim CrnIdx As Integer() = {NodIdx(RowItr, ColItr), NodIdx(RowItr, ColItr + 1),
                                           NodIdx(RowItr + 1, ColItr + 1), NodIdx(RowItr + 1, ColItr)}
                If Array.TrueForAll(CrnIdx, Function(NodVal) NodVal >= 0) Then
                    FacLst.Add(4)
                    FacLst.AddRange(CrnIdx)
                End If
            Next
        Next
        If FacLst.Count = 0 Then Exit Sub
        Dim PntCol As New Point3dCollection(PntLst.ToArray)
        MshObj.SetSubDMesh(PntCol, New Int32Collection(FacLst.ToArray), 0)
    End Sub

End Class
