Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class ImgTmsTiles

    ''' <summary>
    ''' Lets the user pick the window to cover in the drawing (the dialog hides meanwhile), then
    ''' recomputes its latitude/longitude window and tiles, as Load does for the current view.
    ''' </summary>
    Private Sub WinPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Lower Left Corner:")
        Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntOpt)
        If PntRes.Status = PromptStatus.OK Then
            Dim CrnOpt As New PromptCornerOptions(vbCrLf & "DS> Upper Right Corner:", PntRes.Value)
            Dim CrnRes As PromptPointResult = SupExtEditor.ActEdt.GetCorner(CrnOpt)
            If CrnRes.Status = PromptStatus.OK Then
                WldExt = New Extents3d
                WldExt.AddPoint(New Point3d(PntRes.Value.X, PntRes.Value.Y, 0))
                WldExt.AddPoint(New Point3d(CrnRes.Value.X, CrnRes.Value.Y, 0))
                WindowCalcLatLong()
            End If
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

End Class
