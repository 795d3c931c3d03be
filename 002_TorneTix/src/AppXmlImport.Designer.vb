<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppXmlImport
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
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FilFrm = New System.Windows.Forms.GroupBox()
        Me.FilLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FilNam = New System.Windows.Forms.TextBox()
        Me.FilSel = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AliTog = New System.Windows.Forms.CheckBox()
        Me.OptLbl = New System.Windows.Forms.Label()
        Me.AliLay = New System.Windows.Forms.ComboBox()
        Me.ParTog = New System.Windows.Forms.CheckBox()
        Me.PntTog = New System.Windows.Forms.CheckBox()
        Me.PntLay = New System.Windows.Forms.ComboBox()
        Me.ParLay = New System.Windows.Forms.ComboBox()
        Me.SurTog = New System.Windows.Forms.CheckBox()
        Me.BrkTog = New System.Windows.Forms.CheckBox()
        Me.BrkLay = New System.Windows.Forms.ComboBox()
        Me.BndTog = New System.Windows.Forms.CheckBox()
        Me.BndLay = New System.Windows.Forms.ComboBox()
        Me.ConTog = New System.Windows.Forms.CheckBox()
        Me.ConLay = New System.Windows.Forms.ComboBox()
        Me.DatTog = New System.Windows.Forms.CheckBox()
        Me.DatLay = New System.Windows.Forms.ComboBox()
        Me.PipTog = New System.Windows.Forms.CheckBox()
        Me.PipLay = New System.Windows.Forms.ComboBox()
        Me.StrLay = New System.Windows.Forms.ComboBox()
        Me.PipLbl = New System.Windows.Forms.Label()
        Me.StrLbl = New System.Windows.Forms.Label()
        Me.FeaTog = New System.Windows.Forms.CheckBox()
        Me.FeaLay = New System.Windows.Forms.ComboBox()
        Me.BtnLyo.SuspendLayout()
        Me.FilFrm.SuspendLayout()
        Me.FilLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.SuspendLayout()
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
        Me.BtnLyo.Location = New System.Drawing.Point(54, 393)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(180, 30)
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(54, 24)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(63, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(54, 24)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(123, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(54, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'FilFrm
        '
        Me.FilFrm.AutoSize = False
        Me.FilFrm.Controls.Add(Me.FilLyo)
        Me.FilFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilFrm.Location = New System.Drawing.Point(3, 3)
        Me.FilFrm.Name = "FilFrm"
        Me.FilFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.FilFrm.Size = New System.Drawing.Size(282, 48)
        Me.FilFrm.Text = "Import File"
        '
        'FilLyo
        '
        Me.FilLyo.AutoSize = True
        Me.FilLyo.ColumnCount = 2
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FilLyo.Controls.Add(Me.FilNam, 0, 0)
        Me.FilLyo.Controls.Add(Me.FilSel, 1, 0)
        Me.FilLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilLyo.Location = New System.Drawing.Point(6, 16)
        Me.FilLyo.Name = "FilLyo"
        Me.FilLyo.RowCount = 1
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilLyo.Size = New System.Drawing.Size(270, 26)
        '
        'FilNam
        '
        Me.FilNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilNam.Location = New System.Drawing.Point(3, 3)
        Me.FilNam.Name = "FilNam"
        Me.FilNam.Size = New System.Drawing.Size(234, 20)
        '
        'FilSel
        '
        Me.FilSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FilSel.Location = New System.Drawing.Point(243, 3)
        Me.FilSel.Name = "FilSel"
        Me.FilSel.Size = New System.Drawing.Size(24, 20)
        Me.FilSel.Text = "..."
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.FilFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(288, 426)
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = False
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 57)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(282, 330)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Controls.Add(Me.Label1, 2, 0)
        Me.PrmLyo.Controls.Add(Me.AliTog, 0, 1)
        Me.PrmLyo.Controls.Add(Me.OptLbl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.AliLay, 2, 1)
        Me.PrmLyo.Controls.Add(Me.ParTog, 0, 2)
        Me.PrmLyo.Controls.Add(Me.PntTog, 0, 7)
        Me.PrmLyo.Controls.Add(Me.PntLay, 2, 7)
        Me.PrmLyo.Controls.Add(Me.ParLay, 2, 2)
        Me.PrmLyo.Controls.Add(Me.SurTog, 0, 8)
        Me.PrmLyo.Controls.Add(Me.BrkTog, 1, 10)
        Me.PrmLyo.Controls.Add(Me.BrkLay, 2, 10)
        Me.PrmLyo.Controls.Add(Me.BndTog, 1, 9)
        Me.PrmLyo.Controls.Add(Me.BndLay, 2, 9)
        Me.PrmLyo.Controls.Add(Me.ConTog, 1, 11)
        Me.PrmLyo.Controls.Add(Me.ConLay, 2, 11)
        Me.PrmLyo.Controls.Add(Me.DatTog, 1, 13)
        Me.PrmLyo.Controls.Add(Me.DatLay, 2, 13)
        Me.PrmLyo.Controls.Add(Me.PipTog, 0, 3)
        Me.PrmLyo.Controls.Add(Me.PipLay, 2, 4)
        Me.PrmLyo.Controls.Add(Me.StrLay, 2, 5)
        Me.PrmLyo.Controls.Add(Me.PipLbl, 1, 4)
        Me.PrmLyo.Controls.Add(Me.StrLbl, 1, 5)
        Me.PrmLyo.Controls.Add(Me.FeaTog, 0, 6)
        Me.PrmLyo.Controls.Add(Me.FeaLay, 2, 6)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(6, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 15
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(270, 308)
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(108, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(159, 13)
        Me.Label1.Text = "Layer"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AliTog
        '
        Me.AliTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AliTog.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.AliTog, 2)
        Me.AliTog.Location = New System.Drawing.Point(3, 17)
        Me.AliTog.Name = "AliTog"
        Me.AliTog.Size = New System.Drawing.Size(77, 17)
        Me.AliTog.Text = "Alignments"
        '
        'OptLbl
        '
        Me.OptLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OptLbl.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.OptLbl, 2)
        Me.OptLbl.Location = New System.Drawing.Point(3, 0)
        Me.OptLbl.Name = "OptLbl"
        Me.OptLbl.Size = New System.Drawing.Size(99, 13)
        Me.OptLbl.Text = "Option"
        Me.OptLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AliLay
        '
        Me.AliLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliLay.FormattingEnabled = True
        Me.AliLay.Location = New System.Drawing.Point(108, 15)
        Me.AliLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AliLay.Name = "AliLay"
        Me.AliLay.Size = New System.Drawing.Size(159, 21)
        Me.AliLay.Sorted = True
        '
        'ParTog
        '
        Me.ParTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ParTog.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.ParTog, 2)
        Me.ParTog.Location = New System.Drawing.Point(3, 42)
        Me.ParTog.Name = "ParTog"
        Me.ParTog.Size = New System.Drawing.Size(61, 17)
        Me.ParTog.Text = "Parcels"
        '
        'PntTog
        '
        Me.PntTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PntTog.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.PntTog, 2)
        Me.PntTog.Location = New System.Drawing.Point(3, 165)
        Me.PntTog.Name = "PntTog"
        Me.PntTog.Size = New System.Drawing.Size(55, 17)
        Me.PntTog.Text = "Points"
        '
        'PntLay
        '
        Me.PntLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PntLay.FormattingEnabled = True
        Me.PntLay.Location = New System.Drawing.Point(108, 163)
        Me.PntLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PntLay.Name = "PntLay"
        Me.PntLay.Size = New System.Drawing.Size(159, 21)
        Me.PntLay.Sorted = True
        '
        'ParLay
        '
        Me.ParLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParLay.FormattingEnabled = True
        Me.ParLay.Location = New System.Drawing.Point(108, 40)
        Me.ParLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ParLay.Name = "ParLay"
        Me.ParLay.Size = New System.Drawing.Size(159, 21)
        Me.ParLay.Sorted = True
        '
        'SurTog
        '
        Me.SurTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SurTog.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.SurTog, 2)
        Me.SurTog.Location = New System.Drawing.Point(3, 189)
        Me.SurTog.Name = "SurTog"
        Me.SurTog.Size = New System.Drawing.Size(68, 17)
        Me.SurTog.Text = "Surfaces"
        '
        'BrkTog
        '
        Me.BrkTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BrkTog.AutoSize = True
        Me.BrkTog.Location = New System.Drawing.Point(23, 238)
        Me.BrkTog.Name = "BrkTog"
        Me.BrkTog.Size = New System.Drawing.Size(75, 17)
        Me.BrkTog.Text = "Breaklines"
        '
        'BrkLay
        '
        Me.BrkLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrkLay.FormattingEnabled = True
        Me.BrkLay.Location = New System.Drawing.Point(108, 236)
        Me.BrkLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BrkLay.Name = "BrkLay"
        Me.BrkLay.Size = New System.Drawing.Size(159, 21)
        Me.BrkLay.Sorted = True
        '
        'BndTog
        '
        Me.BndTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BndTog.AutoSize = True
        Me.BndTog.Location = New System.Drawing.Point(23, 213)
        Me.BndTog.Name = "BndTog"
        Me.BndTog.Size = New System.Drawing.Size(79, 17)
        Me.BndTog.Text = "Boundaries"
        '
        'BndLay
        '
        Me.BndLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BndLay.FormattingEnabled = True
        Me.BndLay.Location = New System.Drawing.Point(108, 211)
        Me.BndLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BndLay.Name = "BndLay"
        Me.BndLay.Size = New System.Drawing.Size(159, 21)
        Me.BndLay.Sorted = True
        '
        'ConTog
        '
        Me.ConTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ConTog.AutoSize = True
        Me.ConTog.Location = New System.Drawing.Point(23, 263)
        Me.ConTog.Name = "ConTog"
        Me.ConTog.Size = New System.Drawing.Size(68, 17)
        Me.ConTog.Text = "Contours"
        '
        'ConLay
        '
        Me.ConLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConLay.FormattingEnabled = True
        Me.ConLay.Location = New System.Drawing.Point(108, 261)
        Me.ConLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ConLay.Name = "ConLay"
        Me.ConLay.Size = New System.Drawing.Size(159, 21)
        Me.ConLay.Sorted = True
        '
        'DatTog
        '
        Me.DatTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DatTog.AutoSize = True
        Me.DatTog.Location = New System.Drawing.Point(23, 288)
        Me.DatTog.Name = "DatTog"
        Me.DatTog.Size = New System.Drawing.Size(78, 17)
        Me.DatTog.Text = "DataPoints"
        '
        'DatLay
        '
        Me.DatLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatLay.FormattingEnabled = True
        Me.DatLay.Location = New System.Drawing.Point(108, 286)
        Me.DatLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DatLay.Name = "DatLay"
        Me.DatLay.Size = New System.Drawing.Size(159, 21)
        Me.DatLay.Sorted = True
        '
        'PipTog
        '
        Me.PipTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PipTog.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.PipTog, 2)
        Me.PipTog.Location = New System.Drawing.Point(3, 66)
        Me.PipTog.Name = "PipTog"
        Me.PipTog.Size = New System.Drawing.Size(92, 17)
        Me.PipTog.Text = "PipeNetworks"
        '
        'PipLay
        '
        Me.PipLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PipLay.FormattingEnabled = True
        Me.PipLay.Location = New System.Drawing.Point(108, 88)
        Me.PipLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PipLay.Name = "PipLay"
        Me.PipLay.Size = New System.Drawing.Size(159, 21)
        Me.PipLay.Sorted = True
        '
        'StrLay
        '
        Me.StrLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StrLay.FormattingEnabled = True
        Me.StrLay.Location = New System.Drawing.Point(108, 113)
        Me.StrLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.StrLay.Name = "StrLay"
        Me.StrLay.Size = New System.Drawing.Size(159, 21)
        Me.StrLay.Sorted = True
        '
        'PipLbl
        '
        Me.PipLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PipLbl.AutoSize = True
        Me.PipLbl.Location = New System.Drawing.Point(23, 92)
        Me.PipLbl.Name = "PipLbl"
        Me.PipLbl.Size = New System.Drawing.Size(79, 13)
        Me.PipLbl.Text = "Pipes:"
        Me.PipLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StrLbl
        '
        Me.StrLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StrLbl.AutoSize = True
        Me.StrLbl.Location = New System.Drawing.Point(23, 117)
        Me.StrLbl.Name = "StrLbl"
        Me.StrLbl.Size = New System.Drawing.Size(79, 13)
        Me.StrLbl.Text = "Structures:"
        Me.StrLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FeaTog
        '
        Me.FeaTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FeaTog.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.FeaTog, 2)
        Me.FeaTog.Location = New System.Drawing.Point(3, 140)
        Me.FeaTog.Name = "FeaTog"
        Me.FeaTog.Size = New System.Drawing.Size(88, 17)
        Me.FeaTog.Text = "PlanFeatures"
        '
        'FeaLay
        '
        Me.FeaLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FeaLay.FormattingEnabled = True
        Me.FeaLay.Location = New System.Drawing.Point(108, 138)
        Me.FeaLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.FeaLay.Name = "FeaLay"
        Me.FeaLay.Size = New System.Drawing.Size(159, 21)
        Me.FeaLay.Sorted = True
        '
        'AppXmlImport
        '
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(294, 426)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 430)
        Me.Name = "AppXmlImport"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MapWorks LandXML Import"
        Me.BtnLyo.ResumeLayout(False)
        Me.FilFrm.ResumeLayout(False)
        Me.FilFrm.PerformLayout()
        Me.FilLyo.ResumeLayout(False)
        Me.FilLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents FilFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FilLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilNam As System.Windows.Forms.TextBox
    Friend WithEvents FilSel As System.Windows.Forms.Button
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AliTog As System.Windows.Forms.CheckBox
    Friend WithEvents OptLbl As System.Windows.Forms.Label
    Friend WithEvents AliLay As System.Windows.Forms.ComboBox
    Friend WithEvents PntLay As System.Windows.Forms.ComboBox
    Friend WithEvents PntTog As System.Windows.Forms.CheckBox
    Friend WithEvents ParTog As System.Windows.Forms.CheckBox
    Friend WithEvents ParLay As System.Windows.Forms.ComboBox
    Friend WithEvents SurTog As System.Windows.Forms.CheckBox
    Friend WithEvents BrkLay As System.Windows.Forms.ComboBox
    Friend WithEvents BrkTog As System.Windows.Forms.CheckBox
    Friend WithEvents BndTog As System.Windows.Forms.CheckBox
    Friend WithEvents BndLay As System.Windows.Forms.ComboBox
    Friend WithEvents ConTog As System.Windows.Forms.CheckBox
    Friend WithEvents ConLay As System.Windows.Forms.ComboBox
    Friend WithEvents DatTog As System.Windows.Forms.CheckBox
    Friend WithEvents DatLay As System.Windows.Forms.ComboBox
    Friend WithEvents PipTog As System.Windows.Forms.CheckBox
    Friend WithEvents PipLay As System.Windows.Forms.ComboBox
    Friend WithEvents StrLay As System.Windows.Forms.ComboBox
    Friend WithEvents PipLbl As System.Windows.Forms.Label
    Friend WithEvents StrLbl As System.Windows.Forms.Label
    Friend WithEvents FeaTog As System.Windows.Forms.CheckBox
    Friend WithEvents FeaLay As System.Windows.Forms.ComboBox

End Class
