<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecSampleLines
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
        Dim CelStyl1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim CelStyl3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim CelStyl2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim CelStyl4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim CelStyl5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SecSampleLines))
        Me.Cancel = New System.Windows.Forms.Button
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Accept = New System.Windows.Forms.Button
        Me.PrmFrm = New System.Windows.Forms.GroupBox
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.AliLst = New System.Windows.Forms.ComboBox
        Me.DelOld = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.SerNam = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.BegSta = New System.Windows.Forms.TextBox
        Me.EndSta = New System.Windows.Forms.TextBox
        Me.MaxLft = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.MaxRgt = New System.Windows.Forms.TextBox
        Me.DrwLay = New System.Windows.Forms.ComboBox
        Me.PikLft = New System.Windows.Forms.Button
        Me.PikRgt = New System.Windows.Forms.Button
        Me.SmpGrd = New System.Windows.Forms.DataGridView
        Me.PrcSmp = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.SmpSta = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColLft = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColRgt = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SecTbr = New System.Windows.Forms.ToolStrip
        Me.SmpBeg = New System.Windows.Forms.ToolStripButton
        Me.SmpPcs = New System.Windows.Forms.ToolStripButton
        Me.SmpEnd = New System.Windows.Forms.ToolStripButton
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator
        Me.SmpAdd = New System.Windows.Forms.ToolStripButton
        Me.Label10 = New System.Windows.Forms.Label
        Me.StaInt = New System.Windows.Forms.TextBox
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.SecTbr.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(91, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(82, 27)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(179, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(82, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(336, 369)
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
        Me.BtnLyo.Location = New System.Drawing.Point(36, 333)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(264, 33)
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Enabled = False
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(82, 27)
        Me.Accept.Text = "OK"
        '
        'PrmFrm
        '
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(330, 324)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 6
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.Controls.Add(Me.Label8, 0, 5)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.AliLst, 1, 0)
        Me.PrmLyo.Controls.Add(Me.DelOld, 1, 8)
        Me.PrmLyo.Controls.Add(Me.Label7, 0, 1)
        Me.PrmLyo.Controls.Add(Me.SerNam, 1, 1)
        Me.PrmLyo.Controls.Add(Me.Label4, 0, 2)
        Me.PrmLyo.Controls.Add(Me.Label5, 3, 2)
        Me.PrmLyo.Controls.Add(Me.BegSta, 1, 2)
        Me.PrmLyo.Controls.Add(Me.EndSta, 4, 2)
        Me.PrmLyo.Controls.Add(Me.MaxLft, 1, 3)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 3)
        Me.PrmLyo.Controls.Add(Me.Label3, 3, 3)
        Me.PrmLyo.Controls.Add(Me.Label6, 0, 6)
        Me.PrmLyo.Controls.Add(Me.MaxRgt, 4, 3)
        Me.PrmLyo.Controls.Add(Me.DrwLay, 1, 6)
        Me.PrmLyo.Controls.Add(Me.PikLft, 2, 3)
        Me.PrmLyo.Controls.Add(Me.PikRgt, 5, 3)
        Me.PrmLyo.Controls.Add(Me.SmpGrd, 1, 5)
        Me.PrmLyo.Controls.Add(Me.SecTbr, 3, 4)
        Me.PrmLyo.Controls.Add(Me.Label10, 0, 4)
        Me.PrmLyo.Controls.Add(Me.StaInt, 1, 4)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 9
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(324, 305)
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label8.Location = New System.Drawing.Point(3, 137)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(81, 122)
        Me.Label8.Text = "Samples:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.Text = "Alignment:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AliLst
        '
        Me.AliLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.AliLst, 5)
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLst.FormattingEnabled = True
        Me.AliLst.Location = New System.Drawing.Point(87, 3)
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Size = New System.Drawing.Size(234, 21)
        Me.AliLst.Sorted = True
        '
        'DelOld
        '
        Me.DelOld.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.DelOld, 5)
        Me.DelOld.Location = New System.Drawing.Point(87, 286)
        Me.DelOld.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DelOld.Name = "DelOld"
        Me.DelOld.Size = New System.Drawing.Size(149, 17)
        Me.DelOld.Text = "Delete Previous Geometry"
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 33)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 13)
        Me.Label7.Text = "Section Series:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SerNam
        '
        Me.SerNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.SerNam, 5)
        Me.SerNam.Location = New System.Drawing.Point(87, 30)
        Me.SerNam.Name = "SerNam"
        Me.SerNam.Size = New System.Drawing.Size(234, 20)
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 59)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.Text = "Begin Station:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(166, 59)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.Text = "Ending Station:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BegSta
        '
        Me.BegSta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.BegSta, 2)
        Me.BegSta.Location = New System.Drawing.Point(87, 56)
        Me.BegSta.Name = "BegSta"
        Me.BegSta.Size = New System.Drawing.Size(73, 20)
        Me.BegSta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EndSta
        '
        Me.EndSta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.EndSta, 2)
        Me.EndSta.Location = New System.Drawing.Point(248, 56)
        Me.EndSta.Name = "EndSta"
        Me.EndSta.Size = New System.Drawing.Size(73, 20)
        Me.EndSta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MaxLft
        '
        Me.MaxLft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaxLft.Location = New System.Drawing.Point(87, 82)
        Me.MaxLft.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.MaxLft.Name = "MaxLft"
        Me.MaxLft.Size = New System.Drawing.Size(54, 20)
        Me.MaxLft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 85)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.Text = "Left Offset:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(179, 85)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 13)
        Me.Label3.Text = "Right Offset:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 265)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 13)
        Me.Label6.Text = "Draw Layer:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MaxRgt
        '
        Me.MaxRgt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaxRgt.Location = New System.Drawing.Point(248, 82)
        Me.MaxRgt.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.MaxRgt.Name = "MaxRgt"
        Me.MaxRgt.Size = New System.Drawing.Size(54, 20)
        Me.MaxRgt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DrwLay
        '
        Me.DrwLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.DrwLay, 5)
        Me.DrwLay.FormattingEnabled = True
        Me.DrwLay.Location = New System.Drawing.Point(87, 261)
        Me.DrwLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DrwLay.Name = "DrwLay"
        Me.DrwLay.Size = New System.Drawing.Size(234, 21)
        Me.DrwLay.Sorted = True
        '
        'PikLft
        '
        Me.PikLft.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PikLft.Location = New System.Drawing.Point(142, 82)
        Me.PikLft.Margin = New System.Windows.Forms.Padding(1)
        Me.PikLft.Name = "PikLft"
        Me.PikLft.Size = New System.Drawing.Size(20, 20)
        Me.PikLft.Text = "<"
        '
        'PikRgt
        '
        Me.PikRgt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PikRgt.Location = New System.Drawing.Point(303, 82)
        Me.PikRgt.Margin = New System.Windows.Forms.Padding(1)
        Me.PikRgt.Name = "PikRgt"
        Me.PikRgt.Size = New System.Drawing.Size(20, 20)
        Me.PikRgt.Text = "<"
        '
        'SmpGrd
        '
        Me.SmpGrd.AllowUserToAddRows = False
        Me.SmpGrd.AllowUserToDeleteRows = False
        Me.SmpGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.SmpGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.SmpGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        CelStyl1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        CelStyl1.BackColor = System.Drawing.SystemColors.Control
        CelStyl1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        CelStyl1.ForeColor = System.Drawing.SystemColors.WindowText
        CelStyl1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        CelStyl1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        CelStyl1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SmpGrd.ColumnHeadersDefaultCellStyle = CelStyl1
        Me.SmpGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SmpGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrcSmp, Me.SmpSta, Me.ColLft, Me.ColRgt})
        Me.PrmLyo.SetColumnSpan(Me.SmpGrd, 5)
        CelStyl3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        CelStyl3.BackColor = System.Drawing.SystemColors.Window
        CelStyl3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        CelStyl3.ForeColor = System.Drawing.SystemColors.ControlText
        CelStyl3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        CelStyl3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        CelStyl3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SmpGrd.DefaultCellStyle = CelStyl3
        Me.SmpGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SmpGrd.Location = New System.Drawing.Point(87, 134)
        Me.SmpGrd.Name = "SmpGrd"
        Me.SmpGrd.RowHeadersVisible = False
        Me.SmpGrd.RowHeadersWidth = 22
        Me.SmpGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SmpGrd.Size = New System.Drawing.Size(234, 122)
        '
        'PrcSmp
        '
        Me.PrcSmp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.PrcSmp.FillWeight = 3.0!
        Me.PrcSmp.HeaderText = "*"
        Me.PrcSmp.Name = "PrcSmp"
        Me.PrcSmp.Width = 19
        '
        'SmpSta
        '
        Me.SmpSta.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        CelStyl2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        CelStyl2.Format = "0+00.00"
        Me.SmpSta.DefaultCellStyle = CelStyl2
        Me.SmpSta.FillWeight = 8.0!
        Me.SmpSta.HeaderText = "Station"
        Me.SmpSta.Name = "SmpSta"
        Me.SmpSta.ReadOnly = True
        '
        'ColLft
        '
        Me.ColLft.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        CelStyl4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        CelStyl4.Format = "0.00"
        Me.ColLft.DefaultCellStyle = CelStyl4
        Me.ColLft.FillWeight = 6.0!
        Me.ColLft.HeaderText = "Left"
        Me.ColLft.Name = "ColLft"
        Me.ColLft.ReadOnly = True
        Me.ColLft.Width = 51
        '
        'ColRgt
        '
        Me.ColRgt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        CelStyl5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        CelStyl5.Format = "0.00"
        Me.ColRgt.DefaultCellStyle = CelStyl5
        Me.ColRgt.FillWeight = 6.0!
        Me.ColRgt.HeaderText = "Right"
        Me.ColRgt.Name = "ColRgt"
        Me.ColRgt.ReadOnly = True
        Me.ColRgt.Width = 57
        '
        'SecTbr
        '
        Me.SecTbr.BackColor = System.Drawing.Color.Transparent
        Me.PrmLyo.SetColumnSpan(Me.SecTbr, 3)
        Me.SecTbr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SecTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SmpBeg, Me.SmpPcs, Me.SmpEnd, Me.SepOne, Me.SmpAdd})
        Me.SecTbr.Location = New System.Drawing.Point(163, 105)
        Me.SecTbr.Name = "SecTbr"
        Me.SecTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.SecTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.SecTbr.Size = New System.Drawing.Size(161, 26)
        '
        'SmpBeg
        '
        Me.SmpBeg.CheckOnClick = True
        Me.SmpBeg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SmpBeg.Image = Global.TorneTix.My.Resources.Resources.ADD_DK
        Me.SmpBeg.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SmpBeg.Name = "SmpBeg"
        Me.SmpBeg.Size = New System.Drawing.Size(23, 23)
        Me.SmpBeg.Tag = ""
        Me.SmpBeg.Text = "B"
        Me.SmpBeg.ToolTipText = "Add Begin Station"
        '
        'SmpPcs
        '
        Me.SmpPcs.CheckOnClick = True
        Me.SmpPcs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SmpPcs.Image = Global.TorneTix.My.Resources.Resources.ADD_DK
        Me.SmpPcs.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SmpPcs.Name = "SmpPcs"
        Me.SmpPcs.Size = New System.Drawing.Size(23, 23)
        Me.SmpPcs.Tag = ""
        Me.SmpPcs.Text = "P"
        Me.SmpPcs.ToolTipText = "Add PC/PT Station"
        '
        'SmpEnd
        '
        Me.SmpEnd.CheckOnClick = True
        Me.SmpEnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SmpEnd.Image = Global.TorneTix.My.Resources.Resources.ADD_DK
        Me.SmpEnd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SmpEnd.Name = "SmpEnd"
        Me.SmpEnd.Size = New System.Drawing.Size(23, 23)
        Me.SmpEnd.Tag = ""
        Me.SmpEnd.Text = "E"
        Me.SmpEnd.ToolTipText = "Add End Station"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 26)
        '
        'SmpAdd
        '
        Me.SmpAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SmpAdd.Image = Global.TorneTix.My.Resources.Resources.ADD_DK
        Me.SmpAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SmpAdd.Name = "SmpAdd"
        Me.SmpAdd.Size = New System.Drawing.Size(23, 23)
        Me.SmpAdd.Tag = "ADD"
        Me.SmpAdd.ToolTipText = "Add Samples At Interval"
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 111)
        Me.Label10.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.Text = "Station Interval:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StaInt
        '
        Me.StaInt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.StaInt, 2)
        Me.StaInt.Location = New System.Drawing.Point(87, 108)
        Me.StaInt.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.StaInt.Name = "StaInt"
        Me.StaInt.Size = New System.Drawing.Size(76, 20)
        Me.StaInt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SecSampleLines
        '
        Me.AcceptButton = Me.Accept
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(342, 369)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 400)
        Me.Name = "SecSampleLines"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Section Lines"
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.SecTbr.ResumeLayout(False)
        Me.SecTbr.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AliLst As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MaxLft As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MaxRgt As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DrwLay As System.Windows.Forms.ComboBox
    Public WithEvents DelOld As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SerNam As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BegSta As System.Windows.Forms.TextBox
    Friend WithEvents EndSta As System.Windows.Forms.TextBox
    Friend WithEvents PikLft As System.Windows.Forms.Button
    Friend WithEvents PikRgt As System.Windows.Forms.Button
    Friend WithEvents SmpGrd As System.Windows.Forms.DataGridView
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents SecTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents SmpAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents StaInt As System.Windows.Forms.TextBox
    Friend WithEvents SmpBeg As System.Windows.Forms.ToolStripButton
    Friend WithEvents SmpEnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrcSmp As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SmpSta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColLft As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColRgt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SmpPcs As System.Windows.Forms.ToolStripButton
End Class
