Imports System.Windows.Forms

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>Sends the text of a rich text box into the drawing.</summary>
Public NotInheritable Class SupExtRichTextBox

    Private Sub New()
    End Sub

    ''' <summary>Writes the box's text as an mtext in model space, at a point the user gives.</summary>
    Public Shared Sub SendToMtext(ByVal RtfBox As RichTextBox)
        If String.IsNullOrEmpty(RtfBox.Text) Then Exit Sub
        Dim Edt As Editor = SupExtEditor.ActEdt()
        Dim PntRes As PromptPointResult = Edt.GetPoint(New PromptPointOptions(vbLf & "DS> Text Insertion Point:"))
        If PntRes.Status <> PromptStatus.OK Then Exit Sub
        Dim UseDbs As Database = SupExtDatabase.ActDbs()
        Using Trn As Transaction = UseDbs.TransactionManager.StartTransaction()
            ' Mtext marks a new paragraph with \P and takes braces and backslashes escaped.
            Dim MtxStr As String = RtfBox.Text.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}").Replace(vbCrLf, "\P").Replace(vbLf, "\P").Replace(vbTab, "^I")
            SupExtBlockRec.AddMtext(SupExtDatabase.ModelSpace(UseDbs, OpenMode.ForWrite), PntRes.Value, 0.0, AttachmentPoint.TopLeft, MtxStr)
            Trn.Commit()
        End Using
    End Sub

End Class
