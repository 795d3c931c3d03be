' These are the event handlers for a form that builds legal-description text from parcel boundary
' polylines in an AutoCAD drawing. The form switches between a rich-text description editor and a
' configuration panel. On load it restores UI settings from the registry, reads the template
' variables in VarDic, and builds number-format masks. Inside a transaction it also fills the
' alignment and parcel lists. Choosing a single parcel sets BndPln and calls ProcessPair, while
' multi-select mode with ParPrc builds one HTML document covering every selected parcel. The
' IsInit flag silences the parcel-selection handler during load and during bulk selection changes,
' and closing the form saves settings and disposes the held polylines.
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp
Imports TorneTix.AppSupport
Imports TorneTix.SupExtDatabase
Imports TorneTix.SupExtEditor

Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

    Public WithEvents KeyWds As System.Windows.Forms.ComboBox
    Public WithEvents KeyIns As System.Windows.Forms.Button
    Public WithEvents KeyLbl As System.Windows.Forms.Label
    Public WithEvents SetImp As System.Windows.Forms.Button
    Public WithEvents SetExp As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents SetSav As System.Windows.Forms.Button
    Public WithEvents AliLbl As System.Windows.Forms.Label
    Public WithEvents TolLbl As System.Windows.Forms.Label
    Public WithEvents PlnLbl As System.Windows.Forms.Label
    Public WithEvents GeoLbl As System.Windows.Forms.Label
    Public WithEvents ParLbl As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents SetRes As System.Windows.Forms.Button
    Public WithEvents SetUnd As System.Windows.Forms.Button

    ''' <summary>
    ''' Toggles between the description panel (RtfPan) and the configuration panel (SetLyo),
    ''' disabling the left layout while configuration is shown. The tooltip names the view the next
    ''' click opens. RtfBox is cleared in both branches, so generated text is lost on every switch.
    ''' </summary>
    Private Sub ActMod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActMod.Click
        If RtfPan.Visible Then
            RtfPan.Visible = False
            SetLyo.Visible = True
            LftLyo.Enabled = False
            SetLyo.Dock = DockStyle.Fill
            PrpGrd.Refresh()
            GenSystem.DoEvents()
            TooTip.SetToolTip(ActMod, "Description Editor")

        Else
            SetLyo.Visible = False
            RtfPan.Visible = True
            LftLyo.Enabled = True
            RtfPan.Dock = DockStyle.Fill
            TooTip.SetToolTip(ActMod, "Configuration Editor")

        End If
        RtfBox.Clear()

    End Sub

    ''' <summary>
    ''' The Edit menu items forward to the toolbar handlers with Nothing for sender and e, so those
    ''' handlers must not depend on either argument.
    ''' </summary>
    Private Sub EdtPst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtPst.Click
        Call TbrPst_Click(Nothing, Nothing)

    End Sub

    Private Sub EdtSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtSel.Click
        Call TbrSel_Click(Nothing, Nothing)


    End Sub

    Private Sub EdtCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtCpy.Click
        Call TbrCpy_Click(Nothing, Nothing)

    End Sub

    Private Sub EdtCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtCut.Click
        Call TbrCut_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Saves the splitter width, tolerance, font and multi-select flag under MapWorks/ObjKey, where
    ''' MainForm_Load reads them back, then disposes whichever polylines are still held.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call GenRegistry.RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
        Call GenRegistry.RegPutValue("MapWorks", ObjKey, "TolVal", TolVal.Value)
        Call GenRegistry.RegPutValue("MapWorks", ObjKey, "FntNam", FntNam.Text)
        Call GenRegistry.RegPutValue("MapWorks", ObjKey, "FntSiz", FntSiz.Text)
        Call GenRegistry.RegPutValue("MapWorks", ObjKey, "ParMul", ParMul.Checked)
        If RefPln IsNot Nothing Then RefPln.Dispose()
        If BndPln IsNot Nothing Then BndPln.Dispose()

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape reaches this handler from child controls only because Load sets KeyPreview to
        ' True.
        If e.KeyCode = Keys.Escape Then Call Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then Call GenForms.SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        For Each ActFam As FontFamily In FontFamily.Families
            FntNam.Items.Add(ActFam.Name)

        Next

        ' Each registry read supplies a default for when nothing is stored. The splitter default
        ' is the current panel width, so a first run keeps the designer layout.
        SplCon.SplitterDistance = GenRegistry.RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)

        ParMul.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ParMul", False)
        TolVal.Value = GenRegistry.RegGetValue("MapWorks", ObjKey, "TolVal", 0.0)
        FntNam.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "FntNam", "Times New Roman"))
        FntSiz.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "FntSiz", "11.0"))

        ' The font is applied only when both name and size are non-empty. The same font goes to
        ' the configuration text box, so both editors match.
        If FntNam.Text.Length > 0 AndAlso FntSiz.Text.Length > 0 Then
            RtfBox.Font = New Font(FntNam.Text, GenStrings.ToSingle(FntSiz.Text), FontStyle.Regular)
            SetRtb.Font = RtfBox.Font
        End If

        ' The VarDic lookups below come straight after these calls, so these calls run first.
        Call VariablesGet()
        Call PrpFieldsSet()

        Dim UseCom As Boolean = VarDic.Item("UseCom")
        Dim PrcDis As Integer = VarDic.Item("PrcDis")
        Dim PrcCrd As Integer = VarDic.Item("PrcCrd")
        Dim PrcAr1 As Integer = VarDic.Item("PrcAr1")
        Dim PrcAr2 As Integer = VarDic.Item("PrcAr2")

        ' Each mask is an integer part plus as many zero decimals as the precision value. For
        ' example, UseCom True with PrcDis 3 gives "#,##0.000", which formats 1234.5 as
        ' "1,234.500". UseCom False with 2 gives "0.00".
        DisMsk = IIf(UseCom, "#,##0.", "0.") & StrDup(PrcDis, "0")
        CrdMsk = IIf(UseCom, "#,##0.", "0.") & StrDup(PrcCrd, "0")
        Ar1Msk = IIf(UseCom, "#,##0.", "0.") & StrDup(PrcAr1, "0")
        Ar2Msk = IIf(UseCom, "#,##0.", "0.") & StrDup(PrcAr2, "0")

        ' The transaction is disposed without Commit, so it is only used for reading drawing
        ' objects while the lists are filled.
        Using DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            If AliLst.Visible Then
                Dim AliCol As List(Of String) = Alignments.GetList
                ' With no alignments, the alignment and tolerance controls are disabled; otherwise
                ' the first alignment is preselected.
                If AliCol.Count > 0 Then
                    AliLst.Items.AddRange(AliCol.ToArray) : AliLst.SelectedIndex = 0

                Else
                    AliLbl.Enabled = False
                    AliLst.Enabled = False
                    TolLbl.Enabled = False
                    TolVal.Enabled = False

                End If

            End If

            If ParLst.Visible Then
                Dim ParCol As List(Of String) = Parcels.List
                If ParCol.Count > 0 Then ParLst.Items.AddRange(ParCol.ToArray)

            End If

            ' Checks the five segment templates and calls CollectDesc only when one contains
            ' [PNTDESC], compared in upper case. This skips point-description collection when no
            ' template uses it.
            Dim HasRef As Boolean = False
            For Each FldKey As String In New List(Of String) _
                    (New String() {"LinSeg", "CrvTan", "CrvCom", "CrvRev", "CrvNon"})

                If CStr(VarDic.Item(FldKey)).ToUpper.Contains("[PNTDESC]") Then HasRef = True

            Next

            If HasRef Then Call CollectDesc()

        End Using ' Trn

        PrpGrd.SelectedObject = LegSet
        TplTyp.SelectedIndex = 0
        Call ClosureFill(Nothing)

        SetLyo.Visible = False
        RtfPan.Dock = DockStyle.Fill
        RtfPan.Visible = True
        RtfBox.Focus()

        ' IsInit is cleared last, so selection events raised while the lists were filled were
        ' ignored.
        Me.KeyPreview = True
        IsInit = False

    End Sub

    ''' <summary>
    ''' Acts only after load, in single-selection mode, with a non-empty selection. It swaps in the
    ''' chosen parcel's boundary, clears RefPln and keeps the parcel name and description for
    ''' ProcessPair.
    ''' </summary>
    Private Sub ParLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParLst.SelectedIndexChanged
        If Not IsInit Then
            If ParLst.SelectionMode = SelectionMode.One Then
                If GenStrings.IsValid(ParLst.Text) Then
                    Using ActDbs.TransactionManager.StartTransaction
                        Dim ParDat As Parcels.ParcelInfo = Parcels.GetData(ParLst.Text, False)

                        RefPln = Nothing : BndPln = ParDat.PlnObj
                        ParNam = ParDat.ParNam : ParDes = ParDat.DesVal
                        Call ProcessPair()

                    End Using ' Trn

                End If
            End If
        End If


    End Sub

    Private Sub ParMul_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParMul.CheckedChanged
        ' IsInit stays True while the selection is reset and every item is set, so the
        ' single-parcel handler ignores these changes. In multi mode every item ends up selected;
        ' in single mode every item is deselected.
        IsInit = True
        ParLst.TopIndex = 0 : ParLst.SelectedIndex = -1
        If ParMul.Checked Then ParLst.SelectionMode = SelectionMode.MultiExtended Else ParLst.SelectionMode = SelectionMode.One
        For ActIdx As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(ActIdx, ParMul.Checked)

        Next
        ' Batch processing is enabled only in multi mode. The closure state and any existing text
        ' are reset.
        ParPrc.Enabled = ParMul.Checked : PrcClo = False : Call ClosureFill(Nothing)
        RtfBox.Clear() : IsInit = False

    End Sub

    ''' <summary>
    ''' Builds one combined description from every selected parcel. Each parcel gets a heading, such
    ''' as "Site: A,  Parcel: 5" or just "Parcel: 5" when the site name is empty. The heading is
    ''' followed by the begin template with area, the segment text, and the end template with area.
    ''' </summary>
    Private Sub ParPrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParPrc.Click
        ParNam = "" : RefPln = Nothing

        Dim TxtCon As String = ""

        Call ClosureFill(Nothing) : PrcClo = False

        Using ActDbs.TransactionManager.StartTransaction
            ' The progress total is the full item count and the bar is bumped for unselected items
            ' too, so it reaches the end.
            Call ProgressInit(ActEdt, "Processing:", ParLst.Items.Count)

            For VldIdx As Integer = 0 To ParLst.Items.Count - 1
                If ParLst.GetSelected(VldIdx) Then
                    Dim ParDat As Parcels.ParcelInfo = Parcels.GetData(CStr(ParLst.Items(VldIdx)), False)
                    BndPln = ParDat.PlnObj

                    If ParDat.SitNam.Length > 0 Then
                        TxtCon &= "Site: " & ParDat.SitNam & ",  Parcel: " & ParDat.ParNam & vbCrLf & vbCrLf

                    Else
                        TxtCon &= "Parcel: " & ParDat.ParNam & vbCrLf & vbCrLf

                    End If

                    ' BegTpl and EndTpl are refreshed from BndBeg and BndEnd for each parcel, so
                    ' the previous parcel's area substitution never carries over.
                    VarDic.Item("BegTpl") = VarDic.Item("BndBeg") : VarDic.Item("EndTpl") = VarDic.Item("BndEnd")
                    VarDic.Item("BegTpl") = AreaParse(BndPln.Area, VarDic.Item("BegTpl"))
                    Dim SegStr As String = Poly2String(BndPln, True)
                    SegStr &= " " & AreaParse(BndPln.Area, VarDic.Item("EndTpl"))

                    TxtCon &= SegStr & vbCrLf & vbCrLf

                End If
                Call ProgressBump(ActEdt)

            Next

            Call ProgressStop(ActEdt)

        End Using

        ' Wraps the parcel texts between the header and footer in HTML and loads the result into
        ' the editor under a wait cursor. TbrRev is then disabled.
        PrcClo = True
        Dim ConTxt As String = ""
        ConTxt &= "<html><body>"
        ConTxt &= "<p>" & HeaderFooter(VarDic.Item("Header")) & "</p>"
        ConTxt &= "<p>" & TxtCon & "</p>"
        ConTxt &= "<p>" & HeaderFooter(VarDic.Item("Footer")) & "</p>"
        ConTxt &= "</body></html>"
        Me.Cursor = Cursors.WaitCursor : GenSystem.DoEvents() : SetEditorContent(ConTxt) : Me.Cursor = Cursors.Default
        GenSystem.DoEvents() : TbrRev.Enabled = False : GenSystem.DoEvents()

    End Sub

    Private Sub RtfBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RtfBox.KeyDown
        ' Ctrl+A selects all text; the key name is compared as an upper-case string.
        If e.Control And e.KeyCode.ToString.ToUpper = "A" Then RtfBox.SelectAll()


    End Sub

End Class
