' Modal dialog whose Accept and Cancel buttons close it with an OK or Cancel result for the caller
' of ShowDialog to check. Loading applies the dark styling when requested and brands the title,
' and each of the three text boxes selects its whole contents on focus.
Imports DotNetSupp

Public Class FigVtxEditDia

    Private ObjKey As String = "FigVtxEdt"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Setting DialogResult before closing is what the caller reads back.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
        ' The title is prefixed only when running without a debugger.
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
    End Sub

    Private Sub VtxNor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles VtxNor.GotFocus
        ' Selecting all the text lets typing replace the old value outright; an empty box gives
        ' length zero.
        VtxNor.SelectionStart = 0
        VtxNor.SelectionLength = Len(Me.VtxNor.Text)
    End Sub

    Private Sub VtxEas_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles VtxEas.GotFocus
        VtxEas.SelectionStart = 0
        VtxEas.SelectionLength = Len(Me.VtxEas.Text)
    End Sub

    Private Sub VtxElv_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles VtxElv.GotFocus
        VtxElv.SelectionStart = 0
        VtxElv.SelectionLength = Len(Me.VtxElv.Text)
    End Sub
End Class
