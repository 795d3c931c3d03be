<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecInsert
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
    Me.components = New System.ComponentModel.Container()
    Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.Accept = New System.Windows.Forms.Button()
    Me.Cancel = New System.Windows.Forms.Button()
    Me.ShoHlp = New System.Windows.Forms.Button()
    Me.PrmFrm = New System.Windows.Forms.GroupBox()
    Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.DrwMth = New System.Windows.Forms.ComboBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.AliLst = New System.Windows.Forms.ComboBox()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.InsHor = New System.Windows.Forms.TextBox()
    Me.MaxDis = New System.Windows.Forms.TextBox()
    Me.MaxLbl = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.DrwLay = New System.Windows.Forms.ComboBox()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.InsVer = New System.Windows.Forms.TextBox()
    Me.SecLst = New System.Windows.Forms.CheckedListBox()
    Me.SelMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.SelAll = New System.Windows.Forms.ToolStripMenuItem()
    Me.SelNon = New System.Windows.Forms.ToolStripMenuItem()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.InsPik = New System.Windows.Forms.Button()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.GapDis = New System.Windows.Forms.TextBox()
    Me.MaxPik = New System.Windows.Forms.Button()
    Me.GapPik = New System.Windows.Forms.Button()
    Me.FrmLyo.SuspendLayout()
    Me.BtnLyo.SuspendLayout()
    Me.PrmFrm.SuspendLayout()
    Me.PrmLyo.SuspendLayout()
    Me.SelMnu.SuspendLayout()
    Me.SuspendLayout()
    '
    'FrmLyo
    '
    Me.FrmLyo.ColumnCount = 1
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
    Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
    Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
    Me.FrmLyo.Name = "FrmLyo"
    Me.FrmLyo.RowCount = 2
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.FrmLyo.Size = New System.Drawing.Size(258, 420)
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
    Me.BtnLyo.Location = New System.Drawing.Point(3, 384)
    Me.BtnLyo.Name = "BtnLyo"
    Me.BtnLyo.RowCount = 1
    Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.BtnLyo.Size = New System.Drawing.Size(252, 33)
    '
    'Accept
    '
    Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Accept.Location = New System.Drawing.Point(3, 3)
    Me.Accept.Name = "Accept"
    Me.Accept.Size = New System.Drawing.Size(78, 27)
    Me.Accept.Text = "OK"
    '
    'Cancel
    '
    Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Cancel.Location = New System.Drawing.Point(87, 3)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(78, 27)
    Me.Cancel.Text = "Cancel"
    '
    'ShoHlp
    '
    Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ShoHlp.Location = New System.Drawing.Point(171, 3)
    Me.ShoHlp.Name = "ShoHlp"
    Me.ShoHlp.Size = New System.Drawing.Size(78, 27)
    Me.ShoHlp.Text = "Help ..."
    '
    'PrmFrm
    '
    Me.PrmFrm.Controls.Add(Me.PrmLyo)
    Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
    Me.PrmFrm.Name = "PrmFrm"
    Me.PrmFrm.Size = New System.Drawing.Size(252, 375)
    Me.PrmFrm.Text = "Parameters"
    '
    'PrmLyo
    '
    Me.PrmLyo.ColumnCount = 3
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.PrmLyo.Controls.Add(Me.DrwMth, 1, 4)
    Me.PrmLyo.Controls.Add(Me.Label3, 0, 4)
    Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
    Me.PrmLyo.Controls.Add(Me.AliLst, 1, 0)
    Me.PrmLyo.Controls.Add(Me.Label4, 0, 2)
    Me.PrmLyo.Controls.Add(Me.InsHor, 1, 2)
    Me.PrmLyo.Controls.Add(Me.MaxDis, 1, 7)
    Me.PrmLyo.Controls.Add(Me.MaxLbl, 0, 7)
    Me.PrmLyo.Controls.Add(Me.Label6, 0, 8)
    Me.PrmLyo.Controls.Add(Me.DrwLay, 1, 8)
    Me.PrmLyo.Controls.Add(Me.Label9, 0, 3)
    Me.PrmLyo.Controls.Add(Me.InsVer, 1, 3)
    Me.PrmLyo.Controls.Add(Me.SecLst, 1, 1)
    Me.PrmLyo.Controls.Add(Me.Label8, 0, 1)
    Me.PrmLyo.Controls.Add(Me.InsPik, 2, 2)
    Me.PrmLyo.Controls.Add(Me.Label5, 0, 6)
    Me.PrmLyo.Controls.Add(Me.GapDis, 1, 6)
    Me.PrmLyo.Controls.Add(Me.MaxPik, 2, 7)
    Me.PrmLyo.Controls.Add(Me.GapPik, 2, 6)
    Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
    Me.PrmLyo.Name = "PrmLyo"
    Me.PrmLyo.RowCount = 9
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.Size = New System.Drawing.Size(246, 356)
    '
    'DrwMth
    '
    Me.DrwMth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.DrwMth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.DrwMth.FormattingEnabled = True
    Me.DrwMth.Items.AddRange(New Object() {"Sheet Array", "Vertical Stack"})
    Me.DrwMth.Location = New System.Drawing.Point(71, 254)
    Me.DrwMth.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.DrwMth.Name = "DrwMth"
    Me.DrwMth.Size = New System.Drawing.Size(145, 21)
    '
    'Label3
    '
    Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(22, 258)
    Me.Label3.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(46, 13)
    Me.Label3.Text = "Method:"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Label1
    '
    Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(12, 7)
    Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(56, 13)
    Me.Label1.Text = "Alignment:"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'AliLst
    '
    Me.AliLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.AliLst.FormattingEnabled = True
    Me.AliLst.Location = New System.Drawing.Point(71, 3)
    Me.AliLst.Name = "AliLst"
    Me.AliLst.Size = New System.Drawing.Size(145, 21)
    Me.AliLst.Sorted = True
    '
    'Label4
    '
    Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(21, 206)
    Me.Label4.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(47, 13)
    Me.Label4.Text = "Begin X:"
    Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'InsHor
    '
    Me.InsHor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.InsHor.Location = New System.Drawing.Point(71, 203)
    Me.InsHor.Name = "InsHor"
    Me.InsHor.Size = New System.Drawing.Size(145, 20)
    Me.InsHor.Text = "0.00"
    '
    'MaxDis
    '
    Me.MaxDis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.MaxDis.Location = New System.Drawing.Point(71, 307)
    Me.MaxDis.Name = "MaxDis"
    Me.MaxDis.Size = New System.Drawing.Size(145, 20)
    '
    'MaxLbl
    '
    Me.MaxLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.MaxLbl.AutoSize = True
    Me.MaxLbl.Location = New System.Drawing.Point(17, 311)
    Me.MaxLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.MaxLbl.Name = "MaxLbl"
    Me.MaxLbl.Size = New System.Drawing.Size(51, 13)
    Me.MaxLbl.Text = "Max Dist:"
    Me.MaxLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Label6
    '
    Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(3, 337)
    Me.Label6.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(65, 13)
    Me.Label6.Text = "Insert Layer:"
    Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'DrwLay
    '
    Me.DrwLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.DrwLay.FormattingEnabled = True
    Me.DrwLay.Location = New System.Drawing.Point(71, 333)
    Me.DrwLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.DrwLay.Name = "DrwLay"
    Me.DrwLay.Size = New System.Drawing.Size(145, 21)
    Me.DrwLay.Sorted = True
    '
    'Label9
    '
    Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label9.AutoSize = True
    Me.Label9.Location = New System.Drawing.Point(21, 232)
    Me.Label9.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(47, 13)
    Me.Label9.Text = "Begin Y:"
    Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'InsVer
    '
    Me.InsVer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.InsVer.Location = New System.Drawing.Point(71, 229)
    Me.InsVer.Name = "InsVer"
    Me.InsVer.Size = New System.Drawing.Size(145, 20)
    Me.InsVer.Text = "0.00"
    '
    'SecLst
    '
    Me.SecLst.BackColor = System.Drawing.SystemColors.Window
    Me.SecLst.CheckOnClick = True
    Me.SecLst.ContextMenuStrip = Me.SelMnu
    Me.SecLst.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SecLst.Location = New System.Drawing.Point(71, 30)
    Me.SecLst.Name = "SecLst"
    Me.SecLst.Size = New System.Drawing.Size(145, 167)
    '
    'SelMnu
    '
    Me.SelMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelAll, Me.SelNon})
    Me.SelMnu.Name = "LayMnu"
    Me.SelMnu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.SelMnu.Size = New System.Drawing.Size(123, 48)
    '
    'SelAll
    '
    Me.SelAll.Name = "SelAll"
    Me.SelAll.Size = New System.Drawing.Size(122, 22)
    Me.SelAll.Text = "Select All"
    '
    'SelNon
    '
    Me.SelNon.Name = "SelNon"
    Me.SelNon.Size = New System.Drawing.Size(122, 22)
    Me.SelNon.Text = "Clear All"
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Label8.Location = New System.Drawing.Point(3, 30)
    Me.Label8.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(65, 170)
    Me.Label8.Text = "Sections:"
    Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'InsPik
    '
    Me.InsPik.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.InsPik.Location = New System.Drawing.Point(222, 215)
    Me.InsPik.Name = "InsPik"
    Me.PrmLyo.SetRowSpan(Me.InsPik, 2)
    Me.InsPik.Size = New System.Drawing.Size(21, 21)
    Me.InsPik.Text = "<"
    '
    'Label5
    '
    Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(17, 284)
    Me.Label5.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(51, 13)
    Me.Label5.Text = "Gap Dist:"
    Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'GapDis
    '
    Me.GapDis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GapDis.Location = New System.Drawing.Point(71, 280)
    Me.GapDis.Name = "GapDis"
    Me.GapDis.Size = New System.Drawing.Size(145, 20)
    '
    'MaxPik
    '
    Me.MaxPik.Location = New System.Drawing.Point(222, 307)
    Me.MaxPik.Name = "MaxPik"
    Me.MaxPik.Size = New System.Drawing.Size(21, 21)
    Me.MaxPik.Text = "<"
    '
    'GapPik
    '
    Me.GapPik.Location = New System.Drawing.Point(222, 280)
    Me.GapPik.Name = "GapPik"
    Me.GapPik.Size = New System.Drawing.Size(21, 21)
    Me.GapPik.Text = "<"
    '
    'SecInsert
    '
    Me.AcceptButton = Me.Accept
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(264, 426)
    Me.Controls.Add(Me.FrmLyo)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(260, 390)
    Me.Name = "SecInsert"
    Me.Padding = New System.Windows.Forms.Padding(3)
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Section Insert"
    Me.FrmLyo.ResumeLayout(False)
    Me.BtnLyo.ResumeLayout(False)
    Me.PrmFrm.ResumeLayout(False)
    Me.PrmLyo.ResumeLayout(False)
    Me.PrmLyo.PerformLayout()
    Me.SelMnu.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
  Public WithEvents Accept As System.Windows.Forms.Button
  Public WithEvents Cancel As System.Windows.Forms.Button
  Public WithEvents ShoHlp As System.Windows.Forms.Button
  Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
  Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents AliLst As System.Windows.Forms.ComboBox
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents InsHor As System.Windows.Forms.TextBox
  Friend WithEvents MaxDis As System.Windows.Forms.TextBox
  Friend WithEvents MaxLbl As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents DrwLay As System.Windows.Forms.ComboBox
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents InsVer As System.Windows.Forms.TextBox
  Public WithEvents SecLst As System.Windows.Forms.CheckedListBox
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents InsPik As System.Windows.Forms.Button
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents GapDis As System.Windows.Forms.TextBox
  Friend WithEvents DrwMth As System.Windows.Forms.ComboBox
  Friend WithEvents MaxPik As System.Windows.Forms.Button
  Friend WithEvents GapPik As System.Windows.Forms.Button
  Friend WithEvents SelMnu As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents SelAll As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents SelNon As System.Windows.Forms.ToolStripMenuItem
End Class
