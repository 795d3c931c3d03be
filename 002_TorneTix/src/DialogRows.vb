Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Lays out the small parameter dialogs built in code: a two column table of labelled controls
''' with Accept and Cancel buttons below, the dialog's colours following the editor's theme.
''' </summary>
Friend Module DialogRows

    ''' <summary>
    ''' Prepares UseFrm as a fixed dialog titled DlgTit and returns the table to add rows to.
    ''' </summary>
    Friend Function NewLayout(ByVal UseFrm As Form, ByVal DlgTit As String) As TableLayoutPanel
        UseFrm.Text = If(Debugger.IsAttached, DlgTit, "MapWorks " & DlgTit)
        UseFrm.FormBorderStyle = FormBorderStyle.FixedDialog
        UseFrm.MaximizeBox = False : UseFrm.MinimizeBox = False
        UseFrm.ShowInTaskbar = False
        UseFrm.StartPosition = FormStartPosition.CenterParent
        UseFrm.AutoSize = True
        UseFrm.AutoSizeMode = AutoSizeMode.GrowAndShrink
        UseFrm.KeyPreview = True
        Dim TblLyo As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Dock = DockStyle.Fill, .Padding = New Padding(6)}
        TblLyo.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        TblLyo.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 260))
        UseFrm.Controls.Add(TblLyo)
        AddHandler UseFrm.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                       If e.KeyCode = Keys.Escape Then UseFrm.Close()
                                   End Sub
        AddHandler UseFrm.Load, Sub(sender As Object, e As EventArgs)
                                    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(UseFrm, AppUseBlu)
                                End Sub
        Return TblLyo
    End Function

    ''' <summary>
    ''' Adds a labelled control as the next row.
    ''' </summary>
    Friend Function AddRow(Of T As Control)(ByVal TblLyo As TableLayoutPanel, ByVal LblStr As String, ByVal RowCtl As T) As T
        Dim RowLbl As New Label With {.Text = LblStr, .AutoSize = True, .Anchor = AnchorStyles.Left, .Margin = New Padding(3, 6, 3, 3)}
        RowCtl.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        TblLyo.Controls.Add(RowLbl, 0, TblLyo.RowCount)
        TblLyo.Controls.Add(RowCtl, 1, TblLyo.RowCount)
        TblLyo.RowCount += 1
        Return RowCtl
    End Function

    ''' <summary>
    ''' Adds the Accept and Cancel buttons; Accept runs AcpAct and closes the dialog when it
    ''' returns True.
    ''' </summary>
    Friend Sub AddButtons(ByVal UseFrm As Form, ByVal TblLyo As TableLayoutPanel, ByVal AcpAct As Func(Of Boolean))
        Dim BtnFlo As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .AutoSize = True, .Dock = DockStyle.Fill}
        Dim CanBtn As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim AcpBtn As New Button With {.Text = "Accept"}
        AddHandler AcpBtn.Click, Sub(sender As Object, e As EventArgs)
                                     If AcpAct() Then
                                         UseFrm.DialogResult = DialogResult.OK
                                         UseFrm.Close()
                                     End If
                                 End Sub
        BtnFlo.Controls.Add(CanBtn)
        BtnFlo.Controls.Add(AcpBtn)
        UseFrm.CancelButton = CanBtn
        TblLyo.Controls.Add(BtnFlo, 0, TblLyo.RowCount)
        TblLyo.SetColumnSpan(BtnFlo, 2)
        TblLyo.RowCount += 1
    End Sub

    ''' <summary>
    ''' A drop-down list of the drawing's surfaces.
    ''' </summary>
    Friend Function SurfaceList() As ComboBox
        Dim SurLst As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        For Each SurNam As String In Surfaces.GetNameDict.Keys
            SurLst.Items.Add(SurNam)
        Next
        If SurLst.Items.Count > 0 Then SurLst.SelectedIndex = 0
        Return SurLst
    End Function

    ''' <summary>
    ''' A number typed in a text box; False (with a message) when it is none.
    ''' </summary>
    Friend Function ReadNumber(ByVal NumTxt As TextBox, ByVal NumNam As String, ByRef NumVal As Double) As Boolean
        If Double.TryParse(NumTxt.Text, NumVal) Then Return True
        MsgBox(NumNam & " must be a number.", MsgBoxStyle.Exclamation, "MapWorks")
        Return False
    End Function

End Module
