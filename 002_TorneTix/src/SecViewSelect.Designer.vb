<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecViewSelect
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.SecTbr = New System.Windows.Forms.ToolStrip
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator
        Me.SecLst = New System.Windows.Forms.ToolStripComboBox
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.DesLbl = New System.Windows.Forms.Label
        Me.DesTxt = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ElvMin = New System.Windows.Forms.TextBox
        Me.ElvMax = New System.Windows.Forms.TextBox
        Me.OfsMin = New System.Windows.Forms.TextBox
        Me.OfsMax = New System.Windows.Forms.TextBox
        Me.LstUpd = New System.Windows.Forms.ToolStripButton
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton
        Me.BakFst = New System.Windows.Forms.ToolStripButton
        Me.BakOne = New System.Windows.Forms.ToolStripButton
        Me.ForOne = New System.Windows.Forms.ToolStripButton
        Me.ForLst = New System.Windows.Forms.ToolStripButton
        Me.SecTbr.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'SecTbr
        '
        Me.SecTbr.BackColor = System.Drawing.Color.Transparent
        Me.SecTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SecTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LstUpd, Me.ShoHlp, Me.SepOne, Me.BakFst, Me.BakOne, Me.SecLst, Me.ForOne, Me.ForLst})
        Me.SecTbr.Location = New System.Drawing.Point(0, 0)
        Me.SecTbr.Name = "SecTbr"
        Me.SecTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.SecTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.SecTbr.Size = New System.Drawing.Size(300, 25)
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'SecLst
        '
        Me.SecLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecLst.Name = "SecLst"
        Me.SecLst.Size = New System.Drawing.Size(150, 25)
        Me.SecLst.Sorted = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 4
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.DesLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.DesTxt, 1, 0)
        Me.FrmLyo.Controls.Add(Me.Label1, 0, 1)
        Me.FrmLyo.Controls.Add(Me.Label2, 0, 2)
        Me.FrmLyo.Controls.Add(Me.ElvMin, 1, 1)
        Me.FrmLyo.Controls.Add(Me.ElvMax, 2, 1)
        Me.FrmLyo.Controls.Add(Me.OfsMin, 1, 2)
        Me.FrmLyo.Controls.Add(Me.OfsMax, 2, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 25)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(300, 90)
        '
        'DesLbl
        '
        Me.DesLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DesLbl.AutoSize = True
        Me.DesLbl.Location = New System.Drawing.Point(3, 6)
        Me.DesLbl.Name = "DesLbl"
        Me.DesLbl.Size = New System.Drawing.Size(63, 13)
        Me.DesLbl.Text = "Description:"
        '
        'DesTxt
        '
        Me.DesTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FrmLyo.SetColumnSpan(Me.DesTxt, 2)
        Me.DesTxt.Location = New System.Drawing.Point(72, 3)
        Me.DesTxt.Name = "DesTxt"
        Me.DesTxt.ReadOnly = True
        Me.DesTxt.Size = New System.Drawing.Size(186, 20)
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.Text = "Elevation:"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.Text = "Offsets:"
        '
        'ElvMin
        '
        Me.ElvMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElvMin.Location = New System.Drawing.Point(72, 29)
        Me.ElvMin.Name = "ElvMin"
        Me.ElvMin.ReadOnly = True
        Me.ElvMin.Size = New System.Drawing.Size(90, 20)
        Me.ElvMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ElvMax
        '
        Me.ElvMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElvMax.Location = New System.Drawing.Point(168, 29)
        Me.ElvMax.Name = "ElvMax"
        Me.ElvMax.ReadOnly = True
        Me.ElvMax.Size = New System.Drawing.Size(90, 20)
        Me.ElvMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OfsMin
        '
        Me.OfsMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OfsMin.Location = New System.Drawing.Point(72, 55)
        Me.OfsMin.Name = "OfsMin"
        Me.OfsMin.ReadOnly = True
        Me.OfsMin.Size = New System.Drawing.Size(90, 20)
        Me.OfsMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OfsMax
        '
        Me.OfsMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OfsMax.Location = New System.Drawing.Point(168, 55)
        Me.OfsMax.Name = "OfsMax"
        Me.OfsMax.ReadOnly = True
        Me.OfsMax.Size = New System.Drawing.Size(90, 20)
        Me.OfsMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LstUpd
        '
        Me.LstUpd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LstUpd.Image = My.Resources.Resources.REFRESH_DK
        Me.LstUpd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.LstUpd.Name = "LstUpd"
        Me.LstUpd.Size = New System.Drawing.Size(23, 22)
        Me.LstUpd.Tag = "REFRESH"
        Me.LstUpd.Text = "Refresh List"
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
        Me.ShoHlp.Tag = "HELP"
        Me.ShoHlp.Text = "Show Help"
        '
        'BakFst
        '
        Me.BakFst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BakFst.Image = My.Resources.Resources.FIRST_DK
        Me.BakFst.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.BakFst.Name = "BakFst"
        Me.BakFst.Size = New System.Drawing.Size(23, 22)
        Me.BakFst.Tag = "FIRST"
        Me.BakFst.Text = "Show First"
        '
        'BakOne
        '
        Me.BakOne.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BakOne.Image = My.Resources.Resources.PREV_DK
        Me.BakOne.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.BakOne.Name = "BakOne"
        Me.BakOne.Size = New System.Drawing.Size(23, 22)
        Me.BakOne.Tag = "PREV"
        Me.BakOne.Text = "Show Previous"
        '
        'ForOne
        '
        Me.ForOne.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ForOne.Image = My.Resources.Resources.NEXT_DK
        Me.ForOne.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ForOne.Name = "ForOne"
        Me.ForOne.Size = New System.Drawing.Size(23, 22)
        Me.ForOne.Tag = "NEXT"
        Me.ForOne.Text = "Show Next"
        '
        'ForLst
        '
        Me.ForLst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ForLst.Image = My.Resources.Resources.LAST_DK
        Me.ForLst.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ForLst.Name = "ForLst"
        Me.ForLst.Size = New System.Drawing.Size(23, 22)
        Me.ForLst.Tag = "LAST"
        Me.ForLst.Text = "Show Last"
        '
        'SecViewSelect
        '
        Me.AutoSize = True
        Me.Controls.Add(Me.FrmLyo)
        Me.Controls.Add(Me.SecTbr)
        Me.Name = "SecViewSelect"
        Me.Size = New System.Drawing.Size(300, 115)
        Me.SecTbr.ResumeLayout(False)
        Me.SecTbr.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SecTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents LstUpd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents SecLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BakFst As System.Windows.Forms.ToolStripButton
    Friend WithEvents BakOne As System.Windows.Forms.ToolStripButton
    Friend WithEvents ForOne As System.Windows.Forms.ToolStripButton
    Friend WithEvents ForLst As System.Windows.Forms.ToolStripButton
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DesLbl As System.Windows.Forms.Label
    Friend WithEvents DesTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ElvMin As System.Windows.Forms.TextBox
    Friend WithEvents ElvMax As System.Windows.Forms.TextBox
    Friend WithEvents OfsMin As System.Windows.Forms.TextBox
    Friend WithEvents OfsMax As System.Windows.Forms.TextBox

End Class
