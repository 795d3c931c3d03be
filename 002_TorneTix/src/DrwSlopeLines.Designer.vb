<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrwSlopeLines
    Inherits System.Windows.Forms.Form

    'Form generated code overrides dispose to clean up the component list.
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
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.HelpShow = New System.Windows.Forms.Button()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LblScl = New System.Windows.Forms.Label()
        Me.LblNeg = New System.Windows.Forms.Label()
        Me.LblPos = New System.Windows.Forms.Label()
        Me.SecTyp = New System.Windows.Forms.Label()
        Me.PriTyp = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BegSta = New System.Windows.Forms.TextBox()
        Me.EndSta = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DrwLay = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LinSpc = New System.Windows.Forms.TextBox()
        Me.PikLen = New System.Windows.Forms.Button()
        Me.PriSel = New System.Windows.Forms.Button()
        Me.SecSel = New System.Windows.Forms.Button()
        Me.PikSpc = New System.Windows.Forms.Button()
        Me.SlpPos = New System.Windows.Forms.ComboBox()
        Me.SlpNeg = New System.Windows.Forms.ComboBox()
        Me.SclFac = New System.Windows.Forms.TextBox()
        Me.MaxLen = New System.Windows.Forms.TextBox()
        Me.TypEmb = New System.Windows.Forms.RadioButton()
        Me.TypSlp = New System.Windows.Forms.RadioButton()
        Me.BegEnd = New System.Windows.Forms.CheckBox()
        Me.GrpGeo = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.IntPer = New System.Windows.Forms.NumericUpDown()
        Me.LblInt = New System.Windows.Forms.Label()
        Me.FrmLyo.SuspendLayout()
        Me.ButtonLayout.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ButtonLayout, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(312, 443)
        '
        'ButtonLayout
        '
        Me.ButtonLayout.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButtonLayout.ColumnCount = 3
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.Controls.Add(Me.Accept, 0, 0)
        Me.ButtonLayout.Controls.Add(Me.Cancel, 1, 0)
        Me.ButtonLayout.Controls.Add(Me.HelpShow, 2, 0)
        Me.ButtonLayout.Location = New System.Drawing.Point(35, 407)
        Me.ButtonLayout.Name = "ButtonLayout"
        Me.ButtonLayout.RowCount = 1
        Me.ButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ButtonLayout.Size = New System.Drawing.Size(241, 33)
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(74, 27)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(83, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(74, 27)
        Me.Cancel.Text = "Cancel"
        '
        'HelpShow
        '
        Me.HelpShow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpShow.Location = New System.Drawing.Point(163, 3)
        Me.HelpShow.Name = "HelpShow"
        Me.HelpShow.Size = New System.Drawing.Size(75, 27)
        Me.HelpShow.Text = "Help ..."
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(306, 398)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.LblScl, 0, 12)
        Me.PrmLyo.Controls.Add(Me.LblNeg, 0, 11)
        Me.PrmLyo.Controls.Add(Me.LblPos, 0, 10)
        Me.PrmLyo.Controls.Add(Me.SecTyp, 1, 1)
        Me.PrmLyo.Controls.Add(Me.PriTyp, 1, 0)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.Label7, 0, 1)
        Me.PrmLyo.Controls.Add(Me.Label4, 0, 2)
        Me.PrmLyo.Controls.Add(Me.Label5, 0, 3)
        Me.PrmLyo.Controls.Add(Me.BegSta, 1, 2)
        Me.PrmLyo.Controls.Add(Me.EndSta, 1, 3)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 5)
        Me.PrmLyo.Controls.Add(Me.Label6, 0, 6)
        Me.PrmLyo.Controls.Add(Me.DrwLay, 1, 6)
        Me.PrmLyo.Controls.Add(Me.Label9, 0, 4)
        Me.PrmLyo.Controls.Add(Me.LinSpc, 1, 4)
        Me.PrmLyo.Controls.Add(Me.PikLen, 2, 5)
        Me.PrmLyo.Controls.Add(Me.PriSel, 2, 0)
        Me.PrmLyo.Controls.Add(Me.SecSel, 2, 1)
        Me.PrmLyo.Controls.Add(Me.PikSpc, 2, 4)
        Me.PrmLyo.Controls.Add(Me.SlpPos, 1, 10)
        Me.PrmLyo.Controls.Add(Me.SlpNeg, 1, 11)
        Me.PrmLyo.Controls.Add(Me.SclFac, 1, 12)
        Me.PrmLyo.Controls.Add(Me.MaxLen, 1, 5)
        Me.PrmLyo.Controls.Add(Me.TypEmb, 0, 7)
        Me.PrmLyo.Controls.Add(Me.TypSlp, 0, 9)
        Me.PrmLyo.Controls.Add(Me.BegEnd, 1, 13)
        Me.PrmLyo.Controls.Add(Me.GrpGeo, 1, 14)
        Me.PrmLyo.Controls.Add(Me.Label3, 2, 8)
        Me.PrmLyo.Controls.Add(Me.IntPer, 1, 8)
        Me.PrmLyo.Controls.Add(Me.LblInt, 0, 8)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 16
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
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(300, 379)
        '
        'LblScl
        '
        Me.LblScl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblScl.AutoSize = True
        Me.LblScl.Location = New System.Drawing.Point(49, 313)
        Me.LblScl.Margin = New System.Windows.Forms.Padding(0)
        Me.LblScl.Name = "LblScl"
        Me.LblScl.Size = New System.Drawing.Size(70, 13)
        Me.LblScl.Text = "Scale Factor:"
        Me.LblScl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblNeg
        '
        Me.LblNeg.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblNeg.AutoSize = True
        Me.LblNeg.Location = New System.Drawing.Point(36, 288)
        Me.LblNeg.Margin = New System.Windows.Forms.Padding(0)
        Me.LblNeg.Name = "LblNeg"
        Me.LblNeg.Size = New System.Drawing.Size(83, 13)
        Me.LblNeg.Text = "Negative Slope:"
        Me.LblNeg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblPos
        '
        Me.LblPos.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblPos.AutoSize = True
        Me.LblPos.Location = New System.Drawing.Point(42, 263)
        Me.LblPos.Margin = New System.Windows.Forms.Padding(0)
        Me.LblPos.Name = "LblPos"
        Me.LblPos.Size = New System.Drawing.Size(77, 13)
        Me.LblPos.Text = "Positive Slope:"
        Me.LblPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SecTyp
        '
        Me.SecTyp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SecTyp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecTyp.Location = New System.Drawing.Point(123, 32)
        Me.SecTyp.Margin = New System.Windows.Forms.Padding(4)
        Me.SecTyp.Name = "SecTyp"
        Me.SecTyp.Size = New System.Drawing.Size(149, 20)
        Me.SecTyp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PriTyp
        '
        Me.PriTyp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PriTyp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PriTyp.Location = New System.Drawing.Point(123, 4)
        Me.PriTyp.Margin = New System.Windows.Forms.Padding(4)
        Me.PriTyp.Name = "PriTyp"
        Me.PriTyp.Size = New System.Drawing.Size(149, 20)
        Me.PriTyp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(41, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.Text = "Primary Object:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 35)
        Me.Label7.Margin = New System.Windows.Forms.Padding(0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(95, 13)
        Me.Label7.Text = "Secondary Object:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(46, 62)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.Text = "Begin Station:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(40, 88)
        Me.Label5.Margin = New System.Windows.Forms.Padding(0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.Text = "Ending Station:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BegSta
        '
        Me.BegSta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BegSta.Location = New System.Drawing.Point(122, 59)
        Me.BegSta.Name = "BegSta"
        Me.BegSta.Size = New System.Drawing.Size(151, 20)
        Me.BegSta.Text = "0.00"
        Me.BegSta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EndSta
        '
        Me.EndSta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EndSta.Location = New System.Drawing.Point(122, 85)
        Me.EndSta.Name = "EndSta"
        Me.EndSta.Size = New System.Drawing.Size(151, 20)
        Me.EndSta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(53, 140)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.Text = "Max Length:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(55, 166)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 13)
        Me.Label6.Text = "Draw Layer:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DrwLay
        '
        Me.DrwLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrwLay.FormattingEnabled = True
        Me.DrwLay.Location = New System.Drawing.Point(122, 162)
        Me.DrwLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DrwLay.Name = "DrwLay"
        Me.DrwLay.Size = New System.Drawing.Size(151, 21)
        Me.DrwLay.Sorted = True
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(47, 114)
        Me.Label9.Margin = New System.Windows.Forms.Padding(0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 13)
        Me.Label9.Text = "Line Spacing:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LinSpc
        '
        Me.LinSpc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinSpc.Location = New System.Drawing.Point(122, 111)
        Me.LinSpc.Name = "LinSpc"
        Me.LinSpc.Size = New System.Drawing.Size(151, 20)
        Me.LinSpc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PikLen
        '
        Me.PikLen.Location = New System.Drawing.Point(277, 137)
        Me.PikLen.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.PikLen.Name = "PikLen"
        Me.PikLen.Size = New System.Drawing.Size(20, 20)
        Me.PikLen.Text = "<"
        '
        'PriSel
        '
        Me.PriSel.Location = New System.Drawing.Point(277, 3)
        Me.PriSel.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.PriSel.Name = "PriSel"
        Me.PriSel.Size = New System.Drawing.Size(20, 20)
        Me.PriSel.Text = "<"
        '
        'SecSel
        '
        Me.SecSel.Location = New System.Drawing.Point(277, 31)
        Me.SecSel.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.SecSel.Name = "SecSel"
        Me.SecSel.Size = New System.Drawing.Size(20, 20)
        Me.SecSel.Text = "<"
        '
        'PikSpc
        '
        Me.PikSpc.Location = New System.Drawing.Point(277, 111)
        Me.PikSpc.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.PikSpc.Name = "PikSpc"
        Me.PikSpc.Size = New System.Drawing.Size(20, 20)
        Me.PikSpc.Text = "<"
        '
        'SlpPos
        '
        Me.SlpPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SlpPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SlpPos.FormattingEnabled = True
        Me.SlpPos.Location = New System.Drawing.Point(122, 259)
        Me.SlpPos.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SlpPos.Name = "SlpPos"
        Me.SlpPos.Size = New System.Drawing.Size(151, 21)
        Me.SlpPos.Sorted = True
        '
        'SlpNeg
        '
        Me.SlpNeg.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SlpNeg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SlpNeg.FormattingEnabled = True
        Me.SlpNeg.Location = New System.Drawing.Point(122, 284)
        Me.SlpNeg.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SlpNeg.Name = "SlpNeg"
        Me.SlpNeg.Size = New System.Drawing.Size(151, 21)
        Me.SlpNeg.Sorted = True
        '
        'SclFac
        '
        Me.SclFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclFac.Location = New System.Drawing.Point(122, 310)
        Me.SclFac.Name = "SclFac"
        Me.SclFac.Size = New System.Drawing.Size(151, 20)
        Me.SclFac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MaxLen
        '
        Me.MaxLen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaxLen.Location = New System.Drawing.Point(122, 137)
        Me.MaxLen.Name = "MaxLen"
        Me.MaxLen.Size = New System.Drawing.Size(151, 20)
        Me.MaxLen.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TypEmb
        '
        Me.TypEmb.AutoSize = True
        Me.TypEmb.Location = New System.Drawing.Point(3, 188)
        Me.TypEmb.Name = "TypEmb"
        Me.TypEmb.Size = New System.Drawing.Size(113, 17)
        Me.TypEmb.Text = "Embankment Style"
        '
        'TypSlp
        '
        Me.TypSlp.AutoSize = True
        Me.TypSlp.Location = New System.Drawing.Point(3, 237)
        Me.TypSlp.Name = "TypSlp"
        Me.TypSlp.Size = New System.Drawing.Size(108, 17)
        Me.TypSlp.Text = "Slope Arrow Style"
        '
        'BegEnd
        '
        Me.BegEnd.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.BegEnd, 2)
        Me.BegEnd.Location = New System.Drawing.Point(122, 335)
        Me.BegEnd.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BegEnd.Name = "BegEnd"
        Me.BegEnd.Size = New System.Drawing.Size(156, 18)
        Me.BegEnd.Text = "Process Begin/End Points"
        '
        'GrpGeo
        '
        Me.GrpGeo.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.GrpGeo, 2)
        Me.GrpGeo.Location = New System.Drawing.Point(122, 358)
        Me.GrpGeo.Name = "GrpGeo"
        Me.GrpGeo.Size = New System.Drawing.Size(162, 18)
        Me.GrpGeo.Text = "Group Generated Geometry"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(277, 214)
        Me.Label3.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(15, 13)
        Me.Label3.Text = "%"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IntPer
        '
        Me.IntPer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IntPer.Location = New System.Drawing.Point(122, 211)
        Me.IntPer.Maximum = New Decimal(New Integer() {95, 0, 0, 0})
        Me.IntPer.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.IntPer.Name = "IntPer"
        Me.IntPer.Size = New System.Drawing.Size(151, 20)
        Me.IntPer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.IntPer.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'LblInt
        '
        Me.LblInt.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblInt.AutoSize = True
        Me.LblInt.Location = New System.Drawing.Point(43, 214)
        Me.LblInt.Margin = New System.Windows.Forms.Padding(0)
        Me.LblInt.Name = "LblInt"
        Me.LblInt.Size = New System.Drawing.Size(76, 13)
        Me.LblInt.Text = "Minor Percent:"
        Me.LblInt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DrwSlopeLines
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(318, 443)
        Me.Controls.Add(Me.FrmLyo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrwSlopeLines"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Draw Slope Lines"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ButtonLayout.ResumeLayout(False)
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButtonLayout As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents HelpShow As System.Windows.Forms.Button
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LblScl As System.Windows.Forms.Label
    Friend WithEvents LblNeg As System.Windows.Forms.Label
    Friend WithEvents LblPos As System.Windows.Forms.Label
    Friend WithEvents SecTyp As System.Windows.Forms.Label
    Friend WithEvents PriTyp As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BegSta As System.Windows.Forms.TextBox
    Friend WithEvents EndSta As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DrwLay As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LinSpc As System.Windows.Forms.TextBox
    Friend WithEvents PikLen As System.Windows.Forms.Button
    Friend WithEvents PriSel As System.Windows.Forms.Button
    Friend WithEvents SecSel As System.Windows.Forms.Button
    Friend WithEvents PikSpc As System.Windows.Forms.Button
    Friend WithEvents SlpPos As System.Windows.Forms.ComboBox
    Friend WithEvents SlpNeg As System.Windows.Forms.ComboBox
    Friend WithEvents SclFac As System.Windows.Forms.TextBox
    Friend WithEvents MaxLen As System.Windows.Forms.TextBox
    Friend WithEvents TypEmb As System.Windows.Forms.RadioButton
    Friend WithEvents TypSlp As System.Windows.Forms.RadioButton
    Public WithEvents BegEnd As System.Windows.Forms.CheckBox
    Friend WithEvents GrpGeo As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents IntPer As System.Windows.Forms.NumericUpDown
    Friend WithEvents LblInt As System.Windows.Forms.Label
End Class
