Partial Class MapPublish
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MapPublish))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.FilNam = New System.Windows.Forms.TextBox()
        Me.LeaBak = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FntNam = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.FntSiz = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ZomIni = New System.Windows.Forms.ComboBox()
        Me.FilSel = New System.Windows.Forms.Button()
        Me.LeaOvl = New System.Windows.Forms.DataGridView()
        Me.AddTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.OvlNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OvlDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FtrLbl = New System.Windows.Forms.Label()
        Me.HdrTxt = New System.Windows.Forms.TextBox()
        Me.HdrLbl = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.HdrBak = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.HdrFor = New System.Windows.Forms.Panel()
        Me.FtrFor = New System.Windows.Forms.Panel()
        Me.FtrBak = New System.Windows.Forms.Panel()
        Me.FtrTxt = New System.Windows.Forms.TextBox()
        Me.IndFor = New System.Windows.Forms.Panel()
        Me.IndBak = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.IndZom = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.HdrHgt = New System.Windows.Forms.NumericUpDown()
        Me.FtrHgt = New System.Windows.Forms.NumericUpDown()
        Me.IndWid = New System.Windows.Forms.NumericUpDown()
        Me.ShoNow = New System.Windows.Forms.CheckBox()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ImgPan = New System.Windows.Forms.Panel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.PrgFor = New System.Windows.Forms.Button()
        Me.PrgBak = New System.Windows.Forms.Button()
        Me.HorLin = New System.Windows.Forms.GroupBox()
        Me.TabCon = New System.Windows.Forms.TabControl()
        Me.TabBeg = New System.Windows.Forms.TabPage()
        Me.BegLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BegPan = New System.Windows.Forms.Panel()
        Me.BegLbl = New System.Windows.Forms.Label()
        Me.OutKml = New System.Windows.Forms.RadioButton()
        Me.OutGmp = New System.Windows.Forms.RadioButton()
        Me.GmpLb1 = New System.Windows.Forms.Label()
        Me.GmpKey = New System.Windows.Forms.TextBox()
        Me.GmpBro = New System.Windows.Forms.Button()
        Me.GmpLb2 = New System.Windows.Forms.Label()
        Me.GmpOpt = New System.Windows.Forms.ComboBox()
        Me.OutLea = New System.Windows.Forms.RadioButton()
        Me.TabGeo = New System.Windows.Forms.TabPage()
        Me.GeoLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.GeoPan = New System.Windows.Forms.Panel()
        Me.GeoLbl = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.GeoUsl = New System.Windows.Forms.RadioButton()
        Me.GeoLay = New System.Windows.Forms.ListBox()
        Me.LayBar = New System.Windows.Forms.ToolStrip()
        Me.LayAll = New System.Windows.Forms.ToolStripButton()
        Me.LayNon = New System.Windows.Forms.ToolStripButton()
        Me.GeoUsd = New System.Windows.Forms.RadioButton()
        Me.GeoSel = New System.Windows.Forms.Button()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.ColAdj = New System.Windows.Forms.NumericUpDown()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.LinWid = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FilFlo = New System.Windows.Forms.FlowLayoutPanel()
        Me.GeoFno = New System.Windows.Forms.RadioButton()
        Me.GeoFal = New System.Windows.Forms.RadioButton()
        Me.GeoFda = New System.Windows.Forms.RadioButton()
        Me.GeoFpv = New System.Windows.Forms.NumericUpDown()
        Me.GeoFlb = New System.Windows.Forms.Label()
        Me.GeoEdg = New System.Windows.Forms.CheckBox()
        Me.TabLea = New System.Windows.Forms.TabPage()
        Me.LeaLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LeaPan = New System.Windows.Forms.Panel()
        Me.LeaLbl = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TabHtm = New System.Windows.Forms.TabPage()
        Me.HtmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.RngLbl = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TabKml = New System.Windows.Forms.TabPage()
        Me.KmlLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.KmlFrm = New System.Windows.Forms.GroupBox()
        Me.KmlGrd = New System.Windows.Forms.DataGridView()
        Me.BlkNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImgFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImgScl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImgCol = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.BlkBar = New System.Windows.Forms.ToolStrip()
        Me.KmlOpn = New System.Windows.Forms.ToolStripButton()
        Me.KmlSav = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.KmlBlk = New System.Windows.Forms.ToolStripButton()
        Me.KmlImg = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.KmlBro = New System.Windows.Forms.ToolStripButton()
        Me.KmlTbl = New System.Windows.Forms.ToolStripButton()
        Me.KmlExl = New System.Windows.Forms.ToolStripButton()
        Me.KmlWrd = New System.Windows.Forms.ToolStripButton()
        Me.HypFrm = New System.Windows.Forms.GroupBox()
        Me.HypLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.KmlHgt = New System.Windows.Forms.TextBox()
        Me.KmlHlb = New System.Windows.Forms.Label()
        Me.KmlWid = New System.Windows.Forms.TextBox()
        Me.KmlWlb = New System.Windows.Forms.Label()
        Me.KmlEmb = New System.Windows.Forms.RadioButton()
        Me.KmlLnk = New System.Windows.Forms.RadioButton()
        Me.KmlPan = New System.Windows.Forms.Panel()
        Me.KmlLbl = New System.Windows.Forms.Label()
        Me.KmlPrp = New System.Windows.Forms.CheckBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.KmlAsc = New System.Windows.Forms.RadioButton()
        Me.KmlNod = New System.Windows.Forms.CheckBox()
        Me.KmlZip = New System.Windows.Forms.RadioButton()
        Me.TabFin = New System.Windows.Forms.TabPage()
        Me.FinLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FinPan = New System.Windows.Forms.Panel()
        Me.FinLbl = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.FrmLyo.SuspendLayout()
        Me.TabCon.SuspendLayout()
        Me.TabBeg.SuspendLayout()
        Me.BegLyo.SuspendLayout()
        Me.BegPan.SuspendLayout()
        Me.TabGeo.SuspendLayout()
        Me.GeoLyo.SuspendLayout()
        Me.GeoPan.SuspendLayout()
        Me.LayBar.SuspendLayout()
        Me.FilFlo.SuspendLayout()
        Me.TabLea.SuspendLayout()
        Me.LeaLyo.SuspendLayout()
        Me.LeaPan.SuspendLayout()
        Me.TabHtm.SuspendLayout()
        Me.HtmLyo.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabKml.SuspendLayout()
        Me.KmlLyo.SuspendLayout()
        Me.KmlFrm.SuspendLayout()
        Me.BlkBar.SuspendLayout()
        Me.HypFrm.SuspendLayout()
        Me.HypLyo.SuspendLayout()
        Me.KmlPan.SuspendLayout()
        Me.TabFin.SuspendLayout()
        Me.FinLyo.SuspendLayout()
        Me.FinPan.SuspendLayout()
        Me.SuspendLayout()
        '
        'FilNam
        '
        Me.FilNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilNam.Location = New System.Drawing.Point(24, 82)
        Me.FilNam.Margin = New System.Windows.Forms.Padding(24, 3, 3, 3)
        Me.FilNam.Name = "FilNam"
        Me.FilNam.Size = New System.Drawing.Size(476, 20)
        '
        'LeaBak
        '
        Me.LeaBak.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LeaBak.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LeaBak.FormattingEnabled = True
        Me.LeaBak.Location = New System.Drawing.Point(24, 87)
        Me.LeaBak.Margin = New System.Windows.Forms.Padding(24, 3, 3, 3)
        Me.LeaBak.Name = "LeaBak"
        Me.LeaBak.Size = New System.Drawing.Size(506, 21)
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(30, 86)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.Text = "Name:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FntNam
        '
        Me.FntNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HtmLyo.SetColumnSpan(Me.FntNam, 3)
        Me.FntNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FntNam.FormattingEnabled = True
        Me.FntNam.Items.AddRange(New Object() {"8pt", "9pt", "10pt", "11pt", "12pt", "14pt", "16pt", "18pt", "24pt"})
        Me.FntNam.Location = New System.Drawing.Point(74, 82)
        Me.FntNam.Name = "FntNam"
        Me.FntNam.Size = New System.Drawing.Size(356, 21)
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(450, 86)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(30, 13)
        Me.Label15.Text = "Size:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FntSiz
        '
        Me.FntSiz.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FntSiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FntSiz.FormattingEnabled = True
        Me.FntSiz.Items.AddRange(New Object() {"8pt", "9pt", "10pt", "11pt", "12pt", "14pt", "16pt", "18pt", "24pt"})
        Me.FntSiz.Location = New System.Drawing.Point(486, 82)
        Me.FntSiz.Name = "FntSiz"
        Me.FntSiz.Size = New System.Drawing.Size(44, 21)
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 271)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.Text = "Zoom:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ZomIni
        '
        Me.ZomIni.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HtmLyo.SetColumnSpan(Me.ZomIni, 2)
        Me.ZomIni.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ZomIni.FormattingEnabled = True
        Me.ZomIni.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.ZomIni.Location = New System.Drawing.Point(74, 314)
        Me.ZomIni.Name = "ZomIni"
        Me.ZomIni.Size = New System.Drawing.Size(66, 21)
        '
        'FilSel
        '
        Me.FilSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilSel.Location = New System.Drawing.Point(506, 82)
        Me.FilSel.Name = "FilSel"
        Me.FilSel.Size = New System.Drawing.Size(24, 21)
        Me.FilSel.Text = "..."
        '
        'LeaOvl
        '
        Me.LeaOvl.AllowUserToAddRows = False
        Me.LeaOvl.AllowUserToDeleteRows = False
        Me.LeaOvl.AllowUserToResizeColumns = False
        Me.LeaOvl.AllowUserToResizeRows = False
        Me.LeaOvl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LeaOvl.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LeaOvl.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AddTog, Me.OvlNam, Me.OvlDes})
        Me.LeaOvl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeaOvl.Location = New System.Drawing.Point(24, 138)
        Me.LeaOvl.Margin = New System.Windows.Forms.Padding(24, 3, 3, 3)
        Me.LeaOvl.Name = "LeaOvl"
        Me.LeaOvl.RowHeadersVisible = False
        Me.LeaOvl.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.LeaOvl.Size = New System.Drawing.Size(506, 252)
        '
        'AddTog
        '
        Me.AddTog.HeaderText = "*"
        Me.AddTog.Name = "AddTog"
        Me.AddTog.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AddTog.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.AddTog.Width = 24
        '
        'OvlNam
        '
        Me.OvlNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.OvlNam.HeaderText = "Name"
        Me.OvlNam.Name = "OvlNam"
        Me.OvlNam.ReadOnly = True
        Me.OvlNam.Width = 60
        '
        'OvlDes
        '
        Me.OvlDes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.OvlDes.HeaderText = "Description"
        Me.OvlDes.Name = "OvlDes"
        Me.OvlDes.ReadOnly = True
        '
        'FtrLbl
        '
        Me.FtrLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FtrLbl.AutoSize = True
        Me.FtrLbl.Location = New System.Drawing.Point(28, 174)
        Me.FtrLbl.Name = "FtrLbl"
        Me.FtrLbl.Size = New System.Drawing.Size(40, 13)
        Me.FtrLbl.Text = "Footer:"
        Me.FtrLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HdrTxt
        '
        Me.HdrTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HtmLyo.SetColumnSpan(Me.HdrTxt, 2)
        Me.HdrTxt.Location = New System.Drawing.Point(146, 143)
        Me.HdrTxt.Name = "HdrTxt"
        Me.HdrTxt.Size = New System.Drawing.Size(334, 20)
        '
        'HdrLbl
        '
        Me.HdrLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HdrLbl.AutoSize = True
        Me.HdrLbl.Location = New System.Drawing.Point(23, 147)
        Me.HdrLbl.Name = "HdrLbl"
        Me.HdrLbl.Size = New System.Drawing.Size(45, 13)
        Me.HdrLbl.Text = "Header:"
        Me.HdrLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.HtmLyo.SetColumnSpan(Me.Label7, 2)
        Me.Label7.Location = New System.Drawing.Point(144, 126)
        Me.Label7.Margin = New System.Windows.Forms.Padding(1)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(338, 13)
        Me.Label7.Text = "Contents"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(108, 126)
        Me.Label8.Margin = New System.Windows.Forms.Padding(1)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(34, 13)
        Me.Label8.Text = "Back"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HdrBak
        '
        Me.HdrBak.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HdrBak.BackColor = System.Drawing.Color.Black
        Me.HdrBak.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HdrBak.Location = New System.Drawing.Point(110, 143)
        Me.HdrBak.Name = "HdrBak"
        Me.HdrBak.Size = New System.Drawing.Size(30, 21)
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(72, 126)
        Me.Label10.Margin = New System.Windows.Forms.Padding(1)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(34, 13)
        Me.Label10.Text = "Fore"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HdrFor
        '
        Me.HdrFor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HdrFor.BackColor = System.Drawing.Color.White
        Me.HdrFor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HdrFor.Location = New System.Drawing.Point(74, 143)
        Me.HdrFor.Name = "HdrFor"
        Me.HdrFor.Size = New System.Drawing.Size(30, 20)
        '
        'FtrFor
        '
        Me.FtrFor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FtrFor.BackColor = System.Drawing.Color.White
        Me.FtrFor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FtrFor.Location = New System.Drawing.Point(74, 170)
        Me.FtrFor.Name = "FtrFor"
        Me.FtrFor.Size = New System.Drawing.Size(30, 20)
        '
        'FtrBak
        '
        Me.FtrBak.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FtrBak.BackColor = System.Drawing.Color.Black
        Me.FtrBak.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FtrBak.Location = New System.Drawing.Point(110, 170)
        Me.FtrBak.Name = "FtrBak"
        Me.FtrBak.Size = New System.Drawing.Size(30, 21)
        '
        'FtrTxt
        '
        Me.FtrTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HtmLyo.SetColumnSpan(Me.FtrTxt, 2)
        Me.FtrTxt.Location = New System.Drawing.Point(146, 170)
        Me.FtrTxt.Name = "FtrTxt"
        Me.FtrTxt.Size = New System.Drawing.Size(334, 20)
        '
        'IndFor
        '
        Me.IndFor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IndFor.BackColor = System.Drawing.Color.Black
        Me.IndFor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.IndFor.Location = New System.Drawing.Point(74, 216)
        Me.IndFor.Name = "IndFor"
        Me.IndFor.Size = New System.Drawing.Size(30, 20)
        '
        'IndBak
        '
        Me.IndBak.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IndBak.BackColor = System.Drawing.Color.LightGray
        Me.IndBak.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.IndBak.Location = New System.Drawing.Point(110, 216)
        Me.IndBak.Name = "IndBak"
        Me.IndBak.Size = New System.Drawing.Size(30, 20)
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(30, 245)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.Text = "Width:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(31, 318)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(37, 13)
        Me.Label12.Text = "Zoom:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IndZom
        '
        Me.IndZom.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HtmLyo.SetColumnSpan(Me.IndZom, 2)
        Me.IndZom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IndZom.FormattingEnabled = True
        Me.IndZom.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.IndZom.Location = New System.Drawing.Point(74, 268)
        Me.IndZom.Name = "IndZom"
        Me.IndZom.Size = New System.Drawing.Size(66, 21)
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(484, 126)
        Me.Label6.Margin = New System.Windows.Forms.Padding(1)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 13)
        Me.Label6.Text = "Size"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HdrHgt
        '
        Me.HdrHgt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HdrHgt.Location = New System.Drawing.Point(486, 143)
        Me.HdrHgt.Name = "HdrHgt"
        Me.HdrHgt.Size = New System.Drawing.Size(44, 20)
        Me.HdrHgt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.HdrHgt.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'FtrHgt
        '
        Me.FtrHgt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FtrHgt.Location = New System.Drawing.Point(486, 170)
        Me.FtrHgt.Name = "FtrHgt"
        Me.FtrHgt.Size = New System.Drawing.Size(44, 20)
        Me.FtrHgt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.FtrHgt.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'IndWid
        '
        Me.IndWid.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HtmLyo.SetColumnSpan(Me.IndWid, 2)
        Me.IndWid.Location = New System.Drawing.Point(74, 242)
        Me.IndWid.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.IndWid.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.IndWid.Name = "IndWid"
        Me.IndWid.Size = New System.Drawing.Size(66, 20)
        Me.IndWid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.IndWid.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'ShoNow
        '
        Me.ShoNow.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ShoNow.AutoSize = True
        Me.ShoNow.Location = New System.Drawing.Point(24, 128)
        Me.ShoNow.Margin = New System.Windows.Forms.Padding(24, 3, 3, 3)
        Me.ShoNow.Name = "ShoNow"
        Me.ShoNow.Size = New System.Drawing.Size(243, 17)
        Me.ShoNow.Text = "Launch file in default application after creation"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ShoHlp.Location = New System.Drawing.Point(3, 433)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(72, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 5
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.ImgPan, 0, 0)
        Me.FrmLyo.Controls.Add(Me.Cancel, 4, 2)
        Me.FrmLyo.Controls.Add(Me.PrgFor, 3, 2)
        Me.FrmLyo.Controls.Add(Me.PrgBak, 2, 2)
        Me.FrmLyo.Controls.Add(Me.HorLin, 0, 1)
        Me.FrmLyo.Controls.Add(Me.ShoHlp, 0, 2)
        Me.FrmLyo.Controls.Add(Me.TabCon, 1, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(707, 460)
        '
        'ImgPan
        '
        Me.ImgPan.BackgroundImage = CType(resources.GetObject("ImgPan.BackgroundImage"), System.Drawing.Image)
        Me.ImgPan.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ImgPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ImgPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImgPan.Location = New System.Drawing.Point(3, 3)
        Me.ImgPan.Name = "ImgPan"
        Me.ImgPan.Size = New System.Drawing.Size(160, 416)
        '
        'Cancel
        '
        Me.Cancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(632, 433)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(72, 24)
        Me.Cancel.Text = "Cancel"
        '
        'PrgFor
        '
        Me.PrgFor.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PrgFor.Location = New System.Drawing.Point(554, 433)
        Me.PrgFor.Name = "PrgFor"
        Me.PrgFor.Size = New System.Drawing.Size(72, 24)
        Me.PrgFor.Text = "Next >"
        '
        'PrgBak
        '
        Me.PrgBak.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PrgBak.Enabled = False
        Me.PrgBak.Location = New System.Drawing.Point(476, 433)
        Me.PrgBak.Name = "PrgBak"
        Me.PrgBak.Size = New System.Drawing.Size(72, 24)
        Me.PrgBak.Text = "< Back"
        '
        'HorLin
        '
        Me.HorLin.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FrmLyo.SetColumnSpan(Me.HorLin, 5)
        Me.HorLin.Location = New System.Drawing.Point(3, 425)
        Me.HorLin.Name = "HorLin"
        Me.HorLin.Size = New System.Drawing.Size(701, 2)
        '
        'TabCon
        '
        Me.TabCon.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabCon.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.FrmLyo.SetColumnSpan(Me.TabCon, 4)
        Me.TabCon.Controls.Add(Me.TabBeg)
        Me.TabCon.Controls.Add(Me.TabGeo)
        Me.TabCon.Controls.Add(Me.TabLea)
        Me.TabCon.Controls.Add(Me.TabHtm)
        Me.TabCon.Controls.Add(Me.TabKml)
        Me.TabCon.Controls.Add(Me.TabFin)
        Me.TabCon.Location = New System.Drawing.Point(166, 0)
        Me.TabCon.Margin = New System.Windows.Forms.Padding(0)
        Me.TabCon.Multiline = True
        Me.TabCon.Name = "TabCon"
        Me.TabCon.Padding = New System.Drawing.Point(0, 0)
        Me.TabCon.SelectedIndex = 0
        Me.TabCon.Size = New System.Drawing.Size(541, 422)
        '
        'TabBeg
        '
        Me.TabBeg.BackColor = System.Drawing.SystemColors.Control
        Me.TabBeg.Controls.Add(Me.BegLyo)
        Me.TabBeg.Location = New System.Drawing.Point(4, 25)
        Me.TabBeg.Margin = New System.Windows.Forms.Padding(0)
        Me.TabBeg.Name = "TabBeg"
        Me.TabBeg.Size = New System.Drawing.Size(533, 393)
        Me.TabBeg.Text = "Begin"
        '
        'BegLyo
        '
        Me.BegLyo.ColumnCount = 2
        Me.BegLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BegLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BegLyo.Controls.Add(Me.BegPan, 0, 0)
        Me.BegLyo.Controls.Add(Me.OutKml, 0, 1)
        Me.BegLyo.Controls.Add(Me.OutGmp, 0, 2)
        Me.BegLyo.Controls.Add(Me.GmpLb1, 0, 3)
        Me.BegLyo.Controls.Add(Me.GmpKey, 0, 4)
        Me.BegLyo.Controls.Add(Me.GmpBro, 1, 4)
        Me.BegLyo.Controls.Add(Me.GmpLb2, 0, 5)
        Me.BegLyo.Controls.Add(Me.GmpOpt, 0, 6)
        Me.BegLyo.Controls.Add(Me.OutLea, 0, 7)
        Me.BegLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BegLyo.Location = New System.Drawing.Point(0, 0)
        Me.BegLyo.Name = "BegLyo"
        Me.BegLyo.RowCount = 9
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.BegLyo.Size = New System.Drawing.Size(533, 393)
        '
        'BegPan
        '
        Me.BegPan.BackColor = System.Drawing.SystemColors.ControlLight
        Me.BegPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BegLyo.SetColumnSpan(Me.BegPan, 2)
        Me.BegPan.Controls.Add(Me.BegLbl)
        Me.BegPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BegPan.Location = New System.Drawing.Point(3, 3)
        Me.BegPan.Name = "BegPan"
        Me.BegPan.Padding = New System.Windows.Forms.Padding(3)
        Me.BegPan.Size = New System.Drawing.Size(527, 54)
        '
        'BegLbl
        '
        Me.BegLbl.BackColor = System.Drawing.SystemColors.ControlLight
        Me.BegLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BegLbl.Location = New System.Drawing.Point(3, 3)
        Me.BegLbl.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.BegLbl.Name = "BegLbl"
        Me.BegLbl.Size = New System.Drawing.Size(517, 44)
        Me.BegLbl.Text = "This wizard will publish your current drawing to one of the following target envi" & _
            "ronments.  Additional options will be available depending on the output choice."
        '
        'OutKml
        '
        Me.OutKml.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutKml.AutoSize = True
        Me.OutKml.Location = New System.Drawing.Point(6, 63)
        Me.OutKml.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.OutKml.Name = "OutKml"
        Me.OutKml.Size = New System.Drawing.Size(396, 16)
        Me.OutKml.Text = "Keyhole Markup Language (KML) file suitable for ArcGIS Earth or Google Earth"
        '
        'OutGmp
        '
        Me.OutGmp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutGmp.AutoSize = True
        Me.OutGmp.Location = New System.Drawing.Point(6, 85)
        Me.OutGmp.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.OutGmp.Name = "OutGmp"
        Me.OutGmp.Size = New System.Drawing.Size(394, 16)
        Me.OutGmp.Text = "Hypertext Markup Language (HTM) file with Google Maps background options"
        '
        'GmpLb1
        '
        Me.GmpLb1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GmpLb1.AutoSize = True
        Me.GmpLb1.Location = New System.Drawing.Point(24, 107)
        Me.GmpLb1.Margin = New System.Windows.Forms.Padding(24, 3, 3, 3)
        Me.GmpLb1.Name = "GmpLb1"
        Me.GmpLb1.Size = New System.Drawing.Size(394, 13)
        Me.GmpLb1.Text = "Google Maps requires an API key.  Enter it below or click the button to obtain one" & _
            "."
        Me.GmpLb1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GmpKey
        '
        Me.GmpKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GmpKey.Location = New System.Drawing.Point(24, 126)
        Me.GmpKey.Margin = New System.Windows.Forms.Padding(24, 3, 3, 3)
        Me.GmpKey.Name = "GmpKey"
        Me.GmpKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.GmpKey.Size = New System.Drawing.Size(476, 20)
        '
        'GmpBro
        '
        Me.GmpBro.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GmpBro.Location = New System.Drawing.Point(506, 126)
        Me.GmpBro.Name = "GmpBro"
        Me.GmpBro.Size = New System.Drawing.Size(24, 21)
        Me.GmpBro.Text = "..."
        '
        'GmpLb2
        '
        Me.GmpLb2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GmpLb2.AutoSize = True
        Me.GmpLb2.Location = New System.Drawing.Point(24, 153)
        Me.GmpLb2.Margin = New System.Windows.Forms.Padding(24, 3, 3, 3)
        Me.GmpLb2.Name = "GmpLb2"
        Me.GmpLb2.Size = New System.Drawing.Size(322, 13)
        Me.GmpLb2.Text = "Google Maps has a background option, choose from the list below."
        Me.GmpLb2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GmpOpt
        '
        Me.GmpOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GmpOpt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GmpOpt.FormattingEnabled = True
        Me.GmpOpt.Items.AddRange(New Object() {"ROADMAP displays the default road map view. This is the default map type.", "SATELLITE displays Google Earth satellite images.", "HYBRID displays a mixture of normal and satellite views.", "TERRAIN displays a physical map based on terrain information."})
        Me.GmpOpt.Location = New System.Drawing.Point(24, 172)
        Me.GmpOpt.Margin = New System.Windows.Forms.Padding(24, 3, 3, 3)
        Me.GmpOpt.Name = "GmpOpt"
        Me.GmpOpt.Size = New System.Drawing.Size(476, 21)
        '
        'OutLea
        '
        Me.OutLea.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutLea.AutoSize = True
        Me.OutLea.Location = New System.Drawing.Point(6, 199)
        Me.OutLea.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.OutLea.Name = "OutLea"
        Me.OutLea.Size = New System.Drawing.Size(365, 16)
        Me.OutLea.Text = "Hypertext Markup Language (HTM) file with Leaflet scrolling map control" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TabGeo
        '
        Me.TabGeo.Controls.Add(Me.GeoLyo)
        Me.TabGeo.Location = New System.Drawing.Point(4, 25)
        Me.TabGeo.Margin = New System.Windows.Forms.Padding(0)
        Me.TabGeo.Name = "TabGeo"
        Me.TabGeo.Size = New System.Drawing.Size(533, 393)
        Me.TabGeo.Text = "Geometry"
        '
        'GeoLyo
        '
        Me.GeoLyo.ColumnCount = 5
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GeoLyo.Controls.Add(Me.Label23, 0, 6)
        Me.GeoLyo.Controls.Add(Me.GeoPan, 0, 0)
        Me.GeoLyo.Controls.Add(Me.Label29, 0, 1)
        Me.GeoLyo.Controls.Add(Me.GeoUsl, 0, 4)
        Me.GeoLyo.Controls.Add(Me.GeoLay, 1, 5)
        Me.GeoLyo.Controls.Add(Me.LayBar, 4, 5)
        Me.GeoLyo.Controls.Add(Me.GeoUsd, 0, 2)
        Me.GeoLyo.Controls.Add(Me.GeoSel, 1, 3)
        Me.GeoLyo.Controls.Add(Me.Label32, 1, 10)
        Me.GeoLyo.Controls.Add(Me.ColAdj, 2, 10)
        Me.GeoLyo.Controls.Add(Me.Label31, 1, 9)
        Me.GeoLyo.Controls.Add(Me.LinWid, 2, 9)
        Me.GeoLyo.Controls.Add(Me.Label2, 1, 7)
        Me.GeoLyo.Controls.Add(Me.FilFlo, 1, 8)
        Me.GeoLyo.Controls.Add(Me.GeoFpv, 2, 8)
        Me.GeoLyo.Controls.Add(Me.GeoFlb, 3, 8)
        Me.GeoLyo.Controls.Add(Me.GeoEdg, 3, 9)
        Me.GeoLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeoLyo.Location = New System.Drawing.Point(0, 0)
        Me.GeoLyo.Name = "GeoLyo"
        Me.GeoLyo.RowCount = 11
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.Size = New System.Drawing.Size(533, 393)
        '
        'Label23
        '
        Me.Label23.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label23.AutoSize = True
        Me.GeoLyo.SetColumnSpan(Me.Label23, 5)
        Me.Label23.Location = New System.Drawing.Point(3, 285)
        Me.Label23.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(360, 13)
        Me.Label23.Text = "There are additional geometry formatting options below to affect the output."
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GeoPan
        '
        Me.GeoPan.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GeoPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GeoLyo.SetColumnSpan(Me.GeoPan, 5)
        Me.GeoPan.Controls.Add(Me.GeoLbl)
        Me.GeoPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeoPan.Location = New System.Drawing.Point(3, 3)
        Me.GeoPan.Name = "GeoPan"
        Me.GeoPan.Padding = New System.Windows.Forms.Padding(3)
        Me.GeoPan.Size = New System.Drawing.Size(527, 54)
        '
        'GeoLbl
        '
        Me.GeoLbl.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GeoLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeoLbl.Location = New System.Drawing.Point(3, 3)
        Me.GeoLbl.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.GeoLbl.Name = "GeoLbl"
        Me.GeoLbl.Size = New System.Drawing.Size(517, 44)
        Me.GeoLbl.Text = "Designate the geometry you wish to publish.   You can select specific objects in " & _
            "model space, or designate specific layers."
        '
        'Label29
        '
        Me.Label29.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label29.AutoSize = True
        Me.GeoLyo.SetColumnSpan(Me.Label29, 5)
        Me.Label29.Location = New System.Drawing.Point(3, 61)
        Me.Label29.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(482, 13)
        Me.Label29.Text = "You can select objects to publish in the drawing or use all model space objects (" & _
            "in designated layers)."
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GeoUsl
        '
        Me.GeoUsl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GeoUsl.AutoSize = True
        Me.GeoLyo.SetColumnSpan(Me.GeoUsl, 2)
        Me.GeoUsl.Location = New System.Drawing.Point(3, 131)
        Me.GeoUsl.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.GeoUsl.Name = "GeoUsl"
        Me.GeoUsl.Size = New System.Drawing.Size(97, 17)
        Me.GeoUsl.Text = "Specific Layers"
        '
        'GeoLay
        '
        Me.GeoLyo.SetColumnSpan(Me.GeoLay, 3)
        Me.GeoLay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeoLay.FormattingEnabled = True
        Me.GeoLay.Location = New System.Drawing.Point(19, 151)
        Me.GeoLay.Name = "GeoLay"
        Me.GeoLay.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.GeoLay.Size = New System.Drawing.Size(488, 128)
        Me.GeoLay.Sorted = True
        '
        'LayBar
        '
        Me.LayBar.Dock = System.Windows.Forms.DockStyle.None
        Me.LayBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LayBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LayAll, Me.LayNon})
        Me.LayBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.LayBar.Location = New System.Drawing.Point(510, 148)
        Me.LayBar.Name = "LayBar"
        Me.LayBar.Padding = New System.Windows.Forms.Padding(0)
        Me.LayBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.LayBar.Size = New System.Drawing.Size(23, 48)
        '
        'LayAll
        '
        Me.LayAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LayAll.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.LayAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.LayAll.Name = "LayAll"
        Me.LayAll.Size = New System.Drawing.Size(22, 20)
        Me.LayAll.Text = "Select All"
        '
        'LayNon
        '
        Me.LayNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LayNon.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.LayNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.LayNon.Name = "LayNon"
        Me.LayNon.Size = New System.Drawing.Size(22, 20)
        Me.LayNon.Text = "Clear All"
        '
        'GeoUsd
        '
        Me.GeoUsd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GeoUsd.AutoSize = True
        Me.GeoLyo.SetColumnSpan(Me.GeoUsd, 2)
        Me.GeoUsd.Location = New System.Drawing.Point(3, 78)
        Me.GeoUsd.Name = "GeoUsd"
        Me.GeoUsd.Size = New System.Drawing.Size(108, 17)
        Me.GeoUsd.Text = "Select in Drawing"
        '
        'GeoSel
        '
        Me.GeoSel.Location = New System.Drawing.Point(19, 101)
        Me.GeoSel.Name = "GeoSel"
        Me.GeoSel.Size = New System.Drawing.Size(99, 24)
        Me.GeoSel.Text = "< Select"
        '
        'Label32
        '
        Me.Label32.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(19, 373)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(266, 13)
        Me.Label32.Text = "Color brightness adjustment factor (1.00 is unchanged)."
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColAdj
        '
        Me.ColAdj.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ColAdj.DecimalPlaces = 2
        Me.ColAdj.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.ColAdj.Location = New System.Drawing.Point(291, 370)
        Me.ColAdj.Maximum = New Decimal(New Integer() {20, 0, 0, 65536})
        Me.ColAdj.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.ColAdj.Name = "ColAdj"
        Me.ColAdj.Size = New System.Drawing.Size(48, 20)
        Me.ColAdj.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColAdj.Value = New Decimal(New Integer() {10, 0, 0, 65536})
        '
        'Label31
        '
        Me.Label31.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(19, 347)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(233, 13)
        Me.Label31.Text = "Output line width value in pixels (1.00 is default)."
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LinWid
        '
        Me.LinWid.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LinWid.DecimalPlaces = 2
        Me.LinWid.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.LinWid.Location = New System.Drawing.Point(291, 344)
        Me.LinWid.Maximum = New Decimal(New Integer() {250, 0, 0, 65536})
        Me.LinWid.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.LinWid.Name = "LinWid"
        Me.LinWid.Size = New System.Drawing.Size(48, 20)
        Me.LinWid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.LinWid.Value = New Decimal(New Integer() {10, 0, 0, 65536})
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 302)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.Text = "Closed polyline fill option:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FilFlo
        '
        Me.FilFlo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilFlo.Controls.Add(Me.GeoFno)
        Me.FilFlo.Controls.Add(Me.GeoFal)
        Me.FilFlo.Controls.Add(Me.GeoFda)
        Me.FilFlo.Location = New System.Drawing.Point(36, 315)
        Me.FilFlo.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.FilFlo.Name = "FilFlo"
        Me.FilFlo.Size = New System.Drawing.Size(252, 26)
        '
        'GeoFno
        '
        Me.GeoFno.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GeoFno.AutoSize = True
        Me.GeoFno.Location = New System.Drawing.Point(3, 3)
        Me.GeoFno.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.GeoFno.Name = "GeoFno"
        Me.GeoFno.Size = New System.Drawing.Size(51, 17)
        Me.GeoFno.Text = "None"
        '
        'GeoFal
        '
        Me.GeoFal.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GeoFal.AutoSize = True
        Me.GeoFal.Location = New System.Drawing.Point(60, 3)
        Me.GeoFal.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.GeoFal.Name = "GeoFal"
        Me.GeoFal.Size = New System.Drawing.Size(36, 17)
        Me.GeoFal.Text = "All"
        '
        'GeoFda
        '
        Me.GeoFda.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GeoFda.AutoSize = True
        Me.GeoFda.Location = New System.Drawing.Point(102, 3)
        Me.GeoFda.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.GeoFda.Name = "GeoFda"
        Me.GeoFda.Size = New System.Drawing.Size(48, 17)
        Me.GeoFda.Text = "Data"
        '
        'GeoFpv
        '
        Me.GeoFpv.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GeoFpv.DecimalPlaces = 1
        Me.GeoFpv.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.GeoFpv.Location = New System.Drawing.Point(291, 318)
        Me.GeoFpv.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.GeoFpv.Name = "GeoFpv"
        Me.GeoFpv.Size = New System.Drawing.Size(48, 20)
        Me.GeoFpv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.GeoFpv.Value = New Decimal(New Integer() {500, 0, 0, 65536})
        '
        'GeoFlb
        '
        Me.GeoFlb.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GeoFlb.AutoSize = True
        Me.GeoFlb.Location = New System.Drawing.Point(345, 321)
        Me.GeoFlb.Name = "GeoFlb"
        Me.GeoFlb.Size = New System.Drawing.Size(15, 13)
        Me.GeoFlb.Text = "%"
        Me.GeoFlb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GeoEdg
        '
        Me.GeoEdg.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GeoEdg.AutoSize = True
        Me.GeoEdg.Location = New System.Drawing.Point(345, 345)
        Me.GeoEdg.Name = "GeoEdg"
        Me.GeoEdg.Size = New System.Drawing.Size(111, 17)
        Me.GeoEdg.Text = "Draw Face Edges"
        '
        'TabLea
        '
        Me.TabLea.Controls.Add(Me.LeaLyo)
        Me.TabLea.Location = New System.Drawing.Point(4, 25)
        Me.TabLea.Name = "TabLea"
        Me.TabLea.Size = New System.Drawing.Size(533, 393)
        Me.TabLea.Text = "Leaflet"
        '
        'LeaLyo
        '
        Me.LeaLyo.ColumnCount = 1
        Me.LeaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LeaLyo.Controls.Add(Me.LeaPan, 0, 0)
        Me.LeaLyo.Controls.Add(Me.LeaOvl, 0, 4)
        Me.LeaLyo.Controls.Add(Me.Label17, 0, 3)
        Me.LeaLyo.Controls.Add(Me.Label16, 0, 1)
        Me.LeaLyo.Controls.Add(Me.LeaBak, 0, 2)
        Me.LeaLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeaLyo.Location = New System.Drawing.Point(0, 0)
        Me.LeaLyo.Name = "LeaLyo"
        Me.LeaLyo.RowCount = 5
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LeaLyo.Size = New System.Drawing.Size(533, 393)
        '
        'LeaPan
        '
        Me.LeaPan.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LeaPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LeaPan.Controls.Add(Me.LeaLbl)
        Me.LeaPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeaPan.Location = New System.Drawing.Point(3, 3)
        Me.LeaPan.Name = "LeaPan"
        Me.LeaPan.Padding = New System.Windows.Forms.Padding(3)
        Me.LeaPan.Size = New System.Drawing.Size(527, 54)
        '
        'LeaLbl
        '
        Me.LeaLbl.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LeaLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeaLbl.Location = New System.Drawing.Point(3, 3)
        Me.LeaLbl.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.LeaLbl.Name = "LeaLbl"
        Me.LeaLbl.Size = New System.Drawing.Size(517, 44)
        Me.LeaLbl.Text = resources.GetString("LeaLbl.Text")
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 116)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(216, 13)
        Me.Label17.Text = "Optionally select transparent overlays below."
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 65)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(274, 13)
        Me.Label16.Text = "Optionally select the background you want to use below."
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabHtm
        '
        Me.TabHtm.Controls.Add(Me.HtmLyo)
        Me.TabHtm.Location = New System.Drawing.Point(4, 25)
        Me.TabHtm.Name = "TabHtm"
        Me.TabHtm.Size = New System.Drawing.Size(533, 393)
        Me.TabHtm.Text = "Html"
        '
        'HtmLyo
        '
        Me.HtmLyo.ColumnCount = 7
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.HtmLyo.Controls.Add(Me.Label26, 0, 11)
        Me.HtmLyo.Controls.Add(Me.Label21, 0, 7)
        Me.HtmLyo.Controls.Add(Me.IndBak, 3, 8)
        Me.HtmLyo.Controls.Add(Me.IndFor, 2, 8)
        Me.HtmLyo.Controls.Add(Me.FtrTxt, 4, 6)
        Me.HtmLyo.Controls.Add(Me.HdrTxt, 4, 5)
        Me.HtmLyo.Controls.Add(Me.FtrBak, 3, 6)
        Me.HtmLyo.Controls.Add(Me.FtrFor, 2, 6)
        Me.HtmLyo.Controls.Add(Me.HdrBak, 3, 5)
        Me.HtmLyo.Controls.Add(Me.Panel1, 0, 0)
        Me.HtmLyo.Controls.Add(Me.HdrFor, 2, 5)
        Me.HtmLyo.Controls.Add(Me.Label14, 0, 1)
        Me.HtmLyo.Controls.Add(Me.Label20, 0, 3)
        Me.HtmLyo.Controls.Add(Me.FntNam, 2, 2)
        Me.HtmLyo.Controls.Add(Me.Label10, 2, 4)
        Me.HtmLyo.Controls.Add(Me.Label8, 3, 4)
        Me.HtmLyo.Controls.Add(Me.Label7, 4, 4)
        Me.HtmLyo.Controls.Add(Me.Label4, 1, 2)
        Me.HtmLyo.Controls.Add(Me.HdrLbl, 1, 5)
        Me.HtmLyo.Controls.Add(Me.FtrLbl, 1, 6)
        Me.HtmLyo.Controls.Add(Me.Label22, 1, 8)
        Me.HtmLyo.Controls.Add(Me.Label12, 1, 12)
        Me.HtmLyo.Controls.Add(Me.ZomIni, 2, 12)
        Me.HtmLyo.Controls.Add(Me.Label5, 1, 9)
        Me.HtmLyo.Controls.Add(Me.IndWid, 2, 9)
        Me.HtmLyo.Controls.Add(Me.Label1, 1, 10)
        Me.HtmLyo.Controls.Add(Me.IndZom, 2, 10)
        Me.HtmLyo.Controls.Add(Me.Label27, 4, 9)
        Me.HtmLyo.Controls.Add(Me.RngLbl, 4, 12)
        Me.HtmLyo.Controls.Add(Me.Label28, 4, 10)
        Me.HtmLyo.Controls.Add(Me.Label15, 5, 2)
        Me.HtmLyo.Controls.Add(Me.FntSiz, 6, 2)
        Me.HtmLyo.Controls.Add(Me.Label6, 6, 4)
        Me.HtmLyo.Controls.Add(Me.HdrHgt, 6, 5)
        Me.HtmLyo.Controls.Add(Me.FtrHgt, 6, 6)
        Me.HtmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HtmLyo.Location = New System.Drawing.Point(0, 0)
        Me.HtmLyo.Name = "HtmLyo"
        Me.HtmLyo.RowCount = 14
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HtmLyo.Size = New System.Drawing.Size(533, 393)
        '
        'Label26
        '
        Me.Label26.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label26.AutoSize = True
        Me.HtmLyo.SetColumnSpan(Me.Label26, 8)
        Me.Label26.Location = New System.Drawing.Point(3, 295)
        Me.Label26.Margin = New System.Windows.Forms.Padding(3)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(110, 13)
        Me.Label26.Text = "Map area parameters:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label21.AutoSize = True
        Me.HtmLyo.SetColumnSpan(Me.Label21, 8)
        Me.Label21.Location = New System.Drawing.Point(3, 197)
        Me.Label21.Margin = New System.Windows.Forms.Padding(3)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(165, 13)
        Me.Label21.Text = "Index parameters (left side menu):"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HtmLyo.SetColumnSpan(Me.Panel1, 8)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(527, 54)
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Location = New System.Drawing.Point(3, 3)
        Me.Label9.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(517, 44)
        Me.Label9.Text = "The HTML output is a single file with divisions for header, index, map and footer" & _
            ".  You can specify colors fonts and more to match your existing web page appeara" & _
            "nce."
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label14.AutoSize = True
        Me.HtmLyo.SetColumnSpan(Me.Label14, 8)
        Me.Label14.Location = New System.Drawing.Point(3, 63)
        Me.Label14.Margin = New System.Windows.Forms.Padding(3)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(224, 13)
        Me.Label14.Text = "Font parameters (affects the entire document):"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label20.AutoSize = True
        Me.HtmLyo.SetColumnSpan(Me.Label20, 8)
        Me.Label20.Location = New System.Drawing.Point(3, 109)
        Me.Label20.Margin = New System.Windows.Forms.Padding(3)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(151, 13)
        Me.Label20.Text = "Header and footer parameters:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(29, 219)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(39, 13)
        Me.Label22.Text = "Colors:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label27
        '
        Me.Label27.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(146, 245)
        Me.Label27.Margin = New System.Windows.Forms.Padding(3)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(15, 13)
        Me.Label27.Text = "%"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RngLbl
        '
        Me.RngLbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RngLbl.AutoSize = True
        Me.RngLbl.Location = New System.Drawing.Point(146, 318)
        Me.RngLbl.Margin = New System.Windows.Forms.Padding(3)
        Me.RngLbl.Name = "RngLbl"
        Me.RngLbl.Size = New System.Drawing.Size(28, 13)
        Me.RngLbl.Text = "1-20"
        Me.RngLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label28
        '
        Me.Label28.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(146, 272)
        Me.Label28.Margin = New System.Windows.Forms.Padding(3)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(28, 13)
        Me.Label28.Text = "1-20"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabKml
        '
        Me.TabKml.Controls.Add(Me.KmlLyo)
        Me.TabKml.Location = New System.Drawing.Point(4, 25)
        Me.TabKml.Name = "TabKml"
        Me.TabKml.Size = New System.Drawing.Size(533, 393)
        Me.TabKml.Text = "KML"
        '
        'KmlLyo
        '
        Me.KmlLyo.ColumnCount = 2
        Me.KmlLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.KmlLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.KmlLyo.Controls.Add(Me.Label33, 0, 5)
        Me.KmlLyo.Controls.Add(Me.KmlFrm, 0, 1)
        Me.KmlLyo.Controls.Add(Me.HypFrm, 0, 2)
        Me.KmlLyo.Controls.Add(Me.KmlPan, 0, 0)
        Me.KmlLyo.Controls.Add(Me.KmlPrp, 0, 6)
        Me.KmlLyo.Controls.Add(Me.Label34, 0, 3)
        Me.KmlLyo.Controls.Add(Me.KmlAsc, 0, 4)
        Me.KmlLyo.Controls.Add(Me.KmlNod, 0, 7)
        Me.KmlLyo.Controls.Add(Me.KmlZip, 1, 4)
        Me.KmlLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KmlLyo.Location = New System.Drawing.Point(0, 0)
        Me.KmlLyo.Name = "KmlLyo"
        Me.KmlLyo.RowCount = 8
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.KmlLyo.Size = New System.Drawing.Size(533, 393)
        '
        'Label33
        '
        Me.Label33.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label33.AutoSize = True
        Me.KmlLyo.SetColumnSpan(Me.Label33, 2)
        Me.Label33.Location = New System.Drawing.Point(3, 339)
        Me.Label33.Margin = New System.Windows.Forms.Padding(3)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(425, 13)
        Me.Label33.Text = "Object properties can usually be examined in the target application by clicking t" & _
            "he object."
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'KmlFrm
        '
        Me.KmlLyo.SetColumnSpan(Me.KmlFrm, 2)
        Me.KmlFrm.Controls.Add(Me.KmlGrd)
        Me.KmlFrm.Controls.Add(Me.BlkBar)
        Me.KmlFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KmlFrm.Location = New System.Drawing.Point(3, 63)
        Me.KmlFrm.Name = "KmlFrm"
        Me.KmlFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 9)
        Me.KmlFrm.Size = New System.Drawing.Size(527, 178)
        Me.KmlFrm.Text = "Block Images"
        '
        'KmlGrd
        '
        Me.KmlGrd.AllowUserToResizeRows = False
        Me.KmlGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.KmlGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.KmlGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.KmlGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.KmlGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.BlkNam, Me.ImgFil, Me.ImgScl, Me.ImgCol})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.KmlGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.KmlGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KmlGrd.Location = New System.Drawing.Point(9, 42)
        Me.KmlGrd.MultiSelect = False
        Me.KmlGrd.Name = "KmlGrd"
        Me.KmlGrd.RowHeadersWidth = 26
        Me.KmlGrd.RowTemplate.Height = 20
        Me.KmlGrd.Size = New System.Drawing.Size(509, 127)
        '
        'BlkNam
        '
        Me.BlkNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.BlkNam.HeaderText = "Block"
        Me.BlkNam.Name = "BlkNam"
        Me.BlkNam.Width = 59
        '
        'ImgFil
        '
        Me.ImgFil.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ImgFil.HeaderText = "Image File"
        Me.ImgFil.Name = "ImgFil"
        '
        'ImgScl
        '
        Me.ImgScl.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ImgScl.HeaderText = "Scale"
        Me.ImgScl.Name = "ImgScl"
        Me.ImgScl.Width = 59
        '
        'ImgCol
        '
        Me.ImgCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ImgCol.HeaderText = "Color"
        Me.ImgCol.Name = "ImgCol"
        Me.ImgCol.Width = 37
        '
        'BlkBar
        '
        Me.BlkBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BlkBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KmlOpn, Me.KmlSav, Me.SepOne, Me.KmlBlk, Me.KmlImg, Me.SepTwo, Me.KmlBro, Me.KmlTbl, Me.KmlExl, Me.KmlWrd})
        Me.BlkBar.Location = New System.Drawing.Point(9, 16)
        Me.BlkBar.Name = "BlkBar"
        Me.BlkBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BlkBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.BlkBar.Size = New System.Drawing.Size(509, 26)
        '
        'KmlOpn
        '
        Me.KmlOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KmlOpn.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.KmlOpn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.KmlOpn.Name = "KmlOpn"
        Me.KmlOpn.Size = New System.Drawing.Size(23, 20)
        Me.KmlOpn.Tag = "OPEN"
        Me.KmlOpn.Text = "Load Settings ..."
        '
        'KmlSav
        '
        Me.KmlSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KmlSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.KmlSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.KmlSav.Name = "KmlSav"
        Me.KmlSav.Size = New System.Drawing.Size(23, 20)
        Me.KmlSav.Tag = "SAVE"
        Me.KmlSav.Text = "Save Settings ..."
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'KmlBlk
        '
        Me.KmlBlk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KmlBlk.Image = Global.TorneTix.My.Resources.Resources.BLOCK1_DK
        Me.KmlBlk.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.KmlBlk.Name = "KmlBlk"
        Me.KmlBlk.Size = New System.Drawing.Size(23, 20)
        Me.KmlBlk.Tag = "BLOCK"
        Me.KmlBlk.Text = "Select Block ..."
        '
        'KmlImg
        '
        Me.KmlImg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KmlImg.Image = Global.TorneTix.My.Resources.Resources.IMAGE_DK
        Me.KmlImg.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.KmlImg.Name = "KmlImg"
        Me.KmlImg.Size = New System.Drawing.Size(23, 20)
        Me.KmlImg.Tag = "IMAGE"
        Me.KmlImg.Text = "Select Image ..."
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'KmlBro
        '
        Me.KmlBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KmlBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.KmlBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.KmlBro.Name = "KmlBro"
        Me.KmlBro.Size = New System.Drawing.Size(23, 20)
        Me.KmlBro.Tag = "PRINT"
        Me.KmlBro.Text = "Display in Browser"
        '
        'KmlTbl
        '
        Me.KmlTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KmlTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.KmlTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.KmlTbl.Name = "KmlTbl"
        Me.KmlTbl.Size = New System.Drawing.Size(23, 20)
        Me.KmlTbl.Tag = "CAD"
        Me.KmlTbl.Text = "Send to CAD"
        '
        'KmlExl
        '
        Me.KmlExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KmlExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.KmlExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.KmlExl.Name = "KmlExl"
        Me.KmlExl.Size = New System.Drawing.Size(23, 20)
        Me.KmlExl.Tag = "EXCEL"
        Me.KmlExl.Text = "Send to Excel"
        '
        'KmlWrd
        '
        Me.KmlWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.KmlWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.KmlWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.KmlWrd.Name = "KmlWrd"
        Me.KmlWrd.Size = New System.Drawing.Size(23, 20)
        Me.KmlWrd.Tag = "WORD"
        Me.KmlWrd.Text = "Send to Word"
        '
        'HypFrm
        '
        Me.HypFrm.AutoSize = True
        Me.KmlLyo.SetColumnSpan(Me.HypFrm, 2)
        Me.HypFrm.Controls.Add(Me.HypLyo)
        Me.HypFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HypFrm.Location = New System.Drawing.Point(3, 247)
        Me.HypFrm.Name = "HypFrm"
        Me.HypFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.HypFrm.Size = New System.Drawing.Size(527, 48)
        Me.HypFrm.Text = "Image Hyperlinks"
        '
        'HypLyo
        '
        Me.HypLyo.AutoSize = True
        Me.HypLyo.ColumnCount = 6
        Me.HypLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HypLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HypLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HypLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.HypLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HypLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.HypLyo.Controls.Add(Me.KmlHgt, 5, 0)
        Me.HypLyo.Controls.Add(Me.KmlHlb, 4, 0)
        Me.HypLyo.Controls.Add(Me.KmlWid, 3, 0)
        Me.HypLyo.Controls.Add(Me.KmlWlb, 2, 0)
        Me.HypLyo.Controls.Add(Me.KmlEmb, 1, 0)
        Me.HypLyo.Controls.Add(Me.KmlLnk, 0, 0)
        Me.HypLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HypLyo.Location = New System.Drawing.Point(6, 16)
        Me.HypLyo.Name = "HypLyo"
        Me.HypLyo.RowCount = 1
        Me.HypLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HypLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.HypLyo.Size = New System.Drawing.Size(515, 26)
        '
        'KmlHgt
        '
        Me.KmlHgt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KmlHgt.Location = New System.Drawing.Point(386, 3)
        Me.KmlHgt.Name = "KmlHgt"
        Me.KmlHgt.Size = New System.Drawing.Size(126, 20)
        Me.KmlHgt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'KmlHlb
        '
        Me.KmlHlb.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.KmlHlb.AutoSize = True
        Me.KmlHlb.Location = New System.Drawing.Point(342, 6)
        Me.KmlHlb.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.KmlHlb.Name = "KmlHlb"
        Me.KmlHlb.Size = New System.Drawing.Size(41, 13)
        Me.KmlHlb.Text = "Height:"
        Me.KmlHlb.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'KmlWid
        '
        Me.KmlWid.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KmlWid.Location = New System.Drawing.Point(213, 3)
        Me.KmlWid.Name = "KmlWid"
        Me.KmlWid.Size = New System.Drawing.Size(125, 20)
        Me.KmlWid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'KmlWlb
        '
        Me.KmlWlb.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.KmlWlb.AutoSize = True
        Me.KmlWlb.Location = New System.Drawing.Point(172, 6)
        Me.KmlWlb.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.KmlWlb.Name = "KmlWlb"
        Me.KmlWlb.Size = New System.Drawing.Size(38, 13)
        Me.KmlWlb.Text = "Width:"
        Me.KmlWlb.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'KmlEmb
        '
        Me.KmlEmb.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KmlEmb.AutoSize = True
        Me.KmlEmb.Location = New System.Drawing.Point(84, 4)
        Me.KmlEmb.Name = "KmlEmb"
        Me.KmlEmb.Size = New System.Drawing.Size(84, 17)
        Me.KmlEmb.Text = "Show Image"
        '
        'KmlLnk
        '
        Me.KmlLnk.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KmlLnk.AutoSize = True
        Me.KmlLnk.Location = New System.Drawing.Point(3, 4)
        Me.KmlLnk.Name = "KmlLnk"
        Me.KmlLnk.Size = New System.Drawing.Size(75, 17)
        Me.KmlLnk.Text = "Show Link"
        '
        'KmlPan
        '
        Me.KmlPan.BackColor = System.Drawing.SystemColors.ControlLight
        Me.KmlPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.KmlLyo.SetColumnSpan(Me.KmlPan, 2)
        Me.KmlPan.Controls.Add(Me.KmlLbl)
        Me.KmlPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KmlPan.Location = New System.Drawing.Point(3, 3)
        Me.KmlPan.Name = "KmlPan"
        Me.KmlPan.Padding = New System.Windows.Forms.Padding(3)
        Me.KmlPan.Size = New System.Drawing.Size(527, 54)
        '
        'KmlLbl
        '
        Me.KmlLbl.BackColor = System.Drawing.SystemColors.ControlLight
        Me.KmlLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KmlLbl.Location = New System.Drawing.Point(3, 3)
        Me.KmlLbl.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.KmlLbl.Name = "KmlLbl"
        Me.KmlLbl.Size = New System.Drawing.Size(517, 44)
        Me.KmlLbl.Text = "The Keyhole Markup Language file has several options.  You can specify different i" & _
            "mages for block inserts, specify how images are displayed and more."
        '
        'KmlPrp
        '
        Me.KmlPrp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KmlPrp.AutoSize = True
        Me.KmlLyo.SetColumnSpan(Me.KmlPrp, 2)
        Me.KmlPrp.Location = New System.Drawing.Point(24, 356)
        Me.KmlPrp.Margin = New System.Windows.Forms.Padding(24, 1, 3, 1)
        Me.KmlPrp.Name = "KmlPrp"
        Me.KmlPrp.Size = New System.Drawing.Size(206, 17)
        Me.KmlPrp.Text = "Include object properties in the export."
        '
        'Label34
        '
        Me.Label34.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label34.AutoSize = True
        Me.KmlLyo.SetColumnSpan(Me.Label34, 2)
        Me.Label34.Location = New System.Drawing.Point(3, 301)
        Me.Label34.Margin = New System.Windows.Forms.Padding(3)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(273, 13)
        Me.Label34.Text = "Output format can be compressed to reduce the file size."
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'KmlAsc
        '
        Me.KmlAsc.AutoSize = True
        Me.KmlAsc.Location = New System.Drawing.Point(24, 318)
        Me.KmlAsc.Margin = New System.Windows.Forms.Padding(24, 1, 3, 1)
        Me.KmlAsc.Name = "KmlAsc"
        Me.KmlAsc.Size = New System.Drawing.Size(130, 17)
        Me.KmlAsc.Text = "KML (UnCompressedi)"
        '
        'KmlNod
        '
        Me.KmlNod.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KmlNod.AutoSize = True
        Me.KmlLyo.SetColumnSpan(Me.KmlNod, 2)
        Me.KmlNod.Location = New System.Drawing.Point(24, 375)
        Me.KmlNod.Margin = New System.Windows.Forms.Padding(24, 1, 3, 1)
        Me.KmlNod.Name = "KmlNod"
        Me.KmlNod.Size = New System.Drawing.Size(189, 17)
        Me.KmlNod.Text = "Include records with no value data"
        '
        'KmlZip
        '
        Me.KmlZip.AutoSize = True
        Me.KmlZip.Location = New System.Drawing.Point(160, 318)
        Me.KmlZip.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.KmlZip.Name = "KmlZip"
        Me.KmlZip.Size = New System.Drawing.Size(115, 17)
        Me.KmlZip.Text = "KMZ (Compressed)"
        '
        'TabFin
        '
        Me.TabFin.Controls.Add(Me.FinLyo)
        Me.TabFin.Location = New System.Drawing.Point(4, 25)
        Me.TabFin.Name = "TabFin"
        Me.TabFin.Size = New System.Drawing.Size(533, 393)
        Me.TabFin.Text = "Finish"
        '
        'FinLyo
        '
        Me.FinLyo.ColumnCount = 2
        Me.FinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FinLyo.Controls.Add(Me.FinPan, 0, 0)
        Me.FinLyo.Controls.Add(Me.Label11, 0, 1)
        Me.FinLyo.Controls.Add(Me.FilNam, 0, 2)
        Me.FinLyo.Controls.Add(Me.FilSel, 1, 2)
        Me.FinLyo.Controls.Add(Me.ShoNow, 0, 4)
        Me.FinLyo.Controls.Add(Me.Label13, 0, 3)
        Me.FinLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FinLyo.Location = New System.Drawing.Point(0, 0)
        Me.FinLyo.Name = "FinLyo"
        Me.FinLyo.RowCount = 6
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FinLyo.Size = New System.Drawing.Size(533, 393)
        '
        'FinPan
        '
        Me.FinPan.BackColor = System.Drawing.SystemColors.ControlLight
        Me.FinPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FinPan.Controls.Add(Me.FinLbl)
        Me.FinPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FinPan.Location = New System.Drawing.Point(3, 3)
        Me.FinPan.Name = "FinPan"
        Me.FinPan.Padding = New System.Windows.Forms.Padding(3)
        Me.FinPan.Size = New System.Drawing.Size(497, 54)
        '
        'FinLbl
        '
        Me.FinLbl.BackColor = System.Drawing.SystemColors.ControlLight
        Me.FinLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FinLbl.Location = New System.Drawing.Point(3, 3)
        Me.FinLbl.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.FinLbl.Name = "FinLbl"
        Me.FinLbl.Size = New System.Drawing.Size(487, 44)
        Me.FinLbl.Text = resources.GetString("FinLbl.Text")
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 63)
        Me.Label11.Margin = New System.Windows.Forms.Padding(3)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(370, 13)
        Me.Label11.Text = "Specify the output file below, you can use the adjacent button to select a file."
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 109)
        Me.Label13.Margin = New System.Windows.Forms.Padding(3)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(350, 13)
        Me.Label13.Text = "Specify any final options below, then click the finish button at the bottom."
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MapPublish
        '
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(713, 466)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 300)
        Me.Name = "MapPublish"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Map Publish"
        Me.FrmLyo.ResumeLayout(False)
        Me.TabCon.ResumeLayout(False)
        Me.TabBeg.ResumeLayout(False)
        Me.BegLyo.ResumeLayout(False)
        Me.BegLyo.PerformLayout()
        Me.BegPan.ResumeLayout(False)
        Me.TabGeo.ResumeLayout(False)
        Me.GeoLyo.ResumeLayout(False)
        Me.GeoLyo.PerformLayout()
        Me.GeoPan.ResumeLayout(False)
        Me.LayBar.ResumeLayout(False)
        Me.LayBar.PerformLayout()
        Me.FilFlo.ResumeLayout(False)
        Me.FilFlo.PerformLayout()
        Me.TabLea.ResumeLayout(False)
        Me.LeaLyo.ResumeLayout(False)
        Me.LeaLyo.PerformLayout()
        Me.LeaPan.ResumeLayout(False)
        Me.TabHtm.ResumeLayout(False)
        Me.HtmLyo.ResumeLayout(False)
        Me.HtmLyo.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TabKml.ResumeLayout(False)
        Me.KmlLyo.ResumeLayout(False)
        Me.KmlLyo.PerformLayout()
        Me.KmlFrm.ResumeLayout(False)
        Me.KmlFrm.PerformLayout()
        Me.BlkBar.ResumeLayout(False)
        Me.BlkBar.PerformLayout()
        Me.HypFrm.ResumeLayout(False)
        Me.HypFrm.PerformLayout()
        Me.HypLyo.ResumeLayout(False)
        Me.HypLyo.PerformLayout()
        Me.KmlPan.ResumeLayout(False)
        Me.TabFin.ResumeLayout(False)
        Me.FinLyo.ResumeLayout(False)
        Me.FinLyo.PerformLayout()
        Me.FinPan.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
