''' <summary>
''' Lets the user edit the alternate coordinate system name, the spherical and planar label
''' templates and a decimal count, which are kept both in the registry and in application-wide
''' variables. Load reads each value from the registry, falling back to the current application
''' value. Shown then turns stored \P markers into line breaks for editing and fills the detail
''' labels. Accept turns line breaks back into \P before saving, so Shown and Accept must stay
''' inverse conversions.
''' </summary>
Public Class PrjAltSysSet
    Private ObjKey As String = "PrjAltSys"

    Private Sub Accept_Click(sender As Object, e As System.EventArgs) Handles Accept.Click
        ' For example, a planar text of N:<Y>, a line break, then E:<X> is stored as N:<Y>\PE:<X>.
        Me.SphTpl.Text = Me.SphTpl.Text.Replace(Chr(13) & Chr(10), "\P")    'Replace carriage returns with format command
        Me.PlnTpl.Text = Me.PlnTpl.Text.Replace(Chr(13) & Chr(10), "\P")    'Replace carriage returns with format command

        'Save settings to the registry and the application settings
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjAltCrd", "AltSys", Me.SysNam.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjAltCrd", "SphTpl", Me.SphTpl.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjAltCrd", "PlnTpl", Me.PlnTpl.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjAltCrd", "AltDec", Me.DecFld.Value)
        ' The shared variables are set after the registry writes, so the rest of the application
        ' sees the new values without reading the registry again.
        AppAltSys = Me.SysNam.Text
        AppAltSph = Me.SphTpl.Text
        AppAltPln = Me.PlnTpl.Text
        AppAltDec = CInt(Me.DecFld.Value)
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        'Set colors for dark theme
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) = True Then DotNetSupp.GenForms.SetDark(Me, AppUseBlu)

        'Modify title bar with application name
        If Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text   'Set title if no debug attached

        'Load form
        Me.SysNam.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "AltSys", AppAltSys)
        Me.SphTpl.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "SphTpl", AppAltSph)
        Me.PlnTpl.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "PlnTpl", AppAltPln)
        Me.DecFld.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "AltDec", AppAltDec)

        'Lock if bundle loaded
        If My.Application.Info.DirectoryPath.Contains(".bundle") = True Then Me.SysNam.ReadOnly = True
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        ' This conversion runs here rather than in Load, so it acts on templates that Load has
        ' already filled.
        Me.SphTpl.Text = Me.SphTpl.Text.Replace("\P", Chr(13) & Chr(10))   'Replace format command with carriage returns
        Me.PlnTpl.Text = Me.PlnTpl.Text.Replace("\P", Chr(13) & Chr(10))   'Replace format command with carriage returns

        'Convert from EPSG to alias
        If IsNumeric(Me.SysNam.Text) = True Then Me.SysNam.Text = Project.FindAliasFromEpsg(CInt(Me.SysNam.Text))
        ' Called directly so the alias, units and description labels match the loaded or converted
        ' name before the user edits anything.
        Me.SysNam_Validated(Nothing, Nothing)
    End Sub

    Private Sub ResPrm_Click(sender As System.Object, e As System.EventArgs) Handles ResPrm.Click
        Me.SysNam.Text = "LL84"
        Me.SphTpl.Text = "<Y>\P<X>"
        Me.PlnTpl.Text = "N:<Y>\PE:<X>"
        ' Reuses Shown to turn the \P defaults into line breaks and refresh the detail labels; the
        ' decimal field is not reset.
        Me.MainForm_Shown(Nothing, Nothing)
    End Sub

    Private Sub SrcSel_Click(sender As System.Object, e As System.EventArgs) Handles SrcSel.Click
        Dim CrdSys As String 'Value response

        'Get coordinate system
        CrdSys = Project.SelectSystem(Me.SysNam.Text)
        ' The name changes only when the returned string passes IsValid; otherwise the current
        ' name is kept.
        If DotNetSupp.GenStrings.IsValid(CrdSys) = True Then
            Me.SysNam.Text = CrdSys
            Me.SysNam_Validated(Nothing, Nothing)
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), Me.ObjKey)
    End Sub

    Private Sub SysNam_Validated(sender As Object, e As System.EventArgs) Handles SysNam.Validated
        Dim PrjDat As Project.PrjDatRec

        ' Cleared first, so an empty or unrecognised name leaves all three labels blank.
        Me.SysAli.Text = "" : Me.SysUni.Text = "" : Me.SysDes.Text = ""
        If Me.SysNam.Text.Length > 0 Then 'Check for valid length
            PrjDat = Project.SystemDetails(Me.SysNam.Text)
            If PrjDat.ValRes = True Then    'Update form if valid
                Me.SysAli.Text = PrjDat.EpsCod
                Me.SysDes.Text = PrjDat.DesStr
                ' Only unit codes 2 and 6 give a units label; any other code leaves it blank.
                Select Case PrjDat.UniVal
                    Case Is = 2 : Me.SysUni.Text = "FOOT"
                    Case Is = 6 : Me.SysUni.Text = "METER"
                End Select
            End If
        End If
    End Sub
End Class
