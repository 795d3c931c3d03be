<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjCursorTrack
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CrdGrd = New System.Windows.Forms.DataGridView()
        Me.ColSys = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColNor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColEas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColElv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CrdTbr = New System.Windows.Forms.ToolStrip()
        Me.CrdAdd = New System.Windows.Forms.ToolStripButton()
        Me.CrdDel = New System.Windows.Forms.ToolStripButton()
        Me.CrdInf = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.SysEna = New System.Windows.Forms.ToolStripButton()
        Me.CrdOpt = New System.Windows.Forms.ToolStripDropDownButton()
        Me.CrdCom = New System.Windows.Forms.ToolStripMenuItem()
        Me.CrdDms = New System.Windows.Forms.ToolStripMenuItem()
        Me.CrdElv = New System.Windows.Forms.ToolStripMenuItem()
        Me.CrdEch = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptOne = New System.Windows.Forms.ToolStripSeparator()
        Me.CrdDec = New System.Windows.Forms.ToolStripComboBox()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.CrdTbr.SuspendLayout()
        Me.SuspendLayout()
        '
        'CrdGrd
        '
        Me.CrdGrd.AllowUserToAddRows = False
        Me.CrdGrd.AllowUserToDeleteRows = False
        Me.CrdGrd.AllowUserToResizeRows = False
        Me.CrdGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.CrdGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CrdGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColSys, Me.ColNor, Me.ColEas, Me.ColElv})
        Me.CrdGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdGrd.Location = New System.Drawing.Point(0, 25)
        Me.CrdGrd.Name = "CrdGrd"
        Me.CrdGrd.RowHeadersVisible = False
        Me.CrdGrd.RowHeadersWidth = 26
        Me.CrdGrd.RowTemplate.Height = 18
        Me.CrdGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CrdGrd.Size = New System.Drawing.Size(311, 528)
        '
        'ColSys
        '
        Me.ColSys.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColSys.DefaultCellStyle = DataGridViewCellStyle1
        Me.ColSys.FillWeight = 10.0!
        Me.ColSys.HeaderText = "System"
        Me.ColSys.MinimumWidth = 50
        Me.ColSys.Name = "ColSys"
        Me.ColSys.ReadOnly = True
        Me.ColSys.Width = 66
        '
        'ColNor
        '
        Me.ColNor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColNor.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColNor.FillWeight = 35.0!
        Me.ColNor.HeaderText = "Northing"
        Me.ColNor.Name = "ColNor"
        Me.ColNor.ReadOnly = True
        Me.ColNor.Width = 72
        '
        'ColEas
        '
        Me.ColEas.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColEas.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColEas.FillWeight = 35.0!
        Me.ColEas.HeaderText = "Easting"
        Me.ColEas.Name = "ColEas"
        Me.ColEas.ReadOnly = True
        Me.ColEas.Width = 67
        '
        'ColElv
        '
        Me.ColElv.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColElv.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColElv.FillWeight = 20.0!
        Me.ColElv.HeaderText = "Elevation"
        Me.ColElv.Name = "ColElv"
        Me.ColElv.ReadOnly = True
        Me.ColElv.Visible = False
        '
        'CrdTbr
        '
        Me.CrdTbr.BackColor = System.Drawing.Color.Transparent
        Me.CrdTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CrdTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CrdAdd, Me.CrdDel, Me.CrdInf, Me.SepOne, Me.SysEna, Me.CrdOpt, Me.ShoHlp})
        Me.CrdTbr.Location = New System.Drawing.Point(0, 0)
        Me.CrdTbr.Name = "CrdTbr"
        Me.CrdTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.CrdTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CrdTbr.Size = New System.Drawing.Size(311, 25)
        '
        'CrdAdd
        '
        Me.CrdAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CrdAdd.Image = Global.TorneTix.My.Resources.Resources.PLUS_DK
        Me.CrdAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CrdAdd.Name = "CrdAdd"
        Me.CrdAdd.Size = New System.Drawing.Size(23, 22)
        Me.CrdAdd.Tag = "PLUS"
        Me.CrdAdd.Text = "Add System"
        '
        'CrdDel
        '
        Me.CrdDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CrdDel.Image = Global.TorneTix.My.Resources.Resources.MINUS_DK
        Me.CrdDel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CrdDel.Name = "CrdDel"
        Me.CrdDel.Size = New System.Drawing.Size(23, 22)
        Me.CrdDel.Tag = "MINUS"
        Me.CrdDel.Text = "Delete Selected System"
        '
        'CrdInf
        '
        Me.CrdInf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CrdInf.Image = Global.TorneTix.My.Resources.Resources.INFO_DK
        Me.CrdInf.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CrdInf.Name = "CrdInf"
        Me.CrdInf.Size = New System.Drawing.Size(23, 22)
        Me.CrdInf.Tag = "INFO"
        Me.CrdInf.Text = "System Information"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'SysEna
        '
        Me.SysEna.Checked = True
        Me.SysEna.CheckOnClick = True
        Me.SysEna.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SysEna.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SysEna.Image = Global.TorneTix.My.Resources.Resources.ACCEPT_DK
        Me.SysEna.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SysEna.Name = "SysEna"
        Me.SysEna.Size = New System.Drawing.Size(23, 22)
        Me.SysEna.Tag = "ACCEPT"
        Me.SysEna.Text = "Enabled"
        '
        'CrdOpt
        '
        Me.CrdOpt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CrdCom, Me.CrdDms, Me.CrdElv, Me.CrdEch, Me.OptOne, Me.CrdDec})
        Me.CrdOpt.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.CrdOpt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CrdOpt.Name = "CrdOpt"
        Me.CrdOpt.Size = New System.Drawing.Size(78, 22)
        Me.CrdOpt.Tag = "CHECK1"
        Me.CrdOpt.Text = "Options"
        '
        'CrdCom
        '
        Me.CrdCom.Checked = True
        Me.CrdCom.CheckOnClick = True
        Me.CrdCom.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CrdCom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.CrdCom.Name = "CrdCom"
        Me.CrdCom.Size = New System.Drawing.Size(162, 22)
        Me.CrdCom.Text = "Use Commas"
        '
        'CrdDms
        '
        Me.CrdDms.Checked = True
        Me.CrdDms.CheckOnClick = True
        Me.CrdDms.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CrdDms.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.CrdDms.Name = "CrdDms"
        Me.CrdDms.Size = New System.Drawing.Size(162, 22)
        Me.CrdDms.Text = "Use DMS Format"
        '
        'CrdElv
        '
        Me.CrdElv.CheckOnClick = True
        Me.CrdElv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.CrdElv.Name = "CrdElv"
        Me.CrdElv.Size = New System.Drawing.Size(162, 22)
        Me.CrdElv.Text = "Show Elevation"
        '
        'CrdEch
        '
        Me.CrdEch.CheckOnClick = True
        Me.CrdEch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.CrdEch.Name = "CrdEch"
        Me.CrdEch.Size = New System.Drawing.Size(162, 22)
        Me.CrdEch.Text = "Echo ID Results"
        '
        'OptOne
        '
        Me.OptOne.Name = "OptOne"
        Me.OptOne.Size = New System.Drawing.Size(159, 6)
        '
        'CrdDec
        '
        Me.CrdDec.AutoSize = False
        Me.CrdDec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CrdDec.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8"})
        Me.CrdDec.MaxDropDownItems = 10
        Me.CrdDec.Name = "CrdDec"
        Me.CrdDec.Size = New System.Drawing.Size(81, 23)
        Me.CrdDec.ToolTipText = "Decimal Places"
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
        Me.ShoHlp.Tag = "HELP"
        Me.ShoHlp.Text = "Show Help"
        '
        'PrjCursorTrack
        '
        Me.Controls.Add(Me.CrdGrd)
        Me.Controls.Add(Me.CrdTbr)
        Me.Name = "PrjCursorTrack"
        Me.Size = New System.Drawing.Size(311, 553)
        Me.CrdTbr.ResumeLayout(False)
        Me.CrdTbr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CrdTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents CrdAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents CrdDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents CrdGrd As System.Windows.Forms.DataGridView
    Friend WithEvents CrdInf As System.Windows.Forms.ToolStripButton
    Friend WithEvents CrdOpt As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents CrdCom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CrdElv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CrdDms As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CrdDec As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents CrdEch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SysEna As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColSys As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColNor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColEas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColElv As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
