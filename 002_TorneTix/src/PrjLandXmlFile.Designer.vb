<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjLandXmlFile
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
        Me.SrcFrm = New System.Windows.Forms.GroupBox()
        Me.SrcLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SrcLb2 = New System.Windows.Forms.Label()
        Me.SrcLb1 = New System.Windows.Forms.Label()
        Me.SrcFil = New System.Windows.Forms.TextBox()
        Me.SrcCod = New System.Windows.Forms.TextBox()
        Me.SrcDia = New System.Windows.Forms.Button()
        Me.SrcDes = New System.Windows.Forms.Label()
        Me.SrcLb3 = New System.Windows.Forms.Label()
        Me.SrcNum = New System.Windows.Forms.TextBox()
        Me.SrcLb4 = New System.Windows.Forms.Label()
        Me.SrcUni = New System.Windows.Forms.TextBox()
        Me.SrcSel = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TarLb2 = New System.Windows.Forms.Label()
        Me.TarLb1 = New System.Windows.Forms.Label()
        Me.TarFil = New System.Windows.Forms.TextBox()
        Me.TarCod = New System.Windows.Forms.TextBox()
        Me.TarDia = New System.Windows.Forms.Button()
        Me.TarDes = New System.Windows.Forms.Label()
        Me.TarLb3 = New System.Windows.Forms.Label()
        Me.TarNum = New System.Windows.Forms.TextBox()
        Me.TarLb4 = New System.Windows.Forms.Label()
        Me.TarUni = New System.Windows.Forms.TextBox()
        Me.TarSel = New System.Windows.Forms.Button()
        Me.BtnLyo.SuspendLayout()
        Me.SrcFrm.SuspendLayout()
        Me.SrcLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.BtnLyo.Location = New System.Drawing.Point(143, 336)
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
        'SrcFrm
        '
        Me.SrcFrm.AutoSize = True
        Me.SrcFrm.Controls.Add(Me.SrcLyo)
        Me.SrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcFrm.Location = New System.Drawing.Point(3, 3)
        Me.SrcFrm.Name = "SrcFrm"
        Me.SrcFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.SrcFrm.Size = New System.Drawing.Size(460, 160)
        Me.SrcFrm.Text = "Input File"
        '
        'SrcLyo
        '
        Me.SrcLyo.AutoSize = True
        Me.SrcLyo.ColumnCount = 8
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SrcLyo.Controls.Add(Me.SrcLb2, 0, 1)
        Me.SrcLyo.Controls.Add(Me.SrcLb1, 0, 0)
        Me.SrcLyo.Controls.Add(Me.SrcFil, 1, 0)
        Me.SrcLyo.Controls.Add(Me.SrcCod, 1, 1)
        Me.SrcLyo.Controls.Add(Me.SrcDia, 2, 1)
        Me.SrcLyo.Controls.Add(Me.SrcDes, 1, 2)
        Me.SrcLyo.Controls.Add(Me.SrcLb3, 3, 1)
        Me.SrcLyo.Controls.Add(Me.SrcNum, 4, 1)
        Me.SrcLyo.Controls.Add(Me.SrcLb4, 5, 1)
        Me.SrcLyo.Controls.Add(Me.SrcUni, 6, 1)
        Me.SrcLyo.Controls.Add(Me.SrcSel, 7, 0)
        Me.SrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLyo.Location = New System.Drawing.Point(6, 16)
        Me.SrcLyo.Name = "SrcLyo"
        Me.SrcLyo.RowCount = 3
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SrcLyo.Size = New System.Drawing.Size(448, 138)
        '
        'SrcLb2
        '
        Me.SrcLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SrcLb2.AutoSize = True
        Me.SrcLb2.Location = New System.Drawing.Point(3, 32)
        Me.SrcLb2.Name = "SrcLb2"
        Me.SrcLb2.Size = New System.Drawing.Size(44, 13)
        Me.SrcLb2.Text = "System:"
        Me.SrcLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SrcLb1
        '
        Me.SrcLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SrcLb1.AutoSize = True
        Me.SrcLb1.Location = New System.Drawing.Point(3, 6)
        Me.SrcLb1.Name = "SrcLb1"
        Me.SrcLb1.Size = New System.Drawing.Size(44, 13)
        Me.SrcLb1.Text = "Source:"
        Me.SrcLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SrcFil
        '
        Me.SrcFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcLyo.SetColumnSpan(Me.SrcFil, 6)
        Me.SrcFil.Location = New System.Drawing.Point(53, 3)
        Me.SrcFil.Name = "SrcFil"
        Me.SrcFil.Size = New System.Drawing.Size(362, 20)
        '
        'SrcCod
        '
        Me.SrcCod.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcCod.Location = New System.Drawing.Point(53, 29)
        Me.SrcCod.Name = "SrcCod"
        Me.SrcCod.Size = New System.Drawing.Size(139, 20)
        '
        'SrcDia
        '
        Me.SrcDia.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SrcDia.Location = New System.Drawing.Point(198, 29)
        Me.SrcDia.Name = "SrcDia"
        Me.SrcDia.Size = New System.Drawing.Size(24, 20)
        Me.SrcDia.Text = "..."
        '
        'SrcDes
        '
        Me.SrcDes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcDes.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SrcLyo.SetColumnSpan(Me.SrcDes, 6)
        Me.SrcDes.Location = New System.Drawing.Point(53, 55)
        Me.SrcDes.Margin = New System.Windows.Forms.Padding(3)
        Me.SrcDes.Name = "SrcDes"
        Me.SrcDes.Size = New System.Drawing.Size(362, 80)
        '
        'SrcLb3
        '
        Me.SrcLb3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SrcLb3.AutoSize = True
        Me.SrcLb3.Location = New System.Drawing.Point(228, 32)
        Me.SrcLb3.Name = "SrcLb3"
        Me.SrcLb3.Size = New System.Drawing.Size(39, 13)
        Me.SrcLb3.Text = "EPSG:"
        Me.SrcLb3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SrcNum
        '
        Me.SrcNum.Location = New System.Drawing.Point(273, 29)
        Me.SrcNum.Name = "SrcNum"
        Me.SrcNum.ReadOnly = True
        Me.SrcNum.Size = New System.Drawing.Size(48, 20)
        Me.SrcNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SrcLb4
        '
        Me.SrcLb4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SrcLb4.AutoSize = True
        Me.SrcLb4.Location = New System.Drawing.Point(327, 32)
        Me.SrcLb4.Name = "SrcLb4"
        Me.SrcLb4.Size = New System.Drawing.Size(34, 13)
        Me.SrcLb4.Text = "Units:"
        Me.SrcLb4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SrcUni
        '
        Me.SrcUni.Location = New System.Drawing.Point(367, 29)
        Me.SrcUni.Name = "SrcUni"
        Me.SrcUni.ReadOnly = True
        Me.SrcUni.Size = New System.Drawing.Size(48, 20)
        Me.SrcUni.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SrcSel
        '
        Me.SrcSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SrcSel.Location = New System.Drawing.Point(421, 3)
        Me.SrcSel.Name = "SrcSel"
        Me.SrcSel.Size = New System.Drawing.Size(24, 20)
        Me.SrcSel.Text = "..."
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.GroupBox1, 0, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SrcFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(466, 369)
        '
        'GroupBox1
        '
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 169)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.GroupBox1.Size = New System.Drawing.Size(460, 160)
        Me.GroupBox1.Text = "Output File"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 8
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.TarLb2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TarLb1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TarFil, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TarCod, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TarDia, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TarDes, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TarLb3, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TarNum, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TarLb4, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TarUni, 6, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TarSel, 7, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 16)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(448, 138)
        '
        'TarLb2
        '
        Me.TarLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TarLb2.AutoSize = True
        Me.TarLb2.Location = New System.Drawing.Point(3, 32)
        Me.TarLb2.Name = "TarLb2"
        Me.TarLb2.Size = New System.Drawing.Size(44, 13)
        Me.TarLb2.Text = "System:"
        Me.TarLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TarLb1
        '
        Me.TarLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TarLb1.AutoSize = True
        Me.TarLb1.Location = New System.Drawing.Point(6, 6)
        Me.TarLb1.Name = "TarLb1"
        Me.TarLb1.Size = New System.Drawing.Size(41, 13)
        Me.TarLb1.Text = "Target:"
        Me.TarLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TarFil
        '
        Me.TarFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.TarFil, 6)
        Me.TarFil.Location = New System.Drawing.Point(53, 3)
        Me.TarFil.Name = "TarFil"
        Me.TarFil.Size = New System.Drawing.Size(362, 20)
        '
        'TarCod
        '
        Me.TarCod.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarCod.Location = New System.Drawing.Point(53, 29)
        Me.TarCod.Name = "TarCod"
        Me.TarCod.Size = New System.Drawing.Size(139, 20)
        '
        'TarDia
        '
        Me.TarDia.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TarDia.Location = New System.Drawing.Point(198, 29)
        Me.TarDia.Name = "TarDia"
        Me.TarDia.Size = New System.Drawing.Size(24, 20)
        Me.TarDia.Text = "..."
        '
        'TarDes
        '
        Me.TarDes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarDes.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TableLayoutPanel1.SetColumnSpan(Me.TarDes, 6)
        Me.TarDes.Location = New System.Drawing.Point(53, 55)
        Me.TarDes.Margin = New System.Windows.Forms.Padding(3)
        Me.TarDes.Name = "TarDes"
        Me.TarDes.Size = New System.Drawing.Size(362, 80)
        '
        'TarLb3
        '
        Me.TarLb3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TarLb3.AutoSize = True
        Me.TarLb3.Location = New System.Drawing.Point(228, 32)
        Me.TarLb3.Name = "TarLb3"
        Me.TarLb3.Size = New System.Drawing.Size(39, 13)
        Me.TarLb3.Text = "EPSG:"
        Me.TarLb3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TarNum
        '
        Me.TarNum.Location = New System.Drawing.Point(273, 29)
        Me.TarNum.Name = "TarNum"
        Me.TarNum.ReadOnly = True
        Me.TarNum.Size = New System.Drawing.Size(48, 20)
        Me.TarNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TarLb4
        '
        Me.TarLb4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TarLb4.AutoSize = True
        Me.TarLb4.Location = New System.Drawing.Point(327, 32)
        Me.TarLb4.Name = "TarLb4"
        Me.TarLb4.Size = New System.Drawing.Size(34, 13)
        Me.TarLb4.Text = "Units:"
        Me.TarLb4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TarUni
        '
        Me.TarUni.Location = New System.Drawing.Point(367, 29)
        Me.TarUni.Name = "TarUni"
        Me.TarUni.ReadOnly = True
        Me.TarUni.Size = New System.Drawing.Size(48, 20)
        Me.TarUni.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TarSel
        '
        Me.TarSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TarSel.Location = New System.Drawing.Point(421, 3)
        Me.TarSel.Name = "TarSel"
        Me.TarSel.Size = New System.Drawing.Size(24, 20)
        Me.TarSel.Text = "..."
        '
        'PrjLandXmlFile
        '
        Me.ClientSize = New System.Drawing.Size(472, 369)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(425, 300)
        Me.Name = "PrjLandXmlFile"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Project LandXML File"
        Me.BtnLyo.ResumeLayout(False)
        Me.SrcFrm.ResumeLayout(False)
        Me.SrcFrm.PerformLayout()
        Me.SrcLyo.ResumeLayout(False)
        Me.SrcLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents SrcFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SrcLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SrcFil As System.Windows.Forms.TextBox
    Friend WithEvents SrcSel As System.Windows.Forms.Button
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SrcLb1 As System.Windows.Forms.Label
    Friend WithEvents SrcLb2 As System.Windows.Forms.Label
    Friend WithEvents SrcCod As System.Windows.Forms.TextBox
    Friend WithEvents SrcDia As System.Windows.Forms.Button
    Public WithEvents SrcDes As System.Windows.Forms.Label
    Public WithEvents SrcLb3 As System.Windows.Forms.Label
    Friend WithEvents SrcNum As System.Windows.Forms.TextBox
    Public WithEvents SrcLb4 As System.Windows.Forms.Label
    Friend WithEvents SrcUni As System.Windows.Forms.TextBox
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TarLb2 As System.Windows.Forms.Label
    Friend WithEvents TarLb1 As System.Windows.Forms.Label
    Friend WithEvents TarFil As System.Windows.Forms.TextBox
    Friend WithEvents TarCod As System.Windows.Forms.TextBox
    Friend WithEvents TarDia As System.Windows.Forms.Button
    Public WithEvents TarDes As System.Windows.Forms.Label
    Public WithEvents TarLb3 As System.Windows.Forms.Label
    Friend WithEvents TarNum As System.Windows.Forms.TextBox
    Public WithEvents TarLb4 As System.Windows.Forms.Label
    Friend WithEvents TarUni As System.Windows.Forms.TextBox
    Friend WithEvents TarSel As System.Windows.Forms.Button
End Class
