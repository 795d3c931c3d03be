' Handles events for a form that edits traverse points in a grid. On load it restores display
' options, plot layer names and the scale text from the registry under the "MapWorks" section and
' ObjKey. It also fills the layer and linetype drop-downs from the active drawing and applies the
' saved column visibility. On closing it writes the same options back, so each setting's key must
' match between Load and FormClosing or that setting is lost. Menu items show or hide grid columns
' and rows whose ShtCod is "--", the row buttons hand off to the GenDataGrid helpers, and the
' calculate button runs CoordCalc.
Imports DotNetSupp.GenDataGrid
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports Autodesk.AutoCAD.DatabaseServices
Imports SupportMethods.SupportExtensions.SupExtDatabase
Imports SupportMethods.SupportExtensions.SupExtEditor
Imports AppSupport.AppGlobals.Preferences

Partial Public Class PntAddTraverse
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls are declared WithEvents so handlers can attach to them with Handles clauses, and
    ''' DisScl's text is one of the persisted settings.
    ''' </summary>
    Public WithEvents EndFrm As System.Windows.Forms.GroupBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents EndFor As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents CmpFrm As System.Windows.Forms.GroupBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents CmpFor As System.Windows.Forms.TextBox
    Public WithEvents CmpNum As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents EndNum As System.Windows.Forms.TextBox
    Public WithEvents StaFrm As System.Windows.Forms.GroupBox
    Public WithEvents ActPrc As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents DisScl As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The grid is disabled while CoordCalc runs with argument 0 and enabled and focused again once
    ''' the balance columns are reset.
    ''' </summary>
    Private Sub CalCrd_Click(sender As Object, e As EventArgs) Handles CalCrd.Click
        WrkGrd.Enabled = False
        CoordCalc(0)
        ' Every row, the last included, has its three balance cells emptied after the calculation,
        ' and the columns are then hidden, so no balance values remain from this or an earlier
        ' run.
        For intRow = 0 To WrkGrd.Rows.Count - 1
            WrkGrd.Item("BalNor", intRow).Value = ""
            WrkGrd.Item("BalEas", intRow).Value = ""
            WrkGrd.Item("BalElv", intRow).Value = ""
        Next
        WrkGrd.Columns("BalNor").Visible = False
        WrkGrd.Columns("BalEas").Visible = False
        WrkGrd.Columns("BalElv").Visible = False
        WrkGrd.Enabled = True
        WrkGrd.Focus()
    End Sub
    ''' <summary>
    ''' Each option is written under the same key Load reads, except that ShoCom's state is stored
    ''' under "ImpCom", which Load also uses for ShoCom.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("MapWorks", ObjKey, "ColBsp", ColBsp.Checked)
        RegPutValue("MapWorks", ObjKey, "ColVer", ColVer.Checked)
        RegPutValue("MapWorks", ObjKey, "ColIns", ColIns.Checked)
        RegPutValue("MapWorks", ObjKey, "ColRod", ColRod.Checked)
        RegPutValue("MapWorks", ObjKey, "ColNor", ColNor.Checked)
        RegPutValue("MapWorks", ObjKey, "ColEas", ColEas.Checked)
        RegPutValue("MapWorks", ObjKey, "ColElv", ColElv.Checked)
        RegPutValue("MapWorks", ObjKey, "ColDes", ColDes.Checked)
        RegPutValue("MapWorks", ObjKey, "PrcEnt", PrcEnt.Checked)
        RegPutValue("MapWorks", ObjKey, "AutRow", AutRow.Checked)
        RegPutValue("MapWorks", ObjKey, "ImpCom", ShoCom.Checked)
        RegPutValue("MapWorks", ObjKey, "PltTrp", PltTrp.Checked)
        RegPutValue("MapWorks", ObjKey, "PltTp1", PltTp1.Text)
        RegPutValue("MapWorks", ObjKey, "PltTrl", PltTrl.Checked)
        RegPutValue("MapWorks", ObjKey, "PltTl1", PltTl1.Text)
        RegPutValue("MapWorks", ObjKey, "PltSsp", PltSsp.Checked)
        RegPutValue("MapWorks", ObjKey, "PltSp1", PltSp1.Text)
        RegPutValue("MapWorks", ObjKey, "PltSsl", PltSsl.Checked)
        RegPutValue("MapWorks", ObjKey, "PltSl1", PltSl1.Text)
        RegPutValue("MapWorks", ObjKey, "DisScl", DisScl.Text)
    End Sub
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape reaches this handler while a grid cell or other control has focus only because
        ' Load sets KeyPreview to True.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        Me.Text = FrmCap
        ' Read the global variables from the registry
        ColBsp.Checked = RegGetValue("MapWorks", ObjKey, "ColBsp", True)
        ColVer.Checked = RegGetValue("MapWorks", ObjKey, "ColVer", True)
        ColIns.Checked = RegGetValue("MapWorks", ObjKey, "ColIns", True)
        ColRod.Checked = RegGetValue("MapWorks", ObjKey, "ColRod", True)
        ColNor.Checked = RegGetValue("MapWorks", ObjKey, "ColNor", True)
        ColEas.Checked = RegGetValue("MapWorks", ObjKey, "ColEas", True)
        ColElv.Checked = RegGetValue("MapWorks", ObjKey, "ColElv", True)
        ColDes.Checked = RegGetValue("MapWorks", ObjKey, "ColDes", True)
        PrcEnt.Checked = RegGetValue("MapWorks", ObjKey, "PrcEnt", False)
        AutRow.Checked = RegGetValue("MapWorks", ObjKey, "AutRow", False)
        ShoCom.Checked = RegGetValue("MapWorks", ObjKey, "ImpCom", False)
        PltTrp.Checked = RegGetValue("MapWorks", ObjKey, "PltTrp", True)
        PltTp1.Text = RegGetValue("MapWorks", ObjKey, "PltTp1", "Traverse")
        PltTrl.Checked = RegGetValue("MapWorks", ObjKey, "PltTrl", True)
        PltTl1.Text = RegGetValue("MapWorks", ObjKey, "PltTl1", "Traverse")
        PltSsp.Checked = RegGetValue("MapWorks", ObjKey, "PltSsp", True)
        PltSp1.Text = RegGetValue("MapWorks", ObjKey, "PltSp1", "Traverse")
        PltSsl.Checked = RegGetValue("MapWorks", ObjKey, "PltSsl", False)
        PltSl1.Text = RegGetValue("MapWorks", ObjKey, "PltSl1", "Traverse")
        DisScl.Text = RegGetValue("MapWorks", ObjKey, "DisScl", "1.00")
        ' Read the layer and linetype tables
        Using dbsTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim btrBlkTblRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim astrButLay() As String = LayerList(ActDbs, False).ToArray
            Dim astrButLtp() As String = LtypeList(ActDbs, False).ToArray
            PltTp1.Items.AddRange(astrButLay)
            PltTl1.Items.AddRange(astrButLay)
            PltTl2.Items.AddRange(astrButLtp)
            PltTl2.Text = "Continuous"
            PltSp1.Items.AddRange(astrButLay)
            PltSl1.Items.AddRange(astrButLay)
            PltSl2.Items.AddRange(astrButLtp)
            PltSl2.Text = "Continuous"
            dbsTrans.Commit()
        End Using
        Dim intCol As Integer
        ' Sorting is turned off on every column, so clicking a header cannot reorder the rows, and
        ' order changes only through the row buttons.
        For intCol = 0 To WrkGrd.Columns.Count - 1
            WrkGrd.Columns(intCol).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ' Called once with Nothing so the restored checkbox states take effect on the columns
        ' before the form is used.
        MenuReact(Nothing, Nothing)
        ' Enable the real-time keystroke event issuance for the local form
        ' just like autocads command bar - esc close form
        Me.KeyPreview = True
    End Sub

    ''' <summary>
    ''' All eight columns are recalculated from the current Checked states on any of these clicks,
    ''' so the handler does not depend on which item was clicked.
    ''' </summary>
    Private Sub MenuReact(sender As Object, e As EventArgs) Handles ColBsp.Click, ColVer.Click, ColIns.Click, ColRod.Click, ColDes.Click, ColNor.Click, ColEas.Click, ColElv.Click
        WrkGrd.Columns("BakPnt").Visible = ColBsp.Checked
        WrkGrd.Columns("VerAng").Visible = ColVer.Checked
        WrkGrd.Columns("InsHgt").Visible = ColIns.Checked
        WrkGrd.Columns("RodHgt").Visible = ColRod.Checked
        WrkGrd.Columns("RawNor").Visible = ColNor.Checked
        WrkGrd.Columns("RawEas").Visible = ColEas.Checked
        WrkGrd.Columns("RawElv").Visible = ColElv.Checked
        WrkGrd.Columns("PntDes").Visible = ColDes.Checked
    End Sub
    ''' <summary>
    ''' The five row buttons pass the grid to the matching GenDataGrid helper, with no extra logic
    ''' here.
    ''' </summary>
    Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click
        DotNetSupp.GenDataGrid.RowAdd(WrkGrd)
    End Sub
    Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click
        DotNetSupp.GenDataGrid.RowDelete(WrkGrd)
    End Sub
    Private Sub RowIns_Click(sender As Object, e As EventArgs) Handles RowIns.Click
        DotNetSupp.GenDataGrid.RowInsert(WrkGrd)
    End Sub
    Private Sub RowMdn_Click(sender As Object, e As EventArgs) Handles RowMdn.Click
        DotNetSupp.GenDataGrid.MoveRowsDown(WrkGrd)
    End Sub
    Private Sub RowMup_Click(sender As Object, e As EventArgs) Handles RowMup.Click
        DotNetSupp.GenDataGrid.MoveRowsUp(WrkGrd)
    End Sub
    Private Sub ShoCom_Click(sender As Object, e As EventArgs) Handles ShoCom.Click
        ' The loop stops one row short of the end, so with 5 rows only rows 0 to 3 are checked.
        ' Those with ShtCod "--" become visible when ShoCom is checked and hidden when it is not.
        ' Layout is suspended around the loop and resumed afterwards.
        WrkGrd.SuspendLayout()
        ProgressInit(ActEdt, "Evaluating:", WrkGrd.Rows.Count - 2)
        For intRow = 0 To WrkGrd.Rows.Count - 2
            If WrkGrd.Item("ShtCod", intRow).Value = "--" Then
                WrkGrd.Rows(intRow).Visible = ShoCom.Checked
            End If
            ProgressBump(ActEdt)
        Next
        ProgressStop(ActEdt)
        WrkGrd.ResumeLayout()
    End Sub
End Class
