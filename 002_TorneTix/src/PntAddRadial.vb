' Lays out a fan of survey points around a picked hub point, all at one horizontal distance,
' stepping the azimuth from a begin angle to an end angle by a fixed increment. HubPik_Click
' stores the hub, and every pick handler and Accept_Click check it before they prompt or build
' points. The pick handlers hide the form, prompt from the hub and write formatted values back
' into the text boxes. Accept_Click then builds the points inside one transaction, with either a
' fixed or surface elevation or a linearly interpolated one, and posts them to the chosen group.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp
Imports SupportExt

Public Class PntAddRadial

    ''' <summary>
    ''' Assigned only by HubPik_Click; the other handlers test ValPik before they use PntLoc.
    ''' </summary>
    Private HubPnt As Points.PickPoint = Nothing
    ''' <summary>
    ''' Serves as both the registry subkey for the saved inputs and the help topic key.
    ''' </summary>
    Private ObjKey As String = "PntAddRad"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim BegDeg As Double
        ' The loop counter is Decimal so that adding a step such as 0.1 over and over does not
        ' build up binary rounding error, which could drop or add the final azimuth.
        Dim CurDeg As Decimal
        Dim EndDeg As Double
        Dim IncDeg As Double

        Dim HorDis As Double

        Dim TrnElv As Double
        Dim BegElv As Double
        Dim EndElv As Double
        Dim IncElv As Double

        If HubPnt.ValPik Then

            If GenStrings.IsValid(Me.HorDis.Text) Then

                Using TxAc As Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim PntBeg As List(Of SurveyPoint)

                    Dim NewPnt As SurveyPoint

                    HorDis = GenStrings.ToDouble(Me.HorDis.Text)

                    BegDeg = GenStrings.ToDouble(Me.BegAzi.Text)
                    EndDeg = GenStrings.ToDouble(Me.EndAzi.Text)
                    ' Lets the fan sweep through north; for example, a begin of 350 and an end of
                    ' 10 becomes 350 to 370.
                    If EndDeg < BegDeg Then EndDeg += 360.0
                    IncDeg = GenStrings.ToDouble(Me.IncAng.Text)
                    ' A zero step would never move the loop forward and would divide by zero in
                    ' the transition slope. Exiting here disposes the transaction without
                    ' committing it.
                    If IncDeg = 0.0 Then
                        MsgBox("No Angle Increment Specified", MsgBoxStyle.Exclamation, Me.Text)
                        Exit Sub
                    End If

                    If Me.OptTrn.Checked Then

                        TrnElv = GenStrings.ToDouble(Me.TrnBeg.Text)
                        EndElv = GenStrings.ToDouble(Me.TrnEnd.Text)

                        ' Elevation change per azimuth step, found by dividing the rise by the
                        ' number of intervals. Example: elevations 100 to 104 over azimuths 0 to
                        ' 40 in steps of 10 gives 4 intervals and 1.0 per step, so the points get
                        ' 100, 101, 102, 103 and 104.
                        IncElv = (EndElv - TrnElv) / ((EndDeg - BegDeg) / IncDeg)

                        BegElv = TrnElv

                    End If

                    PntBeg = New List(Of SurveyPoint)

                    ' Includes EndDeg only when it falls exactly on a step; otherwise the last
                    ' point stops short of the end azimuth.
                    For CurDeg = CDec(BegDeg) To CDec(EndDeg) Step CDec(IncDeg)

                        NewPnt = New SurveyPoint

                        NewPnt.Location = PntPolar(HubPnt.PntLoc, CurDeg, HorDis)
                        NewPnt.Point = "<Auto>"

                        ' The elevation is assigned before it is advanced, so the first point gets
                        ' the transition's begin value.
                        If Me.OptTrn.Checked Then
                            NewPnt.Elevation = BegElv
                            BegElv += IncElv
                        Else
                            ' Empty text leaves the elevation unset. Numeric text is used as a
                            ' literal elevation. Any other text is treated as a surface name, as
                            ' loaded into this combo, and the elevation is sampled at the point's
                            ' location.
                            If Me.PntElv.Text.Length > 0 Then
                                If IsNumeric(Me.PntElv.Text) = True Then
                                    NewPnt.Elevation = CDbl(Me.PntElv.Text)
                                Else
                                    NewPnt.Elevation = Surfaces.ElevAtPoint(NewPnt.Location, Me.PntElv.Text)
                                End If
                            End If
                        End If

                        NewPnt.RawDescription = Me.PntDes.Text

                        PntBeg.Add(NewPnt)

                    Next

                    ' The list is empty only when the loop never runs, for example with a negative
                    ' increment.
                    If PntBeg.Count > 0 Then

                        SupExtEditor.EchoString(ActEdt, "DS> Posting Points to Drawing ... ", False)
                        ' Lets the echoed message show before the posting call, which may take a
                        ' while.
                        GenSystem.DoEvents()

                        Points.Add(PntBeg, False, PntGrp.Text)
                        SupExtEditor.EchoString(ActEdt, "DS> Posting Points to Drawing ... Done.", True)
                        GenSystem.DoEvents()

                    Else

                        SupExtEditor.EchoString(ActEdt, "DS> No Qualifying Points Found !!!", True)
                        GenSystem.DoEvents()

                    End If

                    TxAc.Commit()

                End Using

                ' The form closes only after points are posted; a validation failure keeps it open
                ' so the input can be corrected.
                Me.Close()

            Else

                MsgBox("No Horizontal Distance Specified", MsgBoxStyle.Exclamation, Me.Text)

            End If

        Else

            MsgBox("Hub Point Not Defined", MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

    ''' <summary>
    ''' Prompts for an angle with a rubber band from the hub and converts it with Math2Azimuth to
    ''' four decimals. The form is shown again whatever the prompt status, and a cancel leaves the
    ''' box unchanged.
    ''' </summary>
    Private Sub BegPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BegPik.Click

        If HubPnt.ValPik Then

            Dim PntBeg As PromptDoubleResult
            Dim OptAng As PromptAngleOptions

            Dim AngDeg As Double

            ActEdt.FormHide(Me)

            OptAng = New PromptAngleOptions(vbCrLf & "DS> Begin Azimuth:")
            OptAng.BasePoint = HubPnt.PntLoc
            OptAng.UseBasePoint = True
            OptAng.UseAngleBase = False

            PntBeg = ActEdt.GetAngle(OptAng)

            If PntBeg.Status = PromptStatus.OK Then

                AngDeg = Math2Azimuth(PntBeg.Value)
                Me.BegAzi.Text = Format(AngDeg, "0.0000")

            End If

            ActEdt.FormShow(Me)

        Else

            MsgBox("Hub Point Not Defined", MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Does the same as BegPik_Click but fills the ending azimuth.
    ''' </summary>
    Private Sub EndPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndPik.Click

        If HubPnt.ValPik Then

            Dim PntEnd As PromptDoubleResult
            Dim OptAng As PromptAngleOptions

            Dim AngDeg As Double

            ActEdt.FormHide(Me)

            OptAng = New PromptAngleOptions(vbCrLf & "DS> Ending Azimuth:")
            OptAng.BasePoint = HubPnt.PntLoc
            OptAng.UseBasePoint = True
            OptAng.UseAngleBase = False

            PntEnd = ActEdt.GetAngle(OptAng)

            If PntEnd.Status = PromptStatus.OK Then

                AngDeg = Math2Azimuth(PntEnd.Value)
                Me.EndAzi.Text = Format(AngDeg, "0.0000")

            End If

            ActEdt.FormShow(Me)

        Else

            MsgBox("Hub Point Not Defined", MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

    ''' <summary>
    ''' Measures the radial distance with a rubber band from the hub. A cancelled prompt keeps the
    ''' previous value.
    ''' </summary>
    Private Sub HorPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HorPik.Click

        Dim PikDis As PromptDoubleResult
        Dim OptDis As PromptDistanceOptions

        If Not HubPnt.ValPik Then
            MsgBox("Hub Point Not Defined", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        ActEdt.FormHide(Me)

        OptDis = New PromptDistanceOptions(vbCrLf & "DS> Horizontal Distance:")
        OptDis.UseBasePoint = True
        OptDis.BasePoint = HubPnt.PntLoc

        PikDis = ActEdt.GetDistance(OptDis)

        If PikDis.Status = PromptStatus.OK Then Me.HorDis.Text = Format(PikDis.Value, "0.0000")

        ActEdt.FormShow(Me)

    End Sub

    ''' <summary>
    ''' The selection result is stored even when the pick fails. A valid pick seeds both transition
    ''' elevations with the hub's Z, so by default the transition is flat at the hub elevation.
    ''' </summary>
    Private Sub HubPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HubPik.Click

        ActEdt.FormHide(Me)

        Using TxAc As Transaction = ActDbs.TransactionManager.StartTransaction

            Me.HubPnt = Points.SelectPoint("DS> Hub Point:")

            If Me.HubPnt.ValPik Then

                Me.HubTxt.Text = Me.HubPnt.PntNam
                Me.TrnBeg.Text = Format(Me.HubPnt.PntLoc.Z, "0.0000")
                Me.TrnEnd.Text = Format(Me.HubPnt.PntLoc.Z, "0.0000")

            End If

            TxAc.Commit()

        End Using

        ActEdt.FormShow(Me)

    End Sub

    Private Sub HubTxt_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles HubTxt.Leave

    End Sub

    ''' <summary>
    ''' Saves the increment and distance on every close, including Cancel, so they reload as the
    ''' next defaults.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("MapWorks", ObjKey, "IncAng", Me.IncAng.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "HorDis", Me.HorDis.Text)
    End Sub

    ''' <summary>
    ''' Restores the saved increment and distance, with defaults of 2.0 and 10.0. It fills the
    ''' elevation combo with surface names and the group combo with point groups, selecting the
    ''' first group, then sets the initial enabled state through DoGray.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)


        ' The product prefix is added to the title only when no debugger is attached.
        If Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If

        Me.IncAng.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "IncAng", "2.0")
        Me.HorDis.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "HorDis", "10.0")

        Using TxAc As Transaction = ActDbs.TransactionManager.StartTransaction

            Me.PntElv.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict))

            Dim GrpNam As List(Of String) = Points.GroupNames

            If GrpNam.Count > 0 Then
                Me.PntGrp.Items.AddRange(GrpNam.ToArray)
                Me.PntGrp.Text = Me.PntGrp.Items.Item(0)
            End If

            TxAc.Commit()

        End Using

        Me.DoGray()

    End Sub

    ''' <summary>
    ''' Either radio button changing triggers DoGray, so the controls always match the chosen
    ''' elevation mode.
    ''' </summary>
    Private Sub OptFix_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptFix.CheckedChanged

        Me.DoGray()

    End Sub

    Private Sub OptTrn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptTrn.CheckedChanged

        Me.DoGray()

    End Sub

    ''' <summary>
    ''' Opens the help topic keyed by ObjKey.
    ''' </summary>
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ActEdt.ShowHelp(ObjKey)

    End Sub

    ''' <summary>
    ''' In fixed mode, enables the elevation source and disables the transition boxes; otherwise it
    ''' does the reverse. Disabled boxes take the form's back color so they look inactive.
    ''' </summary>
    Private Sub DoGray()

        If Me.OptFix.Checked Then

            Me.LabElv.Enabled = True
            Me.PntElv.Enabled = True
            Me.PntElv.BackColor = SystemColors.Window

            Me.LabBeg.Enabled = False
            Me.TrnBeg.Enabled = False
            Me.TrnBeg.BackColor = Me.BackColor

            Me.LabEnd.Enabled = False
            Me.TrnEnd.Enabled = False
            Me.TrnEnd.BackColor = Me.BackColor

        Else

            Me.LabElv.Enabled = False
            Me.PntElv.Enabled = False
            Me.PntElv.BackColor = Me.BackColor

            Me.LabBeg.Enabled = True
            Me.TrnBeg.Enabled = True
            Me.TrnBeg.BackColor = SystemColors.Window

            Me.LabEnd.Enabled = True
            Me.TrnEnd.Enabled = True
            Me.TrnEnd.BackColor = SystemColors.Window

        End If

    End Sub

End Class
