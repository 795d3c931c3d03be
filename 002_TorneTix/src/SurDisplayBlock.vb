Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry

Public Class SurDisplayBlock
  ''' <summary>
  ''' Registry key for the saved layout, also passed as the help topic.
  ''' </summary>
  Private ObjKey As String = "SurDisBlk"

  Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
    If SurLst.SelectedIndex > -1 Then
      Dim Adb As Autodesk.AutoCAD.DatabaseServices.Database
      Adb = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
      Using Trn As Transaction = Adb.TransactionManager.StartTransaction
        Dim Bte As BlockTable = Adb.BlockTableId.GetObject(OpenMode.ForWrite)
        Dim Ent As BlockTableRecord = Trn.GetObject(Bte(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

        Trn.Commit()
      End Using
      Me.Close()
    Else
      MsgBox("No Surface Selected", MsgBoxStyle.Exclamation, Text)
    End If
  End Sub

  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
    ' Panel1 is the fixed panel, so its width equals the splitter distance that Load reads back.
    RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
  End Sub

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then
      Me.Close()
    End If
  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then SetDark(Me, AppUseBlu)
    If Not Debugger.IsAttached Then
      Me.Text = "MapWorks " & Me.Text
    End If
    ' Restores the width saved on closing; the designer width is the default when no value is
    ' stored.
    SplCon.SplitterDistance = RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
    ' Lets the form see Escape before the focused control, so KeyDown can close the dialog from
    ' any field.
    Me.KeyPreview = True
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub

  Private Sub SurLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SurLst.SelectedIndexChanged
    If SurLst.SelectedItems.Count <> 1 Then SurSta.Text = "(" & SurLst.SelectedItems.Count & ") Surfaces Selected"
  End Sub

End Class
