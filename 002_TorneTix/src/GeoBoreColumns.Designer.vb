<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GeoBoreColumns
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GeoBoreColumns))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.CorLst = New System.Windows.Forms.ListBox
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.FldLst = New System.Windows.Forms.ListBox
        Me.FldTbr = New System.Windows.Forms.ToolStrip
        Me.FldAll = New System.Windows.Forms.ToolStripButton
        Me.FldNon = New System.Windows.Forms.ToolStripButton
        Me.FldUpp = New System.Windows.Forms.ToolStripButton
        Me.FldDnn = New System.Windows.Forms.ToolStripButton
        Me.ButtonLayout = New System.Windows.Forms.TableLayoutPanel
        Me.Accept = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.PrmFrm = New System.Windows.Forms.GroupBox
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.InsHor = New System.Windows.Forms.TextBox
        Me.InsVer = New System.Windows.Forms.TextBox
        Me.InsLb1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.InsLb2 = New System.Windows.Forms.Label
        Me.ElvSiz = New System.Windows.Forms.TextBox
        Me.SclFac = New System.Windows.Forms.TextBox
        Me.DefOfs = New System.Windows.Forms.TextBox
        Me.LblFnt = New System.Windows.Forms.TextBox
        Me.ElvInt = New System.Windows.Forms.TextBox
        Me.ElvBar = New System.Windows.Forms.CheckBox
        Me.InsPik = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.LblSiz = New System.Windows.Forms.TextBox
        Me.LabMin = New System.Windows.Forms.TextBox
        Me.CorWid = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.LayNam = New System.Windows.Forms.ComboBox
        Me.InsBor = New System.Windows.Forms.CheckBox
        Me.CorFrm = New System.Windows.Forms.GroupBox
        Me.CorTbr = New System.Windows.Forms.ToolStrip
        Me.AliPik = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.CorAdd = New System.Windows.Forms.ToolStripButton
        Me.CorSel = New System.Windows.Forms.ToolStripButton
        Me.CorAll = New System.Windows.Forms.ToolStripButton
        Me.CorNon = New System.Windows.Forms.ToolStripButton
        Me.FldFrm = New System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SeqGrd = New System.Windows.Forms.DataGridView
        Me.HolNam = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.HolOfs = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.HolFld = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SeqBar = New System.Windows.Forms.ToolStrip
        Me.SeqNew = New System.Windows.Forms.ToolStripButton
        Me.SeqLod = New System.Windows.Forms.ToolStripButton
        Me.SeqSav = New System.Windows.Forms.ToolStripButton
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator
        Me.RowDel = New System.Windows.Forms.ToolStripButton
        Me.RowUp = New System.Windows.Forms.ToolStripButton
        Me.RowDown = New System.Windows.Forms.ToolStripButton
        Me.SrtAsc = New System.Windows.Forms.ToolStripButton
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton
        Me.TbrExl = New System.Windows.Forms.ToolStripButton
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton
        Me.FldTbr.SuspendLayout()
        Me.ButtonLayout.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.CorFrm.SuspendLayout()
        Me.CorTbr.SuspendLayout()
        Me.FldFrm.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SeqBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'CorLst
        '
        Me.CorLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CorLst.FormattingEnabled = True
        Me.CorLst.Location = New System.Drawing.Point(6, 41)
        Me.CorLst.Name = "CorLst"
        Me.CorLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.CorLst.Size = New System.Drawing.Size(187, 117)
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(165, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(76, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'FldLst
        '
        Me.FldLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldLst.FormattingEnabled = True
        Me.FldLst.Location = New System.Drawing.Point(6, 41)
        Me.FldLst.Name = "FldLst"
        Me.FldLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.FldLst.Size = New System.Drawing.Size(188, 117)
        '
        'FldTbr
        '
        Me.FldTbr.GripMargin = New System.Windows.Forms.Padding(0)
        Me.FldTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FldTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FldAll, Me.FldNon, Me.FldUpp, Me.FldDnn})
        Me.FldTbr.Location = New System.Drawing.Point(6, 16)
        Me.FldTbr.Name = "FldTbr"
        Me.FldTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.FldTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.FldTbr.Size = New System.Drawing.Size(188, 25)
        '
        'FldAll
        '
        Me.FldAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.FldAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldAll.Name = "FldAll"
        Me.FldAll.Size = New System.Drawing.Size(23, 22)
        Me.FldAll.Tag = "CHECK1"
        Me.FldAll.Text = "Select All"
        '
        'FldNon
        '
        Me.FldNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.FldNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldNon.Name = "FldNon"
        Me.FldNon.Size = New System.Drawing.Size(23, 22)
        Me.FldNon.Tag = "CHECK0"
        Me.FldNon.Text = "Clear All"
        '
        'FldUpp
        '
        Me.FldUpp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldUpp.Image = Global.TorneTix.My.Resources.Resources.ROWMOVUPP_DK
        Me.FldUpp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldUpp.Name = "FldUpp"
        Me.FldUpp.Size = New System.Drawing.Size(23, 22)
        Me.FldUpp.Tag = "ROWMOVUPP"
        Me.FldUpp.Text = "Move Field Up"
        '
        'FldDnn
        '
        Me.FldDnn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldDnn.Image = Global.TorneTix.My.Resources.Resources.ROWMOVDNN_DK
        Me.FldDnn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldDnn.Name = "FldDnn"
        Me.FldDnn.Size = New System.Drawing.Size(23, 22)
        Me.FldDnn.Tag = "ROWMOVDNN"
        Me.FldDnn.Text = "Move Field Down"
        '
        'ButtonLayout
        '
        Me.ButtonLayout.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButtonLayout.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.ButtonLayout, 2)
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.Controls.Add(Me.Accept, 0, 0)
        Me.ButtonLayout.Controls.Add(Me.Cancel, 1, 0)
        Me.ButtonLayout.Controls.Add(Me.ShoHlp, 2, 0)
        Me.ButtonLayout.Location = New System.Drawing.Point(83, 494)
        Me.ButtonLayout.Name = "ButtonLayout"
        Me.ButtonLayout.RowCount = 1
        Me.ButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ButtonLayout.Size = New System.Drawing.Size(244, 33)
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(75, 27)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(84, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 27)
        Me.Cancel.Text = "Cancel"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.ButtonLayout, 0, 3)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.CorFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.FldFrm, 1, 0)
        Me.FrmLyo.Controls.Add(Me.GroupBox1, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(411, 530)
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.PrmFrm, 2)
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 343)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(405, 145)
        Me.PrmFrm.Text = "Specifications"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 7
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.PrmLyo.Controls.Add(Me.InsHor, 3, 0)
        Me.PrmLyo.Controls.Add(Me.InsVer, 1, 0)
        Me.PrmLyo.Controls.Add(Me.InsLb1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.Label3, 0, 1)
        Me.PrmLyo.Controls.Add(Me.Label4, 0, 2)
        Me.PrmLyo.Controls.Add(Me.Label5, 0, 3)
        Me.PrmLyo.Controls.Add(Me.Label6, 2, 2)
        Me.PrmLyo.Controls.Add(Me.Label7, 2, 3)
        Me.PrmLyo.Controls.Add(Me.InsLb2, 2, 0)
        Me.PrmLyo.Controls.Add(Me.ElvSiz, 3, 3)
        Me.PrmLyo.Controls.Add(Me.SclFac, 1, 1)
        Me.PrmLyo.Controls.Add(Me.DefOfs, 1, 2)
        Me.PrmLyo.Controls.Add(Me.LblFnt, 1, 3)
        Me.PrmLyo.Controls.Add(Me.ElvInt, 3, 2)
        Me.PrmLyo.Controls.Add(Me.ElvBar, 3, 1)
        Me.PrmLyo.Controls.Add(Me.InsPik, 4, 0)
        Me.PrmLyo.Controls.Add(Me.Label10, 5, 1)
        Me.PrmLyo.Controls.Add(Me.Label11, 5, 2)
        Me.PrmLyo.Controls.Add(Me.Label12, 5, 3)
        Me.PrmLyo.Controls.Add(Me.LblSiz, 6, 1)
        Me.PrmLyo.Controls.Add(Me.LabMin, 6, 2)
        Me.PrmLyo.Controls.Add(Me.CorWid, 6, 3)
        Me.PrmLyo.Controls.Add(Me.Label9, 0, 4)
        Me.PrmLyo.Controls.Add(Me.LayNam, 1, 4)
        Me.PrmLyo.Controls.Add(Me.InsBor, 5, 0)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(6, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 5
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(393, 123)
        '
        'InsHor
        '
        Me.InsHor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsHor.Location = New System.Drawing.Point(193, 2)
        Me.InsHor.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.InsHor.Name = "InsHor"
        Me.InsHor.Size = New System.Drawing.Size(46, 20)
        Me.InsHor.Text = "0.00"
        Me.InsHor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InsVer
        '
        Me.InsVer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsVer.Location = New System.Drawing.Point(78, 2)
        Me.InsVer.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.InsVer.Name = "InsVer"
        Me.InsVer.Size = New System.Drawing.Size(55, 20)
        Me.InsVer.Text = "0.00"
        Me.InsVer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InsLb1
        '
        Me.InsLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.InsLb1.AutoSize = True
        Me.InsLb1.Location = New System.Drawing.Point(14, 6)
        Me.InsLb1.Margin = New System.Windows.Forms.Padding(0)
        Me.InsLb1.Name = "InsLb1"
        Me.InsLb1.Size = New System.Drawing.Size(61, 13)
        Me.InsLb1.Text = "Insertion N:"
        Me.InsLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 31)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.Text = "Scale Factor:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(0, 55)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 13)
        Me.Label4.Text = "Default Offset:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 79)
        Me.Label5.Margin = New System.Windows.Forms.Padding(0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.Text = "Label Font:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(145, 55)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 13)
        Me.Label6.Text = "Interval:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(136, 79)
        Me.Label7.Margin = New System.Windows.Forms.Padding(0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 13)
        Me.Label7.Text = "Text Size:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InsLb2
        '
        Me.InsLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.InsLb2.AutoSize = True
        Me.InsLb2.Location = New System.Drawing.Point(173, 6)
        Me.InsLb2.Margin = New System.Windows.Forms.Padding(0)
        Me.InsLb2.Name = "InsLb2"
        Me.InsLb2.Size = New System.Drawing.Size(17, 13)
        Me.InsLb2.Text = "E:"
        Me.InsLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ElvSiz
        '
        Me.ElvSiz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.ElvSiz, 2)
        Me.ElvSiz.Location = New System.Drawing.Point(193, 76)
        Me.ElvSiz.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ElvSiz.Name = "ElvSiz"
        Me.ElvSiz.Size = New System.Drawing.Size(72, 20)
        Me.ElvSiz.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SclFac
        '
        Me.SclFac.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclFac.Location = New System.Drawing.Point(78, 28)
        Me.SclFac.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SclFac.Name = "SclFac"
        Me.SclFac.Size = New System.Drawing.Size(55, 20)
        Me.SclFac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DefOfs
        '
        Me.DefOfs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DefOfs.Location = New System.Drawing.Point(78, 52)
        Me.DefOfs.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DefOfs.Name = "DefOfs"
        Me.DefOfs.Size = New System.Drawing.Size(55, 20)
        Me.DefOfs.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblFnt
        '
        Me.LblFnt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblFnt.Location = New System.Drawing.Point(78, 76)
        Me.LblFnt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LblFnt.Name = "LblFnt"
        Me.LblFnt.Size = New System.Drawing.Size(55, 20)
        '
        'ElvInt
        '
        Me.ElvInt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.ElvInt, 2)
        Me.ElvInt.Location = New System.Drawing.Point(193, 52)
        Me.ElvInt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ElvInt.Name = "ElvInt"
        Me.ElvInt.Size = New System.Drawing.Size(72, 20)
        Me.ElvInt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ElvBar
        '
        Me.ElvBar.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.ElvBar, 2)
        Me.ElvBar.Location = New System.Drawing.Point(193, 29)
        Me.ElvBar.Name = "ElvBar"
        Me.ElvBar.Size = New System.Drawing.Size(66, 17)
        Me.ElvBar.Text = "Elev Bar"
        '
        'InsPik
        '
        Me.InsPik.Location = New System.Drawing.Point(245, 3)
        Me.InsPik.Name = "InsPik"
        Me.InsPik.Size = New System.Drawing.Size(20, 20)
        Me.InsPik.Text = "<"
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(272, 31)
        Me.Label10.Margin = New System.Windows.Forms.Padding(0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(59, 13)
        Me.Label10.Text = "Label Size:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(274, 55)
        Me.Label11.Margin = New System.Windows.Forms.Padding(0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(57, 13)
        Me.Label11.Text = "Min Thick:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(268, 79)
        Me.Label12.Margin = New System.Windows.Forms.Padding(0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(63, 13)
        Me.Label12.Text = "Core Width:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblSiz
        '
        Me.LblSiz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblSiz.Location = New System.Drawing.Point(334, 28)
        Me.LblSiz.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LblSiz.Name = "LblSiz"
        Me.LblSiz.Size = New System.Drawing.Size(56, 20)
        Me.LblSiz.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabMin
        '
        Me.LabMin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabMin.Location = New System.Drawing.Point(334, 52)
        Me.LabMin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabMin.Name = "LabMin"
        Me.LabMin.Size = New System.Drawing.Size(56, 20)
        Me.LabMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CorWid
        '
        Me.CorWid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CorWid.Location = New System.Drawing.Point(334, 76)
        Me.CorWid.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CorWid.Name = "CorWid"
        Me.CorWid.Size = New System.Drawing.Size(56, 20)
        Me.CorWid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(39, 104)
        Me.Label9.Margin = New System.Windows.Forms.Padding(0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(36, 13)
        Me.Label9.Text = "Layer:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LayNam
        '
        Me.LayNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.LayNam, 6)
        Me.LayNam.FormattingEnabled = True
        Me.LayNam.Location = New System.Drawing.Point(78, 100)
        Me.LayNam.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LayNam.Name = "LayNam"
        Me.LayNam.Size = New System.Drawing.Size(312, 21)
        Me.LayNam.Sorted = True
        '
        'InsBor
        '
        Me.InsBor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsBor.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.InsBor, 2)
        Me.InsBor.Location = New System.Drawing.Point(271, 3)
        Me.InsBor.Name = "InsBor"
        Me.InsBor.Size = New System.Drawing.Size(119, 20)
        Me.InsBor.Text = "Insert At Core"
        '
        'CorFrm
        '
        Me.CorFrm.Controls.Add(Me.CorLst)
        Me.CorFrm.Controls.Add(Me.CorTbr)
        Me.CorFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CorFrm.Location = New System.Drawing.Point(3, 3)
        Me.CorFrm.Name = "CorFrm"
        Me.CorFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.CorFrm.Size = New System.Drawing.Size(199, 164)
        Me.CorFrm.Text = "Holes Found"
        '
        'CorTbr
        '
        Me.CorTbr.GripMargin = New System.Windows.Forms.Padding(0)
        Me.CorTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CorTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AliPik, Me.ToolStripSeparator1, Me.CorAdd, Me.CorSel, Me.CorAll, Me.CorNon})
        Me.CorTbr.Location = New System.Drawing.Point(6, 16)
        Me.CorTbr.Name = "CorTbr"
        Me.CorTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.CorTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CorTbr.Size = New System.Drawing.Size(187, 25)
        '
        'AliPik
        '
        Me.AliPik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AliPik.Image = Global.TorneTix.My.Resources.Resources.SELECT_DK
        Me.AliPik.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AliPik.Name = "AliPik"
        Me.AliPik.Size = New System.Drawing.Size(23, 22)
        Me.AliPik.Tag = "SELECT"
        Me.AliPik.Text = "Alignment Polyline"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'CorAdd
        '
        Me.CorAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CorAdd.Image = Global.TorneTix.My.Resources.Resources.ADD_DK
        Me.CorAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CorAdd.Name = "CorAdd"
        Me.CorAdd.Size = New System.Drawing.Size(23, 22)
        Me.CorAdd.Tag = "ADD"
        Me.CorAdd.Text = "Add to List"
        '
        'CorSel
        '
        Me.CorSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CorSel.Image = Global.TorneTix.My.Resources.Resources.PICKOBJ_DK
        Me.CorSel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CorSel.Name = "CorSel"
        Me.CorSel.Size = New System.Drawing.Size(23, 22)
        Me.CorSel.Tag = "PICKOBJ"
        Me.CorSel.Text = "Select in Drawing"
        '
        'CorAll
        '
        Me.CorAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CorAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.CorAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CorAll.Name = "CorAll"
        Me.CorAll.Size = New System.Drawing.Size(23, 22)
        Me.CorAll.Tag = "CHECK1"
        Me.CorAll.Text = "Select All"
        '
        'CorNon
        '
        Me.CorNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CorNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.CorNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CorNon.Name = "CorNon"
        Me.CorNon.Size = New System.Drawing.Size(23, 22)
        Me.CorNon.Tag = "CHECK0"
        Me.CorNon.Text = "Clear All"
        '
        'FldFrm
        '
        Me.FldFrm.Controls.Add(Me.FldLst)
        Me.FldFrm.Controls.Add(Me.FldTbr)
        Me.FldFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldFrm.Location = New System.Drawing.Point(208, 3)
        Me.FldFrm.Name = "FldFrm"
        Me.FldFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.FldFrm.Size = New System.Drawing.Size(200, 164)
        Me.FldFrm.Text = "Fields"
        '
        'GroupBox1
        '
        Me.FrmLyo.SetColumnSpan(Me.GroupBox1, 2)
        Me.GroupBox1.Controls.Add(Me.SeqGrd)
        Me.GroupBox1.Controls.Add(Me.SeqBar)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 173)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.GroupBox1.Size = New System.Drawing.Size(405, 164)
        Me.GroupBox1.Text = "Generate Sequence"
        '
        'SeqGrd
        '
        Me.SeqGrd.AllowUserToResizeRows = False
        Me.SeqGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SeqGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.SeqGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SeqGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.HolNam, Me.HolOfs, Me.HolFld})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SeqGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.SeqGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SeqGrd.Location = New System.Drawing.Point(6, 41)
        Me.SeqGrd.Name = "SeqGrd"
        Me.SeqGrd.RowHeadersWidth = 24
        Me.SeqGrd.RowTemplate.Height = 18
        Me.SeqGrd.Size = New System.Drawing.Size(393, 117)
        '
        'HolNam
        '
        Me.HolNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.HolNam.HeaderText = "Hole Name"
        Me.HolNam.Name = "HolNam"
        Me.HolNam.Width = 83
        '
        'HolOfs
        '
        Me.HolOfs.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.HolOfs.DefaultCellStyle = DataGridViewCellStyle3
        Me.HolOfs.HeaderText = "Offset"
        Me.HolOfs.Name = "HolOfs"
        Me.HolOfs.Width = 63
        '
        'HolFld
        '
        Me.HolFld.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.HolFld.HeaderText = "Label Fields"
        Me.HolFld.Name = "HolFld"
        '
        'SeqBar
        '
        Me.SeqBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SeqBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SeqNew, Me.SeqLod, Me.SeqSav, Me.SepOne, Me.RowDel, Me.RowUp, Me.RowDown, Me.SrtAsc, Me.SepTwo, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
        Me.SeqBar.Location = New System.Drawing.Point(6, 16)
        Me.SeqBar.Name = "SeqBar"
        Me.SeqBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.SeqBar.Size = New System.Drawing.Size(393, 25)
        '
        'SeqNew
        '
        Me.SeqNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SeqNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.SeqNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SeqNew.Name = "SeqNew"
        Me.SeqNew.Size = New System.Drawing.Size(23, 22)
        Me.SeqNew.Tag = "NEW"
        Me.SeqNew.Text = "Clear Grid"
        '
        'SeqLod
        '
        Me.SeqLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SeqLod.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.SeqLod.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SeqLod.Name = "SeqLod"
        Me.SeqLod.Size = New System.Drawing.Size(23, 22)
        Me.SeqLod.Tag = "OPEN"
        Me.SeqLod.Text = "Open ..."
        '
        'SeqSav
        '
        Me.SeqSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SeqSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.SeqSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SeqSav.Name = "SeqSav"
        Me.SeqSav.Size = New System.Drawing.Size(23, 22)
        Me.SeqSav.Tag = "SAVE"
        Me.SeqSav.Text = "Save ..."
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'RowDel
        '
        Me.RowDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowDel.Image = Global.TorneTix.My.Resources.Resources.ROWDELBOT_DK
        Me.RowDel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowDel.Name = "RowDel"
        Me.RowDel.Size = New System.Drawing.Size(23, 22)
        Me.RowDel.Tag = "ROWDELBOT"
        Me.RowDel.Text = "Delete Row"
        '
        'RowUp
        '
        Me.RowUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowUp.Image = Global.TorneTix.My.Resources.Resources.ROWMOVUPP_DK
        Me.RowUp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowUp.Name = "RowUp"
        Me.RowUp.Size = New System.Drawing.Size(23, 22)
        Me.RowUp.Tag = "ROWMOVUPP"
        Me.RowUp.Text = "Move Row Up"
        '
        'RowDown
        '
        Me.RowDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowDown.Image = Global.TorneTix.My.Resources.Resources.ROWMOVDNN_DK
        Me.RowDown.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowDown.Name = "RowDown"
        Me.RowDown.Size = New System.Drawing.Size(23, 22)
        Me.RowDown.Tag = "ROWMOVDNN"
        Me.RowDown.Text = "Move Row Down"
        '
        'SrtAsc
        '
        Me.SrtAsc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SrtAsc.Image = Global.TorneTix.My.Resources.Resources.SORTASC_DK
        Me.SrtAsc.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SrtAsc.Name = "SrtAsc"
        Me.SrtAsc.Size = New System.Drawing.Size(23, 22)
        Me.SrtAsc.Tag = "SORTASC"
        Me.SrtAsc.Text = "Sort Rows"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 25)
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 22)
        Me.TbrPrt.Tag = "PRINT"
        Me.TbrPrt.Text = "Send to Browser"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 22)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Create CAD Table"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 22)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Export to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 22)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
        '
        'GeoBoreColumns
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(417, 530)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(425, 560)
        Me.Name = "GeoBoreColumns"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Borehole Columns"
        Me.FldTbr.ResumeLayout(False)
        Me.FldTbr.PerformLayout()
        Me.ButtonLayout.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.CorFrm.ResumeLayout(False)
        Me.CorFrm.PerformLayout()
        Me.CorTbr.ResumeLayout(False)
        Me.CorTbr.PerformLayout()
        Me.FldFrm.ResumeLayout(False)
        Me.FldFrm.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SeqBar.ResumeLayout(False)
        Me.SeqBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CorLst As System.Windows.Forms.ListBox
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents FldLst As System.Windows.Forms.ListBox
    Friend WithEvents FldTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents FldAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Public WithEvents CorFrm As System.Windows.Forms.GroupBox
    Friend WithEvents CorTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents CorAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents CorSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents CorAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents CorNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldFrm As System.Windows.Forms.GroupBox
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SeqGrd As System.Windows.Forms.DataGridView
    Friend WithEvents SeqBar As System.Windows.Forms.ToolStrip
    Friend WithEvents SeqNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents SeqLod As System.Windows.Forms.ToolStripButton
    Friend WithEvents SeqSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents SrtAsc As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents HolNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HolOfs As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HolFld As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents InsLb1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ElvBar As System.Windows.Forms.CheckBox
    Friend WithEvents InsLb2 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents InsHor As System.Windows.Forms.TextBox
    Friend WithEvents InsVer As System.Windows.Forms.TextBox
    Friend WithEvents ElvSiz As System.Windows.Forms.TextBox
    Friend WithEvents SclFac As System.Windows.Forms.TextBox
    Friend WithEvents DefOfs As System.Windows.Forms.TextBox
    Friend WithEvents LblFnt As System.Windows.Forms.TextBox
    Friend WithEvents ElvInt As System.Windows.Forms.TextBox
    Friend WithEvents InsPik As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LblSiz As System.Windows.Forms.TextBox
    Friend WithEvents LabMin As System.Windows.Forms.TextBox
    Friend WithEvents CorWid As System.Windows.Forms.TextBox
    Friend WithEvents LayNam As System.Windows.Forms.ComboBox
    Friend WithEvents FldUpp As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldDnn As System.Windows.Forms.ToolStripButton
    Friend WithEvents InsBor As System.Windows.Forms.CheckBox
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AliPik As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
End Class
