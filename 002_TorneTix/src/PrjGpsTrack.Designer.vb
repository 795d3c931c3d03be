<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjGpsTrack
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrjGpsTrack))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.CrdTbr = New System.Windows.Forms.ToolStrip
        Me.DotSiz = New System.Windows.Forms.ToolStripComboBox
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton
        Me.GuiTog = New System.Windows.Forms.ToolStripButton
        Me.MrkTog = New System.Windows.Forms.ToolStripButton
        Me.TrkTog = New System.Windows.Forms.ToolStripButton
        Me.AliTog = New System.Windows.Forms.ToolStripButton
        Me.SurTog = New System.Windows.Forms.ToolStripButton
        Me.SpkTog = New System.Windows.Forms.ToolStripButton
        Me.AltTxt = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.LonTxt = New System.Windows.Forms.TextBox
        Me.LatTxt = New System.Windows.Forms.TextBox
        Me.label2 = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.GpsSer = New System.IO.Ports.SerialPort(Me.components)
        Me.GpsTim = New System.Windows.Forms.Timer(Me.components)
        Me.ElvVal = New System.Windows.Forms.TextBox
        Me.EasVal = New System.Windows.Forms.TextBox
        Me.NorVal = New System.Windows.Forms.TextBox
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.GpsLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.UpdInf = New System.Windows.Forms.TextBox
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.AliFrm = New System.Windows.Forms.GroupBox
        Me.AliLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.AliLst = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.AliSta = New System.Windows.Forms.TextBox
        Me.AliOfs = New System.Windows.Forms.TextBox
        Me.AliPik = New System.Windows.Forms.Button
        Me.GuiFrm = New System.Windows.Forms.GroupBox
        Me.GuiLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GuiPik = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.GuiUpd = New System.Windows.Forms.ComboBox
        Me.GuiBtn = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.DirLab = New System.Windows.Forms.TextBox
        Me.DisLab = New System.Windows.Forms.TextBox
        Me.MrkFrm = New System.Windows.Forms.GroupBox
        Me.MrkLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Label9 = New System.Windows.Forms.Label
        Me.MrkPos = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.MrkNam = New System.Windows.Forms.TextBox
        Me.MrkDes = New System.Windows.Forms.TextBox
        Me.TrkFrm = New System.Windows.Forms.GroupBox
        Me.TrkLyo = New System.Windows.Forms.TableLayoutPanel
        Me.TrkBeg = New System.Windows.Forms.Button
        Me.TrkEnd = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.TrkNam = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.TrkDes = New System.Windows.Forms.TextBox
        Me.TrkLbl = New System.Windows.Forms.Label
        Me.GpsFrm = New System.Windows.Forms.GroupBox
        Me.SurFrm = New System.Windows.Forms.GroupBox
        Me.SurGrd = New System.Windows.Forms.DataGridView
        Me.SurUpd = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.SurNam = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SurElv = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SurDif = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ConFrm = New System.Windows.Forms.GroupBox
        Me.ConLyo = New System.Windows.Forms.TableLayoutPanel
        Me.GpsAct = New System.Windows.Forms.Button
        Me.BauRat = New System.Windows.Forms.ComboBox
        Me.ComLst = New System.Windows.Forms.ComboBox
        Me.WrnFrm = New System.Windows.Forms.GroupBox
        Me.WrnLbl = New System.Windows.Forms.Label
        Me.MasTim = New System.Windows.Forms.Timer(Me.components)
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GuiTim = New System.Windows.Forms.Timer(Me.components)
        Me.CrdTbr.SuspendLayout()
        Me.GpsLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.AliFrm.SuspendLayout()
        Me.AliLyo.SuspendLayout()
        Me.GuiFrm.SuspendLayout()
        Me.GuiLyo.SuspendLayout()
        Me.MrkFrm.SuspendLayout()
        Me.MrkLyo.SuspendLayout()
        Me.TrkFrm.SuspendLayout()
        Me.TrkLyo.SuspendLayout()
        Me.GpsFrm.SuspendLayout()
        Me.SurFrm.SuspendLayout()
        Me.ConFrm.SuspendLayout()
        Me.ConLyo.SuspendLayout()
        Me.WrnFrm.SuspendLayout()
        Me.SuspendLayout()
        '
        'CrdTbr
        '
        Me.CrdTbr.BackColor = System.Drawing.Color.Transparent
        Me.CrdTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CrdTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DotSiz, Me.ShoHlp, Me.GuiTog, Me.MrkTog, Me.TrkTog, Me.AliTog, Me.SurTog, Me.SpkTog})
        Me.CrdTbr.Location = New System.Drawing.Point(0, 0)
        Me.CrdTbr.Name = "CrdTbr"
        Me.CrdTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.CrdTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CrdTbr.Size = New System.Drawing.Size(210, 25)
        '
        'DotSiz
        '
        Me.DotSiz.AutoSize = False
        Me.DotSiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DotSiz.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25"})
        Me.DotSiz.Name = "DotSiz"
        Me.DotSiz.Size = New System.Drawing.Size(39, 23)
        Me.DotSiz.ToolTipText = "Real Time Position Marker Size"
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
        Me.ShoHlp.Text = "Show Help"
        '
        'GuiTog
        '
        Me.GuiTog.CheckOnClick = True
        Me.GuiTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GuiTog.Image = Global.TorneTix.My.Resources.Resources.GUID_DK
        Me.GuiTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GuiTog.Name = "GuiTog"
        Me.GuiTog.Size = New System.Drawing.Size(23, 22)
        Me.GuiTog.Tag = "GUID"
        Me.GuiTog.ToolTipText = "Guidance Panel"
        '
        'MrkTog
        '
        Me.MrkTog.CheckOnClick = True
        Me.MrkTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MrkTog.Image = Global.TorneTix.My.Resources.Resources.MARK_DK
        Me.MrkTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MrkTog.Name = "MrkTog"
        Me.MrkTog.Size = New System.Drawing.Size(23, 22)
        Me.MrkTog.Tag = "MARK"
        Me.MrkTog.ToolTipText = "Marker Panel"
        '
        'TrkTog
        '
        Me.TrkTog.CheckOnClick = True
        Me.TrkTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TrkTog.Image = Global.TorneTix.My.Resources.Resources.TRACK_DK
        Me.TrkTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TrkTog.Name = "TrkTog"
        Me.TrkTog.Size = New System.Drawing.Size(23, 22)
        Me.TrkTog.Tag = "TRACK"
        Me.TrkTog.ToolTipText = "Tracking Panel"
        '
        'AliTog
        '
        Me.AliTog.CheckOnClick = True
        Me.AliTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AliTog.Image = Global.TorneTix.My.Resources.Resources.POLYOPEN_DK
        Me.AliTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AliTog.Name = "AliTog"
        Me.AliTog.Size = New System.Drawing.Size(23, 22)
        Me.AliTog.Tag = "POLYOPEN"
        Me.AliTog.ToolTipText = "Alignment Information"
        '
        'SurTog
        '
        Me.SurTog.CheckOnClick = True
        Me.SurTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SurTog.Image = Global.TorneTix.My.Resources.Resources.SURFTIN_DK
        Me.SurTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SurTog.Name = "SurTog"
        Me.SurTog.Size = New System.Drawing.Size(23, 22)
        Me.SurTog.Tag = "SURFTIN"
        Me.SurTog.ToolTipText = "Surface Information"
        '
        'SpkTog
        '
        Me.SpkTog.CheckOnClick = True
        Me.SpkTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SpkTog.Image = Global.TorneTix.My.Resources.Resources.SPEAK_DK
        Me.SpkTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SpkTog.Name = "SpkTog"
        Me.SpkTog.Size = New System.Drawing.Size(23, 22)
        Me.SpkTog.Tag = "SPEAK"
        Me.SpkTog.ToolTipText = "Speak Information"
        '
        'AltTxt
        '
        Me.AltTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AltTxt.Location = New System.Drawing.Point(22, 53)
        Me.AltTxt.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.AltTxt.Name = "AltTxt"
        Me.AltTxt.ReadOnly = True
        Me.AltTxt.Size = New System.Drawing.Size(86, 20)
        Me.AltTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(2, 56)
        Me.Label3.Margin = New System.Windows.Forms.Padding(1, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 13)
        Me.Label3.Text = "Z:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LonTxt
        '
        Me.LonTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LonTxt.Location = New System.Drawing.Point(22, 33)
        Me.LonTxt.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.LonTxt.Name = "LonTxt"
        Me.LonTxt.ReadOnly = True
        Me.LonTxt.Size = New System.Drawing.Size(86, 20)
        Me.LonTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LatTxt
        '
        Me.LatTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LatTxt.Location = New System.Drawing.Point(22, 13)
        Me.LatTxt.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.LatTxt.Name = "LatTxt"
        Me.LatTxt.ReadOnly = True
        Me.LatTxt.Size = New System.Drawing.Size(86, 20)
        Me.LatTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'label2
        '
        Me.label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(2, 36)
        Me.label2.Margin = New System.Windows.Forms.Padding(1, 0, 2, 0)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(17, 13)
        Me.label2.Text = "E:"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'label1
        '
        Me.label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(1, 16)
        Me.label1.Margin = New System.Windows.Forms.Padding(1, 0, 2, 0)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(18, 13)
        Me.label1.Text = "N:"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ElvVal
        '
        Me.ElvVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElvVal.Location = New System.Drawing.Point(110, 53)
        Me.ElvVal.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.ElvVal.Name = "ElvVal"
        Me.ElvVal.ReadOnly = True
        Me.ElvVal.Size = New System.Drawing.Size(87, 20)
        Me.ElvVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EasVal
        '
        Me.EasVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EasVal.Location = New System.Drawing.Point(110, 33)
        Me.EasVal.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.EasVal.Name = "EasVal"
        Me.EasVal.ReadOnly = True
        Me.EasVal.Size = New System.Drawing.Size(87, 20)
        Me.EasVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'NorVal
        '
        Me.NorVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NorVal.Location = New System.Drawing.Point(110, 13)
        Me.NorVal.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.NorVal.Name = "NorVal"
        Me.NorVal.ReadOnly = True
        Me.NorVal.Size = New System.Drawing.Size(87, 20)
        Me.NorVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.White
        Me.ImgLst.Images.SetKeyName(0, "play")
        Me.ImgLst.Images.SetKeyName(1, "stop")
        Me.ImgLst.Images.SetKeyName(2, "pauseblack")
        Me.ImgLst.Images.SetKeyName(3, "pausegray")
        Me.ImgLst.Images.SetKeyName(4, "playblack")
        Me.ImgLst.Images.SetKeyName(5, "playgray")
        Me.ImgLst.Images.SetKeyName(6, "stopblack")
        Me.ImgLst.Images.SetKeyName(7, "stopgray")
        '
        'GpsLyo
        '
        Me.GpsLyo.AutoSize = True
        Me.GpsLyo.ColumnCount = 3
        Me.GpsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.GpsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.GpsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.GpsLyo.Controls.Add(Me.Label6, 2, 0)
        Me.GpsLyo.Controls.Add(Me.label1, 0, 1)
        Me.GpsLyo.Controls.Add(Me.label2, 0, 2)
        Me.GpsLyo.Controls.Add(Me.Label3, 0, 3)
        Me.GpsLyo.Controls.Add(Me.ElvVal, 2, 3)
        Me.GpsLyo.Controls.Add(Me.LatTxt, 1, 1)
        Me.GpsLyo.Controls.Add(Me.EasVal, 2, 2)
        Me.GpsLyo.Controls.Add(Me.LonTxt, 1, 2)
        Me.GpsLyo.Controls.Add(Me.NorVal, 2, 1)
        Me.GpsLyo.Controls.Add(Me.AltTxt, 1, 3)
        Me.GpsLyo.Controls.Add(Me.Label5, 1, 0)
        Me.GpsLyo.Controls.Add(Me.UpdInf, 1, 4)
        Me.GpsLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GpsLyo.Location = New System.Drawing.Point(3, 14)
        Me.GpsLyo.Name = "GpsLyo"
        Me.GpsLyo.RowCount = 5
        Me.GpsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.GpsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.GpsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.GpsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.GpsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.GpsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.GpsLyo.Size = New System.Drawing.Size(198, 95)
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(112, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.Text = "DWG"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(24, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.Text = "GEO"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UpdInf
        '
        Me.UpdInf.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GpsLyo.SetColumnSpan(Me.UpdInf, 2)
        Me.UpdInf.Location = New System.Drawing.Point(22, 74)
        Me.UpdInf.Margin = New System.Windows.Forms.Padding(1)
        Me.UpdInf.Name = "UpdInf"
        Me.UpdInf.ReadOnly = True
        Me.UpdInf.Size = New System.Drawing.Size(175, 20)
        Me.UpdInf.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.AliFrm, 0, 6)
        Me.FrmLyo.Controls.Add(Me.GuiFrm, 0, 3)
        Me.FrmLyo.Controls.Add(Me.MrkFrm, 0, 4)
        Me.FrmLyo.Controls.Add(Me.TrkFrm, 0, 5)
        Me.FrmLyo.Controls.Add(Me.GpsFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SurFrm, 0, 7)
        Me.FrmLyo.Controls.Add(Me.ConFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.WrnFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 25)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 8
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(210, 783)
        '
        'AliFrm
        '
        Me.AliFrm.AutoSize = True
        Me.AliFrm.Controls.Add(Me.AliLyo)
        Me.AliFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliFrm.Location = New System.Drawing.Point(3, 522)
        Me.AliFrm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AliFrm.Name = "AliFrm"
        Me.AliFrm.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.AliFrm.Size = New System.Drawing.Size(204, 88)
        Me.AliFrm.Text = "Alignment"
        '
        'AliLyo
        '
        Me.AliLyo.AutoSize = True
        Me.AliLyo.ColumnCount = 3
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.AliLyo.Controls.Add(Me.Label15, 0, 2)
        Me.AliLyo.Controls.Add(Me.Label17, 0, 0)
        Me.AliLyo.Controls.Add(Me.AliLst, 1, 0)
        Me.AliLyo.Controls.Add(Me.Label19, 0, 1)
        Me.AliLyo.Controls.Add(Me.AliSta, 1, 1)
        Me.AliLyo.Controls.Add(Me.AliOfs, 1, 2)
        Me.AliLyo.Controls.Add(Me.AliPik, 2, 0)
        Me.AliLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLyo.Location = New System.Drawing.Point(3, 13)
        Me.AliLyo.Name = "AliLyo"
        Me.AliLyo.RowCount = 3
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.AliLyo.Size = New System.Drawing.Size(198, 72)
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 53)
        Me.Label15.Margin = New System.Windows.Forms.Padding(1, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(38, 13)
        Me.Label15.Text = "Offset:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 6)
        Me.Label17.Margin = New System.Windows.Forms.Padding(1, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(38, 13)
        Me.Label17.Text = "Name:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AliLst
        '
        Me.AliLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLst.FormattingEnabled = True
        Me.AliLst.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25"})
        Me.AliLst.Location = New System.Drawing.Point(47, 3)
        Me.AliLst.Margin = New System.Windows.Forms.Padding(1, 3, 1, 2)
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Size = New System.Drawing.Size(123, 21)
        '
        'Label19
        '
        Me.Label19.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(1, 30)
        Me.Label19.Margin = New System.Windows.Forms.Padding(1, 0, 2, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(43, 13)
        Me.Label19.Text = "Station:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AliSta
        '
        Me.AliSta.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliSta.Location = New System.Drawing.Point(47, 27)
        Me.AliSta.Margin = New System.Windows.Forms.Padding(1)
        Me.AliSta.Name = "AliSta"
        Me.AliSta.ReadOnly = True
        Me.AliSta.Size = New System.Drawing.Size(123, 20)
        Me.AliSta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'AliOfs
        '
        Me.AliOfs.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliOfs.Location = New System.Drawing.Point(47, 49)
        Me.AliOfs.Margin = New System.Windows.Forms.Padding(1, 1, 1, 3)
        Me.AliOfs.Name = "AliOfs"
        Me.AliOfs.ReadOnly = True
        Me.AliOfs.Size = New System.Drawing.Size(123, 20)
        Me.AliOfs.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'AliPik
        '
        Me.AliPik.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AliPik.ImageKey = "(none)"
        Me.AliPik.ImageList = Me.ImgLst
        Me.AliPik.Location = New System.Drawing.Point(174, 2)
        Me.AliPik.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AliPik.Name = "AliPik"
        Me.AliPik.Size = New System.Drawing.Size(21, 21)
        Me.AliPik.Tag = "0"
        Me.AliPik.Text = "<"
        Me.TooTip.SetToolTip(Me.AliPik, "Start Guidance")
        '
        'GuiFrm
        '
        Me.GuiFrm.AutoSize = True
        Me.GuiFrm.Controls.Add(Me.GuiLyo)
        Me.GuiFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GuiFrm.Location = New System.Drawing.Point(3, 260)
        Me.GuiFrm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GuiFrm.Name = "GuiFrm"
        Me.GuiFrm.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.GuiFrm.Size = New System.Drawing.Size(204, 107)
        Me.GuiFrm.Text = "Guidance"
        '
        'GuiLyo
        '
        Me.GuiLyo.AutoSize = True
        Me.GuiLyo.ColumnCount = 3
        Me.GuiLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.GuiLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GuiLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.GuiLyo.Controls.Add(Me.Label12, 0, 3)
        Me.GuiLyo.Controls.Add(Me.Label7, 0, 0)
        Me.GuiLyo.Controls.Add(Me.GuiPik, 1, 0)
        Me.GuiLyo.Controls.Add(Me.Label4, 0, 1)
        Me.GuiLyo.Controls.Add(Me.GuiUpd, 1, 1)
        Me.GuiLyo.Controls.Add(Me.GuiBtn, 2, 0)
        Me.GuiLyo.Controls.Add(Me.Label10, 2, 1)
        Me.GuiLyo.Controls.Add(Me.Label11, 0, 2)
        Me.GuiLyo.Controls.Add(Me.DirLab, 1, 2)
        Me.GuiLyo.Controls.Add(Me.DisLab, 1, 3)
        Me.GuiLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GuiLyo.Location = New System.Drawing.Point(3, 13)
        Me.GuiLyo.Name = "GuiLyo"
        Me.GuiLyo.RowCount = 4
        Me.GuiLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.GuiLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.GuiLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.GuiLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.GuiLyo.Size = New System.Drawing.Size(198, 91)
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(1, 73)
        Me.Label12.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 13)
        Me.Label12.Text = "Distance:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 5)
        Me.Label7.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.Text = "Target:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GuiPik
        '
        Me.GuiPik.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GuiPik.ImageKey = "(none)"
        Me.GuiPik.ImageList = Me.ImgLst
        Me.GuiPik.Location = New System.Drawing.Point(55, 1)
        Me.GuiPik.Margin = New System.Windows.Forms.Padding(1)
        Me.GuiPik.Name = "GuiPik"
        Me.GuiPik.Size = New System.Drawing.Size(115, 21)
        Me.GuiPik.Tag = "0"
        Me.GuiPik.Text = "< Pick"
        Me.TooTip.SetToolTip(Me.GuiPik, "Pick Guidance Target")
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 28)
        Me.Label4.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.Text = "Speak:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GuiUpd
        '
        Me.GuiUpd.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GuiUpd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GuiUpd.FormattingEnabled = True
        Me.GuiUpd.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25"})
        Me.GuiUpd.Location = New System.Drawing.Point(55, 24)
        Me.GuiUpd.Margin = New System.Windows.Forms.Padding(1, 1, 1, 2)
        Me.GuiUpd.Name = "GuiUpd"
        Me.GuiUpd.Size = New System.Drawing.Size(115, 21)
        Me.TooTip.SetToolTip(Me.GuiUpd, "Speak Update Time (Seconds)")
        '
        'GuiBtn
        '
        Me.GuiBtn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GuiBtn.Image = Global.TorneTix.My.Resources.Resources.PLAY_DK
        Me.GuiBtn.ImageKey = "playblack"
        Me.GuiBtn.Location = New System.Drawing.Point(174, 1)
        Me.GuiBtn.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.GuiBtn.Name = "GuiBtn"
        Me.GuiBtn.Size = New System.Drawing.Size(20, 20)
        Me.GuiBtn.Tag = "PLAY"
        Me.TooTip.SetToolTip(Me.GuiBtn, "Start Guidance")
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(172, 28)
        Me.Label10.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(26, 13)
        Me.Label10.Text = "Sec"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 51)
        Me.Label11.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(50, 13)
        Me.Label11.Text = "Heading:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DirLab
        '
        Me.DirLab.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DirLab.Location = New System.Drawing.Point(55, 48)
        Me.DirLab.Margin = New System.Windows.Forms.Padding(1)
        Me.DirLab.Name = "DirLab"
        Me.DirLab.ReadOnly = True
        Me.DirLab.Size = New System.Drawing.Size(115, 20)
        Me.DirLab.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DisLab
        '
        Me.DisLab.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DisLab.Location = New System.Drawing.Point(55, 70)
        Me.DisLab.Margin = New System.Windows.Forms.Padding(1)
        Me.DisLab.Name = "DisLab"
        Me.DisLab.ReadOnly = True
        Me.DisLab.Size = New System.Drawing.Size(115, 20)
        Me.DisLab.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'MrkFrm
        '
        Me.MrkFrm.AutoSize = True
        Me.MrkFrm.Controls.Add(Me.MrkLyo)
        Me.MrkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MrkFrm.Location = New System.Drawing.Point(3, 371)
        Me.MrkFrm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MrkFrm.Name = "MrkFrm"
        Me.MrkFrm.Size = New System.Drawing.Size(204, 63)
        Me.MrkFrm.Text = "Marker"
        '
        'MrkLyo
        '
        Me.MrkLyo.AutoSize = True
        Me.MrkLyo.ColumnCount = 3
        Me.MrkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.MrkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MrkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.MrkLyo.Controls.Add(Me.Label9, 0, 1)
        Me.MrkLyo.Controls.Add(Me.MrkPos, 2, 0)
        Me.MrkLyo.Controls.Add(Me.Label8, 0, 0)
        Me.MrkLyo.Controls.Add(Me.MrkNam, 1, 0)
        Me.MrkLyo.Controls.Add(Me.MrkDes, 1, 1)
        Me.MrkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MrkLyo.Location = New System.Drawing.Point(3, 16)
        Me.MrkLyo.Name = "MrkLyo"
        Me.MrkLyo.RowCount = 2
        Me.MrkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MrkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.MrkLyo.Size = New System.Drawing.Size(198, 44)
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(5, 26)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(35, 13)
        Me.Label9.Text = "Desc:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MrkPos
        '
        Me.MrkPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.MrkPos.ImageKey = "(none)"
        Me.MrkPos.ImageList = Me.ImgLst
        Me.MrkPos.Location = New System.Drawing.Point(175, 1)
        Me.MrkPos.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.MrkPos.Name = "MrkPos"
        Me.MrkLyo.SetRowSpan(Me.MrkPos, 2)
        Me.MrkPos.Size = New System.Drawing.Size(20, 42)
        Me.MrkPos.Tag = "0"
        Me.MrkPos.Text = "+"
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(2, 4)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.Text = "Name:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MrkNam
        '
        Me.MrkNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MrkNam.Location = New System.Drawing.Point(41, 1)
        Me.MrkNam.Margin = New System.Windows.Forms.Padding(1)
        Me.MrkNam.Name = "MrkNam"
        Me.MrkNam.Size = New System.Drawing.Size(130, 20)
        '
        'MrkDes
        '
        Me.MrkDes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MrkDes.Location = New System.Drawing.Point(41, 23)
        Me.MrkDes.Margin = New System.Windows.Forms.Padding(1)
        Me.MrkDes.Name = "MrkDes"
        Me.MrkDes.Size = New System.Drawing.Size(130, 20)
        '
        'TrkFrm
        '
        Me.TrkFrm.AutoSize = True
        Me.TrkFrm.Controls.Add(Me.TrkLyo)
        Me.TrkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrkFrm.Location = New System.Drawing.Point(3, 438)
        Me.TrkFrm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TrkFrm.Name = "TrkFrm"
        Me.TrkFrm.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.TrkFrm.Size = New System.Drawing.Size(204, 80)
        Me.TrkFrm.Text = "Track"
        '
        'TrkLyo
        '
        Me.TrkLyo.AutoSize = True
        Me.TrkLyo.ColumnCount = 3
        Me.TrkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TrkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TrkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TrkLyo.Controls.Add(Me.TrkBeg, 2, 0)
        Me.TrkLyo.Controls.Add(Me.TrkEnd, 2, 1)
        Me.TrkLyo.Controls.Add(Me.Label13, 0, 0)
        Me.TrkLyo.Controls.Add(Me.TrkNam, 1, 0)
        Me.TrkLyo.Controls.Add(Me.Label14, 0, 1)
        Me.TrkLyo.Controls.Add(Me.TrkDes, 1, 1)
        Me.TrkLyo.Controls.Add(Me.TrkLbl, 1, 2)
        Me.TrkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrkLyo.Location = New System.Drawing.Point(3, 13)
        Me.TrkLyo.Name = "TrkLyo"
        Me.TrkLyo.RowCount = 3
        Me.TrkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TrkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TrkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TrkLyo.Size = New System.Drawing.Size(198, 64)
        '
        'TrkBeg
        '
        Me.TrkBeg.Image = Global.TorneTix.My.Resources.Resources.PLAY_DK
        Me.TrkBeg.ImageKey = "playblack"
        Me.TrkBeg.Location = New System.Drawing.Point(175, 1)
        Me.TrkBeg.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TrkBeg.Name = "TrkBeg"
        Me.TrkBeg.Size = New System.Drawing.Size(20, 20)
        Me.TrkBeg.Tag = "PLAY"
        Me.TooTip.SetToolTip(Me.TrkBeg, "Start Track Recording")
        '
        'TrkEnd
        '
        Me.TrkEnd.Image = Global.TorneTix.My.Resources.Resources.STOP_DK
        Me.TrkEnd.ImageKey = "stopgray"
        Me.TrkEnd.Location = New System.Drawing.Point(175, 23)
        Me.TrkEnd.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TrkEnd.Name = "TrkEnd"
        Me.TrkEnd.Size = New System.Drawing.Size(20, 20)
        Me.TrkEnd.Tag = "STOP"
        Me.TooTip.SetToolTip(Me.TrkEnd, "Stop Track Recording")
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(2, 4)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 13)
        Me.Label13.Text = "Name:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TrkNam
        '
        Me.TrkNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrkNam.Location = New System.Drawing.Point(41, 1)
        Me.TrkNam.Margin = New System.Windows.Forms.Padding(1)
        Me.TrkNam.Name = "TrkNam"
        Me.TrkNam.Size = New System.Drawing.Size(130, 20)
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(5, 26)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(35, 13)
        Me.Label14.Text = "Desc:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TrkDes
        '
        Me.TrkDes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrkDes.Location = New System.Drawing.Point(41, 23)
        Me.TrkDes.Margin = New System.Windows.Forms.Padding(1)
        Me.TrkDes.Name = "TrkDes"
        Me.TrkDes.Size = New System.Drawing.Size(130, 20)
        '
        'TrkLbl
        '
        Me.TrkLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrkLbl.Location = New System.Drawing.Point(41, 45)
        Me.TrkLbl.Margin = New System.Windows.Forms.Padding(1)
        Me.TrkLbl.Name = "TrkLbl"
        Me.TrkLbl.Size = New System.Drawing.Size(130, 18)
        Me.TrkLbl.Text = "..."
        Me.TrkLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GpsFrm
        '
        Me.GpsFrm.AutoSize = True
        Me.GpsFrm.Controls.Add(Me.GpsLyo)
        Me.GpsFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GpsFrm.Location = New System.Drawing.Point(3, 144)
        Me.GpsFrm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GpsFrm.Name = "GpsFrm"
        Me.GpsFrm.Padding = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.GpsFrm.Size = New System.Drawing.Size(204, 112)
        Me.GpsFrm.Text = "Gps Status"
        '
        'SurFrm
        '
        Me.SurFrm.Controls.Add(Me.SurGrd)
        Me.SurFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SurFrm.Location = New System.Drawing.Point(3, 614)
        Me.SurFrm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 3)
        Me.SurFrm.Name = "SurFrm"
        Me.SurFrm.Size = New System.Drawing.Size(204, 166)
        Me.SurFrm.Text = "Surfaces"
        '
        'SurGrd
        '
        Me.SurGrd.AllowUserToAddRows = False
        Me.SurGrd.AllowUserToDeleteRows = False
        Me.SurGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SurGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SurUpd, Me.SurNam, Me.SurElv, Me.SurDif})
        Me.SurGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SurGrd.Location = New System.Drawing.Point(3, 16)
        Me.SurGrd.Name = "SurGrd"
        Me.SurGrd.ReadOnly = True
        Me.SurGrd.RowHeadersVisible = False
        Me.SurGrd.Size = New System.Drawing.Size(198, 147)
        '
        'SurUpd
        '
        Me.SurUpd.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.SurUpd.HeaderText = "*"
        Me.SurUpd.Name = "SurUpd"
        Me.SurUpd.ReadOnly = True
        Me.SurUpd.Width = 17
        '
        'SurNam
        '
        Me.SurNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.SurNam.DefaultCellStyle = DataGridViewCellStyle1
        Me.SurNam.HeaderText = "Name"
        Me.SurNam.Name = "SurNam"
        Me.SurNam.ReadOnly = True
        '
        'SurElv
        '
        Me.SurElv.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "N1"
        Me.SurElv.DefaultCellStyle = DataGridViewCellStyle2
        Me.SurElv.HeaderText = "Elev"
        Me.SurElv.Name = "SurElv"
        Me.SurElv.ReadOnly = True
        Me.SurElv.Width = 53
        '
        'SurDif
        '
        Me.SurDif.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N1"
        Me.SurDif.DefaultCellStyle = DataGridViewCellStyle3
        Me.SurDif.HeaderText = "Diff"
        Me.SurDif.Name = "SurDif"
        Me.SurDif.ReadOnly = True
        Me.SurDif.Width = 48
        '
        'ConFrm
        '
        Me.ConFrm.AutoSize = True
        Me.ConFrm.Controls.Add(Me.ConLyo)
        Me.ConFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConFrm.Location = New System.Drawing.Point(3, 97)
        Me.ConFrm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ConFrm.Name = "ConFrm"
        Me.ConFrm.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ConFrm.Size = New System.Drawing.Size(204, 43)
        Me.ConFrm.Text = "Connection"
        '
        'ConLyo
        '
        Me.ConLyo.AutoSize = True
        Me.ConLyo.ColumnCount = 3
        Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ConLyo.Controls.Add(Me.GpsAct, 2, 0)
        Me.ConLyo.Controls.Add(Me.BauRat, 1, 0)
        Me.ConLyo.Controls.Add(Me.ComLst, 0, 0)
        Me.ConLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConLyo.Location = New System.Drawing.Point(3, 13)
        Me.ConLyo.Name = "ConLyo"
        Me.ConLyo.RowCount = 1
        Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ConLyo.Size = New System.Drawing.Size(198, 27)
        '
        'GpsAct
        '
        Me.GpsAct.Image = Global.TorneTix.My.Resources.Resources.PLAY_DK
        Me.GpsAct.ImageKey = "playblack"
        Me.GpsAct.Location = New System.Drawing.Point(173, 3)
        Me.GpsAct.Name = "GpsAct"
        Me.GpsAct.Size = New System.Drawing.Size(21, 21)
        Me.GpsAct.Tag = "PLAY"
        Me.TooTip.SetToolTip(Me.GpsAct, "Start GPS Tracking")
        '
        'BauRat
        '
        Me.BauRat.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BauRat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BauRat.FormattingEnabled = True
        Me.BauRat.Items.AddRange(New Object() {"4800", "9600"})
        Me.BauRat.Location = New System.Drawing.Point(88, 3)
        Me.BauRat.Name = "BauRat"
        Me.BauRat.Size = New System.Drawing.Size(79, 21)
        '
        'ComLst
        '
        Me.ComLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComLst.FormattingEnabled = True
        Me.ComLst.Location = New System.Drawing.Point(3, 3)
        Me.ComLst.Name = "ComLst"
        Me.ComLst.Size = New System.Drawing.Size(79, 21)
        '
        'WrnFrm
        '
        Me.WrnFrm.Controls.Add(Me.WrnLbl)
        Me.WrnFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrnFrm.Location = New System.Drawing.Point(3, 3)
        Me.WrnFrm.Name = "WrnFrm"
        Me.WrnFrm.Size = New System.Drawing.Size(204, 89)
        Me.WrnFrm.Text = "Notice"
        '
        'WrnLbl
        '
        Me.WrnLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrnLbl.Location = New System.Drawing.Point(3, 16)
        Me.WrnLbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.WrnLbl.Name = "WrnLbl"
        Me.WrnLbl.Size = New System.Drawing.Size(198, 70)
        Me.WrnLbl.Text = "This tool is limited to the precision of the GPS device you are using.  Coordinate" & _
            "s could vary in excess of five meters."
        Me.WrnLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MasTim
        '
        Me.MasTim.Enabled = True
        Me.MasTim.Interval = 500
        '
        'PrjGpsTrack
        '
        Me.Controls.Add(Me.FrmLyo)
        Me.Controls.Add(Me.CrdTbr)
        Me.Name = "PrjGpsTrack"
        Me.Size = New System.Drawing.Size(210, 808)
        Me.CrdTbr.ResumeLayout(False)
        Me.CrdTbr.PerformLayout()
        Me.GpsLyo.ResumeLayout(False)
        Me.GpsLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.AliFrm.ResumeLayout(False)
        Me.AliFrm.PerformLayout()
        Me.AliLyo.ResumeLayout(False)
        Me.AliLyo.PerformLayout()
        Me.GuiFrm.ResumeLayout(False)
        Me.GuiFrm.PerformLayout()
        Me.GuiLyo.ResumeLayout(False)
        Me.GuiLyo.PerformLayout()
        Me.MrkFrm.ResumeLayout(False)
        Me.MrkFrm.PerformLayout()
        Me.MrkLyo.ResumeLayout(False)
        Me.MrkLyo.PerformLayout()
        Me.TrkFrm.ResumeLayout(False)
        Me.TrkFrm.PerformLayout()
        Me.TrkLyo.ResumeLayout(False)
        Me.TrkLyo.PerformLayout()
        Me.GpsFrm.ResumeLayout(False)
        Me.GpsFrm.PerformLayout()
        Me.SurFrm.ResumeLayout(False)
        Me.ConFrm.ResumeLayout(False)
        Me.ConFrm.PerformLayout()
        Me.ConLyo.ResumeLayout(False)
        Me.WrnFrm.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CrdTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Private WithEvents AltTxt As System.Windows.Forms.TextBox
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents LonTxt As System.Windows.Forms.TextBox
    Private WithEvents LatTxt As System.Windows.Forms.TextBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents GpsSer As System.IO.Ports.SerialPort
    Friend WithEvents GpsTim As System.Windows.Forms.Timer
    Private WithEvents ElvVal As System.Windows.Forms.TextBox
    Private WithEvents EasVal As System.Windows.Forms.TextBox
    Private WithEvents NorVal As System.Windows.Forms.TextBox
    Friend WithEvents DotSiz As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents GpsLyo As System.Windows.Forms.TableLayoutPanel
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GpsFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SurFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SurGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ConFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ConLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ComLst As System.Windows.Forms.ComboBox
    Friend WithEvents GpsAct As System.Windows.Forms.Button
    Friend WithEvents BauRat As System.Windows.Forms.ComboBox
    Friend WithEvents WrnFrm As System.Windows.Forms.GroupBox
    Friend WithEvents WrnLbl As System.Windows.Forms.Label
    Friend WithEvents MasTim As System.Windows.Forms.Timer
    Friend WithEvents TrkFrm As System.Windows.Forms.GroupBox
    Friend WithEvents MrkFrm As System.Windows.Forms.GroupBox
    Private WithEvents UpdInf As System.Windows.Forms.TextBox
    Friend WithEvents MrkLyo As System.Windows.Forms.TableLayoutPanel
    Private WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents MrkPos As System.Windows.Forms.Button
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents MrkNam As System.Windows.Forms.TextBox
    Private WithEvents MrkDes As System.Windows.Forms.TextBox
    Friend WithEvents TrkLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TrkBeg As System.Windows.Forms.Button
    Friend WithEvents TrkEnd As System.Windows.Forms.Button
    Friend WithEvents SurTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
    Friend WithEvents MrkTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents GuiTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents GuiFrm As System.Windows.Forms.GroupBox
    Friend WithEvents GuiLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GuiBtn As System.Windows.Forms.Button
    Friend WithEvents GuiPik As System.Windows.Forms.Button
    Friend WithEvents SpkTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents GuiUpd As System.Windows.Forms.ComboBox
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents TrkLbl As System.Windows.Forms.Label
    Friend WithEvents TrkTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents GuiTim As System.Windows.Forms.Timer
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents Label12 As System.Windows.Forms.Label
    Private WithEvents Label11 As System.Windows.Forms.Label
    Private WithEvents DirLab As System.Windows.Forms.TextBox
    Private WithEvents DisLab As System.Windows.Forms.TextBox
    Private WithEvents Label13 As System.Windows.Forms.Label
    Private WithEvents TrkNam As System.Windows.Forms.TextBox
    Private WithEvents Label14 As System.Windows.Forms.Label
    Private WithEvents TrkDes As System.Windows.Forms.TextBox
    Friend WithEvents SurUpd As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SurNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SurElv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SurDif As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AliFrm As System.Windows.Forms.GroupBox
    Friend WithEvents AliLyo As System.Windows.Forms.TableLayoutPanel
    Private WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents AliLst As System.Windows.Forms.ComboBox
    Private WithEvents Label19 As System.Windows.Forms.Label
    Private WithEvents AliSta As System.Windows.Forms.TextBox
    Private WithEvents AliOfs As System.Windows.Forms.TextBox
    Friend WithEvents AliPik As System.Windows.Forms.Button
    Friend WithEvents AliTog As System.Windows.Forms.ToolStripButton
    Private WithEvents Label17 As System.Windows.Forms.Label

End Class
