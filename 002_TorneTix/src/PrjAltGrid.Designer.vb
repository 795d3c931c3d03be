<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjAltGrid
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
        Me.TopBar = New System.Windows.Forms.ToolStrip
        Me.TbrNew = New System.Windows.Forms.ToolStripButton
        Me.TbrOpn = New System.Windows.Forms.ToolStripButton
        Me.TbrSav = New System.Windows.Forms.ToolStripButton
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton
        Me.PrpGrd = New System.Windows.Forms.PropertyGrid
        Me.OthFrm = New System.Windows.Forms.GroupBox
        Me.SysFrm = New System.Windows.Forms.GroupBox
        Me.SysLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Label1 = New System.Windows.Forms.Label
        Me.SysDes = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.NamLbl = New System.Windows.Forms.Label
        Me.SysNam = New System.Windows.Forms.TextBox
        Me.SysSel = New System.Windows.Forms.Button
        Me.SysUni = New System.Windows.Forms.Label
        Me.IntVal = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.SysTyp = New System.Windows.Forms.Label
        Me.CrdFrm = New System.Windows.Forms.GroupBox
        Me.CrdLyo = New System.Windows.Forms.TableLayoutPanel
        Me.CrdPik = New System.Windows.Forms.Button
        Me.LowEas = New System.Windows.Forms.NumericUpDown
        Me.HghNor = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.HghEas = New System.Windows.Forms.NumericUpDown
        Me.LowNor = New System.Windows.Forms.NumericUpDown
        Me.LabTop = New System.Windows.Forms.Label
        Me.LabLft = New System.Windows.Forms.Label
        Me.LabRgt = New System.Windows.Forms.Label
        Me.LabBot = New System.Windows.Forms.Label
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.TopBar.SuspendLayout()
        Me.OthFrm.SuspendLayout()
        Me.SysFrm.SuspendLayout()
        Me.SysLyo.SuspendLayout()
        Me.CrdFrm.SuspendLayout()
        Me.CrdLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopBar
        '
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrNew, Me.TbrOpn, Me.TbrSav, Me.ShoHlp})
        Me.TopBar.Location = New System.Drawing.Point(0, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(329, 25)
        '
        'TbrNew
        '
        Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.TbrNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrNew.Name = "TbrNew"
        Me.TbrNew.Size = New System.Drawing.Size(23, 22)
        Me.TbrNew.Tag = "NEW"
        Me.TbrNew.Text = "Clear Content"
        '
        'TbrOpn
        '
        Me.TbrOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrOpn.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.TbrOpn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrOpn.Name = "TbrOpn"
        Me.TbrOpn.Size = New System.Drawing.Size(23, 22)
        Me.TbrOpn.Tag = "OPEN"
        Me.TbrOpn.Text = "Open Existing"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 22)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save && Draw"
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
        Me.ShoHlp.Text = "Help"
        '
        'PrpGrd
        '
        Me.PrpGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpGrd.LineColor = System.Drawing.SystemColors.ControlDark
        Me.PrpGrd.Location = New System.Drawing.Point(3, 16)
        Me.PrpGrd.Name = "PrpGrd"
        Me.PrpGrd.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.PrpGrd.Size = New System.Drawing.Size(317, 190)
        Me.PrpGrd.ToolbarVisible = False
        '
        'OthFrm
        '
        Me.OthFrm.AutoSize = True
        Me.OthFrm.Controls.Add(Me.PrpGrd)
        Me.OthFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OthFrm.Location = New System.Drawing.Point(3, 288)
        Me.OthFrm.Name = "OthFrm"
        Me.OthFrm.Size = New System.Drawing.Size(323, 209)
        Me.OthFrm.Text = "Other Parameters"
        '
        'SysFrm
        '
        Me.SysFrm.Controls.Add(Me.SysLyo)
        Me.SysFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysFrm.Location = New System.Drawing.Point(3, 3)
        Me.SysFrm.Name = "SysFrm"
        Me.SysFrm.Size = New System.Drawing.Size(323, 150)
        Me.SysFrm.Text = "System Selection"
        '
        'SysLyo
        '
        Me.SysLyo.AutoSize = True
        Me.SysLyo.ColumnCount = 4
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.SysLyo.Controls.Add(Me.Label1, 0, 3)
        Me.SysLyo.Controls.Add(Me.SysDes, 1, 1)
        Me.SysLyo.Controls.Add(Me.Label8, 0, 1)
        Me.SysLyo.Controls.Add(Me.NamLbl, 0, 0)
        Me.SysLyo.Controls.Add(Me.SysNam, 1, 0)
        Me.SysLyo.Controls.Add(Me.SysSel, 3, 0)
        Me.SysLyo.Controls.Add(Me.SysUni, 2, 3)
        Me.SysLyo.Controls.Add(Me.IntVal, 1, 3)
        Me.SysLyo.Controls.Add(Me.Label9, 0, 2)
        Me.SysLyo.Controls.Add(Me.SysTyp, 1, 2)
        Me.SysLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysLyo.Location = New System.Drawing.Point(3, 16)
        Me.SysLyo.Name = "SysLyo"
        Me.SysLyo.RowCount = 4
        Me.SysLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.SysLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SysLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.SysLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.SysLyo.Size = New System.Drawing.Size(317, 131)
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 110)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 5, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.Text = "Interval:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SysDes
        '
        Me.SysDes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SysDes.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SysLyo.SetColumnSpan(Me.SysDes, 2)
        Me.SysDes.Location = New System.Drawing.Point(69, 29)
        Me.SysDes.Margin = New System.Windows.Forms.Padding(3)
        Me.SysDes.Name = "SysDes"
        Me.SysDes.Size = New System.Drawing.Size(27, 40)
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 31)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3, 5, 0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.Text = "Description:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'NamLbl
        '
        Me.NamLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NamLbl.AutoSize = True
        Me.NamLbl.Location = New System.Drawing.Point(22, 6)
        Me.NamLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.NamLbl.Name = "NamLbl"
        Me.NamLbl.Size = New System.Drawing.Size(44, 13)
        Me.NamLbl.Text = "System:"
        Me.NamLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SysNam
        '
        Me.SysNam.AcceptsReturn = True
        Me.SysNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SysNam.BackColor = System.Drawing.SystemColors.Window
        Me.SysLyo.SetColumnSpan(Me.SysNam, 2)
        Me.SysNam.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SysNam.Location = New System.Drawing.Point(69, 3)
        Me.SysNam.MaxLength = 0
        Me.SysNam.Name = "SysNam"
        Me.SysNam.Size = New System.Drawing.Size(27, 20)
        '
        'SysSel
        '
        Me.SysSel.Location = New System.Drawing.Point(290, 3)
        Me.SysSel.Name = "SysSel"
        Me.SysSel.Size = New System.Drawing.Size(24, 20)
        Me.SysSel.Text = "..."
        '
        'SysUni
        '
        Me.SysUni.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SysUni.AutoSize = True
        Me.SysUni.Location = New System.Drawing.Point(255, 108)
        Me.SysUni.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.SysUni.Name = "SysUni"
        Me.SysUni.Size = New System.Drawing.Size(31, 13)
        Me.SysUni.Text = "Units"
        Me.SysUni.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'IntVal
        '
        Me.IntVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IntVal.FormattingEnabled = True
        Me.IntVal.Location = New System.Drawing.Point(69, 104)
        Me.IntVal.Name = "IntVal"
        Me.IntVal.Size = New System.Drawing.Size(182, 21)
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(32, 77)
        Me.Label9.Margin = New System.Windows.Forms.Padding(3, 5, 0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(34, 13)
        Me.Label9.Text = "Type:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SysTyp
        '
        Me.SysTyp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SysTyp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SysLyo.SetColumnSpan(Me.SysTyp, 2)
        Me.SysTyp.Location = New System.Drawing.Point(69, 75)
        Me.SysTyp.Margin = New System.Windows.Forms.Padding(3)
        Me.SysTyp.Name = "SysTyp"
        Me.SysTyp.Size = New System.Drawing.Size(27, 20)
        '
        'CrdFrm
        '
        Me.CrdFrm.Controls.Add(Me.CrdLyo)
        Me.CrdFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdFrm.Enabled = False
        Me.CrdFrm.Location = New System.Drawing.Point(3, 159)
        Me.CrdFrm.Name = "CrdFrm"
        Me.CrdFrm.Size = New System.Drawing.Size(323, 123)
        Me.CrdFrm.Text = "Coordinate Window"
        '
        'CrdLyo
        '
        Me.CrdLyo.AutoSize = True
        Me.CrdLyo.ColumnCount = 4
        Me.CrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.CrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.CrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.CrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.CrdLyo.Controls.Add(Me.CrdPik, 0, 1)
        Me.CrdLyo.Controls.Add(Me.LowEas, 1, 2)
        Me.CrdLyo.Controls.Add(Me.HghNor, 2, 1)
        Me.CrdLyo.Controls.Add(Me.Label3, 2, 2)
        Me.CrdLyo.Controls.Add(Me.HghEas, 3, 2)
        Me.CrdLyo.Controls.Add(Me.LowNor, 2, 3)
        Me.CrdLyo.Controls.Add(Me.LabTop, 2, 0)
        Me.CrdLyo.Controls.Add(Me.LabLft, 1, 1)
        Me.CrdLyo.Controls.Add(Me.LabRgt, 3, 1)
        Me.CrdLyo.Controls.Add(Me.LabBot, 2, 4)
        Me.CrdLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdLyo.Location = New System.Drawing.Point(3, 16)
        Me.CrdLyo.Name = "CrdLyo"
        Me.CrdLyo.RowCount = 5
        Me.CrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.CrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.CrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.CrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.CrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.CrdLyo.Size = New System.Drawing.Size(317, 104)
        '
        'CrdPik
        '
        Me.CrdPik.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CrdPik.ImageIndex = 0
        Me.CrdPik.Location = New System.Drawing.Point(3, 16)
        Me.CrdPik.Name = "CrdPik"
        Me.CrdPik.Padding = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.CrdLyo.SetRowSpan(Me.CrdPik, 3)
        Me.CrdPik.Size = New System.Drawing.Size(63, 72)
        Me.CrdPik.Text = " Pick"
        Me.CrdPik.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'LowEas
        '
        Me.LowEas.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LowEas.DecimalPlaces = 1
        Me.LowEas.Location = New System.Drawing.Point(72, 42)
        Me.LowEas.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.LowEas.Minimum = New Decimal(New Integer() {99999999, 0, 0, -2147483648})
        Me.LowEas.Name = "LowEas"
        Me.LowEas.Size = New System.Drawing.Size(76, 20)
        Me.LowEas.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'HghNor
        '
        Me.HghNor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HghNor.DecimalPlaces = 1
        Me.HghNor.Location = New System.Drawing.Point(154, 16)
        Me.HghNor.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.HghNor.Minimum = New Decimal(New Integer() {99999999, 0, 0, -2147483648})
        Me.HghNor.Name = "HghNor"
        Me.HghNor.Size = New System.Drawing.Size(76, 20)
        Me.HghNor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(152, 39)
        Me.Label3.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 26)
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'HghEas
        '
        Me.HghEas.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HghEas.DecimalPlaces = 1
        Me.HghEas.Location = New System.Drawing.Point(236, 42)
        Me.HghEas.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.HghEas.Minimum = New Decimal(New Integer() {99999999, 0, 0, -2147483648})
        Me.HghEas.Name = "HghEas"
        Me.HghEas.Size = New System.Drawing.Size(78, 20)
        Me.HghEas.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LowNor
        '
        Me.LowNor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LowNor.DecimalPlaces = 1
        Me.LowNor.Location = New System.Drawing.Point(154, 68)
        Me.LowNor.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.LowNor.Minimum = New Decimal(New Integer() {99999999, 0, 0, -2147483648})
        Me.LowNor.Name = "LowNor"
        Me.LowNor.Size = New System.Drawing.Size(76, 20)
        Me.LowNor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabTop
        '
        Me.LabTop.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LabTop.AutoSize = True
        Me.LabTop.Location = New System.Drawing.Point(184, 0)
        Me.LabTop.Margin = New System.Windows.Forms.Padding(0)
        Me.LabTop.Name = "LabTop"
        Me.LabTop.Size = New System.Drawing.Size(16, 13)
        Me.LabTop.Text = "..."
        Me.LabTop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabLft
        '
        Me.LabLft.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LabLft.AutoSize = True
        Me.LabLft.Location = New System.Drawing.Point(102, 26)
        Me.LabLft.Margin = New System.Windows.Forms.Padding(0)
        Me.LabLft.Name = "LabLft"
        Me.LabLft.Size = New System.Drawing.Size(16, 13)
        Me.LabLft.Text = "..."
        Me.LabLft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabRgt
        '
        Me.LabRgt.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LabRgt.AutoSize = True
        Me.LabRgt.Location = New System.Drawing.Point(267, 26)
        Me.LabRgt.Margin = New System.Windows.Forms.Padding(0)
        Me.LabRgt.Name = "LabRgt"
        Me.LabRgt.Size = New System.Drawing.Size(16, 13)
        Me.LabRgt.Text = "..."
        Me.LabRgt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabBot
        '
        Me.LabBot.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.LabBot.AutoSize = True
        Me.LabBot.Location = New System.Drawing.Point(184, 91)
        Me.LabBot.Margin = New System.Windows.Forms.Padding(0)
        Me.LabBot.Name = "LabBot"
        Me.LabBot.Size = New System.Drawing.Size(16, 13)
        Me.LabBot.Text = "..."
        Me.LabBot.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.CrdFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.OthFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SysFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 25)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(329, 500)
        '
        'PrjAltGrid
        '
        Me.ClientSize = New System.Drawing.Size(332, 528)
        Me.Controls.Add(Me.FrmLyo)
        Me.Controls.Add(Me.TopBar)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(340, 500)
        Me.Name = "PrjAltGrid"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alternate Grid Parameters"
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.OthFrm.ResumeLayout(False)
        Me.SysFrm.ResumeLayout(False)
        Me.SysFrm.PerformLayout()
        Me.SysLyo.ResumeLayout(False)
        Me.SysLyo.PerformLayout()
        Me.CrdFrm.ResumeLayout(False)
        Me.CrdFrm.PerformLayout()
        Me.CrdLyo.ResumeLayout(False)
        Me.CrdLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrpGrd As System.Windows.Forms.PropertyGrid
    Friend WithEvents OthFrm As System.Windows.Forms.GroupBox
    Friend WithEvents CrdFrm As System.Windows.Forms.GroupBox
    Friend WithEvents CrdLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CrdPik As System.Windows.Forms.Button
    Public WithEvents SysFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SysLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents SysDes As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents NamLbl As System.Windows.Forms.Label
    Public WithEvents SysNam As System.Windows.Forms.TextBox
    Public WithEvents SysSel As System.Windows.Forms.Button
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents SysTyp As System.Windows.Forms.Label
    Friend WithEvents SysUni As System.Windows.Forms.Label
    Friend WithEvents IntVal As System.Windows.Forms.ComboBox
    Friend WithEvents HghEas As System.Windows.Forms.NumericUpDown
    Friend WithEvents LowEas As System.Windows.Forms.NumericUpDown
    Friend WithEvents LowNor As System.Windows.Forms.NumericUpDown
    Friend WithEvents HghNor As System.Windows.Forms.NumericUpDown
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents LabTop As System.Windows.Forms.Label
    Public WithEvents LabLft As System.Windows.Forms.Label
    Public WithEvents LabRgt As System.Windows.Forms.Label
    Public WithEvents LabBot As System.Windows.Forms.Label
End Class
