<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class GeoBoreImport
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GeoBoreImport))
        Me.TabCon = New DotNetSupp.TabControlX()
        Me.ImpHol = New System.Windows.Forms.TabPage()
        Me.HolFrm = New System.Windows.Forms.GroupBox()
        Me.HolGrd = New System.Windows.Forms.DataGridView()
        Me.HolFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HolPth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HolRes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HolBar = New System.Windows.Forms.ToolStrip()
        Me.HolNew = New System.Windows.Forms.ToolStripButton()
        Me.HolAdd = New System.Windows.Forms.ToolStripButton()
        Me.ImpAsc = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.AscFrm = New System.Windows.Forms.GroupBox()
        Me.AscLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.AscGeo = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.AscHdr = New System.Windows.Forms.TextBox()
        Me.HdrLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.AscIds = New System.Windows.Forms.ComboBox()
        Me.AscEas = New System.Windows.Forms.ComboBox()
        Me.AscElv = New System.Windows.Forms.ComboBox()
        Me.AscNor = New System.Windows.Forms.ComboBox()
        Me.AscSe1 = New System.Windows.Forms.Button()
        Me.AscSe2 = New System.Windows.Forms.Button()
        Me.GeoLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.AscDes = New System.Windows.Forms.ComboBox()
        Me.AscCod = New System.Windows.Forms.ComboBox()
        Me.AscTh1 = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.AscTh2 = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.AscStr = New System.Windows.Forms.ComboBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.AscCom = New System.Windows.Forms.ComboBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.ImpAgs = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.AgsLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.AgsDbs = New System.Windows.Forms.TextBox()
        Me.AgsSel = New System.Windows.Forms.Button()
        Me.ImpGin = New System.Windows.Forms.TabPage()
        Me.GinLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.GinStf = New System.Windows.Forms.GroupBox()
        Me.GinStl = New System.Windows.Forms.TableLayoutPanel()
        Me.GinSmp = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GinCod = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.GinBot = New System.Windows.Forms.ComboBox()
        Me.GinDep = New System.Windows.Forms.ComboBox()
        Me.GinDes = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.GinStr = New System.Windows.Forms.ComboBox()
        Me.GinCom = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.GinDbf = New System.Windows.Forms.GroupBox()
        Me.GinDbl = New System.Windows.Forms.TableLayoutPanel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GinDbs = New System.Windows.Forms.TextBox()
        Me.GinSel = New System.Windows.Forms.Button()
        Me.GinEvl = New System.Windows.Forms.Button()
        Me.GinCst = New System.Windows.Forms.TextBox()
        Me.GinCss = New System.Windows.Forms.Button()
        Me.GinPtf = New System.Windows.Forms.GroupBox()
        Me.GinPtl = New System.Windows.Forms.TableLayoutPanel()
        Me.GinTot = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GinPts = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GinElv = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GinEas = New System.Windows.Forms.ComboBox()
        Me.GinNor = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GinNam = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TabCon.SuspendLayout()
        Me.ImpHol.SuspendLayout()
        Me.HolFrm.SuspendLayout()
        Me.HolBar.SuspendLayout()
        Me.ImpAsc.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.AscFrm.SuspendLayout()
        Me.AscLyo.SuspendLayout()
        Me.HdrLyo.SuspendLayout()
        Me.GeoLyo.SuspendLayout()
        Me.ImpAgs.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.AgsLyo.SuspendLayout()
        Me.ImpGin.SuspendLayout()
        Me.GinLyo.SuspendLayout()
        Me.GinStf.SuspendLayout()
        Me.GinStl.SuspendLayout()
        Me.GinDbf.SuspendLayout()
        Me.GinDbl.SuspendLayout()
        Me.GinPtf.SuspendLayout()
        Me.GinPtl.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabCon
        '
        Me.TabCon.Controls.Add(Me.ImpHol)
        Me.TabCon.Controls.Add(Me.ImpAsc)
        Me.TabCon.Controls.Add(Me.ImpAgs)
        Me.TabCon.Controls.Add(Me.ImpGin)
        Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCon.Location = New System.Drawing.Point(0, 0)
        Me.TabCon.Margin = New System.Windows.Forms.Padding(0)
        Me.TabCon.Name = "TabCon"
        Me.TabCon.SelectedIndex = 0
        Me.TabCon.Size = New System.Drawing.Size(579, 341)
        '
        'ImpHol
        '
        Me.ImpHol.BackColor = System.Drawing.SystemColors.Control
        Me.ImpHol.Controls.Add(Me.HolFrm)
        Me.ImpHol.Location = New System.Drawing.Point(4, 25)
        Me.ImpHol.Name = "ImpHol"
        Me.ImpHol.Size = New System.Drawing.Size(571, 312)
        Me.ImpHol.Text = "CorePro"
        '
        'HolFrm
        '
        Me.HolFrm.Controls.Add(Me.HolGrd)
        Me.HolFrm.Controls.Add(Me.HolBar)
        Me.HolFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HolFrm.Location = New System.Drawing.Point(0, 0)
        Me.HolFrm.Name = "HolFrm"
        Me.HolFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.HolFrm.Size = New System.Drawing.Size(571, 312)
        Me.HolFrm.Text = "Process Files"
        '
        'HolGrd
        '
        Me.HolGrd.AllowUserToAddRows = False
        Me.HolGrd.AllowUserToDeleteRows = False
        Me.HolGrd.AllowUserToResizeRows = False
        Me.HolGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.HolGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.HolGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.HolGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.HolFil, Me.HolPth, Me.HolRes})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.HolGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.HolGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HolGrd.Location = New System.Drawing.Point(6, 45)
        Me.HolGrd.Name = "HolGrd"
        Me.HolGrd.RowHeadersVisible = False
        Me.HolGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HolGrd.Size = New System.Drawing.Size(559, 261)
        '
        'HolFil
        '
        Me.HolFil.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.HolFil.HeaderText = "File"
        Me.HolFil.Name = "HolFil"
        Me.HolFil.ReadOnly = True
        Me.HolFil.Width = 48
        '
        'HolPth
        '
        Me.HolPth.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.HolPth.HeaderText = "Path"
        Me.HolPth.Name = "HolPth"
        Me.HolPth.ReadOnly = True
        Me.HolPth.Width = 54
        '
        'HolRes
        '
        Me.HolRes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.HolRes.HeaderText = "Results"
        Me.HolRes.Name = "HolRes"
        Me.HolRes.ReadOnly = True
        '
        'HolBar
        '
        Me.HolBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.HolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HolNew, Me.HolAdd})
        Me.HolBar.Location = New System.Drawing.Point(6, 19)
        Me.HolBar.Name = "HolBar"
        Me.HolBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.HolBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HolBar.Size = New System.Drawing.Size(559, 26)
        '
        'HolNew
        '
        Me.HolNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HolNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.HolNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HolNew.Name = "HolNew"
        Me.HolNew.Size = New System.Drawing.Size(23, 20)
        Me.HolNew.Tag = "NEW"
        Me.HolNew.Text = "Clear List"
        '
        'HolAdd
        '
        Me.HolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HolAdd.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.HolAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HolAdd.Name = "HolAdd"
        Me.HolAdd.Size = New System.Drawing.Size(23, 20)
        Me.HolAdd.Tag = "OPEN"
        Me.HolAdd.Text = "Add Files"
        '
        'ImpAsc
        '
        Me.ImpAsc.BackColor = System.Drawing.SystemColors.Control
        Me.ImpAsc.Controls.Add(Me.TableLayoutPanel2)
        Me.ImpAsc.Location = New System.Drawing.Point(4, 25)
        Me.ImpAsc.Name = "ImpAsc"
        Me.ImpAsc.Size = New System.Drawing.Size(571, 312)
        Me.ImpAsc.Text = "ASC"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.AscFrm, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 312.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(571, 312)
        '
        'AscFrm
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.AscFrm, 2)
        Me.AscFrm.Controls.Add(Me.AscLyo)
        Me.AscFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AscFrm.Location = New System.Drawing.Point(0, 0)
        Me.AscFrm.Margin = New System.Windows.Forms.Padding(0)
        Me.AscFrm.Name = "AscFrm"
        Me.AscFrm.Padding = New System.Windows.Forms.Padding(0)
        Me.AscFrm.Size = New System.Drawing.Size(571, 312)
        Me.AscFrm.Text = "Import Parameters"
        '
        'AscLyo
        '
        Me.AscLyo.ColumnCount = 3
        Me.AscLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.AscLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AscLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.AscLyo.Controls.Add(Me.AscGeo, 1, 2)
        Me.AscLyo.Controls.Add(Me.Label31, 0, 2)
        Me.AscLyo.Controls.Add(Me.Label32, 0, 0)
        Me.AscLyo.Controls.Add(Me.AscHdr, 1, 0)
        Me.AscLyo.Controls.Add(Me.HdrLyo, 1, 1)
        Me.AscLyo.Controls.Add(Me.AscSe1, 2, 0)
        Me.AscLyo.Controls.Add(Me.AscSe2, 2, 2)
        Me.AscLyo.Controls.Add(Me.GeoLyo, 1, 3)
        Me.AscLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AscLyo.Location = New System.Drawing.Point(0, 13)
        Me.AscLyo.Name = "AscLyo"
        Me.AscLyo.RowCount = 5
        Me.AscLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AscLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AscLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AscLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AscLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AscLyo.Size = New System.Drawing.Size(571, 299)
        '
        'AscGeo
        '
        Me.AscGeo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscGeo.Location = New System.Drawing.Point(52, 57)
        Me.AscGeo.Name = "AscGeo"
        Me.AscGeo.ReadOnly = True
        Me.AscGeo.Size = New System.Drawing.Size(436, 20)
        '
        'Label31
        '
        Me.Label31.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(0, 61)
        Me.Label31.Margin = New System.Windows.Forms.Padding(0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(49, 13)
        Me.Label31.Text = "Geology:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label32
        '
        Me.Label32.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(4, 7)
        Me.Label32.Margin = New System.Windows.Forms.Padding(0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(45, 13)
        Me.Label32.Text = "Header:"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AscHdr
        '
        Me.AscHdr.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscHdr.Location = New System.Drawing.Point(52, 4)
        Me.AscHdr.Name = "AscHdr"
        Me.AscHdr.ReadOnly = True
        Me.AscHdr.Size = New System.Drawing.Size(436, 20)
        '
        'HdrLyo
        '
        Me.HdrLyo.ColumnCount = 8
        Me.HdrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HdrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HdrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HdrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HdrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HdrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HdrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HdrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HdrLyo.Controls.Add(Me.Label28, 6, 0)
        Me.HdrLyo.Controls.Add(Me.Label33, 2, 0)
        Me.HdrLyo.Controls.Add(Me.Label29, 4, 0)
        Me.HdrLyo.Controls.Add(Me.Label30, 0, 0)
        Me.HdrLyo.Controls.Add(Me.AscIds, 1, 0)
        Me.HdrLyo.Controls.Add(Me.AscEas, 5, 0)
        Me.HdrLyo.Controls.Add(Me.AscElv, 7, 0)
        Me.HdrLyo.Controls.Add(Me.AscNor, 3, 0)
        Me.HdrLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HdrLyo.Location = New System.Drawing.Point(49, 28)
        Me.HdrLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.HdrLyo.Name = "HdrLyo"
        Me.HdrLyo.RowCount = 1
        Me.HdrLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HdrLyo.Size = New System.Drawing.Size(442, 26)
        '
        'Label28
        '
        Me.Label28.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(328, 6)
        Me.Label28.Margin = New System.Windows.Forms.Padding(0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(31, 13)
        Me.Label28.Text = "Elev:"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label33
        '
        Me.Label33.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(101, 6)
        Me.Label33.Margin = New System.Windows.Forms.Padding(0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(36, 13)
        Me.Label33.Text = "North:"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label29
        '
        Me.Label29.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(217, 6)
        Me.Label29.Margin = New System.Windows.Forms.Padding(0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(31, 13)
        Me.Label29.Text = "East:"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label30
        '
        Me.Label30.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(0, 6)
        Me.Label30.Margin = New System.Windows.Forms.Padding(0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(21, 13)
        Me.Label30.Text = "ID:"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AscIds
        '
        Me.AscIds.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscIds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AscIds.FormattingEnabled = True
        Me.AscIds.Location = New System.Drawing.Point(24, 3)
        Me.AscIds.Name = "AscIds"
        Me.AscIds.Size = New System.Drawing.Size(74, 21)
        Me.AscIds.Sorted = True
        '
        'AscEas
        '
        Me.AscEas.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscEas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AscEas.FormattingEnabled = True
        Me.AscEas.Location = New System.Drawing.Point(251, 3)
        Me.AscEas.Name = "AscEas"
        Me.AscEas.Size = New System.Drawing.Size(74, 21)
        Me.AscEas.Sorted = True
        '
        'AscElv
        '
        Me.AscElv.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscElv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AscElv.FormattingEnabled = True
        Me.AscElv.Location = New System.Drawing.Point(362, 3)
        Me.AscElv.Name = "AscElv"
        Me.AscElv.Size = New System.Drawing.Size(77, 21)
        Me.AscElv.Sorted = True
        '
        'AscNor
        '
        Me.AscNor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscNor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AscNor.FormattingEnabled = True
        Me.AscNor.Location = New System.Drawing.Point(140, 3)
        Me.AscNor.Name = "AscNor"
        Me.AscNor.Size = New System.Drawing.Size(74, 21)
        Me.AscNor.Sorted = True
        '
        'AscSe1
        '
        Me.AscSe1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AscSe1.Location = New System.Drawing.Point(494, 3)
        Me.AscSe1.Name = "AscSe1"
        Me.AscSe1.Size = New System.Drawing.Size(66, 22)
        Me.AscSe1.Text = "Select ..."
        '
        'AscSe2
        '
        Me.AscSe2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AscSe2.Location = New System.Drawing.Point(494, 57)
        Me.AscSe2.Name = "AscSe2"
        Me.AscSe2.Size = New System.Drawing.Size(66, 22)
        Me.AscSe2.Text = "Select ..."
        '
        'GeoLyo
        '
        Me.GeoLyo.AutoSize = True
        Me.GeoLyo.ColumnCount = 4
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.GeoLyo.Controls.Add(Me.Label34, 0, 0)
        Me.GeoLyo.Controls.Add(Me.AscDes, 1, 1)
        Me.GeoLyo.Controls.Add(Me.AscCod, 1, 0)
        Me.GeoLyo.Controls.Add(Me.AscTh1, 1, 2)
        Me.GeoLyo.Controls.Add(Me.Label35, 0, 1)
        Me.GeoLyo.Controls.Add(Me.Label36, 0, 2)
        Me.GeoLyo.Controls.Add(Me.AscTh2, 3, 2)
        Me.GeoLyo.Controls.Add(Me.Label37, 0, 3)
        Me.GeoLyo.Controls.Add(Me.AscStr, 1, 3)
        Me.GeoLyo.Controls.Add(Me.Label38, 0, 4)
        Me.GeoLyo.Controls.Add(Me.AscCom, 1, 4)
        Me.GeoLyo.Controls.Add(Me.Label39, 2, 2)
        Me.GeoLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeoLyo.Location = New System.Drawing.Point(52, 85)
        Me.GeoLyo.Name = "GeoLyo"
        Me.GeoLyo.RowCount = 5
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GeoLyo.Size = New System.Drawing.Size(436, 135)
        '
        'Label34
        '
        Me.Label34.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(28, 7)
        Me.Label34.Margin = New System.Windows.Forms.Padding(0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(35, 13)
        Me.Label34.Text = "Code:"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AscDes
        '
        Me.AscDes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscDes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AscDes.FormattingEnabled = True
        Me.AscDes.Location = New System.Drawing.Point(66, 30)
        Me.AscDes.Name = "AscDes"
        Me.AscDes.Size = New System.Drawing.Size(170, 21)
        Me.AscDes.Sorted = True
        '
        'AscCod
        '
        Me.AscCod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscCod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AscCod.FormattingEnabled = True
        Me.AscCod.Location = New System.Drawing.Point(66, 3)
        Me.AscCod.Name = "AscCod"
        Me.AscCod.Size = New System.Drawing.Size(170, 21)
        Me.AscCod.Sorted = True
        '
        'AscTh1
        '
        Me.AscTh1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscTh1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AscTh1.FormattingEnabled = True
        Me.AscTh1.Location = New System.Drawing.Point(66, 57)
        Me.AscTh1.Name = "AscTh1"
        Me.AscTh1.Size = New System.Drawing.Size(170, 21)
        Me.AscTh1.Sorted = True
        '
        'Label35
        '
        Me.Label35.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(0, 34)
        Me.Label35.Margin = New System.Windows.Forms.Padding(0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(63, 13)
        Me.Label35.Text = "Description:"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label36
        '
        Me.Label36.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(4, 61)
        Me.Label36.Margin = New System.Windows.Forms.Padding(0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(59, 13)
        Me.Label36.Text = "Thickness:"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AscTh2
        '
        Me.AscTh2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscTh2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AscTh2.FormattingEnabled = True
        Me.AscTh2.Location = New System.Drawing.Point(262, 57)
        Me.AscTh2.Name = "AscTh2"
        Me.AscTh2.Size = New System.Drawing.Size(171, 21)
        Me.AscTh2.Sorted = True
        '
        'Label37
        '
        Me.Label37.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(25, 88)
        Me.Label37.Margin = New System.Windows.Forms.Padding(0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(38, 13)
        Me.Label37.Text = "Strata:"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AscStr
        '
        Me.AscStr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscStr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AscStr.FormattingEnabled = True
        Me.AscStr.Location = New System.Drawing.Point(66, 84)
        Me.AscStr.Name = "AscStr"
        Me.AscStr.Size = New System.Drawing.Size(170, 21)
        Me.AscStr.Sorted = True
        '
        'Label38
        '
        Me.Label38.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(9, 115)
        Me.Label38.Margin = New System.Windows.Forms.Padding(0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(54, 13)
        Me.Label38.Text = "Comment:"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AscCom
        '
        Me.AscCom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AscCom.FormattingEnabled = True
        Me.AscCom.Location = New System.Drawing.Point(66, 111)
        Me.AscCom.Name = "AscCom"
        Me.AscCom.Size = New System.Drawing.Size(170, 21)
        Me.AscCom.Sorted = True
        '
        'Label39
        '
        Me.Label39.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(244, 61)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(10, 13)
        Me.Label39.Text = "-"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImpAgs
        '
        Me.ImpAgs.BackColor = System.Drawing.SystemColors.Control
        Me.ImpAgs.Controls.Add(Me.GroupBox3)
        Me.ImpAgs.Location = New System.Drawing.Point(4, 25)
        Me.ImpAgs.Name = "ImpAgs"
        Me.ImpAgs.Size = New System.Drawing.Size(571, 312)
        Me.ImpAgs.Text = "AGS"
        '
        'GroupBox3
        '
        Me.GroupBox3.AutoSize = True
        Me.GroupBox3.Controls.Add(Me.AgsLyo)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox3.Size = New System.Drawing.Size(571, 53)
        Me.GroupBox3.Text = "Data Source"
        '
        'AgsLyo
        '
        Me.AgsLyo.AutoSize = True
        Me.AgsLyo.ColumnCount = 3
        Me.AgsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.AgsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AgsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.AgsLyo.Controls.Add(Me.Label25, 0, 0)
        Me.AgsLyo.Controls.Add(Me.AgsDbs, 1, 0)
        Me.AgsLyo.Controls.Add(Me.AgsSel, 2, 0)
        Me.AgsLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AgsLyo.Location = New System.Drawing.Point(6, 19)
        Me.AgsLyo.Name = "AgsLyo"
        Me.AgsLyo.RowCount = 1
        Me.AgsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AgsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.AgsLyo.Size = New System.Drawing.Size(559, 28)
        '
        'Label25
        '
        Me.Label25.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(3, 7)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(56, 13)
        Me.Label25.Text = "Database:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AgsDbs
        '
        Me.AgsDbs.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AgsDbs.Location = New System.Drawing.Point(65, 4)
        Me.AgsDbs.Name = "AgsDbs"
        Me.AgsDbs.Size = New System.Drawing.Size(419, 20)
        '
        'AgsSel
        '
        Me.AgsSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AgsSel.Location = New System.Drawing.Point(490, 3)
        Me.AgsSel.Name = "AgsSel"
        Me.AgsSel.Size = New System.Drawing.Size(66, 22)
        Me.AgsSel.Text = "Select ..."
        '
        'ImpGin
        '
        Me.ImpGin.BackColor = System.Drawing.SystemColors.Control
        Me.ImpGin.Controls.Add(Me.GinLyo)
        Me.ImpGin.Location = New System.Drawing.Point(4, 25)
        Me.ImpGin.Name = "ImpGin"
        Me.ImpGin.Size = New System.Drawing.Size(571, 312)
        Me.ImpGin.Text = "gINT"
        '
        'GinLyo
        '
        Me.GinLyo.ColumnCount = 2
        Me.GinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.GinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.GinLyo.Controls.Add(Me.GinStf, 0, 1)
        Me.GinLyo.Controls.Add(Me.GinDbf, 0, 0)
        Me.GinLyo.Controls.Add(Me.GinPtf, 0, 1)
        Me.GinLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GinLyo.Location = New System.Drawing.Point(0, 0)
        Me.GinLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.GinLyo.Name = "GinLyo"
        Me.GinLyo.RowCount = 2
        Me.GinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.GinLyo.Size = New System.Drawing.Size(571, 312)
        '
        'GinStf
        '
        Me.GinStf.Controls.Add(Me.GinStl)
        Me.GinStf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GinStf.Location = New System.Drawing.Point(288, 84)
        Me.GinStf.Name = "GinStf"
        Me.GinStf.Padding = New System.Windows.Forms.Padding(6)
        Me.GinStf.Size = New System.Drawing.Size(280, 225)
        Me.GinStf.Text = "Sample Table"
        '
        'GinStl
        '
        Me.GinStl.ColumnCount = 2
        Me.GinStl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GinStl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GinStl.Controls.Add(Me.GinSmp, 1, 0)
        Me.GinStl.Controls.Add(Me.Label9, 0, 0)
        Me.GinStl.Controls.Add(Me.Label13, 0, 4)
        Me.GinStl.Controls.Add(Me.GinCod, 1, 2)
        Me.GinStl.Controls.Add(Me.Label14, 0, 3)
        Me.GinStl.Controls.Add(Me.Label16, 0, 2)
        Me.GinStl.Controls.Add(Me.GinBot, 1, 5)
        Me.GinStl.Controls.Add(Me.GinDep, 1, 4)
        Me.GinStl.Controls.Add(Me.GinDes, 1, 3)
        Me.GinStl.Controls.Add(Me.Label18, 0, 5)
        Me.GinStl.Controls.Add(Me.Label19, 0, 6)
        Me.GinStl.Controls.Add(Me.Label20, 0, 7)
        Me.GinStl.Controls.Add(Me.GinStr, 1, 6)
        Me.GinStl.Controls.Add(Me.GinCom, 1, 7)
        Me.GinStl.Controls.Add(Me.Label22, 1, 1)
        Me.GinStl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GinStl.Location = New System.Drawing.Point(6, 19)
        Me.GinStl.Name = "GinStl"
        Me.GinStl.RowCount = 9
        Me.GinStl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinStl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinStl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinStl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinStl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinStl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinStl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinStl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinStl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GinStl.Size = New System.Drawing.Size(268, 200)
        '
        'GinSmp
        '
        Me.GinSmp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinSmp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinSmp.FormattingEnabled = True
        Me.GinSmp.Location = New System.Drawing.Point(77, 3)
        Me.GinSmp.Name = "GinSmp"
        Me.GinSmp.Size = New System.Drawing.Size(188, 21)
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(68, 13)
        Me.Label9.Text = "Table Name:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(10, 96)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(61, 13)
        Me.Label13.Text = "Unit Depth:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GinCod
        '
        Me.GinCod.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinCod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinCod.FormattingEnabled = True
        Me.GinCod.Location = New System.Drawing.Point(77, 38)
        Me.GinCod.Name = "GinCod"
        Me.GinCod.Size = New System.Drawing.Size(188, 21)
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 69)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(63, 13)
        Me.Label14.Text = "Description:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(11, 42)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(60, 13)
        Me.Label16.Text = "Code Field:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GinBot
        '
        Me.GinBot.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinBot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinBot.FormattingEnabled = True
        Me.GinBot.Location = New System.Drawing.Point(77, 119)
        Me.GinBot.Name = "GinBot"
        Me.GinBot.Size = New System.Drawing.Size(188, 21)
        '
        'GinDep
        '
        Me.GinDep.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinDep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinDep.FormattingEnabled = True
        Me.GinDep.Location = New System.Drawing.Point(77, 92)
        Me.GinDep.Name = "GinDep"
        Me.GinDep.Size = New System.Drawing.Size(188, 21)
        '
        'GinDes
        '
        Me.GinDes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinDes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinDes.FormattingEnabled = True
        Me.GinDes.Location = New System.Drawing.Point(77, 65)
        Me.GinDes.Name = "GinDes"
        Me.GinDes.Size = New System.Drawing.Size(188, 21)
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 123)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(65, 13)
        Me.Label18.Text = "Unit Bottom:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label19
        '
        Me.Label19.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(33, 150)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(38, 13)
        Me.Label19.Text = "Strata:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(17, 177)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(54, 13)
        Me.Label20.Text = "Comment:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GinStr
        '
        Me.GinStr.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinStr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinStr.FormattingEnabled = True
        Me.GinStr.Location = New System.Drawing.Point(77, 146)
        Me.GinStr.Name = "GinStr"
        Me.GinStr.Size = New System.Drawing.Size(188, 21)
        '
        'GinCom
        '
        Me.GinCom.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinCom.FormattingEnabled = True
        Me.GinCom.Location = New System.Drawing.Point(77, 173)
        Me.GinCom.Name = "GinCom"
        Me.GinCom.Size = New System.Drawing.Size(188, 21)
        '
        'Label22
        '
        Me.Label22.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label22.BackColor = System.Drawing.Color.Black
        Me.Label22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label22.Location = New System.Drawing.Point(77, 30)
        Me.Label22.Margin = New System.Windows.Forms.Padding(3)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(188, 2)
        '
        'GinDbf
        '
        Me.GinLyo.SetColumnSpan(Me.GinDbf, 2)
        Me.GinDbf.Controls.Add(Me.GinDbl)
        Me.GinDbf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GinDbf.Location = New System.Drawing.Point(0, 0)
        Me.GinDbf.Margin = New System.Windows.Forms.Padding(0)
        Me.GinDbf.Name = "GinDbf"
        Me.GinDbf.Padding = New System.Windows.Forms.Padding(6)
        Me.GinDbf.Size = New System.Drawing.Size(571, 81)
        Me.GinDbf.Text = "Data Sources"
        '
        'GinDbl
        '
        Me.GinDbl.ColumnCount = 4
        Me.GinDbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GinDbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GinDbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GinDbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GinDbl.Controls.Add(Me.Label17, 0, 1)
        Me.GinDbl.Controls.Add(Me.Label10, 0, 0)
        Me.GinDbl.Controls.Add(Me.GinDbs, 1, 0)
        Me.GinDbl.Controls.Add(Me.GinSel, 2, 0)
        Me.GinDbl.Controls.Add(Me.GinEvl, 3, 0)
        Me.GinDbl.Controls.Add(Me.GinCst, 1, 1)
        Me.GinDbl.Controls.Add(Me.GinCss, 2, 1)
        Me.GinDbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GinDbl.Location = New System.Drawing.Point(6, 19)
        Me.GinDbl.Name = "GinDbl"
        Me.GinDbl.RowCount = 2
        Me.GinDbl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.GinDbl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.GinDbl.Size = New System.Drawing.Size(559, 56)
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 35)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(62, 13)
        Me.Label17.Text = "CodeTable:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(9, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 13)
        Me.Label10.Text = "Database:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GinDbs
        '
        Me.GinDbs.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinDbs.Location = New System.Drawing.Point(71, 4)
        Me.GinDbs.Name = "GinDbs"
        Me.GinDbs.Size = New System.Drawing.Size(341, 20)
        '
        'GinSel
        '
        Me.GinSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GinSel.Location = New System.Drawing.Point(418, 3)
        Me.GinSel.Name = "GinSel"
        Me.GinSel.Size = New System.Drawing.Size(66, 22)
        Me.GinSel.Text = "Select ..."
        '
        'GinEvl
        '
        Me.GinEvl.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GinEvl.AutoSize = True
        Me.GinEvl.Location = New System.Drawing.Point(490, 3)
        Me.GinEvl.Name = "GinEvl"
        Me.GinEvl.Size = New System.Drawing.Size(66, 22)
        Me.GinEvl.Text = "Evaluate"
        '
        'GinCst
        '
        Me.GinCst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinCst.Location = New System.Drawing.Point(71, 32)
        Me.GinCst.Name = "GinCst"
        Me.GinCst.Size = New System.Drawing.Size(341, 20)
        '
        'GinCss
        '
        Me.GinCss.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GinCss.Location = New System.Drawing.Point(418, 31)
        Me.GinCss.Name = "GinCss"
        Me.GinCss.Size = New System.Drawing.Size(66, 22)
        Me.GinCss.Text = "Select ..."
        '
        'GinPtf
        '
        Me.GinPtf.Controls.Add(Me.GinPtl)
        Me.GinPtf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GinPtf.Location = New System.Drawing.Point(3, 84)
        Me.GinPtf.Name = "GinPtf"
        Me.GinPtf.Padding = New System.Windows.Forms.Padding(6)
        Me.GinPtf.Size = New System.Drawing.Size(279, 225)
        Me.GinPtf.Text = "Point Table"
        '
        'GinPtl
        '
        Me.GinPtl.ColumnCount = 2
        Me.GinPtl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GinPtl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GinPtl.Controls.Add(Me.GinTot, 1, 6)
        Me.GinPtl.Controls.Add(Me.Label15, 0, 6)
        Me.GinPtl.Controls.Add(Me.Label12, 0, 2)
        Me.GinPtl.Controls.Add(Me.GinPts, 1, 0)
        Me.GinPtl.Controls.Add(Me.Label11, 0, 0)
        Me.GinPtl.Controls.Add(Me.GinElv, 1, 5)
        Me.GinPtl.Controls.Add(Me.Label6, 0, 5)
        Me.GinPtl.Controls.Add(Me.GinEas, 1, 4)
        Me.GinPtl.Controls.Add(Me.GinNor, 1, 3)
        Me.GinPtl.Controls.Add(Me.Label7, 0, 4)
        Me.GinPtl.Controls.Add(Me.Label8, 0, 3)
        Me.GinPtl.Controls.Add(Me.GinNam, 1, 2)
        Me.GinPtl.Controls.Add(Me.Label21, 1, 1)
        Me.GinPtl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GinPtl.Location = New System.Drawing.Point(6, 19)
        Me.GinPtl.Name = "GinPtl"
        Me.GinPtl.RowCount = 8
        Me.GinPtl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinPtl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinPtl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinPtl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinPtl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinPtl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinPtl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GinPtl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GinPtl.Size = New System.Drawing.Size(267, 200)
        '
        'GinTot
        '
        Me.GinTot.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinTot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinTot.FormattingEnabled = True
        Me.GinTot.Location = New System.Drawing.Point(77, 146)
        Me.GinTot.Name = "GinTot"
        Me.GinTot.Size = New System.Drawing.Size(187, 21)
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(7, 150)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(64, 13)
        Me.Label15.Text = "Hole Depth:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 42)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(63, 13)
        Me.Label12.Text = "Bore Name:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GinPts
        '
        Me.GinPts.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinPts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinPts.FormattingEnabled = True
        Me.GinPts.Location = New System.Drawing.Point(77, 3)
        Me.GinPts.Name = "GinPts"
        Me.GinPts.Size = New System.Drawing.Size(187, 21)
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(68, 13)
        Me.Label11.Text = "Table Name:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GinElv
        '
        Me.GinElv.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinElv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinElv.FormattingEnabled = True
        Me.GinElv.Location = New System.Drawing.Point(77, 119)
        Me.GinElv.Name = "GinElv"
        Me.GinElv.Size = New System.Drawing.Size(187, 21)
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 123)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 13)
        Me.Label6.Text = "Elevation:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GinEas
        '
        Me.GinEas.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinEas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinEas.FormattingEnabled = True
        Me.GinEas.Location = New System.Drawing.Point(77, 92)
        Me.GinEas.Name = "GinEas"
        Me.GinEas.Size = New System.Drawing.Size(187, 21)
        '
        'GinNor
        '
        Me.GinNor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinNor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinNor.FormattingEnabled = True
        Me.GinNor.Location = New System.Drawing.Point(77, 65)
        Me.GinNor.Name = "GinNor"
        Me.GinNor.Size = New System.Drawing.Size(187, 21)
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(26, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(45, 13)
        Me.Label7.Text = "Easting:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(21, 69)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 13)
        Me.Label8.Text = "Northing:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GinNam
        '
        Me.GinNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GinNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GinNam.FormattingEnabled = True
        Me.GinNam.Location = New System.Drawing.Point(77, 38)
        Me.GinNam.Name = "GinNam"
        Me.GinNam.Size = New System.Drawing.Size(187, 21)
        '
        'Label21
        '
        Me.Label21.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label21.BackColor = System.Drawing.Color.Black
        Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label21.Location = New System.Drawing.Point(77, 30)
        Me.Label21.Margin = New System.Windows.Forms.Padding(3)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(187, 2)
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.TabCon, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(579, 379)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(150, 344)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(278, 35)
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(86, 29)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(95, 3)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(86, 29)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(187, 3)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(88, 29)
        Me.ShoHlp.Text = "Help ..."
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 6, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label24, 4, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(200, 100)
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button1.AutoSize = True
        Me.Button1.Location = New System.Drawing.Point(130, 63)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(66, 34)
        Me.Button1.Text = "KGS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Website"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label24.Location = New System.Drawing.Point(47, 20)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(54, 20)
        Me.Label24.Text = "Elevation:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label26.Location = New System.Drawing.Point(163, 28)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(45, 28)
        Me.Label26.Text = "Easting:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GeoBoreImport
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(585, 385)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 415)
        Me.Name = "GeoBoreImport"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Borehole Import"
        Me.TabCon.ResumeLayout(False)
        Me.ImpHol.ResumeLayout(False)
        Me.HolFrm.ResumeLayout(False)
        Me.HolFrm.PerformLayout()
        Me.HolBar.ResumeLayout(False)
        Me.HolBar.PerformLayout()
        Me.ImpAsc.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.AscFrm.ResumeLayout(False)
        Me.AscLyo.ResumeLayout(False)
        Me.AscLyo.PerformLayout()
        Me.HdrLyo.ResumeLayout(False)
        Me.HdrLyo.PerformLayout()
        Me.GeoLyo.ResumeLayout(False)
        Me.GeoLyo.PerformLayout()
        Me.ImpAgs.ResumeLayout(False)
        Me.ImpAgs.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.AgsLyo.ResumeLayout(False)
        Me.AgsLyo.PerformLayout()
        Me.ImpGin.ResumeLayout(False)
        Me.GinLyo.ResumeLayout(False)
        Me.GinStf.ResumeLayout(False)
        Me.GinStl.ResumeLayout(False)
        Me.GinStl.PerformLayout()
        Me.GinDbf.ResumeLayout(False)
        Me.GinDbl.ResumeLayout(False)
        Me.GinDbl.PerformLayout()
        Me.GinPtf.ResumeLayout(False)
        Me.GinPtl.ResumeLayout(False)
        Me.GinPtl.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabCon As DotNetSupp.TabControlX
    Friend WithEvents ImpHol As System.Windows.Forms.TabPage
    Public WithEvents HolFrm As System.Windows.Forms.GroupBox
    Friend WithEvents HolGrd As System.Windows.Forms.DataGridView
    Friend WithEvents HolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents HolAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents HolFil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HolPth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HolRes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ImpGin As System.Windows.Forms.TabPage
    Public WithEvents GinDbf As System.Windows.Forms.GroupBox
    Friend WithEvents GinDbl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GinEvl As System.Windows.Forms.Button
    Friend WithEvents GinEas As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GinDbs As System.Windows.Forms.TextBox
    Friend WithEvents GinSel As System.Windows.Forms.Button
    Friend WithEvents GinNor As System.Windows.Forms.ComboBox
    Friend WithEvents GinElv As System.Windows.Forms.ComboBox
    Friend WithEvents GinPts As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GinLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GinPtf As System.Windows.Forms.GroupBox
    Friend WithEvents GinPtl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GinStf As System.Windows.Forms.GroupBox
    Friend WithEvents GinStl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GinSmp As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GinBot As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GinDep As System.Windows.Forms.ComboBox
    Friend WithEvents GinCod As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GinNam As System.Windows.Forms.ComboBox
    Friend WithEvents GinTot As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GinCst As System.Windows.Forms.TextBox
    Friend WithEvents GinCss As System.Windows.Forms.Button
    Friend WithEvents GinDes As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents GinStr As System.Windows.Forms.ComboBox
    Friend WithEvents GinCom As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents HolNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpAgs As System.Windows.Forms.TabPage
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents AgsLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents AgsDbs As System.Windows.Forms.TextBox
    Friend WithEvents AgsSel As System.Windows.Forms.Button
    Friend WithEvents ImpAsc As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents AscFrm As System.Windows.Forms.GroupBox
    Friend WithEvents AscLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents AscSe2 As System.Windows.Forms.Button
    Friend WithEvents AscGeo As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents AscEas As System.Windows.Forms.ComboBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents AscHdr As System.Windows.Forms.TextBox
    Friend WithEvents AscSe1 As System.Windows.Forms.Button
    Friend WithEvents AscNor As System.Windows.Forms.ComboBox
    Friend WithEvents AscElv As System.Windows.Forms.ComboBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents AscIds As System.Windows.Forms.ComboBox
    Friend WithEvents HdrLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GeoLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AscTh1 As System.Windows.Forms.ComboBox
    Friend WithEvents AscDes As System.Windows.Forms.ComboBox
    Friend WithEvents AscCod As System.Windows.Forms.ComboBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents AscTh2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents AscStr As System.Windows.Forms.ComboBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents AscCom As System.Windows.Forms.ComboBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
End Class
