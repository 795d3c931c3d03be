<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgSymbols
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
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AddHyp = New System.Windows.Forms.CheckBox()
        Me.TarLbl = New System.Windows.Forms.Label()
        Me.BlkNam = New System.Windows.Forms.ComboBox()
        Me.TarInf = New System.Windows.Forms.Label()
        Me.BlkScl = New System.Windows.Forms.NumericUpDown()
        Me.UseRel = New System.Windows.Forms.CheckBox()
        Me.AddAtt = New System.Windows.Forms.CheckBox()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.PrcTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ImgIdn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntLat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntLng = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntAlt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntNor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntEas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntElv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntDir = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntDis = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImgFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.TbrNew = New System.Windows.Forms.ToolStripButton()
        Me.TbrLod = New System.Windows.Forms.ToolStripButton()
        Me.TbrFol = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrNum = New System.Windows.Forms.ToolStripButton()
        Me.AppLim = New System.Windows.Forms.ToolStripButton()
        Me.SelAll = New System.Windows.Forms.ToolStripButton()
        Me.SelNon = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.LayLbl = New System.Windows.Forms.ToolStripLabel()
        Me.BlkLay = New System.Windows.Forms.ToolStripTextBox()
        Me.NonFrm = New System.Windows.Forms.GroupBox()
        Me.NonLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.NonIgn = New System.Windows.Forms.RadioButton()
        Me.NonCrd = New System.Windows.Forms.RadioButton()
        Me.NonLbn = New System.Windows.Forms.Label()
        Me.NonLbe = New System.Windows.Forms.Label()
        Me.NonNor = New System.Windows.Forms.TextBox()
        Me.NonEas = New System.Windows.Forms.TextBox()
        Me.NonPik = New System.Windows.Forms.Button()
        Me.PrmLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.TooBar.SuspendLayout()
        Me.NonFrm.SuspendLayout()
        Me.NonLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 6
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.Label2, 4, 1)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 1)
        Me.PrmLyo.Controls.Add(Me.AddHyp, 1, 2)
        Me.PrmLyo.Controls.Add(Me.TarLbl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.BlkNam, 1, 1)
        Me.PrmLyo.Controls.Add(Me.TarInf, 1, 0)
        Me.PrmLyo.Controls.Add(Me.BlkScl, 5, 1)
        Me.PrmLyo.Controls.Add(Me.UseRel, 3, 2)
        Me.PrmLyo.Controls.Add(Me.AddAtt, 2, 2)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(6, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 3
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(534, 73)
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(426, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.Text = "Scale:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 33)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.Text = "Block:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AddHyp
        '
        Me.AddHyp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AddHyp.AutoSize = True
        Me.AddHyp.Location = New System.Drawing.Point(47, 56)
        Me.AddHyp.Name = "AddHyp"
        Me.AddHyp.Size = New System.Drawing.Size(97, 14)
        Me.AddHyp.Text = "Add Hyperlinks"
        '
        'TarLbl
        '
        Me.TarLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TarLbl.AutoSize = True
        Me.TarLbl.Location = New System.Drawing.Point(3, 6)
        Me.TarLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TarLbl.Name = "TarLbl"
        Me.TarLbl.Size = New System.Drawing.Size(41, 13)
        Me.TarLbl.Text = "Target:"
        Me.TarLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BlkNam
        '
        Me.BlkNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.BlkNam, 3)
        Me.BlkNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BlkNam.FormattingEnabled = True
        Me.BlkNam.Location = New System.Drawing.Point(47, 29)
        Me.BlkNam.Name = "BlkNam"
        Me.BlkNam.Size = New System.Drawing.Size(373, 21)
        '
        'TarInf
        '
        Me.TarInf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarInf.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrmLyo.SetColumnSpan(Me.TarInf, 5)
        Me.TarInf.Location = New System.Drawing.Point(47, 3)
        Me.TarInf.Margin = New System.Windows.Forms.Padding(3)
        Me.TarInf.Name = "TarInf"
        Me.TarInf.Size = New System.Drawing.Size(484, 20)
        Me.TarInf.Text = " "
        Me.TarInf.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BlkScl
        '
        Me.BlkScl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkScl.DecimalPlaces = 2
        Me.BlkScl.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.BlkScl.Location = New System.Drawing.Point(469, 29)
        Me.BlkScl.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.BlkScl.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.BlkScl.Name = "BlkScl"
        Me.BlkScl.Size = New System.Drawing.Size(62, 20)
        Me.BlkScl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.BlkScl.Value = New Decimal(New Integer() {10, 0, 0, 65536})
        '
        'UseRel
        '
        Me.UseRel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UseRel.AutoSize = True
        Me.UseRel.Location = New System.Drawing.Point(248, 56)
        Me.UseRel.Name = "UseRel"
        Me.UseRel.Size = New System.Drawing.Size(95, 14)
        Me.UseRel.Text = "Relative Paths"
        '
        'AddAtt
        '
        Me.AddAtt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AddAtt.AutoSize = True
        Me.AddAtt.Location = New System.Drawing.Point(150, 56)
        Me.AddAtt.Name = "AddAtt"
        Me.AddAtt.Size = New System.Drawing.Size(92, 14)
        Me.AddAtt.Text = "Add Attributes"
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(546, 95)
        Me.PrmFrm.Text = "Parameters"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.NonFrm, 1, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(746, 443)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(228, 406)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(289, 34)
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(90, 28)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(99, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(90, 28)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(195, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(91, 28)
        Me.ShoHlp.Text = "Help ..."
        '
        'PrcFrm
        '
        Me.FrmLyo.SetColumnSpan(Me.PrcFrm, 2)
        Me.PrcFrm.Controls.Add(Me.PrcGrd)
        Me.PrcFrm.Controls.Add(Me.TooBar)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.Location = New System.Drawing.Point(3, 104)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 9)
        Me.PrcFrm.Size = New System.Drawing.Size(740, 296)
        Me.PrcFrm.Text = "Process Images"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle20
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrcTog, Me.ImgIdn, Me.PntLat, Me.PntLng, Me.PntAlt, Me.PntNor, Me.PntEas, Me.PntElv, Me.PntDir, Me.PntDis, Me.ImgFil})
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle21
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(9, 42)
        Me.PrcGrd.MultiSelect = False
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 20
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(722, 245)
        '
        'PrcTog
        '
        Me.PrcTog.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.PrcTog.HeaderText = "*"
        Me.PrcTog.Name = "PrcTog"
        Me.PrcTog.Width = 17
        '
        'ImgIdn
        '
        Me.ImgIdn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ImgIdn.HeaderText = "ID"
        Me.ImgIdn.Name = "ImgIdn"
        Me.ImgIdn.Width = 43
        '
        'PntLat
        '
        Me.PntLat.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle22.Format = "N8"
        Me.PntLat.DefaultCellStyle = DataGridViewCellStyle22
        Me.PntLat.FillWeight = 16.0!
        Me.PntLat.HeaderText = "Latitude"
        Me.PntLat.Name = "PntLat"
        Me.PntLat.ReadOnly = True
        Me.PntLat.Width = 70
        '
        'PntLng
        '
        Me.PntLng.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.Format = "N8"
        Me.PntLng.DefaultCellStyle = DataGridViewCellStyle23
        Me.PntLng.FillWeight = 16.0!
        Me.PntLng.HeaderText = "Longitude"
        Me.PntLng.Name = "PntLng"
        Me.PntLng.ReadOnly = True
        Me.PntLng.Width = 79
        '
        'PntAlt
        '
        Me.PntAlt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle24.Format = "N2"
        Me.PntAlt.DefaultCellStyle = DataGridViewCellStyle24
        Me.PntAlt.FillWeight = 12.0!
        Me.PntAlt.HeaderText = "Altitude"
        Me.PntAlt.Name = "PntAlt"
        Me.PntAlt.ReadOnly = True
        Me.PntAlt.Width = 67
        '
        'PntNor
        '
        Me.PntNor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle25.Format = "N4"
        Me.PntNor.DefaultCellStyle = DataGridViewCellStyle25
        Me.PntNor.FillWeight = 12.0!
        Me.PntNor.HeaderText = "Northing"
        Me.PntNor.Name = "PntNor"
        Me.PntNor.Width = 72
        '
        'PntEas
        '
        Me.PntEas.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle26.Format = "N4"
        Me.PntEas.DefaultCellStyle = DataGridViewCellStyle26
        Me.PntEas.FillWeight = 12.0!
        Me.PntEas.HeaderText = "Easting"
        Me.PntEas.Name = "PntEas"
        Me.PntEas.Width = 67
        '
        'PntElv
        '
        Me.PntElv.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle27.Format = "N4"
        Me.PntElv.DefaultCellStyle = DataGridViewCellStyle27
        Me.PntElv.FillWeight = 8.0!
        Me.PntElv.HeaderText = "Elevation"
        Me.PntElv.Name = "PntElv"
        Me.PntElv.Width = 76
        '
        'PntDir
        '
        Me.PntDir.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle28.Format = "N6"
        Me.PntDir.DefaultCellStyle = DataGridViewCellStyle28
        Me.PntDir.FillWeight = 8.0!
        Me.PntDir.HeaderText = "Direction"
        Me.PntDir.Name = "PntDir"
        Me.PntDir.Width = 74
        '
        'PntDis
        '
        Me.PntDis.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle29.Format = "N4"
        Me.PntDis.DefaultCellStyle = DataGridViewCellStyle29
        Me.PntDis.FillWeight = 8.0!
        Me.PntDis.HeaderText = "Distance"
        Me.PntDis.Name = "PntDis"
        Me.PntDis.Width = 74
        '
        'ImgFil
        '
        Me.ImgFil.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ImgFil.FillWeight = 15.0!
        Me.ImgFil.HeaderText = "Image File"
        Me.ImgFil.Name = "ImgFil"
        Me.ImgFil.ReadOnly = True
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrNew, Me.TbrLod, Me.TbrFol, Me.SepOne, Me.TbrNum, Me.AppLim, Me.SelAll, Me.SelNon, Me.SepTwo, Me.TbrCpy, Me.TbrSav, Me.SepThr, Me.TbrBro, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.ToolStripSeparator1, Me.LayLbl, Me.BlkLay})
        Me.TooBar.Location = New System.Drawing.Point(9, 16)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(722, 26)
        '
        'TbrNew
        '
        Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.TbrNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrNew.Name = "TbrNew"
        Me.TbrNew.Size = New System.Drawing.Size(23, 20)
        Me.TbrNew.Tag = "NEW"
        Me.TbrNew.Text = "Clear Grid"
        '
        'TbrLod
        '
        Me.TbrLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrLod.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.TbrLod.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrLod.Name = "TbrLod"
        Me.TbrLod.Size = New System.Drawing.Size(23, 20)
        Me.TbrLod.Tag = "OPEN"
        Me.TbrLod.Text = "Add Files to Process ..."
        '
        'TbrFol
        '
        Me.TbrFol.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrFol.Image = Global.TorneTix.My.Resources.Resources.FOLADD_DK
        Me.TbrFol.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrFol.Name = "TbrFol"
        Me.TbrFol.Size = New System.Drawing.Size(23, 20)
        Me.TbrFol.Tag = "FOLADD"
        Me.TbrFol.Text = "Add Folder(s) to Process ..."
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'TbrNum
        '
        Me.TbrNum.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNum.Image = Global.TorneTix.My.Resources.Resources.NUMBER_DK
        Me.TbrNum.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrNum.Name = "TbrNum"
        Me.TbrNum.Size = New System.Drawing.Size(23, 20)
        Me.TbrNum.Tag = "NUMBER"
        Me.TbrNum.Text = "ID Number Fill"
        '
        'AppLim
        '
        Me.AppLim.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AppLim.Image = Global.TorneTix.My.Resources.Resources.LIMITS_DK
        Me.AppLim.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AppLim.Name = "AppLim"
        Me.AppLim.Size = New System.Drawing.Size(23, 20)
        Me.AppLim.Tag = "LIMITS"
        Me.AppLim.Text = "Apply Limits"
        '
        'SelAll
        '
        Me.SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.SelAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(23, 20)
        Me.SelAll.Tag = "CHECK1"
        Me.SelAll.Text = "Select All Rows"
        '
        'SelNon
        '
        Me.SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.SelNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelNon.Name = "SelNon"
        Me.SelNon.Size = New System.Drawing.Size(23, 20)
        Me.SelNon.Tag = "CHECK0"
        Me.SelNon.Text = "Clear All Rows"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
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
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 20)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Display in Browser"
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 23)
        '
        'LayLbl
        '
        Me.LayLbl.Name = "LayLbl"
        Me.LayLbl.Size = New System.Drawing.Size(38, 20)
        Me.LayLbl.Text = "Layer:"
        '
        'BlkLay
        '
        Me.BlkLay.Name = "BlkLay"
        Me.BlkLay.Size = New System.Drawing.Size(300, 23)
        '
        'NonFrm
        '
        Me.NonFrm.AutoSize = True
        Me.NonFrm.Controls.Add(Me.NonLyo)
        Me.NonFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NonFrm.Location = New System.Drawing.Point(555, 3)
        Me.NonFrm.Name = "NonFrm"
        Me.NonFrm.Size = New System.Drawing.Size(188, 95)
        Me.NonFrm.Text = "No GPS Values"
        '
        'NonLyo
        '
        Me.NonLyo.AutoSize = True
        Me.NonLyo.ColumnCount = 4
        Me.NonLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.NonLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.NonLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.NonLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.NonLyo.Controls.Add(Me.NonIgn, 0, 0)
        Me.NonLyo.Controls.Add(Me.NonCrd, 0, 1)
        Me.NonLyo.Controls.Add(Me.NonLbn, 1, 1)
        Me.NonLyo.Controls.Add(Me.NonLbe, 1, 2)
        Me.NonLyo.Controls.Add(Me.NonNor, 2, 1)
        Me.NonLyo.Controls.Add(Me.NonEas, 2, 2)
        Me.NonLyo.Controls.Add(Me.NonPik, 3, 1)
        Me.NonLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NonLyo.Location = New System.Drawing.Point(3, 16)
        Me.NonLyo.Name = "NonLyo"
        Me.NonLyo.RowCount = 3
        Me.NonLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.NonLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.NonLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.NonLyo.Size = New System.Drawing.Size(182, 76)
        '
        'NonIgn
        '
        Me.NonIgn.AutoSize = True
        Me.NonIgn.Location = New System.Drawing.Point(3, 3)
        Me.NonIgn.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.NonIgn.Name = "NonIgn"
        Me.NonIgn.Size = New System.Drawing.Size(55, 17)
        Me.NonIgn.Text = "Ignore"
        '
        'NonCrd
        '
        Me.NonCrd.AutoSize = True
        Me.NonCrd.Location = New System.Drawing.Point(3, 26)
        Me.NonCrd.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.NonCrd.Name = "NonCrd"
        Me.NonCrd.Size = New System.Drawing.Size(52, 17)
        Me.NonCrd.Text = "Place"
        '
        'NonLbn
        '
        Me.NonLbn.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NonLbn.AutoSize = True
        Me.NonLbn.Location = New System.Drawing.Point(59, 29)
        Me.NonLbn.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.NonLbn.Name = "NonLbn"
        Me.NonLbn.Size = New System.Drawing.Size(18, 13)
        Me.NonLbn.Text = "N:"
        Me.NonLbn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NonLbe
        '
        Me.NonLbe.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NonLbe.AutoSize = True
        Me.NonLbe.Location = New System.Drawing.Point(60, 56)
        Me.NonLbe.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.NonLbe.Name = "NonLbe"
        Me.NonLbe.Size = New System.Drawing.Size(17, 13)
        Me.NonLbe.Text = "E:"
        Me.NonLbe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NonNor
        '
        Me.NonNor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NonNor.Location = New System.Drawing.Point(80, 26)
        Me.NonNor.Name = "NonNor"
        Me.NonNor.Size = New System.Drawing.Size(72, 20)
        '
        'NonEas
        '
        Me.NonEas.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NonEas.Location = New System.Drawing.Point(80, 52)
        Me.NonEas.Name = "NonEas"
        Me.NonEas.Size = New System.Drawing.Size(72, 20)
        '
        'NonPik
        '
        Me.NonPik.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.NonPik.Location = New System.Drawing.Point(158, 26)
        Me.NonPik.Name = "NonPik"
        Me.NonLyo.SetRowSpan(Me.NonPik, 2)
        Me.NonPik.Size = New System.Drawing.Size(21, 47)
        Me.NonPik.Text = "<"
        '
        'ImgSymbols
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(752, 449)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 380)
        Me.Name = "ImgSymbols"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Image Symbol Place"
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.NonFrm.ResumeLayout(False)
        Me.NonFrm.PerformLayout()
        Me.NonLyo.ResumeLayout(False)
        Me.NonLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrLod As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrNew As System.Windows.Forms.ToolStripButton
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BlkNam As System.Windows.Forms.ComboBox
    Friend WithEvents AddHyp As System.Windows.Forms.CheckBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents TbrNum As System.Windows.Forms.ToolStripButton
    Friend WithEvents UseRel As System.Windows.Forms.CheckBox
    Public WithEvents TarLbl As System.Windows.Forms.Label
    Public WithEvents TarInf As System.Windows.Forms.Label
    Friend WithEvents BlkScl As System.Windows.Forms.NumericUpDown
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents NonFrm As System.Windows.Forms.GroupBox
    Friend WithEvents NonLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NonIgn As System.Windows.Forms.RadioButton
    Friend WithEvents NonCrd As System.Windows.Forms.RadioButton
    Public WithEvents NonLbn As System.Windows.Forms.Label
    Public WithEvents NonLbe As System.Windows.Forms.Label
    Friend WithEvents NonNor As System.Windows.Forms.TextBox
    Friend WithEvents NonEas As System.Windows.Forms.TextBox
    Friend WithEvents NonPik As System.Windows.Forms.Button
    Friend WithEvents AddAtt As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LayLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BlkLay As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents TbrFol As System.Windows.Forms.ToolStripButton
    Friend WithEvents AppLim As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcTog As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ImgIdn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntLat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntLng As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntAlt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntNor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntEas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntElv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntDir As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntDis As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ImgFil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SelAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents SelNon As System.Windows.Forms.ToolStripButton

End Class
