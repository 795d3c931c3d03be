' Dialog whose Accept and Cancel buttons set DialogResult before closing, so the caller reads the
' choice once the form returns. Loading applies a dark theme when it is enabled, and validating
' the height resets two dependent values from it.
Imports DotNetSupp


Public Class DrwTxtAlongForm
    Private IsInit As Boolean = True                         'State Initializing
    Public Sub New()
        InitializeComponent()                               'Initialize Component
    End Sub
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        DialogResult = Windows.Forms.DialogResult.OK        'Set Button Result
        Close()                                             'Close Form
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel    'Set Button Result
        Close()                                             'Close Form
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, "DrwTxtAlo")
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppUseBlu) 'Dark Theme
    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        GenSystem.DoEvents()
    End Sub
    Private Sub TxtHgt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtHgt.Validated
        ' A height of 4 gives 0.1 here and an offset of 1 below. Whatever was typed into these two
        ' is overwritten each time the height validates.
        SpcFac.Value = TxtHgt.Value * 0.025
        VerOfs.Value = TxtHgt.Value * 0.25
    End Sub
End Class
