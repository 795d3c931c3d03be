<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FigSubdivide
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
        Me.Cancel = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Accept = New System.Windows.Forms.Button
        Me.BndFrm = New System.Windows.Forms.GroupBox
        Me.BndPln = New System.Windows.Forms.RadioButton
        Me.BndPik = New System.Windows.Forms.RadioButton
        Me.SelObj = New System.Windows.Forms.Button
        Me.SelInf = New System.Windows.Forms.Label
        Me.PrmFrm = New System.Windows.Forms.GroupBox
        Me.NumRow = New System.Windows.Forms.TextBox
        Me.NumCol = New System.Windows.Forms.TextBox
        Me.GenLin = New System.Windows.Forms.RadioButton
        Me.GenPln = New System.Windows.Forms.RadioButton
        Me.NorOri = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.BndLyo = New System.Windows.Forms.TableLayoutPanel
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.BndFrm.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.BndLyo.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.AutoSize = True
        Me.Cancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(63, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(54, 22)
        Me.Cancel.Text = "Cancel"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(102, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 13)
        Me.Label2.Text = "Cols:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(54, 22)
        Me.Accept.Text = "OK"
        '
        'BndFrm
        '
        Me.BndFrm.AutoSize = False
        Me.BndFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BndFrm.Controls.Add(Me.BndLyo)
        Me.BndFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BndFrm.Location = New System.Drawing.Point(3, 3)
        Me.BndFrm.Name = "BndFrm"
        Me.BndFrm.Size = New System.Drawing.Size(198, 94)
        Me.BndFrm.Text = "Boundaries"
        '
        'BndPln
        '
        Me.BndPln.AutoSize = True
        Me.BndPln.Checked = True
        Me.BndLyo.SetColumnSpan(Me.BndPln, 3)
        Me.BndPln.Location = New System.Drawing.Point(3, 3)
        Me.BndPln.Name = "BndPln"
        Me.BndPln.Size = New System.Drawing.Size(111, 18)
        Me.BndPln.Text = "Existing Polylines"
        '
        'BndPik
        '
        Me.BndPik.AutoSize = True
        Me.BndLyo.SetColumnSpan(Me.BndPik, 3)
        Me.BndPik.Location = New System.Drawing.Point(3, 54)
        Me.BndPik.Name = "BndPik"
        Me.BndPik.Size = New System.Drawing.Size(84, 18)
        Me.BndPik.Text = "Pick Points"
        '
        'SelObj
        '
        Me.SelObj.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelObj.Location = New System.Drawing.Point(19, 27)
        Me.SelObj.Name = "SelObj"
        Me.SelObj.Size = New System.Drawing.Size(61, 21)
        Me.SelObj.Text = "< Select"
        '
        'SelInf
        '
        Me.SelInf.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SelInf.AutoSize = True
        Me.SelInf.Location = New System.Drawing.Point(86, 31)
        Me.SelInf.Name = "SelInf"
        Me.SelInf.Size = New System.Drawing.Size(103, 13)
        Me.SelInf.Text = "(0) Objects Selected"
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = False
        Me.PrmFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 103)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(198, 117)
        Me.PrmFrm.Text = "Parameters"
        '
        'NumRow
        '
        Me.NumRow.AcceptsReturn = True
        Me.NumRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumRow.BackColor = System.Drawing.SystemColors.Window
        Me.NumRow.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumRow.Location = New System.Drawing.Point(46, 3)
        Me.NumRow.MaxLength = 0
        Me.NumRow.Name = "NumRow"
        Me.NumRow.Size = New System.Drawing.Size(50, 20)
        Me.NumRow.Text = "4"
        '
        'NumCol
        '
        Me.NumCol.AcceptsReturn = True
        Me.NumCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumCol.BackColor = System.Drawing.SystemColors.Window
        Me.NumCol.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumCol.Location = New System.Drawing.Point(138, 3)
        Me.NumCol.MaxLength = 0
        Me.NumCol.Name = "NumCol"
        Me.NumCol.Size = New System.Drawing.Size(51, 20)
        Me.NumCol.Text = "4"
        '
        'GenLin
        '
        Me.GenLin.AutoSize = True
        Me.GenLin.Checked = True
        Me.PrmLyo.SetColumnSpan(Me.GenLin, 4)
        Me.GenLin.Location = New System.Drawing.Point(3, 29)
        Me.GenLin.Name = "GenLin"
        Me.GenLin.Size = New System.Drawing.Size(144, 18)
        Me.GenLin.Text = "Generate Dividing Lines"
        '
        'GenPln
        '
        Me.GenPln.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.GenPln, 4)
        Me.GenPln.Location = New System.Drawing.Point(3, 53)
        Me.GenPln.Name = "GenPln"
        Me.GenPln.Size = New System.Drawing.Size(140, 18)
        Me.GenPln.Text = "Generate SubPolygons"
        '
        'NorOri
        '
        Me.NorOri.AutoSize = True
        Me.NorOri.Checked = True
        Me.NorOri.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PrmLyo.SetColumnSpan(Me.NorOri, 4)
        Me.NorOri.Location = New System.Drawing.Point(3, 77)
        Me.NorOri.Name = "NorOri"
        Me.NorOri.Size = New System.Drawing.Size(127, 18)
        Me.NorOri.Text = "North Orient Results"
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.Text = "Rows:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ShoHlp.Location = New System.Drawing.Point(123, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(57, 22)
        Me.ShoHlp.Text = "Help ..."
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.AutoSize = False
        Me.BtnLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(10, 228)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(183, 28)
        '
        'BndLyo
        '
        Me.BndLyo.AutoSize = True
        Me.BndLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BndLyo.ColumnCount = 3
        Me.BndLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.BndLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BndLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.BndLyo.Controls.Add(Me.BndPik, 0, 2)
        Me.BndLyo.Controls.Add(Me.BndPln, 0, 0)
        Me.BndLyo.Controls.Add(Me.SelInf, 2, 1)
        Me.BndLyo.Controls.Add(Me.SelObj, 1, 1)
        Me.BndLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BndLyo.Location = New System.Drawing.Point(3, 16)
        Me.BndLyo.Name = "BndLyo"
        Me.BndLyo.RowCount = 3
        Me.BndLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.BndLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.BndLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.BndLyo.Size = New System.Drawing.Size(192, 75)
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 4
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.Controls.Add(Me.NorOri, 0, 3)
        Me.PrmLyo.Controls.Add(Me.GenPln, 0, 2)
        Me.PrmLyo.Controls.Add(Me.GenLin, 0, 1)
        Me.PrmLyo.Controls.Add(Me.NumCol, 3, 0)
        Me.PrmLyo.Controls.Add(Me.NumRow, 1, 0)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.Label2, 2, 0)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 4
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.Size = New System.Drawing.Size(192, 98)
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.BndFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.Size = New System.Drawing.Size(204, 262)
        '
        'FigSubdivide
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(204, 262)
        Me.Controls.Add(Me.FrmLyo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FigSubdivide"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "4-Point Figure Divide"
        Me.BndFrm.ResumeLayout(False)
        Me.BndFrm.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.BndLyo.ResumeLayout(False)
        Me.BndLyo.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents BndFrm As System.Windows.Forms.GroupBox
    Public WithEvents SelObj As System.Windows.Forms.Button
    Public WithEvents SelInf As System.Windows.Forms.Label
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Public WithEvents NumRow As System.Windows.Forms.TextBox
    Public WithEvents NumCol As System.Windows.Forms.TextBox
    Public WithEvents GenLin As System.Windows.Forms.RadioButton
    Public WithEvents GenPln As System.Windows.Forms.RadioButton
    Public WithEvents NorOri As System.Windows.Forms.CheckBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents BndPln As System.Windows.Forms.RadioButton
    Public WithEvents BndPik As System.Windows.Forms.RadioButton
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BndLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
End Class
