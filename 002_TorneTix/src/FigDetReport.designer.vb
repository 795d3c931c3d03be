<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FigDetReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FigDetReport))
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.FigSel = New System.Windows.Forms.ToolStripButton()
        Me.ShoCrd = New System.Windows.Forms.ToolStripButton()
        Me.ShoSta = New System.Windows.Forms.ToolStripButton()
        Me.ShoElv = New System.Windows.Forms.ToolStripButton()
        Me.ShoBrg = New System.Windows.Forms.ToolStripButton()
        Me.ShoDis = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.FntNam = New System.Windows.Forms.ToolStripComboBox()
        Me.FntSiz = New System.Windows.Forms.ToolStripComboBox()
        Me.NumDec = New System.Windows.Forms.ToolStripComboBox()
        Me.UseCom = New System.Windows.Forms.ToolStripButton()
        Me.TbrHlp = New System.Windows.Forms.ToolStripButton()
        Me.WebPan = New System.Windows.Forms.Panel()
        Me.WebWin = New System.Windows.Forms.WebBrowser()
        Me.LowBar = New System.Windows.Forms.ToolStrip()
        Me.DisLab = New System.Windows.Forms.ToolStripLabel()
        Me.SlpTog = New System.Windows.Forms.ToolStripButton()
        Me.VerTog = New System.Windows.Forms.ToolStripButton()
        Me.GrdTog = New System.Windows.Forms.ToolStripButton()
        Me.DegTog = New System.Windows.Forms.ToolStripButton()
        Me.RatTog = New System.Windows.Forms.ToolStripButton()
        Me.LowOne = New System.Windows.Forms.ToolStripSeparator()
        Me.OutBeg = New System.Windows.Forms.ToolStripLabel()
        Me.OutMin = New System.Windows.Forms.ToolStripTextBox()
        Me.OutMid = New System.Windows.Forms.ToolStripLabel()
        Me.OutMax = New System.Windows.Forms.ToolStripTextBox()
        Me.OutEnd = New System.Windows.Forms.ToolStripLabel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TopBar.SuspendLayout()
        Me.WebPan.SuspendLayout()
        Me.LowBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopBar
        '
        Me.TopBar.Dock = System.Windows.Forms.DockStyle.None
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FigSel, Me.ShoCrd, Me.ShoSta, Me.ShoElv, Me.ShoBrg, Me.ShoDis, Me.SepOne, Me.TbrSav, Me.TbrBro, Me.SepTwo, Me.TbrCpy, Me.TbrExl, Me.TbrWrd, Me.SepThr, Me.FntNam, Me.FntSiz, Me.NumDec, Me.UseCom, Me.TbrHlp})
        Me.TopBar.Location = New System.Drawing.Point(0, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(645, 25)
        '
        'FigSel
        '
        Me.FigSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FigSel.Image = Global.TorneTix.My.Resources.Resources.PICKOBJ_DK
        Me.FigSel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FigSel.Name = "FigSel"
        Me.FigSel.Size = New System.Drawing.Size(23, 22)
        Me.FigSel.Tag = "PICKOBJ"
        Me.FigSel.Text = "Select Figure"
        '
        'ShoCrd
        '
        Me.ShoCrd.CheckOnClick = True
        Me.ShoCrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ShoCrd.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShoCrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoCrd.Name = "ShoCrd"
        Me.ShoCrd.Size = New System.Drawing.Size(26, 22)
        Me.ShoCrd.Text = "XY"
        Me.ShoCrd.ToolTipText = "Show Coordinate N/E Data"
        '
        'ShoSta
        '
        Me.ShoSta.CheckOnClick = True
        Me.ShoSta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ShoSta.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShoSta.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoSta.Name = "ShoSta"
        Me.ShoSta.Size = New System.Drawing.Size(23, 22)
        Me.ShoSta.Text = "S"
        Me.ShoSta.ToolTipText = "Show Station"
        '
        'ShoElv
        '
        Me.ShoElv.CheckOnClick = True
        Me.ShoElv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ShoElv.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShoElv.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoElv.Name = "ShoElv"
        Me.ShoElv.Size = New System.Drawing.Size(23, 22)
        Me.ShoElv.Text = "Z"
        Me.ShoElv.ToolTipText = "Show Elevation Data"
        '
        'ShoBrg
        '
        Me.ShoBrg.CheckOnClick = True
        Me.ShoBrg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ShoBrg.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShoBrg.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoBrg.Name = "ShoBrg"
        Me.ShoBrg.Size = New System.Drawing.Size(23, 22)
        Me.ShoBrg.Text = "B"
        Me.ShoBrg.ToolTipText = "Show Bearing"
        '
        'ShoDis
        '
        Me.ShoDis.CheckOnClick = True
        Me.ShoDis.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ShoDis.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShoDis.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoDis.Name = "ShoDis"
        Me.ShoDis.Size = New System.Drawing.Size(23, 22)
        Me.ShoDis.Text = "D"
        Me.ShoDis.ToolTipText = "Show Distance"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 22)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save to File"
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 22)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Display in Browser"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 25)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 22)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy to Clipboard"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 22)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Send to Excel"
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
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 25)
        '
        'FntNam
        '
        Me.FntNam.AutoSize = False
        Me.FntNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FntNam.Name = "FntNam"
        Me.FntNam.Size = New System.Drawing.Size(165, 23)
        Me.FntNam.ToolTipText = "Font Name"
        '
        'FntSiz
        '
        Me.FntSiz.AutoSize = False
        Me.FntSiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FntSiz.Items.AddRange(New Object() {"1 (8 pt)", "2 (10 pt)", "3 (12 pt)", "4 (14 pt)", "5 (18 pt)", "6 (24 pt)", "7 (36 pt)"})
        Me.FntSiz.Name = "FntSiz"
        Me.FntSiz.Size = New System.Drawing.Size(75, 23)
        Me.FntSiz.ToolTipText = "Font Size"
        '
        'NumDec
        '
        Me.NumDec.AutoSize = False
        Me.NumDec.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8"})
        Me.NumDec.Name = "NumDec"
        Me.NumDec.Size = New System.Drawing.Size(45, 23)
        Me.NumDec.Text = "3"
        Me.NumDec.ToolTipText = "Decimal Places"
        '
        'UseCom
        '
        Me.UseCom.CheckOnClick = True
        Me.UseCom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.UseCom.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.UseCom.Name = "UseCom"
        Me.UseCom.Size = New System.Drawing.Size(23, 22)
        Me.UseCom.Text = ","
        Me.UseCom.ToolTipText = "Use Commas"
        '
        'TbrHlp
        '
        Me.TbrHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.TbrHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrHlp.Name = "TbrHlp"
        Me.TbrHlp.Size = New System.Drawing.Size(23, 22)
        Me.TbrHlp.Tag = "HELP"
        Me.TbrHlp.Text = "Help"
        '
        'WebPan
        '
        Me.WebPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.WebPan.Controls.Add(Me.WebWin)
        Me.WebPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebPan.Location = New System.Drawing.Point(3, 53)
        Me.WebPan.Name = "WebPan"
        Me.WebPan.Size = New System.Drawing.Size(658, 377)
        '
        'WebWin
        '
        Me.WebWin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebWin.IsWebBrowserContextMenuEnabled = False
        Me.WebWin.Location = New System.Drawing.Point(0, 0)
        Me.WebWin.Margin = New System.Windows.Forms.Padding(0)
        Me.WebWin.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebWin.Name = "WebWin"
        Me.WebWin.Size = New System.Drawing.Size(654, 373)
        '
        'LowBar
        '
        Me.LowBar.Dock = System.Windows.Forms.DockStyle.None
        Me.LowBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LowBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisLab, Me.SlpTog, Me.VerTog, Me.GrdTog, Me.DegTog, Me.RatTog, Me.LowOne, Me.OutBeg, Me.OutMin, Me.OutMid, Me.OutMax, Me.OutEnd})
        Me.LowBar.Location = New System.Drawing.Point(0, 25)
        Me.LowBar.Name = "LowBar"
        Me.LowBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.LowBar.Size = New System.Drawing.Size(439, 25)
        '
        'DisLab
        '
        Me.DisLab.Name = "DisLab"
        Me.DisLab.Size = New System.Drawing.Size(58, 22)
        Me.DisLab.Text = "Z Display:"
        '
        'SlpTog
        '
        Me.SlpTog.CheckOnClick = True
        Me.SlpTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SlpTog.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SlpTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SlpTog.Name = "SlpTog"
        Me.SlpTog.Size = New System.Drawing.Size(23, 22)
        Me.SlpTog.Text = "S"
        Me.SlpTog.ToolTipText = "Show Slope Distance"
        '
        'VerTog
        '
        Me.VerTog.CheckOnClick = True
        Me.VerTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.VerTog.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VerTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.VerTog.Name = "VerTog"
        Me.VerTog.Size = New System.Drawing.Size(23, 22)
        Me.VerTog.Text = "V"
        Me.VerTog.ToolTipText = "Show Vertical Distance"
        '
        'GrdTog
        '
        Me.GrdTog.CheckOnClick = True
        Me.GrdTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.GrdTog.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrdTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GrdTog.Name = "GrdTog"
        Me.GrdTog.Size = New System.Drawing.Size(23, 22)
        Me.GrdTog.Text = "G"
        Me.GrdTog.ToolTipText = "Show Grade Percent"
        '
        'DegTog
        '
        Me.DegTog.CheckOnClick = True
        Me.DegTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.DegTog.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DegTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DegTog.Name = "DegTog"
        Me.DegTog.Size = New System.Drawing.Size(23, 22)
        Me.DegTog.Text = "D"
        Me.DegTog.ToolTipText = "Show Degree of Slope"
        '
        'RatTog
        '
        Me.RatTog.CheckOnClick = True
        Me.RatTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.RatTog.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RatTog.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RatTog.Name = "RatTog"
        Me.RatTog.Size = New System.Drawing.Size(23, 22)
        Me.RatTog.Text = "R"
        Me.RatTog.ToolTipText = "Show Ratio to One"
        '
        'LowOne
        '
        Me.LowOne.Name = "LowOne"
        Me.LowOne.Size = New System.Drawing.Size(6, 25)
        '
        'OutBeg
        '
        Me.OutBeg.Name = "OutBeg"
        Me.OutBeg.Size = New System.Drawing.Size(97, 22)
        Me.OutBeg.Text = "Avg Include Min:"
        '
        'OutMin
        '
        Me.OutMin.Name = "OutMin"
        Me.OutMin.Size = New System.Drawing.Size(45, 25)
        Me.OutMin.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OutMid
        '
        Me.OutMid.Name = "OutMid"
        Me.OutMid.Size = New System.Drawing.Size(49, 22)
        Me.OutMid.Text = "%  Max:"
        '
        'OutMax
        '
        Me.OutMax.Name = "OutMax"
        Me.OutMax.Size = New System.Drawing.Size(45, 25)
        Me.OutMax.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OutEnd
        '
        Me.OutEnd.Name = "OutEnd"
        Me.OutEnd.Size = New System.Drawing.Size(17, 22)
        Me.OutEnd.Text = "%"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.WebPan, 0, 2)
        Me.FrmLyo.Controls.Add(Me.TopBar, 0, 0)
        Me.FrmLyo.Controls.Add(Me.LowBar, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(664, 433)
        '
        'FigDetReport
        '
        Me.ClientSize = New System.Drawing.Size(670, 436)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(540, 200)
        Me.Name = "FigDetReport"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Figure Detail Report"
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.WebPan.ResumeLayout(False)
        Me.LowBar.ResumeLayout(False)
        Me.LowBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents FigSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents WebPan As System.Windows.Forms.Panel
    Friend WithEvents WebWin As System.Windows.Forms.WebBrowser
    Friend WithEvents FntNam As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents FntSiz As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents NumDec As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents UseCom As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoElv As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoCrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents LowBar As System.Windows.Forms.ToolStrip
    Friend WithEvents DegTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents RatTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SlpTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents VerTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrdTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents DisLab As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LowOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OutBeg As System.Windows.Forms.ToolStripLabel
    Friend WithEvents OutMin As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents OutMid As System.Windows.Forms.ToolStripLabel
    Friend WithEvents OutMax As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents OutEnd As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ShoSta As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoBrg As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoDis As System.Windows.Forms.ToolStripButton
End Class
