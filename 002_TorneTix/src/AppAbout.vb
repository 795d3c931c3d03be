' The About dialog fills its labels on load from assembly metadata, the assembly file's last write
' time and GetMacAddress. It also builds a checked module list from the bit mask that SysLicValue
' returns. Entering a license code calls SysLicSetCode, then SysLicValReset, then ModUpdList, so
' the checks are redrawn after every attempt.
#Region " Imports "

Imports System.IO

Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenForms

#End Region


'*******************************************************************************
'*  Program to display the "About" screen
'*  Import:		none (can be called after application start)
'*  Submit:		created program
'*
'*******************************************************************************
Public NotInheritable Class AppAbout
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs)
        Close()
    End Sub

    Private Sub CpyMac_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CpyMac.Click
        Clipboard.Clear()
        Clipboard.SetText(PriMac.Text)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        'Page Setup
        If DarkTheme(SupExtEditor.ActEdt) Then
            'Black Images
            PicBox.Image = ImgLst.Images("logo-db")
            ' The logo is chosen from the image list to match the editor theme before the form is
            ' recoloured.
            SetDark(CType(Me, Control), AppUseBlu)
        Else
            'White Images
            PicBox.Image = ImgLst.Images("logo-wb")
        End If

        'Setup  formatting for labels
        PrdNam.Text = "MapWorks"
        PrdVer.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        AsmNam.Text = My.Application.Info.AssemblyName & ".dll"
        CpyNot.Text = My.Application.Info.Copyright
        ComNam.Text = My.Application.Info.CompanyName
        ' The path is built from the application directory and the label text just set above, so
        ' this line must follow that assignment.
        FilDat.Text = File.GetLastWriteTime(My.Application.Info.DirectoryPath & "\" & AsmNam.Text)
        PriMac.Text = GetMacAddress()

        ' KeyPreview lets the form see KeyDown before the focused control, so Escape closes the
        ' dialog from any control.
        KeyPreview = True

        ModUpdList()

    End Sub

    Private Sub ModLic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModLic.Click
        'Gather Instructions
        Dim Msg As String = ""
        Msg &= "License Code:" & vbCrLf & vbCrLf
        Msg &= "Enter the 24 character license code.  Do" & vbCrLf
        Msg &= "not include quotation marks if the code" & vbCrLf
        Msg &= "was supplied enclosed in them." & vbCrLf

        'Retrieve Value
        Dim RetVal As String = InputBox(Msg, Me.Text, "").Trim
        If Not IsValid(RetVal) Then Return

        ' Only a trimmed input of exactly 24 characters is saved. Any other length shows a
        ' warning, but the reset and the list refresh below still run.
        If RetVal.Length = 24 Then
            'Convert the code to the License File
            If Not SysLicSetCode(RetVal) Then
                'Failed to Save Code
                MsgBox("Error Creating License File", MsgBoxStyle.Exclamation, "MapWorks License")
            End If
        Else
            'Wrong Length
            MsgBox("The code entered was not 24 characters", MsgBoxStyle.Exclamation, "MapWorks License")
        End If

        'Check the code and enable the modules
        SysLicValReset()

        'Refresh form
        ModUpdList()

    End Sub

    Private Sub ModUpdList()
        ModLst.Items.Clear()
        ' Each bit of x checks one module; for example, x = 5 (1 + 4) checks Base and Points only.
        Dim x As Integer = SysLicValue()

        ModLst.Items.Add("Base", (x And 1) = 1)
        ModLst.Items.Add("Parcels", (x And 2) = 2)
        ModLst.Items.Add("Points", (x And 4) = 4)
        ModLst.Items.Add("Surfaces", (x And 8) = 8)
        ModLst.Items.Add("Alignments", (x And 16) = 16)
        ModLst.Items.Add("Sections", (x And 32) = 32)
        ModLst.Items.Add("GeoTech", (x And 64) = 64)
        ' Sorting after adding shows the modules alphabetically, not in bit order.
        ModLst.Sorted = True

    End Sub
End Class
