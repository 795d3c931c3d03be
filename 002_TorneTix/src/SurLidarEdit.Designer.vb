<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurLidarEdit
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
    Me.components = New System.ComponentModel.Container()
    Me.TopBar = New System.Windows.Forms.ToolStrip()
    Me.TbrOpn = New System.Windows.Forms.ToolStripButton()
    Me.TbrSav = New System.Windows.Forms.ToolStripButton()
    Me.TbrInf = New System.Windows.Forms.ToolStripButton()
    Me.TbrHlp = New System.Windows.Forms.ToolStripButton()
    Me.StaStr = New System.Windows.Forms.StatusStrip()
    Me.StaLbl = New System.Windows.Forms.ToolStripStatusLabel()
    Me.DrwBar = New System.Windows.Forms.ToolStrip()
    Me.TbrNew = New System.Windows.Forms.ToolStripButton()
    Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
    Me.TbrRec = New System.Windows.Forms.ToolStripButton()
    Me.TbrCir = New System.Windows.Forms.ToolStripButton()
    Me.PltLbl = New System.Windows.Forms.ToolStripLabel()
    Me.PntMax = New System.Windows.Forms.ToolStripTextBox()
    Me.CbcFrm = New System.Windows.Forms.GroupBox()
    Me.CbcLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.PrcLbl = New System.Windows.Forms.Label()
    Me.CbcLb1 = New System.Windows.Forms.Label()
    Me.CbcRgb = New System.Windows.Forms.TextBox()
    Me.PrcCls = New System.Windows.Forms.ComboBox()
    Me.CbcLb2 = New System.Windows.Forms.Label()
    Me.CbcTol = New System.Windows.Forms.TextBox()
    Me.CbcPik = New System.Windows.Forms.Button()
    Me.PrcBtn = New System.Windows.Forms.Button()
    Me.CbeLb1 = New System.Windows.Forms.Label()
    Me.CbeLb2 = New System.Windows.Forms.Label()
    Me.CbeMin = New System.Windows.Forms.TextBox()
    Me.CbeMax = New System.Windows.Forms.TextBox()
    Me.ClsCol = New System.Windows.Forms.RadioButton()
    Me.ClsElv = New System.Windows.Forms.RadioButton()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.HisFrm = New System.Windows.Forms.GroupBox()
    Me.HisGrd = New System.Windows.Forms.DataGridView()
    Me.ProCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ValOne = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.SecCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.AssCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.HisBar = New System.Windows.Forms.ToolStrip()
    Me.HisLod = New System.Windows.Forms.ToolStripButton()
    Me.HisSav = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.HisCpy = New System.Windows.Forms.ToolStripButton()
    Me.HisPst = New System.Windows.Forms.ToolStripButton()
    Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
    Me.HisPrt = New System.Windows.Forms.ToolStripButton()
    Me.HisTbl = New System.Windows.Forms.ToolStripButton()
    Me.HisExl = New System.Windows.Forms.ToolStripButton()
    Me.HisWrd = New System.Windows.Forms.ToolStripButton()
    Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
    Me.TopBar.SuspendLayout()
    Me.StaStr.SuspendLayout()
    Me.DrwBar.SuspendLayout()
    Me.CbcFrm.SuspendLayout()
    Me.CbcLyo.SuspendLayout()
    Me.FrmLyo.SuspendLayout()
    Me.HisFrm.SuspendLayout()
    Me.HisBar.SuspendLayout()
    Me.SuspendLayout()
    '
    'TopBar
    '
    Me.TopBar.BackColor = System.Drawing.Color.Transparent
    Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrOpn, Me.TbrSav, Me.TbrInf, Me.TbrHlp})
    Me.TopBar.Location = New System.Drawing.Point(0, 0)
    Me.TopBar.Name = "TopBar"
    Me.TopBar.Padding = New System.Windows.Forms.Padding(0)
    Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.TopBar.Size = New System.Drawing.Size(238, 25)
    '
    'TbrOpn
    '
    Me.TbrOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrOpn.Image = My.Resources.Resources.OPEN_DK
    Me.TbrOpn.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.TbrOpn.Name = "TbrOpn"
    Me.TbrOpn.Size = New System.Drawing.Size(23, 22)
    Me.TbrOpn.Tag = "OPEN"
    Me.TbrOpn.Text = "Load File into Memory"
    '
    'TbrSav
    '
    Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrSav.Image = My.Resources.Resources.SAVE_DK
    Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.TbrSav.Name = "TbrSav"
    Me.TbrSav.Size = New System.Drawing.Size(23, 22)
    Me.TbrSav.Tag = "SAVE"
    Me.TbrSav.Text = "Save Memory to File"
    '
    'TbrInf
    '
    Me.TbrInf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrInf.Image = My.Resources.Resources.INFO_DK
    Me.TbrInf.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.TbrInf.Name = "TbrInf"
    Me.TbrInf.Size = New System.Drawing.Size(23, 22)
    Me.TbrInf.Tag = "INFO"
    Me.TbrInf.Text = "Memory Information"
    '
    'TbrHlp
    '
    Me.TbrHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
    Me.TbrHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrHlp.Image = My.Resources.Resources.HELP_DK
    Me.TbrHlp.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.TbrHlp.Name = "TbrHlp"
    Me.TbrHlp.Size = New System.Drawing.Size(23, 22)
    Me.TbrHlp.Tag = "HELP"
    Me.TbrHlp.Text = "Show Help"
    '
    'StaStr
    '
    Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLbl})
    Me.StaStr.Location = New System.Drawing.Point(0, 310)
    Me.StaStr.Name = "StaStr"
    Me.StaStr.Size = New System.Drawing.Size(238, 22)
    '
    'StaLbl
    '
    Me.StaLbl.Name = "StaLbl"
    Me.StaLbl.Size = New System.Drawing.Size(93, 17)
    Me.StaLbl.Text = "(0) Points Active"
    '
    'DrwBar
    '
    Me.DrwBar.BackColor = System.Drawing.Color.Transparent
    Me.DrwBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.DrwBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrNew, Me.SepOne, Me.TbrRec, Me.TbrCir, Me.PltLbl, Me.PntMax})
    Me.DrwBar.Location = New System.Drawing.Point(0, 25)
    Me.DrwBar.Name = "DrwBar"
    Me.DrwBar.Padding = New System.Windows.Forms.Padding(0)
    Me.DrwBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.DrwBar.Size = New System.Drawing.Size(238, 25)
    '
    'TbrNew
    '
    Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrNew.Image = My.Resources.Resources.NEW_DK
    Me.TbrNew.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.TbrNew.Name = "TbrNew"
    Me.TbrNew.Size = New System.Drawing.Size(23, 22)
    Me.TbrNew.Tag = "NEW"
    Me.TbrNew.Text = "Clear Plotted Points"
    '
    'SepOne
    '
    Me.SepOne.Name = "SepOne"
    Me.SepOne.Size = New System.Drawing.Size(6, 25)
    '
    'TbrRec
    '
    Me.TbrRec.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrRec.Image = My.Resources.Resources.RECTANG_DK
    Me.TbrRec.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.TbrRec.Name = "TbrRec"
    Me.TbrRec.Size = New System.Drawing.Size(23, 22)
    Me.TbrRec.Tag = "RECTANG"
    Me.TbrRec.Text = "Insert Rectangular"
    '
    'TbrCir
    '
    Me.TbrCir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrCir.Image = My.Resources.Resources.CIRCLE_DK
    Me.TbrCir.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.TbrCir.Name = "TbrCir"
    Me.TbrCir.Size = New System.Drawing.Size(23, 22)
    Me.TbrCir.Tag = "CIRCLE"
    Me.TbrCir.Text = "Insert Radial"
    '
    'PltLbl
    '
    Me.PltLbl.Name = "PltLbl"
    Me.PltLbl.Size = New System.Drawing.Size(33, 22)
    Me.PltLbl.Text = "Max:"
    '
    'PntMax
    '
    Me.PntMax.Name = "PntMax"
    Me.PntMax.Size = New System.Drawing.Size(60, 25)
    Me.PntMax.ToolTipText = "Maximum Plot Limit"
    '
    'CbcFrm
    '
    Me.CbcFrm.AutoSize = True
    Me.CbcFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.CbcFrm.Controls.Add(Me.CbcLyo)
    Me.CbcFrm.Dock = System.Windows.Forms.DockStyle.Fill
    Me.CbcFrm.Location = New System.Drawing.Point(3, 3)
    Me.CbcFrm.Name = "CbcFrm"
    Me.CbcFrm.Size = New System.Drawing.Size(232, 172)
    Me.CbcFrm.Text = "Set Classification"
    '
    'CbcLyo
    '
    Me.CbcLyo.AutoSize = True
    Me.CbcLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.CbcLyo.ColumnCount = 5
    Me.CbcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
    Me.CbcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.CbcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
    Me.CbcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.CbcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
    Me.CbcLyo.Controls.Add(Me.PrcLbl, 0, 5)
    Me.CbcLyo.Controls.Add(Me.CbcLb1, 0, 1)
    Me.CbcLyo.Controls.Add(Me.CbcRgb, 1, 1)
    Me.CbcLyo.Controls.Add(Me.PrcCls, 1, 5)
    Me.CbcLyo.Controls.Add(Me.CbcLb2, 2, 1)
    Me.CbcLyo.Controls.Add(Me.CbcTol, 3, 1)
    Me.CbcLyo.Controls.Add(Me.CbcPik, 4, 1)
    Me.CbcLyo.Controls.Add(Me.PrcBtn, 4, 5)
    Me.CbcLyo.Controls.Add(Me.CbeLb1, 0, 3)
    Me.CbcLyo.Controls.Add(Me.CbeLb2, 2, 3)
    Me.CbcLyo.Controls.Add(Me.CbeMin, 1, 3)
    Me.CbcLyo.Controls.Add(Me.CbeMax, 3, 3)
    Me.CbcLyo.Controls.Add(Me.ClsCol, 0, 0)
    Me.CbcLyo.Controls.Add(Me.ClsElv, 0, 2)
    Me.CbcLyo.Controls.Add(Me.Label1, 0, 4)
    Me.CbcLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.CbcLyo.Location = New System.Drawing.Point(3, 16)
    Me.CbcLyo.Name = "CbcLyo"
    Me.CbcLyo.RowCount = 7
    Me.CbcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.CbcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.CbcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.CbcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.CbcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.CbcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.CbcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
    Me.CbcLyo.Size = New System.Drawing.Size(226, 153)
    '
    'PrcLbl
    '
    Me.PrcLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.PrcLbl.AutoSize = True
    Me.PrcLbl.Location = New System.Drawing.Point(10, 94)
    Me.PrcLbl.Margin = New System.Windows.Forms.Padding(1)
    Me.PrcLbl.Name = "PrcLbl"
    Me.PrcLbl.Size = New System.Drawing.Size(35, 13)
    Me.PrcLbl.Text = "Class:"
    Me.PrcLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'CbcLb1
    '
    Me.CbcLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.CbcLb1.AutoSize = True
    Me.CbcLb1.Location = New System.Drawing.Point(12, 24)
    Me.CbcLb1.Margin = New System.Windows.Forms.Padding(12, 1, 1, 1)
    Me.CbcLb1.Name = "CbcLb1"
    Me.CbcLb1.Size = New System.Drawing.Size(33, 13)
    Me.CbcLb1.Text = "RGB:"
    Me.CbcLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'CbcRgb
    '
    Me.CbcRgb.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
    Me.CbcRgb.Location = New System.Drawing.Point(47, 20)
    Me.CbcRgb.Margin = New System.Windows.Forms.Padding(1)
    Me.CbcRgb.Name = "CbcRgb"
    Me.CbcRgb.Size = New System.Drawing.Size(59, 20)
    Me.CbcRgb.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'PrcCls
    '
    Me.PrcCls.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CbcLyo.SetColumnSpan(Me.PrcCls, 3)
    Me.PrcCls.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.PrcCls.FormattingEnabled = True
    Me.PrcCls.Location = New System.Drawing.Point(47, 90)
    Me.PrcCls.Margin = New System.Windows.Forms.Padding(1)
    Me.PrcCls.Name = "PrcCls"
    Me.PrcCls.Size = New System.Drawing.Size(155, 21)
    '
    'CbcLb2
    '
    Me.CbcLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.CbcLb2.AutoSize = True
    Me.CbcLb2.Location = New System.Drawing.Point(110, 24)
    Me.CbcLb2.Margin = New System.Windows.Forms.Padding(1)
    Me.CbcLb2.Name = "CbcLb2"
    Me.CbcLb2.Size = New System.Drawing.Size(31, 13)
    Me.CbcLb2.Text = "TOL:"
    Me.CbcLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'CbcTol
    '
    Me.CbcTol.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
    Me.CbcTol.Location = New System.Drawing.Point(143, 20)
    Me.CbcTol.Margin = New System.Windows.Forms.Padding(1)
    Me.CbcTol.Name = "CbcTol"
    Me.CbcTol.Size = New System.Drawing.Size(59, 20)
    Me.CbcTol.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'CbcPik
    '
    Me.CbcPik.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.CbcPik.Location = New System.Drawing.Point(205, 20)
    Me.CbcPik.Margin = New System.Windows.Forms.Padding(1)
    Me.CbcPik.Name = "CbcPik"
    Me.CbcPik.Size = New System.Drawing.Size(18, 21)
    Me.CbcPik.Text = "<"
    Me.TooTip.SetToolTip(Me.CbcPik, "Pick drawing point to set color")
    '
    'PrcBtn
    '
    Me.PrcBtn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.PrcBtn.Location = New System.Drawing.Point(204, 89)
    Me.PrcBtn.Margin = New System.Windows.Forms.Padding(1)
    Me.PrcBtn.Name = "PrcBtn"
    Me.PrcBtn.Size = New System.Drawing.Size(21, 23)
    Me.PrcBtn.Tag = ""
    Me.PrcBtn.Text = "P"
    Me.TooTip.SetToolTip(Me.PrcBtn, "Process all matching records in memory")
    '
    'CbeLb1
    '
    Me.CbeLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.CbeLb1.AutoSize = True
    Me.CbeLb1.Location = New System.Drawing.Point(15, 65)
    Me.CbeLb1.Margin = New System.Windows.Forms.Padding(12, 1, 1, 1)
    Me.CbeLb1.Name = "CbeLb1"
    Me.CbeLb1.Size = New System.Drawing.Size(30, 13)
    Me.CbeLb1.Text = "MIN:"
    Me.CbeLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'CbeLb2
    '
    Me.CbeLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.CbeLb2.AutoSize = True
    Me.CbeLb2.Location = New System.Drawing.Point(108, 65)
    Me.CbeLb2.Margin = New System.Windows.Forms.Padding(1)
    Me.CbeLb2.Name = "CbeLb2"
    Me.CbeLb2.Size = New System.Drawing.Size(33, 13)
    Me.CbeLb2.Text = "MAX:"
    Me.CbeLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'CbeMin
    '
    Me.CbeMin.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
    Me.CbeMin.Location = New System.Drawing.Point(47, 62)
    Me.CbeMin.Margin = New System.Windows.Forms.Padding(1)
    Me.CbeMin.Name = "CbeMin"
    Me.CbeMin.Size = New System.Drawing.Size(59, 20)
    Me.CbeMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'CbeMax
    '
    Me.CbeMax.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
    Me.CbeMax.Location = New System.Drawing.Point(143, 62)
    Me.CbeMax.Margin = New System.Windows.Forms.Padding(1)
    Me.CbeMax.Name = "CbeMax"
    Me.CbeMax.Size = New System.Drawing.Size(59, 20)
    Me.CbeMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'ClsCol
    '
    Me.ClsCol.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.ClsCol.AutoSize = True
    Me.CbcLyo.SetColumnSpan(Me.ClsCol, 5)
    Me.ClsCol.Location = New System.Drawing.Point(0, 1)
    Me.ClsCol.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
    Me.ClsCol.Name = "ClsCol"
    Me.ClsCol.Size = New System.Drawing.Size(64, 17)
    Me.ClsCol.Text = "By Color"
    '
    'ClsElv
    '
    Me.ClsElv.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.ClsElv.AutoSize = True
    Me.CbcLyo.SetColumnSpan(Me.ClsElv, 5)
    Me.ClsElv.Location = New System.Drawing.Point(0, 43)
    Me.ClsElv.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
    Me.ClsElv.Name = "ClsElv"
    Me.ClsElv.Size = New System.Drawing.Size(84, 17)
    Me.ClsElv.Text = "By Elevation"
    '
    'Label1
    '
    Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.CbcLyo.SetColumnSpan(Me.Label1, 5)
    Me.Label1.Location = New System.Drawing.Point(3, 83)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(220, 5)
    '
    'FrmLyo
    '
    Me.FrmLyo.AutoSize = True
    Me.FrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.FrmLyo.ColumnCount = 1
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.Controls.Add(Me.HisFrm, 0, 2)
    Me.FrmLyo.Controls.Add(Me.CbcFrm, 0, 0)
    Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FrmLyo.Location = New System.Drawing.Point(0, 50)
    Me.FrmLyo.Name = "FrmLyo"
    Me.FrmLyo.RowCount = 3
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.Size = New System.Drawing.Size(238, 260)
    '
    'HisFrm
    '
    Me.HisFrm.AutoSize = True
    Me.HisFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.HisFrm.Controls.Add(Me.HisGrd)
    Me.HisFrm.Controls.Add(Me.HisBar)
    Me.HisFrm.Dock = System.Windows.Forms.DockStyle.Fill
    Me.HisFrm.Location = New System.Drawing.Point(3, 181)
    Me.HisFrm.Name = "HisFrm"
    Me.HisFrm.Size = New System.Drawing.Size(232, 76)
    Me.HisFrm.Text = "Set History"
    '
    'HisGrd
    '
    Me.HisGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.HisGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ProCol, Me.ValOne, Me.SecCol, Me.AssCol})
    Me.HisGrd.Dock = System.Windows.Forms.DockStyle.Fill
    Me.HisGrd.Location = New System.Drawing.Point(3, 42)
    Me.HisGrd.Name = "HisGrd"
    Me.HisGrd.RowHeadersWidth = 26
    Me.HisGrd.Size = New System.Drawing.Size(226, 31)
    '
    'ProCol
    '
    Me.ProCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.ProCol.HeaderText = "MTH"
    Me.ProCol.Name = "ProCol"
    Me.ProCol.Width = 56
    '
    'ValOne
    '
    Me.ValOne.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.ValOne.HeaderText = "P1"
    Me.ValOne.Name = "ValOne"
    Me.ValOne.Width = 45
    '
    'SecCol
    '
    Me.SecCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.SecCol.HeaderText = "P2"
    Me.SecCol.Name = "SecCol"
    Me.SecCol.Width = 45
    '
    'AssCol
    '
    Me.AssCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.AssCol.HeaderText = "CLS"
    Me.AssCol.Name = "AssCol"
    Me.AssCol.Width = 52
    '
    'HisBar
    '
    Me.HisBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.HisBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HisLod, Me.HisSav, Me.ToolStripSeparator1, Me.HisCpy, Me.HisPst, Me.SepThr, Me.HisPrt, Me.HisTbl, Me.HisExl, Me.HisWrd})
    Me.HisBar.Location = New System.Drawing.Point(3, 16)
    Me.HisBar.Name = "HisBar"
    Me.HisBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
    Me.HisBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.HisBar.Size = New System.Drawing.Size(226, 26)
    '
    'HisLod
    '
    Me.HisLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.HisLod.Image = My.Resources.Resources.OPEN_DK
    Me.HisLod.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.HisLod.Margin = New System.Windows.Forms.Padding(3, 1, 0, 2)
    Me.HisLod.Name = "HisLod"
    Me.HisLod.Size = New System.Drawing.Size(23, 20)
    Me.HisLod.Tag = "OPEN"
    Me.HisLod.Text = "Open File"
    '
    'HisSav
    '
    Me.HisSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.HisSav.Image = My.Resources.Resources.SAVE_DK
    Me.HisSav.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.HisSav.Name = "HisSav"
    Me.HisSav.Size = New System.Drawing.Size(23, 20)
    Me.HisSav.Tag = "SAVE"
    Me.HisSav.Text = "Save File"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 23)
    '
    'HisCpy
    '
    Me.HisCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.HisCpy.Image = My.Resources.Resources.COPY_DK
    Me.HisCpy.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.HisCpy.Name = "HisCpy"
    Me.HisCpy.Size = New System.Drawing.Size(23, 20)
    Me.HisCpy.Tag = "COPY"
    Me.HisCpy.Text = "Copy"
    '
    'HisPst
    '
    Me.HisPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.HisPst.Image = My.Resources.Resources.PASTE_DK
    Me.HisPst.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.HisPst.Name = "HisPst"
    Me.HisPst.Size = New System.Drawing.Size(23, 20)
    Me.HisPst.Tag = "PASTE"
    Me.HisPst.Text = "Paste from Clipboard"
    '
    'SepThr
    '
    Me.SepThr.Name = "SepThr"
    Me.SepThr.Size = New System.Drawing.Size(6, 23)
    '
    'HisPrt
    '
    Me.HisPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.HisPrt.Image = My.Resources.Resources.PRINT_DK
    Me.HisPrt.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.HisPrt.Name = "HisPrt"
    Me.HisPrt.Size = New System.Drawing.Size(23, 20)
    Me.HisPrt.Tag = "PRINT"
    Me.HisPrt.Text = "Display in Browser"
    '
    'HisTbl
    '
    Me.HisTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.HisTbl.Image = My.Resources.Resources.CAD_DK
    Me.HisTbl.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.HisTbl.Name = "HisTbl"
    Me.HisTbl.Size = New System.Drawing.Size(23, 20)
    Me.HisTbl.Tag = "CAD"
    Me.HisTbl.Text = "Send to CAD Table"
    '
    'HisExl
    '
    Me.HisExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.HisExl.Image = My.Resources.Resources.EXCEL_DK
    Me.HisExl.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.HisExl.Name = "HisExl"
    Me.HisExl.Size = New System.Drawing.Size(23, 20)
    Me.HisExl.Tag = "EXCEL"
    Me.HisExl.Text = "Export to Excel"
    '
    'HisWrd
    '
    Me.HisWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.HisWrd.Image = My.Resources.Resources.WORD_DK
    Me.HisWrd.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.HisWrd.Name = "HisWrd"
    Me.HisWrd.Size = New System.Drawing.Size(23, 20)
    Me.HisWrd.Tag = "WORD"
    Me.HisWrd.Text = "Send to Word"
    '
    'SurLidarEdit
    '
    Me.Controls.Add(Me.FrmLyo)
    Me.Controls.Add(Me.DrwBar)
    Me.Controls.Add(Me.StaStr)
    Me.Controls.Add(Me.TopBar)
    Me.Name = "SurLidarEdit"
    Me.Size = New System.Drawing.Size(238, 332)
    Me.TopBar.ResumeLayout(False)
    Me.TopBar.PerformLayout()
    Me.StaStr.ResumeLayout(False)
    Me.StaStr.PerformLayout()
    Me.DrwBar.ResumeLayout(False)
    Me.DrwBar.PerformLayout()
    Me.CbcFrm.ResumeLayout(False)
    Me.CbcFrm.PerformLayout()
    Me.CbcLyo.ResumeLayout(False)
    Me.CbcLyo.PerformLayout()
    Me.FrmLyo.ResumeLayout(False)
    Me.FrmLyo.PerformLayout()
    Me.HisFrm.ResumeLayout(False)
    Me.HisFrm.PerformLayout()
    Me.HisBar.ResumeLayout(False)
    Me.HisBar.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
  Friend WithEvents TbrOpn As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrInf As System.Windows.Forms.ToolStripButton
  Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
  Friend WithEvents StaLbl As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents DrwBar As System.Windows.Forms.ToolStrip
  Friend WithEvents TbrNew As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrRec As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrCir As System.Windows.Forms.ToolStripButton
  Friend WithEvents PltLbl As System.Windows.Forms.ToolStripLabel
  Friend WithEvents PntMax As System.Windows.Forms.ToolStripTextBox
  Friend WithEvents TbrHlp As System.Windows.Forms.ToolStripButton
  Friend WithEvents CbcFrm As System.Windows.Forms.GroupBox
  Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents CbcLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents CbcLb1 As System.Windows.Forms.Label
  Friend WithEvents CbcRgb As System.Windows.Forms.TextBox
  Friend WithEvents CbcLb2 As System.Windows.Forms.Label
  Friend WithEvents CbcPik As System.Windows.Forms.Button
  Friend WithEvents CbcTol As System.Windows.Forms.TextBox
  Friend WithEvents PrcBtn As System.Windows.Forms.Button
  Friend WithEvents PrcLbl As System.Windows.Forms.Label
  Friend WithEvents TooTip As System.Windows.Forms.ToolTip
  Friend WithEvents PrcCls As System.Windows.Forms.ComboBox
  Friend WithEvents ClsCol As System.Windows.Forms.RadioButton
  Friend WithEvents HisGrd As System.Windows.Forms.DataGridView
  Friend WithEvents ClsElv As System.Windows.Forms.RadioButton
  Friend WithEvents CbeLb1 As System.Windows.Forms.Label
  Friend WithEvents CbeLb2 As System.Windows.Forms.Label
  Friend WithEvents CbeMin As System.Windows.Forms.TextBox
  Friend WithEvents CbeMax As System.Windows.Forms.TextBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents HisFrm As System.Windows.Forms.GroupBox
  Friend WithEvents HisBar As System.Windows.Forms.ToolStrip
  Friend WithEvents HisLod As System.Windows.Forms.ToolStripButton
  Friend WithEvents HisSav As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents HisCpy As System.Windows.Forms.ToolStripButton
  Friend WithEvents HisPst As System.Windows.Forms.ToolStripButton
  Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents HisPrt As System.Windows.Forms.ToolStripButton
  Friend WithEvents HisExl As System.Windows.Forms.ToolStripButton
  Friend WithEvents HisWrd As System.Windows.Forms.ToolStripButton
  Friend WithEvents HisTbl As System.Windows.Forms.ToolStripButton
  Friend WithEvents ProCol As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents ValOne As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents SecCol As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents AssCol As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
