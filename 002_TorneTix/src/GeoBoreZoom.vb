' Lists the core block references found in the active drawing and zooms the editor to the one
' picked. On load, CoresInDrawing fills a name-to-ObjectId dictionary whose keys also fill the
' list box. Picking a name opens that block and centres the view on its insertion point, at the
' size typed in the zoom box. The zoom box starts from the current VIEWSIZE, and SclCur resets it
' to that value.
Imports DotNetSupp
Imports Autodesk
Imports Acad = Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class GeoBoreZoom

    Dim WrkDic As Dictionary(Of String, ObjectId)

    Private Sub CorLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CorLst.SelectedIndexChanged
        Using aLoc As DocumentLock = Acad.Application.DocumentManager.MdiActiveDocument.LockDocument
            Using aTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim WrkBlk As BlockReference = WrkDic(CorLst.Text).GetObject(OpenMode.ForRead)
                ZoomCenter(ActEdt, WrkBlk.Position, Me.ZomScl.Text.ToDouble)
                aTrn.Commit()
            End Using
        End Using
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)
        ' VIEWSIZE is shown to two decimals, so 123.456 becomes 123.46.
        Me.ZomScl.Text = CDbl(Acad.Application.GetSystemVariable("VIEWSIZE")).ToString("0.00")
        'retrieve all cores inside the drawing
        Using aLoc As DocumentLock = Acad.Application.DocumentManager.MdiActiveDocument.LockDocument
            Using aTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                WrkDic = CoresInDrawing()
                If WrkDic.Count > 0 Then
                    For Each aPair As KeyValuePair(Of String, ObjectId) In WrkDic
                        CorLst.Items.Add(aPair.Key)
                    Next
                    ' Sorting only reorders the display, because the selection is looked up by
                    ' name rather than by index.
                    CorLst.Sorted = True
                End If
                aTrn.Commit()
            End Using
        End Using
    End Sub

    Private Sub SclCur_Click(sender As Object, e As EventArgs) Handles SclCur.Click
        Me.ZomScl.Text = CDbl(Acad.Application.GetSystemVariable("VIEWSIZE")).ToString("0.00")
    End Sub
End Class
