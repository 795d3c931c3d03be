<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapSetForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MapSetForm))
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.PrpGrd = New System.Windows.Forms.PropertyGrid()
        Me.ReaWrn = New System.Windows.Forms.Label()
        Me.TabCon = New System.Windows.Forms.TabControl()
        Me.GenTab = New System.Windows.Forms.TabPage()
        Me.TabFmt = New System.Windows.Forms.TabPage()
        Me.FmtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FmtBar = New System.Windows.Forms.ToolStrip()
        Me.AutImp = New System.Windows.Forms.ToolStripButton()
        Me.AutExp = New System.Windows.Forms.ToolStripButton()
        Me.FmtOne = New System.Windows.Forms.ToolStripSeparator()
        Me.AutSrt = New System.Windows.Forms.ToolStripButton()
        Me.FmtTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.AutCpy = New System.Windows.Forms.ToolStripButton()
        Me.AutPrt = New System.Windows.Forms.ToolStripButton()
        Me.AutExl = New System.Windows.Forms.ToolStripButton()
        Me.AutWrd = New System.Windows.Forms.ToolStripButton()
        Me.AutGrd = New System.Windows.Forms.DataGridView()
        Me.AutFnd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AutVis = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AutIns = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AutCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AutPnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AutElv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AutDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AutScl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AutRot = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AutTog = New System.Windows.Forms.CheckBox()
        Me.TabDes = New System.Windows.Forms.TabPage()
        Me.DrtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DrtBar = New System.Windows.Forms.ToolStrip()
        Me.DrtImp = New System.Windows.Forms.ToolStripButton()
        Me.DrtExp = New System.Windows.Forms.ToolStripButton()
        Me.DrtOne = New System.Windows.Forms.ToolStripSeparator()
        Me.DrtSrt = New System.Windows.Forms.ToolStripButton()
        Me.DrtTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.DrtCpy = New System.Windows.Forms.ToolStripButton()
        Me.DrtPrt = New System.Windows.Forms.ToolStripButton()
        Me.DrtExl = New System.Windows.Forms.ToolStripButton()
        Me.DrtWrd = New System.Windows.Forms.ToolStripButton()
        Me.DrtGrd = New System.Windows.Forms.DataGridView()
        Me.RawStr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FulStr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DesReg = New System.Windows.Forms.CheckBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo.SuspendLayout()
        Me.TabCon.SuspendLayout()
        Me.GenTab.SuspendLayout()
        Me.TabFmt.SuspendLayout()
        Me.FmtLyo.SuspendLayout()
        Me.FmtBar.SuspendLayout()
        Me.TabDes.SuspendLayout()
        Me.DrtLyo.SuspendLayout()
        Me.DrtBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(135, 627)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(216, 33)
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(66, 27)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(75, 3)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(66, 27)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(147, 3)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(66, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'PrpGrd
        '
        Me.PrpGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpGrd.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrpGrd.LineColor = System.Drawing.SystemColors.ControlDark
        Me.PrpGrd.Location = New System.Drawing.Point(3, 3)
        Me.PrpGrd.Name = "PrpGrd"
        Me.PrpGrd.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.PrpGrd.Size = New System.Drawing.Size(466, 564)
        Me.PrpGrd.ToolbarVisible = False
        '
        'ReaWrn
        '
        Me.ReaWrn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ReaWrn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ReaWrn.Location = New System.Drawing.Point(4, 602)
        Me.ReaWrn.Margin = New System.Windows.Forms.Padding(0)
        Me.ReaWrn.Name = "ReaWrn"
        Me.ReaWrn.Size = New System.Drawing.Size(478, 22)
        Me.ReaWrn.Text = "The CAD application must be restarted for some changes to take effect !!!"
        Me.ReaWrn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabCon
        '
        Me.TabCon.Controls.Add(Me.GenTab)
        Me.TabCon.Controls.Add(Me.TabFmt)
        Me.TabCon.Controls.Add(Me.TabDes)
        Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCon.Location = New System.Drawing.Point(3, 3)
        Me.TabCon.Name = "TabCon"
        Me.TabCon.SelectedIndex = 0
        Me.TabCon.Size = New System.Drawing.Size(480, 596)
        '
        'GenTab
        '
        Me.GenTab.Controls.Add(Me.PrpGrd)
        Me.GenTab.Location = New System.Drawing.Point(4, 22)
        Me.GenTab.Name = "GenTab"
        Me.GenTab.Padding = New System.Windows.Forms.Padding(3)
        Me.GenTab.Size = New System.Drawing.Size(472, 570)
        Me.GenTab.Text = "General"
        '
        'TabFmt
        '
        Me.TabFmt.Controls.Add(Me.FmtLyo)
        Me.TabFmt.Location = New System.Drawing.Point(4, 22)
        Me.TabFmt.Name = "TabFmt"
        Me.TabFmt.Padding = New System.Windows.Forms.Padding(3)
        Me.TabFmt.Size = New System.Drawing.Size(472, 570)
        Me.TabFmt.Text = "Auto Format"
        '
        'FmtLyo
        '
        Me.FmtLyo.ColumnCount = 2
        Me.FmtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FmtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FmtLyo.Controls.Add(Me.FmtBar, 1, 0)
        Me.FmtLyo.Controls.Add(Me.AutGrd, 0, 0)
        Me.FmtLyo.Controls.Add(Me.AutTog, 0, 1)
        Me.FmtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FmtLyo.Location = New System.Drawing.Point(3, 3)
        Me.FmtLyo.Name = "FmtLyo"
        Me.FmtLyo.RowCount = 2
        Me.FmtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FmtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FmtLyo.Size = New System.Drawing.Size(466, 564)
        '
        'FmtBar
        '
        Me.FmtBar.Dock = System.Windows.Forms.DockStyle.None
        Me.FmtBar.GripMargin = New System.Windows.Forms.Padding(0)
        Me.FmtBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FmtBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutImp, Me.AutExp, Me.FmtOne, Me.AutSrt, Me.FmtTwo, Me.AutCpy, Me.AutPrt, Me.AutExl, Me.AutWrd})
        Me.FmtBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.FmtBar.Location = New System.Drawing.Point(443, 0)
        Me.FmtBar.Name = "FmtBar"
        Me.FmtBar.Padding = New System.Windows.Forms.Padding(0)
        Me.FmtBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.FmtBar.Size = New System.Drawing.Size(23, 175)
        '
        'AutImp
        '
        Me.AutImp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AutImp.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.AutImp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AutImp.Name = "AutImp"
        Me.AutImp.Size = New System.Drawing.Size(22, 20)
        Me.AutImp.Tag = "OPEN"
        Me.AutImp.Text = "Import"
        '
        'AutExp
        '
        Me.AutExp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AutExp.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.AutExp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AutExp.Name = "AutExp"
        Me.AutExp.Size = New System.Drawing.Size(22, 20)
        Me.AutExp.Tag = "SAVE"
        Me.AutExp.Text = "Export"
        '
        'FmtOne
        '
        Me.FmtOne.Name = "FmtOne"
        Me.FmtOne.Size = New System.Drawing.Size(22, 6)
        '
        'AutSrt
        '
        Me.AutSrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AutSrt.Image = Global.TorneTix.My.Resources.Resources.SORTASC_DK
        Me.AutSrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AutSrt.Name = "AutSrt"
        Me.AutSrt.Size = New System.Drawing.Size(22, 20)
        Me.AutSrt.Tag = "SORTASC"
        Me.AutSrt.Text = "Sort Contents"
        '
        'FmtTwo
        '
        Me.FmtTwo.Name = "FmtTwo"
        Me.FmtTwo.Size = New System.Drawing.Size(22, 6)
        '
        'AutCpy
        '
        Me.AutCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AutCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.AutCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AutCpy.Name = "AutCpy"
        Me.AutCpy.Size = New System.Drawing.Size(22, 20)
        Me.AutCpy.Tag = "COPY"
        Me.AutCpy.Text = "Copy to Clipboard"
        '
        'AutPrt
        '
        Me.AutPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AutPrt.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.AutPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AutPrt.Name = "AutPrt"
        Me.AutPrt.Size = New System.Drawing.Size(22, 20)
        Me.AutPrt.Tag = "PRINT"
        Me.AutPrt.Text = "Display in Browser"
        '
        'AutExl
        '
        Me.AutExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AutExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.AutExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AutExl.Name = "AutExl"
        Me.AutExl.Size = New System.Drawing.Size(22, 20)
        Me.AutExl.Tag = "EXCEL"
        Me.AutExl.Text = "Send to Excel"
        '
        'AutWrd
        '
        Me.AutWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AutWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.AutWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AutWrd.Name = "AutWrd"
        Me.AutWrd.Size = New System.Drawing.Size(22, 20)
        Me.AutWrd.Tag = "WORD"
        Me.AutWrd.Text = "Send to Word"
        '
        'AutGrd
        '
        Me.AutGrd.AllowUserToResizeRows = False
        Me.AutGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.AutGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AutGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.AutGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.AutGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AutFnd, Me.AutVis, Me.AutIns, Me.AutCol, Me.AutPnt, Me.AutElv, Me.AutDes, Me.AutScl, Me.AutRot})
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AutGrd.DefaultCellStyle = DataGridViewCellStyle14
        Me.AutGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AutGrd.Location = New System.Drawing.Point(3, 3)
        Me.AutGrd.MultiSelect = False
        Me.AutGrd.Name = "AutGrd"
        Me.AutGrd.RowHeadersWidth = 25
        Me.AutGrd.Size = New System.Drawing.Size(437, 535)
        '
        'AutFnd
        '
        Me.AutFnd.HeaderText = "Desc Match"
        Me.AutFnd.Name = "AutFnd"
        '
        'AutVis
        '
        Me.AutVis.HeaderText = "Visibility State"
        Me.AutVis.Name = "AutVis"
        '
        'AutIns
        '
        Me.AutIns.HeaderText = "Insert Layer"
        Me.AutIns.Name = "AutIns"
        '
        'AutCol
        '
        Me.AutCol.HeaderText = "Insert Color"
        Me.AutCol.Name = "AutCol"
        '
        'AutPnt
        '
        Me.AutPnt.HeaderText = "Point Layer"
        Me.AutPnt.Name = "AutPnt"
        '
        'AutElv
        '
        Me.AutElv.HeaderText = "Elev Layer"
        Me.AutElv.Name = "AutElv"
        '
        'AutDes
        '
        Me.AutDes.HeaderText = "Desc Layer"
        Me.AutDes.Name = "AutDes"
        '
        'AutScl
        '
        Me.AutScl.HeaderText = "Scale Factor"
        Me.AutScl.Name = "AutScl"
        '
        'AutRot
        '
        Me.AutRot.HeaderText = "Rotate Value"
        Me.AutRot.Name = "AutRot"
        '
        'AutTog
        '
        Me.AutTog.AutoSize = True
        Me.AutTog.Location = New System.Drawing.Point(3, 544)
        Me.AutTog.Name = "AutTog"
        Me.AutTog.Size = New System.Drawing.Size(217, 17)
        Me.AutTog.Text = "Auto Format All Points Added to Drawing"
        '
        'TabDes
        '
        Me.TabDes.Controls.Add(Me.DrtLyo)
        Me.TabDes.Location = New System.Drawing.Point(4, 22)
        Me.TabDes.Name = "TabDes"
        Me.TabDes.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDes.Size = New System.Drawing.Size(472, 570)
        Me.TabDes.Text = "Full Descriptions"
        '
        'DrtLyo
        '
        Me.DrtLyo.ColumnCount = 2
        Me.DrtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DrtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DrtLyo.Controls.Add(Me.DrtBar, 1, 0)
        Me.DrtLyo.Controls.Add(Me.DrtGrd, 0, 0)
        Me.DrtLyo.Controls.Add(Me.DesReg, 0, 1)
        Me.DrtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrtLyo.Location = New System.Drawing.Point(3, 3)
        Me.DrtLyo.Name = "DrtLyo"
        Me.DrtLyo.RowCount = 2
        Me.DrtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DrtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DrtLyo.Size = New System.Drawing.Size(466, 564)
        '
        'DrtBar
        '
        Me.DrtBar.Dock = System.Windows.Forms.DockStyle.None
        Me.DrtBar.GripMargin = New System.Windows.Forms.Padding(0)
        Me.DrtBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.DrtBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DrtImp, Me.DrtExp, Me.DrtOne, Me.DrtSrt, Me.DrtTwo, Me.DrtCpy, Me.DrtPrt, Me.DrtExl, Me.DrtWrd})
        Me.DrtBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.DrtBar.Location = New System.Drawing.Point(443, 0)
        Me.DrtBar.Name = "DrtBar"
        Me.DrtBar.Padding = New System.Windows.Forms.Padding(0)
        Me.DrtBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.DrtBar.Size = New System.Drawing.Size(23, 175)
        '
        'DrtImp
        '
        Me.DrtImp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DrtImp.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.DrtImp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DrtImp.Name = "DrtImp"
        Me.DrtImp.Size = New System.Drawing.Size(22, 20)
        Me.DrtImp.Tag = "OPEN"
        Me.DrtImp.Text = "Import"
        '
        'DrtExp
        '
        Me.DrtExp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DrtExp.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.DrtExp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DrtExp.Name = "DrtExp"
        Me.DrtExp.Size = New System.Drawing.Size(22, 20)
        Me.DrtExp.Tag = "SAVE"
        Me.DrtExp.Text = "Export"
        '
        'DrtOne
        '
        Me.DrtOne.Name = "DrtOne"
        Me.DrtOne.Size = New System.Drawing.Size(22, 6)
        '
        'DrtSrt
        '
        Me.DrtSrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DrtSrt.Image = Global.TorneTix.My.Resources.Resources.SORTASC_DK
        Me.DrtSrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DrtSrt.Name = "DrtSrt"
        Me.DrtSrt.Size = New System.Drawing.Size(22, 20)
        Me.DrtSrt.Tag = "SORTASC"
        Me.DrtSrt.Text = "Sort Contents"
        '
        'DrtTwo
        '
        Me.DrtTwo.Name = "DrtTwo"
        Me.DrtTwo.Size = New System.Drawing.Size(22, 6)
        '
        'DrtCpy
        '
        Me.DrtCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DrtCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.DrtCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DrtCpy.Name = "DrtCpy"
        Me.DrtCpy.Size = New System.Drawing.Size(22, 20)
        Me.DrtCpy.Tag = "COPY"
        Me.DrtCpy.Text = "Copy to Clipboard"
        '
        'DrtPrt
        '
        Me.DrtPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DrtPrt.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.DrtPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DrtPrt.Name = "DrtPrt"
        Me.DrtPrt.Size = New System.Drawing.Size(22, 20)
        Me.DrtPrt.Tag = "PRINT"
        Me.DrtPrt.Text = "Display in Browser"
        '
        'DrtExl
        '
        Me.DrtExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DrtExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.DrtExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DrtExl.Name = "DrtExl"
        Me.DrtExl.Size = New System.Drawing.Size(22, 20)
        Me.DrtExl.Tag = "EXCEL"
        Me.DrtExl.Text = "Send to Excel"
        '
        'DrtWrd
        '
        Me.DrtWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DrtWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.DrtWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DrtWrd.Name = "DrtWrd"
        Me.DrtWrd.Size = New System.Drawing.Size(22, 20)
        Me.DrtWrd.Tag = "WORD"
        Me.DrtWrd.Text = "Send to Word"
        '
        'DrtGrd
        '
        Me.DrtGrd.AllowUserToResizeRows = False
        Me.DrtGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DrtGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.DrtGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DrtGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RawStr, Me.FulStr})
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DrtGrd.DefaultCellStyle = DataGridViewCellStyle16
        Me.DrtGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrtGrd.Location = New System.Drawing.Point(3, 3)
        Me.DrtGrd.MultiSelect = False
        Me.DrtGrd.Name = "DrtGrd"
        Me.DrtGrd.RowHeadersWidth = 25
        Me.DrtGrd.Size = New System.Drawing.Size(437, 535)
        '
        'RawStr
        '
        Me.RawStr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.RawStr.HeaderText = "Find"
        Me.RawStr.Name = "RawStr"
        Me.RawStr.Width = 52
        '
        'FulStr
        '
        Me.FulStr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FulStr.HeaderText = "Replace"
        Me.FulStr.Name = "FulStr"
        '
        'DesReg
        '
        Me.DesReg.AutoSize = True
        Me.DesReg.Location = New System.Drawing.Point(3, 544)
        Me.DesReg.Name = "DesReg"
        Me.DesReg.Size = New System.Drawing.Size(322, 17)
        Me.DesReg.Text = "Use Regular Expressions (RegEx) for Find/Replace Operations"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.TabCon, 0, 0)
        Me.FrmLyo.Controls.Add(Me.ReaWrn, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(486, 660)
        '
        'MapSetForm
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(492, 666)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 250)
        Me.Name = "MapSetForm"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Application Settings"
        Me.BtnLyo.ResumeLayout(False)
        Me.TabCon.ResumeLayout(False)
        Me.GenTab.ResumeLayout(False)
        Me.TabFmt.ResumeLayout(False)
        Me.FmtLyo.ResumeLayout(False)
        Me.FmtLyo.PerformLayout()
        Me.FmtBar.ResumeLayout(False)
        Me.FmtBar.PerformLayout()
        Me.TabDes.ResumeLayout(False)
        Me.DrtLyo.ResumeLayout(False)
        Me.DrtLyo.PerformLayout()
        Me.DrtBar.ResumeLayout(False)
        Me.DrtBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents PrpGrd As System.Windows.Forms.PropertyGrid
    Friend WithEvents ReaWrn As System.Windows.Forms.Label
    Friend WithEvents TabCon As System.Windows.Forms.TabControl
    Friend WithEvents GenTab As System.Windows.Forms.TabPage
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabFmt As System.Windows.Forms.TabPage
    Friend WithEvents FmtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FmtBar As System.Windows.Forms.ToolStrip
    Friend WithEvents AutImp As System.Windows.Forms.ToolStripButton
    Friend WithEvents AutExp As System.Windows.Forms.ToolStripButton
    Friend WithEvents FmtOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AutCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents AutPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents AutExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents AutWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents AutGrd As System.Windows.Forms.DataGridView
    Friend WithEvents AutFnd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AutVis As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AutIns As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AutCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AutPnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AutElv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AutDes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AutScl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AutRot As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AutTog As System.Windows.Forms.CheckBox
    Friend WithEvents TabDes As System.Windows.Forms.TabPage
    Friend WithEvents DrtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DrtBar As System.Windows.Forms.ToolStrip
    Friend WithEvents DrtImp As System.Windows.Forms.ToolStripButton
    Friend WithEvents DrtExp As System.Windows.Forms.ToolStripButton
    Friend WithEvents DrtTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DrtCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents DrtPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents DrtExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents DrtWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents DrtGrd As System.Windows.Forms.DataGridView
    Friend WithEvents RawStr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FulStr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DesReg As System.Windows.Forms.CheckBox
    Friend WithEvents AutSrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents FmtTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DrtOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DrtSrt As System.Windows.Forms.ToolStripButton
End Class
