Imports System.Drawing
Imports System.Windows.Forms

Namespace DotNetSupp

    ''' <summary>A pick list dialog: the caller fills the list (and the description box), sets the selection mode
    ''' and reads the chosen items once the dialog closes with OK.</summary>
    Public Class GenSelectCls
        Inherits Form

        Public ReadOnly LstBox As New ListBox
        Public ReadOnly DesLbl As New Label
        Public ReadOnly DesTxt As New TextBox
        Private ReadOnly OkBtn As New Button
        Private ReadOnly CanBtn As New Button

        Public Sub New()
            Text = "Select"
            ClientSize = New Size(300, 360)
            FormBorderStyle = FormBorderStyle.SizableToolWindow
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = False

            LstBox.Dock = DockStyle.Fill
            LstBox.IntegralHeight = False
            AddHandler LstBox.DoubleClick, Sub(s, e) If LstBox.SelectedIndex >= 0 Then OkBtn.PerformClick()

            DesLbl.Text = "Description:"
            DesLbl.AutoSize = True
            DesLbl.Dock = DockStyle.Bottom
            DesTxt.ReadOnly = True
            DesTxt.Multiline = True
            DesTxt.Height = 40
            DesTxt.Dock = DockStyle.Bottom

            OkBtn.Text = "OK"
            OkBtn.DialogResult = DialogResult.OK
            CanBtn.Text = "Cancel"
            CanBtn.DialogResult = DialogResult.Cancel
            Dim BtnPnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 32}
            BtnPnl.Controls.Add(CanBtn)
            BtnPnl.Controls.Add(OkBtn)

            ' Docked from the bottom up in reverse order of adding: buttons, description box, its label.
            Controls.Add(LstBox)
            Controls.Add(DesLbl)
            Controls.Add(DesTxt)
            Controls.Add(BtnPnl)
            AcceptButton = OkBtn
            CancelButton = CanBtn
        End Sub

        ''' <summary>The dialog itself (for use inside a With block on a new instance).</summary>
        Public ReadOnly Property Self As Form
            Get
                Return Me
            End Get
        End Property

    End Class

End Namespace
