' Dialog that collects four parking-layout values (an angle as text and three numbers) and hands
' OK or Cancel back to its caller. The values can be saved to or loaded from a .dps file in the
' application data folder. Both directions store them as key/value pairs under the same "Parking
' Specs 1.0" section tag. On load, the form applies the dark theme when the active editor uses
' one, and starts with the load and save buttons disabled.
Imports TorneTix.SupExtDictionary
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenDirectries
Imports DotNetSupp.GenForms

Public Class DrwParkCls

    ''' <summary>
    ''' Stays True from construction until the form is first shown.
    ''' </summary>
    Private IsInit As Boolean = True

    ''' <summary>
    ''' The caller reads DialogResult after the dialog closes to decide whether to use the entered
    ''' values.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FilLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilLod.Click
        ' The folder is created first so the dialog can open in it.
        If Not System.IO.Directory.Exists(AppDatFol) Then System.IO.Directory.CreateDirectory(AppDatFol)
        Using ofd As New OpenFileDialog
            ofd.Filter = "Draw Parking Specs (*.dps)|*.dps"
            ofd.Title = "Select File"
            ofd.InitialDirectory = AppDatFol
            If ofd.ShowDialog <> DialogResult.OK Then Exit Sub

            Dim ds As New Dictionary(Of String, String)
            ' Uses the same section tag that FilSav writes. Each key read below must be in the
            ' file, because the dictionary indexer throws when a key is absent.
            ReadIniFile(ds, ofd.FileName, "Parking Specs 1.0")

            Me.StaAng.Text = ds("StaAng")
            Me.StaLen.Value = CDec(ToDouble(ds("StaLen")))
            Me.StaWid.Value = CDec(ToDouble(ds("StaWid")))
            Me.StrWid.Value = CDec(ToDouble(ds("StrWid")))

        End Using
    End Sub

    Private Sub FilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSav.Click
        If Not System.IO.Directory.Exists(AppDatFol) Then System.IO.Directory.CreateDirectory(AppDatFol)
        Using sfd As New SaveFileDialog
            sfd.Filter = "Draw Parking Specs (*.dps)|*.dps"
            sfd.Title = "Select File"
            sfd.InitialDirectory = AppDatFol
            If sfd.ShowDialog <> DialogResult.OK Then Exit Sub

            Dim ds As New Dictionary(Of String, String)
            ds.Add("StaAng", Me.StaAng.Text)
            ds.Add("StaLen", Me.StaLen.Value.ToString)
            ds.Add("StaWid", Me.StaWid.Value.ToString)
            ds.Add("StrWid", Me.StrWid.Value.ToString)
            WriteIniFile(ds, sfd.FileName, "Parking Specs 1.0")

        End Using
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt()) Then SetDark(Me, AppUseBlu)
        ' Under a debugger the title is left without the "MapWorks " prefix.
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        Me.FilLod.Enabled = False
        Me.FilSav.Enabled = False
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' Cleared only here, so IsInit is still True throughout the Load handler.
        IsInit = False
        DoEvents()
    End Sub

End Class
