<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PrjGnisQuery
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, so the managed components
            ' container must not be touched. InitializeComponent never assigns components, so here
            ' it stays Nothing and only the base dispose runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even when disposing the components
            ' throws.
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SysFrm = New System.Windows.Forms.GroupBox()
        Me.SysLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TarDes = New System.Windows.Forms.TextBox()
        Me.TarLbl = New System.Windows.Forms.Label()
        Me.TarCod = New System.Windows.Forms.TextBox()
        Me.QueFrm = New System.Windows.Forms.GroupBox()
        Me.QueLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Process = New System.Windows.Forms.Button()
        Me.CelNam = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.StaNam = New System.Windows.Forms.ComboBox()
        Me.FeaCls = New System.Windows.Forms.ListBox()
        Me.FeaNam = New System.Windows.Forms.TextBox()
        Me.CtyNam = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.ResGrd = New System.Windows.Forms.DataGridView()
        Me.ColTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColIdn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColNor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColEas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColElv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColSta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColCty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColCel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColTyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColLat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColLon = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResBar = New System.Windows.Forms.ToolStrip()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.RgtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TbrPlt = New System.Windows.Forms.ToolStripButton()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.SysFrm.SuspendLayout()
        Me.SysLyo.SuspendLayout()
        Me.QueFrm.SuspendLayout()
        Me.QueLyo.SuspendLayout()
        Me.ResFrm.SuspendLayout()
        Me.ResBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.RgtLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'SysFrm
        '
        Me.SysFrm.AutoSize = True
        Me.SysFrm.Controls.Add(Me.SysLyo)
        Me.SysFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysFrm.Location = New System.Drawing.Point(3, 3)
        Me.SysFrm.Name = "SysFrm"
        Me.SysFrm.Size = New System.Drawing.Size(576, 45)
        Me.SysFrm.Text = "System"
        '
        'SysLyo
        '
        Me.SysLyo.AutoSize = True
        Me.SysLyo.ColumnCount = 3
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SysLyo.Controls.Add(Me.TarDes, 2, 0)
        Me.SysLyo.Controls.Add(Me.TarLbl, 0, 0)
        Me.SysLyo.Controls.Add(Me.TarCod, 1, 0)
        Me.SysLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysLyo.Location = New System.Drawing.Point(3, 16)
        Me.SysLyo.Name = "SysLyo"
        Me.SysLyo.RowCount = 1
        Me.SysLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SysLyo.Size = New System.Drawing.Size(570, 26)
        '
        'TarDes
        '
        Me.TarDes.AcceptsReturn = True
        Me.TarDes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarDes.BackColor = System.Drawing.SystemColors.Control
        Me.TarDes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TarDes.Location = New System.Drawing.Point(155, 3)
        Me.TarDes.MaxLength = 0
        Me.TarDes.Name = "TarDes"
        Me.TarDes.ReadOnly = True
        Me.TarDes.Size = New System.Drawing.Size(412, 20)
        '
        'TarLbl
        '
        Me.TarLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TarLbl.AutoSize = True
        Me.TarLbl.Location = New System.Drawing.Point(3, 6)
        Me.TarLbl.Name = "TarLbl"
        Me.TarLbl.Size = New System.Drawing.Size(41, 13)
        Me.TarLbl.Text = "Target:"
        Me.TarLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TarCod
        '
        Me.TarCod.AcceptsReturn = True
        Me.TarCod.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarCod.BackColor = System.Drawing.SystemColors.Control
        Me.TarCod.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TarCod.Location = New System.Drawing.Point(50, 3)
        Me.TarCod.MaxLength = 0
        Me.TarCod.Name = "TarCod"
        Me.TarCod.ReadOnly = True
        Me.TarCod.Size = New System.Drawing.Size(99, 20)
        '
        'QueFrm
        '
        Me.QueFrm.Controls.Add(Me.QueLyo)
        Me.QueFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QueFrm.Location = New System.Drawing.Point(3, 3)
        Me.QueFrm.Name = "QueFrm"
        Me.QueFrm.Size = New System.Drawing.Size(194, 560)
        Me.QueFrm.Text = "Query Specifications"
        '
        'QueLyo
        '
        Me.QueLyo.ColumnCount = 2
        Me.QueLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.QueLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.QueLyo.Controls.Add(Me.Process, 1, 5)
        Me.QueLyo.Controls.Add(Me.CelNam, 1, 3)
        Me.QueLyo.Controls.Add(Me.Label5, 0, 3)
        Me.QueLyo.Controls.Add(Me.Label4, 0, 0)
        Me.QueLyo.Controls.Add(Me.Label3, 0, 4)
        Me.QueLyo.Controls.Add(Me.Label1, 0, 1)
        Me.QueLyo.Controls.Add(Me.StaNam, 1, 1)
        Me.QueLyo.Controls.Add(Me.FeaCls, 1, 4)
        Me.QueLyo.Controls.Add(Me.FeaNam, 1, 0)
        Me.QueLyo.Controls.Add(Me.CtyNam, 1, 2)
        Me.QueLyo.Controls.Add(Me.Label2, 0, 2)
        Me.QueLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QueLyo.Location = New System.Drawing.Point(3, 16)
        Me.QueLyo.Name = "QueLyo"
        Me.QueLyo.RowCount = 6
        Me.QueLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.QueLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.QueLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.QueLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.QueLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.QueLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.QueLyo.Size = New System.Drawing.Size(188, 541)
        '
        'Process
        '
        Me.Process.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Process.Location = New System.Drawing.Point(53, 514)
        Me.Process.Name = "Process"
        Me.Process.Size = New System.Drawing.Size(132, 24)
        Me.Process.Text = "Process"
        '
        'CelNam
        '
        Me.CelNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CelNam.Location = New System.Drawing.Point(53, 83)
        Me.CelNam.Name = "CelNam"
        Me.CelNam.Size = New System.Drawing.Size(132, 20)
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(23, 86)
        Me.Label5.Margin = New System.Windows.Forms.Padding(0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 13)
        Me.Label5.Text = "Cell:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 6)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 13)
        Me.Label4.Text = "Feature:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 109)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.Text = "Class:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 33)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.Text = "State:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StaNam
        '
        Me.StaNam.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.StaNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StaNam.FormattingEnabled = True
        Me.StaNam.Location = New System.Drawing.Point(53, 29)
        Me.StaNam.Name = "StaNam"
        Me.StaNam.Size = New System.Drawing.Size(132, 21)
        '
        'FeaCls
        '
        Me.FeaCls.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FeaCls.FormattingEnabled = True
        Me.FeaCls.Items.AddRange(New Object() {"airport", "arch", "area", "arroyo", "bar", "basin", "bay", "beach", "bench", "bend", "bridge", "building", "canal", "cape", "cave", "cemetery", "channel", "church", "civil", "cliff", "crater", "crossing", "dam", "falls", "flat", "forest", "gap", "geyser", "glacier", "gut", "harbor", "hospital", "island", "isthmus", "lake", "lava", "levee", "locale", "mine", "military (historical)", "oilfield", "other", "park", "pillar", "plain", "Post Office", "Populated Place", "range", "rapids", "reserve", "reservoir", "ridge", "school", "sea", "slope", "spring", "stream", "summit", "swamp", "tower", "trail", "tunnel", "valley", "well", "woods"})
        Me.FeaCls.Location = New System.Drawing.Point(53, 109)
        Me.FeaCls.Name = "FeaCls"
        Me.FeaCls.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.FeaCls.Size = New System.Drawing.Size(132, 394)
        '
        'FeaNam
        '
        Me.FeaNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FeaNam.Location = New System.Drawing.Point(53, 3)
        Me.FeaNam.Name = "FeaNam"
        Me.FeaNam.Size = New System.Drawing.Size(132, 20)
        '
        'CtyNam
        '
        Me.CtyNam.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CtyNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CtyNam.FormattingEnabled = True
        Me.CtyNam.Location = New System.Drawing.Point(53, 56)
        Me.CtyNam.Name = "CtyNam"
        Me.CtyNam.Size = New System.Drawing.Size(132, 21)
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 60)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.Text = "County:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ResFrm
        '
        Me.ResFrm.Controls.Add(Me.ResGrd)
        Me.ResFrm.Controls.Add(Me.ResBar)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.Location = New System.Drawing.Point(3, 54)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ResFrm.Size = New System.Drawing.Size(576, 503)
        Me.ResFrm.Text = "Results"
        '
        'ResGrd
        '
        Me.ResGrd.AllowUserToAddRows = False
        Me.ResGrd.AllowUserToDeleteRows = False
        Me.ResGrd.AllowUserToResizeRows = False
        Me.ResGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.ResGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColTog, Me.ColIdn, Me.ColNor, Me.ColEas, Me.ColElv, Me.ColNam, Me.ColSta, Me.ColCty, Me.ColCel, Me.ColTyp, Me.ColLat, Me.ColLon})
        Me.ResGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResGrd.Location = New System.Drawing.Point(6, 42)
        Me.ResGrd.Name = "ResGrd"
        Me.ResGrd.RowHeadersVisible = False
        Me.ResGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ResGrd.Size = New System.Drawing.Size(564, 455)
        '
        'ColTog
        '
        Me.ColTog.HeaderText = "*"
        Me.ColTog.Name = "ColTog"
        Me.ColTog.Width = 20
        '
        'ColIdn
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ColIdn.DefaultCellStyle = DataGridViewCellStyle8
        Me.ColIdn.HeaderText = "ID"
        Me.ColIdn.Name = "ColIdn"
        Me.ColIdn.Width = 50
        '
        'ColNor
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "N2"
        Me.ColNor.DefaultCellStyle = DataGridViewCellStyle5
        Me.ColNor.HeaderText = "Northing"
        Me.ColNor.Name = "ColNor"
        Me.ColNor.Width = 90
        '
        'ColEas
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "N2"
        Me.ColEas.DefaultCellStyle = DataGridViewCellStyle6
        Me.ColEas.HeaderText = "Easting"
        Me.ColEas.Name = "ColEas"
        Me.ColEas.Width = 90
        '
        'ColElv
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "N2"
        Me.ColElv.DefaultCellStyle = DataGridViewCellStyle7
        Me.ColElv.HeaderText = "Elevation"
        Me.ColElv.Name = "ColElv"
        Me.ColElv.Width = 70
        '
        'ColNam
        '
        Me.ColNam.HeaderText = "Name"
        Me.ColNam.Name = "ColNam"
        Me.ColNam.Width = 200
        '
        'ColSta
        '
        Me.ColSta.HeaderText = "ST"
        Me.ColSta.Name = "ColSta"
        Me.ColSta.Width = 30
        '
        'ColCty
        '
        Me.ColCty.HeaderText = "County"
        Me.ColCty.Name = "ColCty"
        '
        'ColCel
        '
        Me.ColCel.HeaderText = "Cell"
        Me.ColCel.Name = "ColCel"
        '
        'ColTyp
        '
        Me.ColTyp.HeaderText = "Type"
        Me.ColTyp.Name = "ColTyp"
        '
        'ColLat
        '
        Me.ColLat.HeaderText = "Latitude"
        Me.ColLat.Name = "ColLat"
        '
        'ColLon
        '
        Me.ColLon.HeaderText = "Longitude"
        Me.ColLon.Name = "ColLon"
        '
        'ResBar
        '
        Me.ResBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ResBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrPlt, Me.SepOne, Me.TbrCpy, Me.TbrSav, Me.SepTwo, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.ShoHlp})
        Me.ResBar.Location = New System.Drawing.Point(6, 16)
        Me.ResBar.Name = "ResBar"
        Me.ResBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.ResBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ResBar.Size = New System.Drawing.Size(564, 26)
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.QueFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.RgtLyo, 1, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 1
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(788, 566)
        '
        'RgtLyo
        '
        Me.RgtLyo.ColumnCount = 1
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.Controls.Add(Me.SysFrm, 0, 0)
        Me.RgtLyo.Controls.Add(Me.ResFrm, 0, 1)
        Me.RgtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgtLyo.Location = New System.Drawing.Point(203, 3)
        Me.RgtLyo.Name = "RgtLyo"
        Me.RgtLyo.RowCount = 2
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.Size = New System.Drawing.Size(582, 560)
        '
        'TbrPlt
        '
        Me.TbrPlt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPlt.Image = Global.TorneTix.My.Resources.Resources.COG_DK
        Me.TbrPlt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPlt.Name = "TbrPlt"
        Me.TbrPlt.Size = New System.Drawing.Size(23, 20)
        Me.TbrPlt.Tag = "COG"
        Me.TbrPlt.Text = "Plot Points"
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 20)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save"
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 20)
        Me.TbrPrt.Tag = "PRINT"
        Me.TbrPrt.Text = "Display in Browser"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to CAD"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Send to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 20)
        Me.ShoHlp.Tag = "HELP"
        Me.ShoHlp.Text = "Help"
        '
        'PrjGnisQuery
        '
        Me.ClientSize = New System.Drawing.Size(788, 566)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 320)
        Me.Name = "PrjGnisQuery"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GNIS (USA) Query"
        Me.SysFrm.ResumeLayout(False)
        Me.SysFrm.PerformLayout()
        Me.SysLyo.ResumeLayout(False)
        Me.SysLyo.PerformLayout()
        Me.QueFrm.ResumeLayout(False)
        Me.QueLyo.ResumeLayout(False)
        Me.QueLyo.PerformLayout()
        Me.ResFrm.ResumeLayout(False)
        Me.ResFrm.PerformLayout()
        Me.ResBar.ResumeLayout(False)
        Me.ResBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.RgtLyo.ResumeLayout(False)
        Me.RgtLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' SysFrm is auto-sized and sits in the top auto-sized row of RgtLyo. It shows a Target label,
    ''' a code box and a description box, and these three members are Public rather than Friend.
    ''' </summary>
    Public WithEvents SysFrm As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' TarCod and TarDes are read-only, so only code can set their text. Their row uses a third
    ''' 100% column, which lets the description take the spare width.
    ''' </summary>
    Public WithEvents TarCod As System.Windows.Forms.TextBox
    Public WithEvents TarLbl As System.Windows.Forms.Label
    Friend WithEvents QueFrm As System.Windows.Forms.GroupBox
    Friend WithEvents QueLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' StaNam and CtyNam use the DropDownList style, so the user can only pick existing Items. No
    ''' items are added here, so both start empty.
    ''' </summary>
    Friend WithEvents StaNam As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CtyNam As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Item text is sent verbatim as the ftype value, several selections joined by commas, so it
    ''' must match the service's feature class names.
    ''' </summary>
    Friend WithEvents FeaCls As System.Windows.Forms.ListBox
    ''' <summary>
    ''' FeaNam, CelNam, StaNam and CtyNam fill rows 0 to 3 of QueLyo, to the right of the fixed
    ''' 50-pixel label column.
    ''' </summary>
    Friend WithEvents FeaNam As System.Windows.Forms.TextBox
    Friend WithEvents CelNam As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Process sits in row 5, which sizes to fit its content. Because row 4, holding FeaCls, takes
    ''' 100% of the spare height, the button stays pinned to the bottom of the panel.
    ''' </summary>
    Friend WithEvents Process As System.Windows.Forms.Button
    Friend WithEvents ResFrm As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' ResBar holds, in order: plot, separator, copy, save, separator, browser, CAD, Excel and
    ''' Word, with help aligned right. Each button's Tag holds an upper-case keyword separate from
    ''' its tooltip Text.
    ''' </summary>
    Friend WithEvents ResBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' ResGrd rows cannot be added, deleted or resized by the user, so rows appear only through
    ''' code. Whole rows are selected at once.
    ''' </summary>
    Friend WithEvents ResGrd As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' FrmLyo fixes the query panel at 200 pixels. At the 788-pixel client width, that leaves
    ''' RgtLyo at x 203 with 582 pixels wide.
    ''' </summary>
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RgtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TbrPlt As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents SysLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents TarDes As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Process.vb reads and writes these cells by position: 0 plot tick, 1 ID, 2 and 3 converted X
    ''' and Y, 4 elevation, 5 name, 6 state, 7 county, 8 cell, 9 type, 10 latitude, 11 longitude.
    ''' Reordering the columns breaks both the query results and the plot.
    ''' </summary>
    Friend WithEvents ColTog As System.Windows.Forms.DataGridViewCheckBoxColumn
    ''' <summary>
    ''' Header text also serves as the attribute tag when plotting, compared in upper case. Renaming
    ''' a header changes which block attribute receives that column's value.
    ''' </summary>
    Friend WithEvents ColIdn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The "N2" format on Northing, Easting and Elevation only applies to numeric cell values. For
    ''' example, 1234.5 shows as 1,234.50 under en-US, while string values show unchanged.
    ''' </summary>
    Friend WithEvents ColNor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColEas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColElv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColSta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColCty As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColCel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColTyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColLat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColLon As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
