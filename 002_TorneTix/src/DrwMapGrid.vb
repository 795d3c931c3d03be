' Builds a coordinate grid over a rectangular window of eastings and northings and adds it to the
' drawing as a single anonymous block. The user types the window or picks it in the drawing, then
' sets the intervals, tic size, label text and style. On Accept, lines and MText are created in
' block coordinates measured from the window's lower-left corner. One block reference is then
' inserted at that corner in model space, all in one transaction. Style settings are read from
' storage on load and written back on closing under the same key; the window corners are not
' stored.
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports DotNetSupp

Public Class DrwMapGrid
    ''' <summary>
    ''' Names the stored settings group for this dialog and also selects its help topic.
    ''' </summary>
    Private ObjKey As String = "DrwMapGrd"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' The four window fields only need to be non-empty here; their numeric values are not
        ' compared before drawing.
        If LowEas.Text.Length = 0 Or HghEas.Text.Length = 0 Or LowNor.Text.Length = 0 Or HghNor.Text.Length = 0 Then
            MsgBox("No Grid Window Designated", MsgBoxStyle.Exclamation, Text)
            ' Clearing DialogResult keeps the dialog open, so the user can still enter or pick the
            ' window.
            DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ' Labels sit 1.2 times the current text size beyond the grid edge; for example, a text
        ' size of 2.5 places them 3 units outside.
        Dim tx As Double = ActDbs.Textsize * 1.2
        Dim gp, xb, yb, xl, yl As Double
        ' Every entity is created inside this transaction, so nothing reaches the drawing unless
        ' Commit is reached.
        Using LclTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim LclMsp As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim LclBtb As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead, False)

            ' The geometry goes into a new anonymous block, so the finished grid is one selectable
            ' object in model space.
            Dim LclBlk As BlockTableRecord = SupExtDatabase.BlockAddAnon(ActDbs)

            ' ts is half the tic size, so each stroke is centred on its crossing; a size of 10
            ' runs from 5 below to 5 above.
            Dim ts As Double = GenStrings.ToDouble(TicSiz.Text) * 0.5

            Dim ls, lb, ll, lt, lr As Double
            Dim iv As Double

            ' ls and ll hold the low and high eastings, and lb and lt the low and high northings;
            ' iv and lr are the easting and northing intervals.
            ls = GenStrings.ToDouble(LowEas.Text)
            ll = GenStrings.ToDouble(HghEas.Text)
            iv = GenStrings.ToDouble(HorInt.Text)

            lb = GenStrings.ToDouble(LowNor.Text)
            lt = GenStrings.ToDouble(HghNor.Text)
            lr = GenStrings.ToDouble(VerInt.Text)

            If HorDrw.Checked Then
            ' The loop stops at the largest value not above ll; with ls=1000, ll=1250 and iv=100
            ' it visits 1000, 1100 and 1200, which become x=0, 100 and 200 in the block.
            For ix As Double = ls To ll Step iv

                xl = ix - ls
                xb = ix - ls

                If IntLin.Checked Then

                    ' A full grid line overruns both edges by ts, running from -ts to (lt-lb)+ts
                    ' relative to the bottom edge.
                    yl = lb - ts - lb
                    yb = lt + ts - lb

                    Using LclReg As New Line(New Point3d(xl, yl, 0), New Point3d(xb, yb, 0))
                        LclReg.SetDatabaseDefaults()
                        LclBlk.AppendEntity(LclReg)
                        LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                    End Using

                Else

                    ' In tics mode only a short vertical stroke is drawn at each crossing. The
                    ' matching horizontal stroke comes from the second loop, so together they form
                    ' a cross. A stroke across the bottom or top edge is that side's tic mark and is
                    ' drawn only when the side is checked.
                    For iy As Double = lb To lt Step lr

                        ' The edge test uses exact equality, so it takes effect only when the loop
                        ' value lands exactly on lb or lt.
                        If (iy = lb And Not TicBot.Checked) Or (iy = lt And Not TicTop.Checked) Then Continue For

                        yl = iy - lb - ts
                        yb = iy - lb + ts

                        Using LclReg As New Line(New Point3d(xl, yl, 0), New Point3d(xb, yb, 0))
                            LclReg.SetDatabaseDefaults()
                            LclBlk.AppendEntity(LclReg)
                            LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                        End Using

                    Next

                End If

                ' The label is placed at the relative x position but shows the true easting ix.
                gp = ix - ls

                If LabBot.Checked Then

                    Using LclReg As New MText
                        LclReg.SetDatabaseDefaults()
                        ' With a top-centre attachment the text hangs below its point, so the
                        ' label sits under the bottom edge at a gap of tx.
                        LclReg.Attachment = AttachmentPoint.TopCenter
                        yl = lb - lb - tx
                        LclReg.Location = New Point3d(gp, yl, 0)
                        ' The label text is the prefix, then ix formatted with the number of
                        ' decimals in NumDec, then the suffix; the defaults are an empty prefix
                        ' and " E".
                        LclReg.Contents = HorPre.Text & Format(ix, FormatStr(CInt(NumDec.Text), False)) & HorSuf.Text
                        LclBlk.AppendEntity(LclReg)
                        LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                    End Using

                End If

                If LabTop.Checked Then

                    Using LclReg As New MText
                        LclReg.SetDatabaseDefaults()
                        ' With a bottom-centre attachment the text rests above its point, tx over
                        ' the top edge.
                        LclReg.Attachment = AttachmentPoint.BottomCenter
                        yl = lt - lb + tx
                        LclReg.Location = New Point3d(gp, yl, 0)
                        LclReg.Contents = HorPre.Text & Format(ix, FormatStr(CInt(NumDec.Text), False)) & HorSuf.Text
                        LclBlk.AppendEntity(LclReg)
                        LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                    End Using

                End If

            Next
            End If

            If VerDrw.Checked Then
            ' This loop mirrors the easting loop with the axes swapped: each northing gets a
            ' horizontal line or horizontal strokes, plus labels on the left and right.
            For iy As Double = lb To lt Step lr

                yb = iy - lb
                yl = iy - lb

                If IntLin.Checked Then

                    ' xb and xl span the full width plus ts at each end, matching the overrun of
                    ' the vertical lines.
                    xb = ls - ts - ls
                    xl = ll + ts - ls

                    Using LclReg As New Line(New Point3d(xb, yb, 0), New Point3d(xl, yl, 0))
                        LclReg.SetDatabaseDefaults()
                        LclBlk.AppendEntity(LclReg)
                        LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                    End Using

                Else

                    ' A stroke across the left or right edge is that side's tic mark.
                    For ix As Double = ls To ll Step iv

                        ' As with the top and bottom edges, this applies only when ix lands
                        ' exactly on ls or ll.
                        If (ix = ls And Not TicLft.Checked) Or (ix = ll And Not TicRgt.Checked) Then Continue For

                        xb = ix - ls - ts
                        xl = ix - ls + ts

                        Using LclReg As New Line(New Point3d(xb, yb, 0), New Point3d(xl, yl, 0))
                            LclReg.SetDatabaseDefaults()
                            LclBlk.AppendEntity(LclReg)
                            LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                        End Using

                    Next

                End If

                gp = iy - lb

                If LabLft.Checked Then

                    Using LclReg As New MText
                        LclReg.SetDatabaseDefaults()
                        ' With a middle-right attachment the label ends tx to the left of the left
                        ' edge, centred on the northing line.
                        LclReg.Attachment = AttachmentPoint.MiddleRight
                        xl = ls - ls - tx
                        LclReg.Location = New Point3d(xl, gp, 0)
                        LclReg.Contents = VerPre.Text & Format(iy, FormatStr(CInt(NumDec.Text), False)) & VerSuf.Text
                        LclBlk.AppendEntity(LclReg)
                        LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                    End Using

                End If

                If LabRgt.Checked Then

                    Using LclReg As New MText
                        LclReg.SetDatabaseDefaults()
                        ' With a middle-left attachment the label starts tx to the right of the
                        ' right edge.
                        LclReg.Attachment = AttachmentPoint.MiddleLeft
                        xl = ll - ls + tx
                        LclReg.Location = New Point3d(xl, gp, 0)
                        LclReg.Contents = VerPre.Text & Format(iy, FormatStr(CInt(NumDec.Text), False)) & VerSuf.Text
                        LclBlk.AppendEntity(LclReg)
                        LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                    End Using

                End If

            Next
            End If

            ' When checked, four lines trace the window outline from (0,0) to (0,h), then (w,h),
            ' then (w,0) and back, where w is ll-ls and h is lt-lb.
            If IntTic.Checked Then
                xb = 0
                yb = 0
                xl = 0
                yl = lt - lb

                Using LclReg As New Line(New Point3d(xb, yb, 0), New Point3d(xl, yl, 0))
                    LclReg.SetDatabaseDefaults()
                    LclBlk.AppendEntity(LclReg)
                    LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                End Using

                xb = 0
                yb = lt - lb
                xl = ll - ls
                yl = lt - lb

                Using LclReg As New Line(New Point3d(xb, yb, 0), New Point3d(xl, yl, 0))
                    LclReg.SetDatabaseDefaults()
                    LclBlk.AppendEntity(LclReg)
                    LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                End Using

                xb = ll - ls
                yb = lt - lb
                xl = ll - ls
                yl = 0

                Using LclReg As New Line(New Point3d(xb, yb, 0), New Point3d(xl, yl, 0))
                    LclReg.SetDatabaseDefaults()
                    LclBlk.AppendEntity(LclReg)
                    LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                End Using

                xb = ll - ls
                yb = 0
                xl = 0
                yl = 0

                Using LclReg As New Line(New Point3d(xb, yb, 0), New Point3d(xl, yl, 0))
                    LclReg.SetDatabaseDefaults()
                    LclBlk.AppendEntity(LclReg)
                    LclTrn.AddNewlyCreatedDBObject(LclReg, True)
                End Using
            End If

            ' Inserting at (ls, lb) with unit scale moves the relative block geometry back onto
            ' the true coordinates.
            Dim pt As New Point3d(ls, lb, 0)

            Using br As New BlockReference(pt, LclBlk.ObjectId)
                br.SetDatabaseDefaults()
                br.ScaleFactors = New Scale3d(1.0, 1.0, 1.0)
                LclMsp.AppendEntity(br)
                LclTrn.AddNewlyCreatedDBObject(br, True)
            End Using

            LclTrn.Commit()
        End Using

        ' Closing raises FormClosing, which saves the current settings.
        Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Lets the user pick the two window corners in the drawing instead of typing them.
    ''' </summary>
    Private Sub CrdPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrdPik.Click

        ' The form is hidden so the drawing can take the picks.
        FormHide(ActEdt, Me, False)

        ' Snap is forced on, with its spacing equal to the two intervals, so picked corners fall
        ' on grid values. The previous mode and spacing are restored afterwards whether or not the
        ' pick succeeded.
        Dim snp As Short = Application.GetSystemVariable("SNAPMODE")
        Dim snu As Object = Application.GetSystemVariable("SNAPUNIT")
        Application.SetSystemVariable("SNAPMODE", CShort(1))
        Application.SetSystemVariable("SNAPUNIT", New Point2d(GenStrings.ToDouble(HorInt.Text), GenStrings.ToDouble(VerInt.Text)))
        SupExtEditor.EchoString(ActEdt, "Snap Temporarily Set (" & HorInt.Text & "," & VerInt.Text & ")", True)

        Dim co1 As New PromptPointOptions(vbCrLf & "DS> Lower Left Corner:")
        Dim pr1 As PromptPointResult = ActEdt.GetPoint(co1)

        If pr1.Status = PromptStatus.OK Then
            ' Basing the corner prompt on the first point gives a rectangle preview while the user
            ' chooses the opposite corner.
            Dim co2 As New PromptCornerOptions(vbCrLf & "DS> Upper Right Corner:", pr1.Value)
            co2.BasePoint = pr1.Value
            Dim pr2 As PromptPointResult = ActEdt.GetCorner(co2)
            If pr2.Status = PromptStatus.OK Then
                ' The fields change only when both picks succeed, and each value is written with
                ' two decimals.
                LowEas.Text = Format(pr1.Value.X, "0.00")
                LowNor.Text = Format(pr1.Value.Y, "0.00")
                HghEas.Text = Format(pr2.Value.X, "0.00")
                HghNor.Text = Format(pr2.Value.Y, "0.00")
            End If
        End If

        ' These restorations run on every path, including a cancelled first or second pick.
        Application.SetSystemVariable("SNAPMODE", snp)
        Application.SetSystemVariable("SNAPUNIT", snu)
        FormShow(ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' Enables the easting interval, prefix and suffix fields only while easting lines are drawn,
    ''' and shades them with the form colour when disabled.
    ''' </summary>
    Private Sub HorDrw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HorDrw.CheckedChanged
        HorInt.Enabled = HorDrw.Checked
        HorPre.Enabled = HorDrw.Checked
        HorSuf.Enabled = HorDrw.Checked
        If HorDrw.Checked = True Then
            HorInt.BackColor = SystemColors.Window
            HorPre.BackColor = SystemColors.Window
            HorSuf.BackColor = SystemColors.Window
        Else
            HorInt.BackColor = Me.BackColor
            HorPre.BackColor = Me.BackColor
            HorSuf.BackColor = Me.BackColor
        End If
    End Sub

    ''' <summary>
    ''' This handler runs whether the form closes through Accept, Cancel, Escape or the title bar,
    ''' so settings persist on every exit.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        RegPutValue("MapWorks", ObjKey, "LabTop", LabTop.Checked)
        RegPutValue("MapWorks", ObjKey, "LabBot", LabBot.Checked)
        RegPutValue("MapWorks", ObjKey, "LabLft", LabLft.Checked)
        RegPutValue("MapWorks", ObjKey, "LabRgt", LabRgt.Checked)
        RegPutValue("MapWorks", ObjKey, "HorDrw", HorDrw.Checked)
        RegPutValue("MapWorks", ObjKey, "HorInt", HorInt.Text)
        RegPutValue("MapWorks", ObjKey, "HorPre", HorPre.Text)
        RegPutValue("MapWorks", ObjKey, "HorSuf", HorSuf.Text)
        RegPutValue("MapWorks", ObjKey, "VerDrw", VerDrw.Checked)
        RegPutValue("MapWorks", ObjKey, "VerInt", VerInt.Text)
        RegPutValue("MapWorks", ObjKey, "VerPre", VerPre.Text)
        RegPutValue("MapWorks", ObjKey, "VerSuf", VerSuf.Text)
        RegPutValue("MapWorks", ObjKey, "TicTop", TicTop.Checked)
        RegPutValue("MapWorks", ObjKey, "TicBot", TicBot.Checked)
        RegPutValue("MapWorks", ObjKey, "TicLft", TicLft.Checked)
        RegPutValue("MapWorks", ObjKey, "TicRgt", TicRgt.Checked)
        RegPutValue("MapWorks", ObjKey, "TicSiz", TicSiz.Text)
        RegPutValue("MapWorks", ObjKey, "IntLin", IntLin.Checked)
        RegPutValue("MapWorks", ObjKey, "IntTic", IntTic.Checked)
        RegPutValue("MapWorks", ObjKey, "NumDec", NumDec.Text)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    ''' <summary>
    ''' Applies the theme, adds the program name to the title outside the debugger, then restores
    ''' the saved settings.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Debugger.IsAttached = False Then
            Text = "MapWorks " + Text
        End If

        ' Each call supplies the default used when nothing is stored yet; setting Checked raises
        ' the CheckedChanged handlers whenever the value changes, so dependent fields follow the
        ' restored state.
        LabTop.Checked = RegGetValue("MapWorks", ObjKey, "LabTop", True)
        LabBot.Checked = RegGetValue("MapWorks", ObjKey, "LabBot", True)
        LabLft.Checked = RegGetValue("MapWorks", ObjKey, "LabLft", True)
        LabRgt.Checked = RegGetValue("MapWorks", ObjKey, "LabRgt", True)
        HorDrw.Checked = RegGetValue("MapWorks", ObjKey, "HorDrw", True)
        HorInt.Text = RegGetValue("MapWorks", ObjKey, "HorInt", "100.00")
        HorPre.Text = RegGetValue("MapWorks", ObjKey, "HorPre", "")
        HorSuf.Text = RegGetValue("MapWorks", ObjKey, "HorSuf", " E")
        VerDrw.Checked = RegGetValue("MapWorks", ObjKey, "VerDrw", True)
        VerInt.Text = RegGetValue("MapWorks", ObjKey, "VerInt", "100.00")
        VerPre.Text = RegGetValue("MapWorks", ObjKey, "VerPre", "")
        VerSuf.Text = RegGetValue("MapWorks", ObjKey, "VerSuf", " N")
        TicTop.Checked = RegGetValue("MapWorks", ObjKey, "TicTop", True)
        TicBot.Checked = RegGetValue("MapWorks", ObjKey, "TicBot", True)
        TicLft.Checked = RegGetValue("MapWorks", ObjKey, "TicLft", True)
        TicRgt.Checked = RegGetValue("MapWorks", ObjKey, "TicRgt", True)
        TicSiz.Text = RegGetValue("MapWorks", ObjKey, "TicSiz", "10.0")
        IntLin.Checked = RegGetValue("MapWorks", ObjKey, "IntLin", False)
        IntTic.Checked = RegGetValue("MapWorks", ObjKey, "IntTic", True)
        NumDec.Text = RegGetValue("MapWorks", ObjKey, "NumDec", "0")

        ' KeyPreview sends keys to the form before its controls, so Escape closes the dialog from
        ' any field.
        KeyPreview = True

    End Sub

    ''' <summary>
    ''' Opens the help topic keyed by ObjKey.
    ''' </summary>
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Enables or disables the northing interval, prefix and suffix in the same way as the easting
    ''' handler does.
    ''' </summary>
    Private Sub VerDrw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerDrw.CheckedChanged
        VerInt.Enabled = VerDrw.Checked
        VerPre.Enabled = VerDrw.Checked
        VerSuf.Enabled = VerDrw.Checked
        If VerDrw.Checked = True Then
            VerInt.BackColor = SystemColors.Window
            VerPre.BackColor = SystemColors.Window
            VerSuf.BackColor = SystemColors.Window
        Else
            VerInt.BackColor = Me.BackColor
            VerPre.BackColor = Me.BackColor
            VerSuf.BackColor = Me.BackColor
        End If
    End Sub

End Class
