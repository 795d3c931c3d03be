<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AliPntAdd
    Inherits System.Windows.Forms.Form

    'Forms overrides dispose to clean up the component list.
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.AliLbl = New System.Windows.Forms.Label()
        Me.AliLst = New System.Windows.Forms.ComboBox()
        Me.ConOfs = New System.Windows.Forms.CheckBox()
        Me.PtsLbl = New System.Windows.Forms.Label()
        Me.PntGrp = New System.Windows.Forms.ComboBox()
        Me.BegLbl = New System.Windows.Forms.Label()
        Me.BegSta = New System.Windows.Forms.NumericUpDown()
        Me.IncLbl = New System.Windows.Forms.Label()
        Me.EndLbl = New System.Windows.Forms.Label()
        Me.EndSta = New System.Windows.Forms.NumericUpDown()
        Me.StaInc = New System.Windows.Forms.NumericUpDown()
        Me.AliPik = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WrkGrd = New System.Windows.Forms.DataGridView()
        Me.ValCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OfsBar = New System.Windows.Forms.ToolStrip()
        Me.OfsNew = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OfsLbl = New System.Windows.Forms.ToolStripLabel()
        Me.OfsTxt = New System.Windows.Forms.ToolStripTextBox()
        Me.OfsAdd = New System.Windows.Forms.ToolStripButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PntDes = New System.Windows.Forms.TextBox()
        Me.PntElv = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.DrwScl = New System.Windows.Forms.TextBox()
        Me.MinInt = New System.Windows.Forms.TextBox()
        Me.FrmLyo.SuspendLayout
        Me.PrmFrm.SuspendLayout
        Me.PrmLyo.SuspendLayout
        Me.OfsBar.SuspendLayout
        Me.BtnLyo.SuspendLayout
        Me.SuspendLayout
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41!))
        Me.FrmLyo.Size = New System.Drawing.Size(258, 383)
        Me.FrmLyo.TabIndex = 1
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = true
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(252, 336)
        Me.PrmFrm.TabIndex = 0
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = true
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.Controls.Add(Me.AliLbl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.AliLst, 1, 0)
        Me.PrmLyo.Controls.Add(Me.ConOfs, 1, 9)
        Me.PrmLyo.Controls.Add(Me.PtsLbl, 0, 8)
        Me.PrmLyo.Controls.Add(Me.PntGrp, 1, 8)
        Me.PrmLyo.Controls.Add(Me.BegLbl, 0, 1)
        Me.PrmLyo.Controls.Add(Me.BegSta, 1, 1)
        Me.PrmLyo.Controls.Add(Me.IncLbl, 0, 3)
        Me.PrmLyo.Controls.Add(Me.EndLbl, 0, 2)
        Me.PrmLyo.Controls.Add(Me.EndSta, 1, 2)
        Me.PrmLyo.Controls.Add(Me.StaInc, 1, 3)
        Me.PrmLyo.Controls.Add(Me.AliPik, 2, 0)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 4)
        Me.PrmLyo.Controls.Add(Me.WrkGrd, 1, 5)
        Me.PrmLyo.Controls.Add(Me.OfsBar, 1, 4)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 6)
        Me.PrmLyo.Controls.Add(Me.PntDes, 1, 6)
        Me.PrmLyo.Controls.Add(Me.PntElv, 1, 7)
        Me.PrmLyo.Controls.Add(Me.Label3, 0, 7)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(6, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 10
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20!))
        Me.PrmLyo.Size = New System.Drawing.Size(240, 314)
        Me.PrmLyo.TabIndex = 0
        '
        'AliLbl
        '
        Me.AliLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.AliLbl.AutoSize = true
        Me.AliLbl.Location = New System.Drawing.Point(8, 6)
        Me.AliLbl.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.AliLbl.Name = "AliLbl"
        Me.AliLbl.Size = New System.Drawing.Size(56, 13)
        Me.AliLbl.TabIndex = 0
        Me.AliLbl.Text = "Alignment:"
        Me.AliLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AliLst
        '
        Me.AliLst.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLst.FormattingEnabled = true
        Me.AliLst.Location = New System.Drawing.Point(70, 2)
        Me.AliLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Size = New System.Drawing.Size(140, 21)
        Me.AliLst.TabIndex = 1
        '
        'ConOfs
        '
        Me.ConOfs.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ConOfs.AutoSize = true
        Me.PrmLyo.SetColumnSpan(Me.ConOfs, 2)
        Me.ConOfs.Location = New System.Drawing.Point(70, 296)
        Me.ConOfs.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ConOfs.Name = "ConOfs"
        Me.ConOfs.Size = New System.Drawing.Size(150, 17)
        Me.ConOfs.TabIndex = 17
        Me.ConOfs.Text = "Connect Non-Zero Offsets"
        '
        'PtsLbl
        '
        Me.PtsLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PtsLbl.AutoSize = true
        Me.PtsLbl.Location = New System.Drawing.Point(25, 276)
        Me.PtsLbl.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.PtsLbl.Name = "PtsLbl"
        Me.PtsLbl.Size = New System.Drawing.Size(39, 13)
        Me.PtsLbl.TabIndex = 15
        Me.PtsLbl.Text = "Group:"
        Me.PtsLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PntGrp
        '
        Me.PntGrp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.PntGrp.BackColor = System.Drawing.SystemColors.Window
        Me.PntGrp.Location = New System.Drawing.Point(70, 272)
        Me.PntGrp.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PntGrp.Name = "PntGrp"
        Me.PntGrp.Size = New System.Drawing.Size(140, 21)
        Me.PntGrp.TabIndex = 16
        '
        'BegLbl
        '
        Me.BegLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BegLbl.AutoSize = true
        Me.BegLbl.Location = New System.Drawing.Point(10, 30)
        Me.BegLbl.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.BegLbl.Name = "BegLbl"
        Me.BegLbl.Size = New System.Drawing.Size(54, 13)
        Me.BegLbl.TabIndex = 2
        Me.BegLbl.Text = "Beginning"
        Me.BegLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BegSta
        '
        Me.BegSta.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.BegSta.DecimalPlaces = 2
        Me.BegSta.Increment = New Decimal(New Integer() {50, 0, 0, 65536})
        Me.BegSta.Location = New System.Drawing.Point(70, 27)
        Me.BegSta.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BegSta.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.BegSta.Name = "BegSta"
        Me.BegSta.Size = New System.Drawing.Size(140, 20)
        Me.BegSta.TabIndex = 3
        Me.BegSta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'IncLbl
        '
        Me.IncLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.IncLbl.AutoSize = true
        Me.IncLbl.Location = New System.Drawing.Point(7, 78)
        Me.IncLbl.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.IncLbl.Name = "IncLbl"
        Me.IncLbl.Size = New System.Drawing.Size(57, 13)
        Me.IncLbl.TabIndex = 6
        Me.IncLbl.Text = "Increment:"
        Me.IncLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EndLbl
        '
        Me.EndLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.EndLbl.AutoSize = true
        Me.EndLbl.Location = New System.Drawing.Point(21, 54)
        Me.EndLbl.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.EndLbl.Name = "EndLbl"
        Me.EndLbl.Size = New System.Drawing.Size(43, 13)
        Me.EndLbl.TabIndex = 4
        Me.EndLbl.Text = "Ending:"
        Me.EndLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EndSta
        '
        Me.EndSta.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.EndSta.DecimalPlaces = 2
        Me.EndSta.Increment = New Decimal(New Integer() {50, 0, 0, 65536})
        Me.EndSta.Location = New System.Drawing.Point(70, 51)
        Me.EndSta.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.EndSta.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.EndSta.Name = "EndSta"
        Me.EndSta.Size = New System.Drawing.Size(140, 20)
        Me.EndSta.TabIndex = 5
        Me.EndSta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'StaInc
        '
        Me.StaInc.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.StaInc.DecimalPlaces = 2
        Me.StaInc.Increment = New Decimal(New Integer() {50, 0, 0, 65536})
        Me.StaInc.Location = New System.Drawing.Point(70, 75)
        Me.StaInc.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.StaInc.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.StaInc.Name = "StaInc"
        Me.StaInc.Size = New System.Drawing.Size(140, 20)
        Me.StaInc.TabIndex = 7
        Me.StaInc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AliPik
        '
        Me.AliPik.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AliPik.Location = New System.Drawing.Point(216, 2)
        Me.AliPik.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AliPik.Name = "AliPik"
        Me.AliPik.Size = New System.Drawing.Size(21, 21)
        Me.AliPik.TabIndex = 14
        Me.AliPik.Text = "<"
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(21, 103)
        Me.Label1.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Offsets:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WrkGrd
        '
        Me.WrkGrd.AllowUserToAddRows = false
        Me.WrkGrd.AllowUserToDeleteRows = false
        Me.WrkGrd.AllowUserToResizeColumns = false
        Me.WrkGrd.AllowUserToResizeRows = false
        Me.WrkGrd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.WrkGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.WrkGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.WrkGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WrkGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ValCol})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.WrkGrd.DefaultCellStyle = DataGridViewCellStyle4
        Me.WrkGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.WrkGrd.Location = New System.Drawing.Point(70, 124)
        Me.WrkGrd.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.WrkGrd.MultiSelect = false
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.ReadOnly = true
        Me.WrkGrd.RowHeadersVisible = false
        Me.WrkGrd.RowTemplate.Height = 18
        Me.WrkGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.WrkGrd.Size = New System.Drawing.Size(140, 95)
        Me.WrkGrd.TabIndex = 18
        '
        'ValCol
        '
        Me.ValCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "N2"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.ValCol.DefaultCellStyle = DataGridViewCellStyle2
        Me.ValCol.HeaderText = "Value"
        Me.ValCol.Name = "ValCol"
        Me.ValCol.ReadOnly = true
        '
        'OfsBar
        '
        Me.OfsBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.OfsBar.Dock = System.Windows.Forms.DockStyle.None
        Me.OfsBar.GripMargin = New System.Windows.Forms.Padding(0)
        Me.OfsBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.OfsBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OfsNew, Me.ToolStripSeparator1, Me.OfsLbl, Me.OfsTxt, Me.OfsAdd})
        Me.OfsBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.OfsBar.Location = New System.Drawing.Point(67, 97)
        Me.OfsBar.Name = "OfsBar"
        Me.OfsBar.Padding = New System.Windows.Forms.Padding(0)
        Me.OfsBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.OfsBar.Size = New System.Drawing.Size(146, 25)
        Me.OfsBar.TabIndex = 24
        '
        'OfsNew
        '
        Me.OfsNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OfsNew.Image = My.Resources.Resources.NEW_DK
        Me.OfsNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.OfsNew.Name = "OfsNew"
        Me.OfsNew.Size = New System.Drawing.Size(23, 22)
        Me.OfsNew.Tag = "NEW"
        Me.OfsNew.Text = "Clear Grid"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'OfsLbl
        '
        Me.OfsLbl.Name = "OfsLbl"
        Me.OfsLbl.Size = New System.Drawing.Size(38, 22)
        Me.OfsLbl.Text = "Value:"
        '
        'OfsTxt
        '
        Me.OfsTxt.AutoSize = false
        Me.OfsTxt.Name = "OfsTxt"
        Me.OfsTxt.Size = New System.Drawing.Size(45, 21)
        Me.OfsTxt.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OfsAdd
        '
        Me.OfsAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OfsAdd.Image = My.Resources.Resources.ADD_DK
        Me.OfsAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.OfsAdd.Name = "OfsAdd"
        Me.OfsAdd.Size = New System.Drawing.Size(23, 22)
        Me.OfsAdd.Tag = "ADD"
        Me.OfsAdd.Text = "Add Value"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(1, 226)
        Me.Label2.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Description:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PntDes
        '
        Me.PntDes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.PntDes.Location = New System.Drawing.Point(70, 223)
        Me.PntDes.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PntDes.Name = "PntDes"
        Me.PntDes.Size = New System.Drawing.Size(140, 20)
        Me.PntDes.TabIndex = 10
        '
        'PntElv
        '
        Me.PntElv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.PntElv.BackColor = System.Drawing.SystemColors.Window
        Me.PntElv.Location = New System.Drawing.Point(70, 247)
        Me.PntElv.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PntElv.Name = "PntElv"
        Me.PntElv.Size = New System.Drawing.Size(140, 21)
        Me.PntElv.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(10, 251)
        Me.Label3.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Elevation:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom),System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(3, 345)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.BtnLyo.Size = New System.Drawing.Size(251, 35)
        Me.BtnLyo.TabIndex = 1
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(169, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(79, 29)
        Me.ShoHlp.TabIndex = 2
        Me.ShoHlp.Text = "Help ..."
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(86, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(77, 29)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(77, 29)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        '
        'DrwScl
        '
        Me.DrwScl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.DrwScl.Location = New System.Drawing.Point(90, 102)
        Me.DrwScl.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DrwScl.Name = "DrwScl"
        Me.DrwScl.Size = New System.Drawing.Size(107, 20)
        Me.DrwScl.TabIndex = 22
        '
        'MinInt
        '
        Me.MinInt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.MinInt.Location = New System.Drawing.Point(90, 75)
        Me.MinInt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MinInt.Name = "MinInt"
        Me.MinInt.Size = New System.Drawing.Size(478, 20)
        Me.MinInt.TabIndex = 21
        Me.MinInt.Text = "50.0"
        '
        'AliPntAdd
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(264, 386)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.MinimumSize = New System.Drawing.Size(280, 425)
        Me.Name = "AliPntAdd"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alignment Points"
        Me.FrmLyo.ResumeLayout(false)
        Me.FrmLyo.PerformLayout
        Me.PrmFrm.ResumeLayout(false)
        Me.PrmFrm.PerformLayout
        Me.PrmLyo.ResumeLayout(false)
        Me.PrmLyo.PerformLayout
        Me.OfsBar.ResumeLayout(false)
        Me.OfsBar.PerformLayout
        Me.BtnLyo.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AliLst As System.Windows.Forms.ComboBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents PtsLbl As System.Windows.Forms.Label
    Public WithEvents AliLbl As System.Windows.Forms.Label
    Friend WithEvents DrwScl As System.Windows.Forms.TextBox
    Friend WithEvents MinInt As System.Windows.Forms.TextBox
    Public WithEvents ConOfs As System.Windows.Forms.CheckBox
    Friend WithEvents AliPik As System.Windows.Forms.Button
    Public WithEvents BegLbl As System.Windows.Forms.Label
    Public WithEvents EndLbl As System.Windows.Forms.Label
    Friend WithEvents BegSta As System.Windows.Forms.NumericUpDown
    Friend WithEvents StaInc As System.Windows.Forms.NumericUpDown
    Friend WithEvents EndSta As System.Windows.Forms.NumericUpDown
    Public WithEvents PntGrp As System.Windows.Forms.ComboBox
    Public WithEvents IncLbl As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents WrkGrd As System.Windows.Forms.DataGridView
    Friend WithEvents OfsBar As System.Windows.Forms.ToolStrip
    Friend WithEvents OfsNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OfsLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents OfsTxt As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents OfsAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ValCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PntDes As System.Windows.Forms.TextBox
    Public WithEvents PntElv As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label

End Class
