Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class SurWebElev

    ''' <summary>
    ''' Lets the user pick the tile window in the drawing (the dialog hides meanwhile). The window is
    ''' kept in drawing coordinates in TilExt; Accept turns it into lat/lon and fetches its tiles. A
    ''' cancelled pick keeps the previous window.
    ''' </summary>
    Private Sub TilPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TilPik.Click
        FormHide(ActEdt, Me, False)
        Dim ptOpt As New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim ptRes As PromptPointResult = ActEdt.GetPoint(ptOpt)
        If ptRes.Status = PromptStatus.OK Then
            Dim ptOp2 As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", ptRes.Value)
            Dim ptRe2 As PromptPointResult = ActEdt.GetCorner(ptOp2)
            If ptRe2.Status = PromptStatus.OK Then
                TilExt = New Extents3d
                TilExt.AddPoint(New Point3d(ptRes.Value.X, ptRes.Value.Y, 0.0))
                TilExt.AddPoint(New Point3d(ptRe2.Value.X, ptRe2.Value.Y, 0.0))
                EchoString(ActEdt, "DS> Tile Window (" & TilExt.MinPoint.X.ToString("0.000") & "," & TilExt.MinPoint.Y.ToString("0.000") & _
                           ") > (" & TilExt.MaxPoint.X.ToString("0.000") & "," & TilExt.MaxPoint.Y.ToString("0.000") & ")", True)
            End If
        End If
        FormShow(ActEdt, Me, False)
    End Sub

End Class
