<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjFindSystem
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrjFindSystem))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.TooBar = New System.Windows.Forms.ToolStrip
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton
        Me.Accept = New System.Windows.Forms.ToolStripButton
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator
        Me.VerLbl = New System.Windows.Forms.ToolStripLabel
        Me.VerTxt = New System.Windows.Forms.ToolStripTextBox
        Me.HorLbl = New System.Windows.Forms.ToolStripLabel
        Me.HorTxt = New System.Windows.Forms.ToolStripTextBox
        Me.UseWin = New System.Windows.Forms.ToolStripButton
        Me.UseExt = New System.Windows.Forms.ToolStripButton
        Me.FltLbl = New System.Windows.Forms.ToolStripLabel
        Me.FltTxt = New System.Windows.Forms.ToolStripTextBox
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator
        Me.PrcDat = New System.Windows.Forms.ToolStripButton
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator
        Me.TbrKml = New System.Windows.Forms.ToolStripButton
        Me.SepFou = New System.Windows.Forms.ToolStripSeparator
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton
        Me.TbrSav = New System.Windows.Forms.ToolStripButton
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton
        Me.SepFouX = New System.Windows.Forms.ToolStripSeparator
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton
        Me.TbrExl = New System.Windows.Forms.ToolStripButton
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton
        Me.ResGrd = New System.Windows.Forms.DataGridView
        Me.NamCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EpsCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MinEas = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MinNor = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MaxEas = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MaxNor = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DesCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.StaStr = New System.Windows.Forms.StatusStrip
        Me.StaLab = New System.Windows.Forms.ToolStripStatusLabel
        Me.TooBar.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShoHlp, Me.Accept, Me.SepOne, Me.VerLbl, Me.VerTxt, Me.HorLbl, Me.HorTxt, Me.UseWin, Me.UseExt, Me.FltLbl, Me.FltTxt, Me.SepTwo, Me.PrcDat, Me.SepThr, Me.TbrKml, Me.SepFou, Me.TbrCpy, Me.TbrSav, Me.TbrPrt, Me.SepFouX, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
        Me.TooBar.Location = New System.Drawing.Point(3, 3)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(703, 26)
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 20)
        Me.ShoHlp.Tag = "HELP"
        Me.ShoHlp.Text = "Show Help"
        '
        'Accept
        '
        Me.Accept.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Accept.Image = Global.TorneTix.My.Resources.Resources.ACCEPT_DK
        Me.Accept.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(23, 20)
        Me.Accept.Tag = "ACCEPT"
        Me.Accept.Text = "Assign System"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'VerLbl
        '
        Me.VerLbl.Name = "VerLbl"
        Me.VerLbl.Size = New System.Drawing.Size(38, 20)
        Me.VerLbl.Text = "Lat/Y:"
        '
        'VerTxt
        '
        Me.VerTxt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.VerTxt.Name = "VerTxt"
        Me.VerTxt.Size = New System.Drawing.Size(100, 23)
        Me.VerTxt.ToolTipText = "Vertical Coordinate"
        '
        'HorLbl
        '
        Me.HorLbl.Name = "HorLbl"
        Me.HorLbl.Size = New System.Drawing.Size(42, 20)
        Me.HorLbl.Text = "Lon/X:"
        '
        'HorTxt
        '
        Me.HorTxt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HorTxt.Name = "HorTxt"
        Me.HorTxt.Size = New System.Drawing.Size(100, 23)
        Me.HorTxt.ToolTipText = "Horizontal Coordinate"
        '
        'UseWin
        '
        Me.UseWin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.UseWin.Image = Global.TorneTix.My.Resources.Resources.PICKHOL_DK
        Me.UseWin.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.UseWin.Name = "UseWin"
        Me.UseWin.Size = New System.Drawing.Size(23, 20)
        Me.UseWin.Tag = "PICKHOL"
        Me.UseWin.Text = "Pick Point"
        '
        'UseExt
        '
        Me.UseExt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.UseExt.Image = Global.TorneTix.My.Resources.Resources.EXTCEN_DK
        Me.UseExt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.UseExt.Name = "UseExt"
        Me.UseExt.Size = New System.Drawing.Size(23, 20)
        Me.UseExt.Tag = "EXTCEN"
        Me.UseExt.Text = "Center of Extents"
        '
        'FltLbl
        '
        Me.FltLbl.Name = "FltLbl"
        Me.FltLbl.Size = New System.Drawing.Size(36, 20)
        Me.FltLbl.Text = "Filter:"
        '
        'FltTxt
        '
        Me.FltTxt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FltTxt.Name = "FltTxt"
        Me.FltTxt.Size = New System.Drawing.Size(66, 23)
        Me.FltTxt.ToolTipText = "Filter Results"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'PrcDat
        '
        Me.PrcDat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcDat.Image = Global.TorneTix.My.Resources.Resources.COG_DK
        Me.PrcDat.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrcDat.Name = "PrcDat"
        Me.PrcDat.Size = New System.Drawing.Size(23, 20)
        Me.PrcDat.Tag = "COG"
        Me.PrcDat.Text = "Search Systems"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'TbrKml
        '
        Me.TbrKml.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrKml.Image = Global.TorneTix.My.Resources.Resources.KMLFILE_DK
        Me.TbrKml.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrKml.Name = "TbrKml"
        Me.TbrKml.Size = New System.Drawing.Size(23, 20)
        Me.TbrKml.Tag = "KMLFILE"
        Me.TbrKml.Text = "Export KML"
        '
        'SepFou
        '
        Me.SepFou.Name = "SepFou"
        Me.SepFou.Size = New System.Drawing.Size(6, 23)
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
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 20)
        Me.TbrPrt.Tag = "PRINT"
        Me.TbrPrt.Text = "Display in Browser"
        '
        'SepFouX
        '
        Me.SepFouX.Name = "SepFouX"
        Me.SepFouX.Size = New System.Drawing.Size(6, 23)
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
        'ResGrd
        '
        Me.ResGrd.AllowUserToAddRows = False
        Me.ResGrd.AllowUserToDeleteRows = False
        Me.ResGrd.AllowUserToResizeRows = False
        Me.ResGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ResGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ResGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NamCol, Me.EpsCol, Me.MinEas, Me.MinNor, Me.MaxEas, Me.MaxNor, Me.DesCol})
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ResGrd.DefaultCellStyle = DataGridViewCellStyle9
        Me.ResGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ResGrd.Location = New System.Drawing.Point(3, 29)
        Me.ResGrd.MultiSelect = False
        Me.ResGrd.Name = "ResGrd"
        Me.ResGrd.RowHeadersWidth = 26
        Me.ResGrd.RowTemplate.Height = 20
        Me.ResGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ResGrd.Size = New System.Drawing.Size(703, 427)
        '
        'NamCol
        '
        Me.NamCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.NamCol.DefaultCellStyle = DataGridViewCellStyle2
        Me.NamCol.FillWeight = 8.0!
        Me.NamCol.HeaderText = "Name"
        Me.NamCol.Name = "NamCol"
        Me.NamCol.ReadOnly = True
        Me.NamCol.Width = 60
        '
        'EpsCol
        '
        Me.EpsCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.EpsCol.DefaultCellStyle = DataGridViewCellStyle3
        Me.EpsCol.HeaderText = "EPSG"
        Me.EpsCol.Name = "EpsCol"
        Me.EpsCol.ReadOnly = True
        Me.EpsCol.Width = 61
        '
        'MinEas
        '
        Me.MinEas.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        Me.MinEas.DefaultCellStyle = DataGridViewCellStyle4
        Me.MinEas.HeaderText = "MinEas"
        Me.MinEas.Name = "MinEas"
        Me.MinEas.ReadOnly = True
        Me.MinEas.Width = 67
        '
        'MinNor
        '
        Me.MinNor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "N2"
        Me.MinNor.DefaultCellStyle = DataGridViewCellStyle5
        Me.MinNor.HeaderText = "MinNor"
        Me.MinNor.Name = "MinNor"
        Me.MinNor.ReadOnly = True
        Me.MinNor.Width = 66
        '
        'MaxEas
        '
        Me.MaxEas.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "N2"
        Me.MaxEas.DefaultCellStyle = DataGridViewCellStyle6
        Me.MaxEas.HeaderText = "MaxEas"
        Me.MaxEas.Name = "MaxEas"
        Me.MaxEas.ReadOnly = True
        Me.MaxEas.Width = 70
        '
        'MaxNor
        '
        Me.MaxNor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "N2"
        Me.MaxNor.DefaultCellStyle = DataGridViewCellStyle7
        Me.MaxNor.HeaderText = "MaxNor"
        Me.MaxNor.Name = "MaxNor"
        Me.MaxNor.ReadOnly = True
        Me.MaxNor.Width = 69
        '
        'DesCol
        '
        Me.DesCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DesCol.DefaultCellStyle = DataGridViewCellStyle8
        Me.DesCol.FillWeight = 16.0!
        Me.DesCol.HeaderText = "Description"
        Me.DesCol.Name = "DesCol"
        Me.DesCol.ReadOnly = True
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLab})
        Me.StaStr.Location = New System.Drawing.Point(3, 456)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(703, 22)
        Me.StaStr.SizingGrip = False
        '
        'StaLab
        '
        Me.StaLab.Name = "StaLab"
        Me.StaLab.Size = New System.Drawing.Size(688, 17)
        Me.StaLab.Spring = True
        Me.StaLab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PrjFindSystem
        '
        Me.ClientSize = New System.Drawing.Size(709, 481)
        Me.Controls.Add(Me.ResGrd)
        Me.Controls.Add(Me.StaStr)
        Me.Controls.Add(Me.TooBar)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(360, 200)
        Me.Name = "PrjFindSystem"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Coordinate System Find"
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PrcDat As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepFouX As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResGrd As System.Windows.Forms.DataGridView
    Friend WithEvents UseWin As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UseExt As System.Windows.Forms.ToolStripButton
    Friend WithEvents VerLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents VerTxt As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents FltLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents HorTxt As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents StaLab As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Accept As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NamCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EpsCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MinEas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MinNor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MaxEas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MaxNor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DesCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HorLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents FltTxt As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SepFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrKml As System.Windows.Forms.ToolStripButton

End Class
