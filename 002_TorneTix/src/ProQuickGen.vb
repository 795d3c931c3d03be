' Keeps this window's layout between runs through the registry: closing stores the left panel
' width, and loading applies the dark theme when the active editor uses it, then restores that
' width and the source text.
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenForms

Public Class ProQuickGen

#Region " Undifined Global Variables "
    Private DisBmp As Bitmap = Nothing
#End Region

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Remember last settings...
        RegPutValue("MapWorks", "ProQuiGen", "SplCon", SplCon.Panel1.Width)
        If DisBmp IsNot Nothing Then DisBmp.Dispose()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Check Theme...
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then SetDark(Me, AppUseBlu)
        'Support for Beta/Debug label...
        If System.Diagnostics.Debugger.IsAttached = False Then
            ' Only runs without a debugger get the prefix, so debug sessions show the bare title.
            Me.Text = "MapWorks " & Me.Text
        End If
        'Restore last settings...
        SplCon.SplitterDistance = RegGetValue("MapWorks", "ProQuiGen", "SplCon", SplCon.Panel1.Width)
        SrcMth.Text = RegGetValue("MapWorks", "ProQuiGen", "SrcMth", "10.0")
    End Sub

End Class
