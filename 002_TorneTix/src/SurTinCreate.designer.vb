<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurTinCreate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SrcFrm = New System.Windows.Forms.GroupBox
        Me.SrcLyo = New System.Windows.Forms.TableLayoutPanel
        Me.AppBnd = New System.Windows.Forms.CheckBox
        Me.AppBrk = New System.Windows.Forms.CheckBox
        Me.IgnZer = New System.Windows.Forms.CheckBox
        Me.SrcSel = New System.Windows.Forms.Button
        Me.SrcRes = New System.Windows.Forms.TextBox
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.Accept = New System.Windows.Forms.Button
        Me.TinDes = New System.Windows.Forms.TextBox
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Label2 = New System.Windows.Forms.Label
        Me.PrmFrm = New System.Windows.Forms.GroupBox
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.StoFrm = New System.Windows.Forms.GroupBox
        Me.StoLyo = New System.Windows.Forms.TableLayoutPanel
        Me.ExtFil = New System.Windows.Forms.TextBox
        Me.ExtSel = New System.Windows.Forms.Button
        Me.StoExt = New System.Windows.Forms.RadioButton
        Me.StoEmb = New System.Windows.Forms.RadioButton
        Me.EmbNam = New System.Windows.Forms.ComboBox
        Me.LnkExt = New System.Windows.Forms.CheckBox
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.SrcFrm.SuspendLayout()
        Me.SrcLyo.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.StoFrm.SuspendLayout()
        Me.StoLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'SrcFrm
        '
        Me.SrcFrm.Controls.Add(Me.SrcLyo)
        Me.SrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcFrm.Location = New System.Drawing.Point(3, 3)
        Me.SrcFrm.Name = "SrcFrm"
        Me.SrcFrm.Size = New System.Drawing.Size(296, 109)
        Me.SrcFrm.Text = "Source Data"
        '
        'SrcLyo
        '
        Me.SrcLyo.AutoSize = True
        Me.SrcLyo.ColumnCount = 2
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SrcLyo.Controls.Add(Me.AppBnd, 1, 2)
        Me.SrcLyo.Controls.Add(Me.AppBrk, 1, 3)
        Me.SrcLyo.Controls.Add(Me.IgnZer, 1, 1)
        Me.SrcLyo.Controls.Add(Me.SrcSel, 0, 0)
        Me.SrcLyo.Controls.Add(Me.SrcRes, 1, 0)
        Me.SrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLyo.Location = New System.Drawing.Point(3, 16)
        Me.SrcLyo.Name = "SrcLyo"
        Me.SrcLyo.RowCount = 4
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.SrcLyo.Size = New System.Drawing.Size(290, 87)
        '
        'AppBnd
        '
        Me.AppBnd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AppBnd.AutoSize = True
        Me.AppBnd.Location = New System.Drawing.Point(83, 50)
        Me.AppBnd.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AppBnd.Name = "AppBnd"
        Me.AppBnd.Size = New System.Drawing.Size(153, 17)
        Me.AppBnd.Text = "Apply Selected Boundaries"
        '
        'AppBrk
        '
        Me.AppBrk.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AppBrk.AutoSize = True
        Me.AppBrk.Location = New System.Drawing.Point(83, 69)
        Me.AppBrk.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AppBrk.Name = "AppBrk"
        Me.AppBrk.Size = New System.Drawing.Size(149, 17)
        Me.AppBrk.Text = "Apply Selected Breaklines"
        '
        'IgnZer
        '
        Me.IgnZer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.IgnZer.AutoSize = True
        Me.IgnZer.Location = New System.Drawing.Point(83, 31)
        Me.IgnZer.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.IgnZer.Name = "IgnZer"
        Me.IgnZer.Size = New System.Drawing.Size(133, 17)
        Me.IgnZer.Text = "Ignore Zero Elevations"
        '
        'SrcSel
        '
        Me.SrcSel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcSel.Location = New System.Drawing.Point(3, 3)
        Me.SrcSel.Name = "SrcSel"
        Me.SrcSel.Size = New System.Drawing.Size(74, 24)
        Me.SrcSel.Text = "< Select"
        '
        'SrcRes
        '
        Me.SrcRes.AcceptsReturn = True
        Me.SrcRes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcRes.BackColor = System.Drawing.SystemColors.Control
        Me.SrcRes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SrcRes.Location = New System.Drawing.Point(83, 4)
        Me.SrcRes.MaxLength = 0
        Me.SrcRes.Multiline = True
        Me.SrcRes.Name = "SrcRes"
        Me.SrcRes.ReadOnly = True
        Me.SrcRes.Size = New System.Drawing.Size(204, 21)
        Me.SrcRes.Text = "(0) Objects Selected"
        '
        'ShoHlp
        '
        Me.ShoHlp.Location = New System.Drawing.Point(145, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(67, 23)
        Me.ShoHlp.Text = "Help ..."
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(74, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(64, 23)
        Me.Cancel.Text = "Cancel"
        '
        'Accept
        '
        Me.Accept.Enabled = False
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(64, 23)
        Me.Accept.Text = "OK"
        '
        'TinDes
        '
        Me.TinDes.AcceptsReturn = True
        Me.TinDes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TinDes.BackColor = System.Drawing.SystemColors.Window
        Me.TinDes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TinDes.Location = New System.Drawing.Point(83, 3)
        Me.TinDes.MaxLength = 80
        Me.TinDes.Multiline = True
        Me.TinDes.Name = "TinDes"
        Me.TinDes.Size = New System.Drawing.Size(204, 57)
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Controls.Add(Me.TinDes, 1, 0)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 0)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 1
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(290, 63)
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 3)
        Me.Label2.Margin = New System.Windows.Forms.Padding(1, 3, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.Text = "Description:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PrmFrm
        '
        Me.PrmFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Location = New System.Drawing.Point(3, 115)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(296, 82)
        Me.PrmFrm.Text = "Parameters"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.StoFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SrcFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.Size = New System.Drawing.Size(302, 363)
        '
        'StoFrm
        '
        Me.StoFrm.Controls.Add(Me.StoLyo)
        Me.StoFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StoFrm.Location = New System.Drawing.Point(3, 203)
        Me.StoFrm.Name = "StoFrm"
        Me.StoFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.StoFrm.Size = New System.Drawing.Size(296, 122)
        Me.StoFrm.Text = "Storage"
        '
        'StoLyo
        '
        Me.StoLyo.AutoSize = True
        Me.StoLyo.ColumnCount = 3
        Me.StoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.StoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.StoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.StoLyo.Controls.Add(Me.ExtFil, 1, 1)
        Me.StoLyo.Controls.Add(Me.ExtSel, 2, 1)
        Me.StoLyo.Controls.Add(Me.StoExt, 0, 1)
        Me.StoLyo.Controls.Add(Me.StoEmb, 0, 0)
        Me.StoLyo.Controls.Add(Me.EmbNam, 1, 0)
        Me.StoLyo.Controls.Add(Me.LnkExt, 1, 2)
        Me.StoLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StoLyo.Location = New System.Drawing.Point(6, 16)
        Me.StoLyo.Name = "StoLyo"
        Me.StoLyo.RowCount = 3
        Me.StoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.StoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.StoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.StoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.StoLyo.Size = New System.Drawing.Size(284, 100)
        '
        'ExtFil
        '
        Me.ExtFil.AcceptsReturn = True
        Me.ExtFil.BackColor = System.Drawing.SystemColors.Window
        Me.ExtFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ExtFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtFil.Location = New System.Drawing.Point(83, 30)
        Me.ExtFil.MaxLength = 0
        Me.ExtFil.Multiline = True
        Me.ExtFil.Name = "ExtFil"
        Me.ExtFil.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ExtFil.Size = New System.Drawing.Size(168, 48)
        '
        'ExtSel
        '
        Me.ExtSel.Location = New System.Drawing.Point(257, 30)
        Me.ExtSel.Name = "ExtSel"
        Me.ExtSel.Size = New System.Drawing.Size(24, 21)
        Me.ExtSel.Text = "..."
        '
        'StoExt
        '
        Me.StoExt.AutoSize = True
        Me.StoExt.Checked = True
        Me.StoExt.Location = New System.Drawing.Point(1, 30)
        Me.StoExt.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
        Me.StoExt.Name = "StoExt"
        Me.StoExt.Size = New System.Drawing.Size(63, 17)
        Me.StoExt.Text = "External"
        '
        'StoEmb
        '
        Me.StoEmb.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.StoEmb.AutoSize = True
        Me.StoEmb.Location = New System.Drawing.Point(1, 5)
        Me.StoEmb.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
        Me.StoEmb.Name = "StoEmb"
        Me.StoEmb.Size = New System.Drawing.Size(76, 17)
        Me.StoEmb.Text = "Embedded"
        '
        'EmbNam
        '
        Me.EmbNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EmbNam.FormattingEnabled = True
        Me.EmbNam.Location = New System.Drawing.Point(83, 3)
        Me.EmbNam.Name = "EmbNam"
        Me.EmbNam.Size = New System.Drawing.Size(168, 21)
        '
        'LnkExt
        '
        Me.LnkExt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LnkExt.AutoSize = True
        Me.StoLyo.SetColumnSpan(Me.LnkExt, 2)
        Me.LnkExt.Location = New System.Drawing.Point(83, 82)
        Me.LnkExt.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.LnkExt.Name = "LnkExt"
        Me.LnkExt.Size = New System.Drawing.Size(161, 17)
        Me.LnkExt.Text = "Link External File As Surface"
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(43, 331)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(215, 29)
        '
        'SurTinCreate
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(308, 369)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(285, 400)
        Me.Name = "SurTinCreate"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Surface Tin Create"
        Me.SrcFrm.ResumeLayout(False)
        Me.SrcFrm.PerformLayout()
        Me.SrcLyo.ResumeLayout(False)
        Me.SrcLyo.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.StoFrm.ResumeLayout(False)
        Me.StoFrm.PerformLayout()
        Me.StoLyo.ResumeLayout(False)
        Me.StoLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents SrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents IgnZer As System.Windows.Forms.CheckBox
    Public WithEvents SrcRes As System.Windows.Forms.TextBox
    Public WithEvents SrcSel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents TinDes As System.Windows.Forms.TextBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SrcLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents AppBnd As System.Windows.Forms.CheckBox
    Public WithEvents AppBrk As System.Windows.Forms.CheckBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents StoFrm As System.Windows.Forms.GroupBox
    Friend WithEvents StoLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents ExtFil As System.Windows.Forms.TextBox
    Public WithEvents ExtSel As System.Windows.Forms.Button
    Public WithEvents StoExt As System.Windows.Forms.RadioButton
    Public WithEvents StoEmb As System.Windows.Forms.RadioButton
    Friend WithEvents EmbNam As System.Windows.Forms.ComboBox
    Public WithEvents LnkExt As System.Windows.Forms.CheckBox
End Class
