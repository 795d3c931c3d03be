<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppProject
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppProject))
        Me.CrdTbr = New System.Windows.Forms.ToolStrip
        Me.TreRef = New System.Windows.Forms.ToolStripButton
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator
        Me.TbrHlp = New System.Windows.Forms.ToolStripButton
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.PrjTre = New System.Windows.Forms.TreeView
        Me.PntMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PntLst = New System.Windows.Forms.ToolStripMenuItem
        Me.PntZom = New System.Windows.Forms.ToolStripMenuItem
        Me.StaStr = New System.Windows.Forms.StatusStrip
        Me.StaLbl = New System.Windows.Forms.ToolStripStatusLabel
        Me.SurMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SurLst = New System.Windows.Forms.ToolStripMenuItem
        Me.SurZom = New System.Windows.Forms.ToolStripMenuItem
        Me.SurOne = New System.Windows.Forms.ToolStripSeparator
        Me.SurClr = New System.Windows.Forms.ToolStripMenuItem
        Me.SurCon = New System.Windows.Forms.ToolStripMenuItem
        Me.SurTri = New System.Windows.Forms.ToolStripMenuItem
        Me.CrdTbr.SuspendLayout()
        Me.PntMnu.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.SurMnu.SuspendLayout()
        Me.SuspendLayout()
        '
        'CrdTbr
        '
        Me.CrdTbr.BackColor = System.Drawing.Color.Transparent
        Me.CrdTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CrdTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TreRef, Me.SepOne, Me.TbrHlp})
        Me.CrdTbr.Location = New System.Drawing.Point(0, 0)
        Me.CrdTbr.Name = "CrdTbr"
        Me.CrdTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.CrdTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CrdTbr.Size = New System.Drawing.Size(210, 25)
        Me.CrdTbr.Tag = "HELP"
        '
        'TreRef
        '
        Me.TreRef.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TreRef.Image = Global.TorneTix.My.Resources.Resources.REFRESH_DK
        Me.TreRef.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TreRef.Name = "TreRef"
        Me.TreRef.Size = New System.Drawing.Size(23, 22)
        Me.TreRef.Tag = "REFRESH"
        Me.TreRef.Text = "Refresh Tree"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'TbrHlp
        '
        Me.TbrHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TbrHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.TbrHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrHlp.Name = "TbrHlp"
        Me.TbrHlp.Size = New System.Drawing.Size(23, 22)
        Me.TbrHlp.Text = "Show Help"
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgLst.Images.SetKeyName(0, "Alignment")
        Me.ImgLst.Images.SetKeyName(1, "Alignments")
        Me.ImgLst.Images.SetKeyName(2, "Drawing")
        Me.ImgLst.Images.SetKeyName(3, "Pipe.png")
        Me.ImgLst.Images.SetKeyName(4, "Pipes.png")
        Me.ImgLst.Images.SetKeyName(5, "Point")
        Me.ImgLst.Images.SetKeyName(6, "Points")
        Me.ImgLst.Images.SetKeyName(7, "Surfaces")
        Me.ImgLst.Images.SetKeyName(8, "SurfGrid")
        Me.ImgLst.Images.SetKeyName(9, "SurfTin")
        '
        'PrjTre
        '
        Me.PrjTre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrjTre.ImageIndex = 0
        Me.PrjTre.ImageList = Me.ImgLst
        Me.PrjTre.Location = New System.Drawing.Point(0, 25)
        Me.PrjTre.Margin = New System.Windows.Forms.Padding(6)
        Me.PrjTre.Name = "PrjTre"
        Me.PrjTre.SelectedImageIndex = 0
        Me.PrjTre.Size = New System.Drawing.Size(210, 506)
        '
        'PntMnu
        '
        Me.PntMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PntLst, Me.PntZom})
        Me.PntMnu.Name = "ConMnu"
        Me.PntMnu.Size = New System.Drawing.Size(122, 48)
        '
        'PntLst
        '
        Me.PntLst.Name = "PntLst"
        Me.PntLst.Size = New System.Drawing.Size(121, 22)
        Me.PntLst.Text = "List Info"
        '
        'PntZom
        '
        Me.PntZom.Name = "PntZom"
        Me.PntZom.Size = New System.Drawing.Size(121, 22)
        Me.PntZom.Text = "Zoom To"
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLbl})
        Me.StaStr.Location = New System.Drawing.Point(0, 531)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(210, 22)
        Me.StaStr.Text = "StatusStrip1"
        '
        'StaLbl
        '
        Me.StaLbl.Name = "StaLbl"
        Me.StaLbl.Size = New System.Drawing.Size(16, 17)
        Me.StaLbl.Text = "..."
        '
        'SurMnu
        '
        Me.SurMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SurLst, Me.SurZom, Me.SurOne, Me.SurClr, Me.SurCon, Me.SurTri})
        Me.SurMnu.Name = "ConMnu"
        Me.SurMnu.Size = New System.Drawing.Size(168, 120)
        '
        'SurLst
        '
        Me.SurLst.Name = "SurLst"
        Me.SurLst.Size = New System.Drawing.Size(167, 22)
        Me.SurLst.Text = "List Info"
        '
        'SurZom
        '
        Me.SurZom.Name = "SurZom"
        Me.SurZom.Size = New System.Drawing.Size(167, 22)
        Me.SurZom.Text = "Zoom To"
        '
        'SurOne
        '
        Me.SurOne.Name = "SurOne"
        Me.SurOne.Size = New System.Drawing.Size(164, 6)
        '
        'SurClr
        '
        Me.SurClr.Name = "SurClr"
        Me.SurClr.Size = New System.Drawing.Size(167, 22)
        Me.SurClr.Text = "Clear All Graphics"
        '
        'SurCon
        '
        Me.SurCon.Name = "SurCon"
        Me.SurCon.Size = New System.Drawing.Size(167, 22)
        Me.SurCon.Text = "Add Contours"
        '
        'SurTri
        '
        Me.SurTri.Name = "SurTri"
        Me.SurTri.Size = New System.Drawing.Size(167, 22)
        Me.SurTri.Text = "Add Triangles"
        '
        'AppProject
        '
        Me.Controls.Add(Me.PrjTre)
        Me.Controls.Add(Me.StaStr)
        Me.Controls.Add(Me.CrdTbr)
        Me.Name = "AppProject"
        Me.Size = New System.Drawing.Size(210, 553)
        Me.CrdTbr.ResumeLayout(False)
        Me.CrdTbr.PerformLayout()
        Me.PntMnu.ResumeLayout(False)
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.SurMnu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CrdTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents TreRef As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents PrjTre As System.Windows.Forms.TreeView
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents PntMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents StaLbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PntZom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PntLst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SurMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SurLst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SurZom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SurOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SurClr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SurCon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SurTri As System.Windows.Forms.ToolStripMenuItem

End Class
