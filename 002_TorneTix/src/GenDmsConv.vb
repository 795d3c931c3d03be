' Converts coordinates both ways: decimal degrees to degrees-minutes-seconds through
' GenConvert.Dd2Dms, and DMS fields back to decimal degrees computed in place. Each result pair is
' merged into an output template chosen in DecOpt or DmsOpt, where "Lat" and "Lon" become the
' converted values and "(CR)" becomes a line break. The text is then copied to the clipboard or
' sent to the active editor. Templates are saved to the registry whenever the selection changes
' and reloaded when the form loads.
Imports DotNetSupp


Public Class GenDmsConv

    ''' <summary>
    ''' Serves as both the registry subkey for the saved templates and the help topic.
    ''' </summary>
    Private ObjKey As String = "GenDmsDec"

    Private Sub DecCnv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DecCnv.Click
        ' Both fields must be numeric, otherwise the previous outputs stay unchanged.
        If IsNumeric(DecLad.Text) AndAlso IsNumeric(DecLod.Text) Then
            DecLat.Text = GenConvert.Dd2Dms(CDbl(DecLad.Text), 4)
            DecLon.Text = GenConvert.Dd2Dms(CDbl(DecLod.Text), 4)
        End If

    End Sub

    Private Sub DecCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecCpy.Click
        ' With template "Lon,Lat", Lat 45.5 and Lon -73.25, this produces "-73.25,45.5".
        Dim ThiComStr As String = DecOpt.Text.Replace("Lat", DecLat.Text).Replace("Lon", DecLon.Text)
        Clipboard.SetText(ThiComStr.Replace("(CR)", vbCrLf))
    End Sub

    ''' <summary>
    ''' Selecting the whole value on focus lets typing replace it outright; the other focus handlers
    ''' do the same for their own fields.
    ''' </summary>
    Private Sub DecLad_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DecLad.GotFocus
        DecLad.Select(0, DecLad.Text.Length)
    End Sub

    Private Sub DecLod_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DecLod.GotFocus
        DecLod.Select(0, DecLod.Text.Length)
    End Sub

    Private Sub DecOpt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecOpt.SelectedIndexChanged
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DecOpt", DecOpt.Text)
    End Sub

    Private Sub DecPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecPst.Click
        Dim ThiComStr As String = DecOpt.Text.Replace("Lat", DecLat.Text).Replace("Lon", DecLon.Text)
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, ThiComStr.Replace("(CR)", vbCrLf), False, True, True)
    End Sub

    Private Sub DecHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub DmsCnv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DmsCnv.Click
        Dim Lat As Double, Lon As Double
        ' Builds the magnitude from absolute degrees, so minutes and seconds always add away from
        ' zero; the sign is restored below.
        Lat = Math.Abs(System.Convert.ToDouble(DmsLad.Value)) + CDbl(DmsLam.Text) / 60 + CDbl(DmsLas.Text) / 3600
        Lon = Math.Abs(System.Convert.ToDouble(DmsLod.Value)) + CDbl(DmsLom.Text) / 60 + CDbl(DmsLos.Text) / 3600
        ' Example: degrees -73, minutes 15, seconds 0 gives 73 + 0.25 = 73.25, negated here to
        ' -73.25.
        If System.Convert.ToDouble(DmsLad.Value) < 0 Then Lat = -Lat
        If System.Convert.ToDouble(DmsLod.Value) < 0 Then Lon = -Lon
        ' Output is fixed at eight decimal places.
        DmsLat.Text = Lat.ToString("n8")
        DmsLon.Text = Lon.ToString("n8")

    End Sub

    Private Sub DmsCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DmsCpy.Click
        ' Same template merge as the decimal side, using the DMS-side results.
        Dim ThiComStr As String = DmsOpt.Text.Replace("Lat", DmsLat.Text).Replace("Lon", DmsLon.Text)
        Clipboard.SetText(ThiComStr.Replace("(CR)", vbCrLf))
    End Sub

    Private Sub DmsLad_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DmsLad.GotFocus
        DmsLad.Select(0, DmsLad.Text.Length)
    End Sub

    Private Sub DmsLam_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DmsLam.GotFocus
        DmsLam.Select(0, DmsLam.Text.Length)
    End Sub

    Private Sub DmsLas_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DmsLas.GotFocus
        DmsLas.Select(0, DmsLas.Text.Length)
    End Sub

    Private Sub DmsLod_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DmsLod.GotFocus
        DmsLod.Select(0, DmsLod.Text.Length)
    End Sub

    Private Sub DmsLom_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DmsLom.GotFocus
        DmsLom.Select(0, DmsLom.Text.Length)
    End Sub

    Private Sub DmsLos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DmsLos.GotFocus
        DmsLos.Select(0, DmsLos.Text.Length)
    End Sub

    Private Sub DmsOpt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DmsOpt.SelectedIndexChanged
        ' Persisted on every change so the next load restores the last template chosen.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DmsOpt", DmsOpt.Text)
    End Sub

    Private Sub DmsPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DmsPst.Click
        Dim ThiComStr As String = DmsOpt.Text.Replace("Lat", DmsLat.Text).Replace("Lon", DmsLon.Text)
        ' Sends the merged text to whichever editor is active.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, ThiComStr.Replace("(CR)", vbCrLf), False, True, True)
    End Sub

    Private Sub DmsHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DmsHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The form follows the active editor's dark theme.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
        ' Falls back to "Lon,Lat" when nothing has been saved yet.
        DecOpt.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "DecOpt", "Lon,Lat")
        DmsOpt.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "DmsOpt", "Lon,Lat")
    End Sub

End Class
