''' <summary>
''' A dialog that writes the survey points of a chosen point group to an output file, with an option
''' to round coordinates first. Load fills the group list from the drawing inside a transaction and
''' restores the decimal setting from the registry; closing the form saves that setting again. The
''' temporary-group button can add "TempPointGroup" to the list, and Accept deletes that group after
''' writing. Accept is enabled only when the drawing has at least one group.
''' </summary>
Public Class PntFileExport

    '*Component Based Tool Objects
    Private ObjKey As String = "PntFilExp"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim tstDat As Date
        Dim tmpPntLst As List(Of SurveyPoint)
        Dim numDec As Integer
        '
        If OutFil.Text.Length > 0 Then
            tstDat = Now
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Exporting Points ... ", False)
            DotNetSupp.GenSystem.DoEvents()
            ' Group reads, any group deletion and the commit all happen inside this one
            ' transaction.
            Using tstTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                '
                tmpPntLst = Points.GetGroup(GrpLst.Text)
                If tmpPntLst.Count > 0 Then
                    Me.Cursor = Cursors.WaitCursor
                    '
                    If DotNetSupp.GenStrings.IsValid(DecLst.Text) Then
                        numDec = DotNetSupp.GenStrings.ToInteger(DecLst.Text)
                        For Each tmpPnt As SurveyPoint In tmpPntLst
                            tmpPnt.Northing = DotNetSupp.GenDouble.RoundTo(tmpPnt.Northing, numDec)
                            tmpPnt.Easting = DotNetSupp.GenDouble.RoundTo(tmpPnt.Easting, numDec)
                            tmpPnt.Elevation = DotNetSupp.GenDouble.RoundTo(tmpPnt.Elevation, numDec)
                            ' Location is rebuilt as X = Easting, Y = Northing, Z = Elevation so
                            ' it agrees with the rounded fields.
                            tmpPnt.Location = New Autodesk.AutoCAD.Geometry.Point3d(tmpPnt.Easting, tmpPnt.Northing, tmpPnt.Elevation)
                        Next
                    End If
                    '
                    If PointSupport.PntFileWrite(OutFil.Text, tmpPntLst) = False Then
                        MsgBox("Error Creating Output File", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                    '
                    If GrpLst.Items.Contains("TempPointGroup") Then
                        Call Points.GroupDelete("TempPointGroup")
                    End If
                    Me.Cursor = Cursors.Default
                    '
                    Me.Close()
                Else
                    ' An empty group leaves the form open so another group can be picked, but the
                    ' transaction is still committed.
                    MsgBox("Point Group Empty", MsgBoxStyle.Exclamation, Me.Text)
                End If
                tstTrn.Commit()
            End Using
            '
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Exporting Points ... " &
                                    Now.Subtract(tstDat).TotalSeconds.ToString("0.0000 Seconds"), True)
            DotNetSupp.GenSystem.DoEvents()
            '
        Else
            MsgBox("No Output File Specified", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub GrpTmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpTmp.Click

        'This should not set the form alwaysOnTop (Global/Text)
        Call SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Using tstTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The list entry is added and selected only when GroupMakeTemp reports success.
            If Points.GroupMakeTemp() Then
                DotNetSupp.GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            tstTrn.Commit()
        End Using
        ' The form is shown again whether or not the temporary group was made.
        Call SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object,
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Runs on every close, whether from Accept or Cancel, so the last decimal choice is
        ' restored at the next load.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "NumDec", DecLst.Text)

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '
        Dim tstTrn As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim tstLst As List(Of String)
        'Support AutoCAD Dark Theme
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        '
        If Debugger.IsAttached = False Then
            ' The title gets the prefix only outside the debugger.
            Me.Text = "MapWorks " & Me.Text
        End If
        '
        DecLst.Text = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "NumDec", ""))
        '
        tstTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Using tstTrn
            tstLst = Points.GroupNames()
            If tstLst.Count > 0 Then
                GrpLst.Items.AddRange(tstLst.ToArray)
                ' Selecting index 0 puts the first group name into GrpLst.Text, the value Accept
                ' exports.
                GrpLst.SelectedIndex = 0
                Accept.Enabled = True
            End If
        End Using
        'Assist with Debugging
        If Debugger.IsAttached = True Then
            ' Under the debugger the output path is prefilled so Accept can run at once.
            OutFil.Text = "D:\TEMP\TRASH.AUF"
        End If

    End Sub

    Private Sub OutSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutSel.Click

        Dim tmpFil As New System.Windows.Forms.SaveFileDialog

        With tmpFil
            .Filter = DotNetSupp.GenSystem.ExtFilters(PointSupport.PntExportFilters)
            .Title = "Select Output File"

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                OutFil.Text = .FileName
            End If
        End With
        ' The dialog was created with New rather than Using, so it is disposed here by hand.
        tmpFil.Dispose()

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub
End Class
