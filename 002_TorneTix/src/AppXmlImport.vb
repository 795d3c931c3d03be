' A dialog that collects LandXml import options: which kinds of object to bring in, the layer for
' each, and the source file. Load restores every choice from the registry under "MapWorks" and
' ObjKey, using built-in defaults when nothing is stored. It then fills the layer combo boxes with
' the active drawing's layers. FormClosing writes the same keys back, so each session reopens with
' the last choices. The two toggle handlers enable or disable dependent controls, and the
' constructor wires Accept's click to Accept_Click.
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp
Public Class AppXmlImport

    Public Sub New()
        InitializeComponent()
        AddHandler Accept.Click, AddressOf Accept_Click
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
        ' The Using block disposes the dialog. Only an OK result replaces FilNam, so cancelling
        ' keeps any path already entered.
        Using O As New OpenFileDialog
            With O
                .Filter = "LandXml Files (*.xml)|*.xml"
                .Title = "Specify Output File"
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    FilNam.Text = .FileName
                End If

            End With
        End Using

    End Sub

    ''' <summary>
    ''' Runs on every close path, including Cancel and Escape, so choices are saved even when
    ''' nothing is imported. Each key here must match the key and type read back in MainForm_Load.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("MapWorks", ObjKey, "AliTog", AliTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "AliLay", AliLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FeaTog", FeaTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FeaLay", FeaLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ParTog", ParTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ParLay", ParLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PipTog", PipTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PipLay", PipLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "StrLay", StrLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PntTog", PntTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PntLay", PntLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SurTog", SurTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "BndTog", BndTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "BndLay", BndLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "BrkTog", BrkTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "BrkLay", BrkLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ConTog", ConTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ConLay", ConLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DatTog", DatTog.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DatLay", DatLay.Text)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Works only because Load sets KeyPreview, which lets the form see keys before the focused
        ' control does.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    ''' <summary>
    ''' Stays True until MainForm_Load has finished populating the controls.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Names both the registry subkey for the saved settings and the help topic opened by ShoHlp.
    ''' </summary>
    Private ObjKey As String = "DwgXmlImp"
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        ' The last argument is the value used when no stored setting exists, so on first use every
        ' category is checked. Restoring a check state raises CheckedChanged when the value
        ' differs, which updates the dependent controls.
        AliTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "AliTog", True)
        AliLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "AliLay", "Alignments")

        FeaTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "FeaTog", True)
        FeaLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "FeaLay", "Features")

        ParTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ParTog", True)
        ParLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "ParLay", "Parcels")

        PipTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PipTog", True)
        PipLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "PipLay", "Pipes")

        StrLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "StrLay", "Structures")

        PntTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PntTog", True)
        PntLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "PntLay", "Points")

        SurTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "SurTog", True)

        BndTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "BndTog", True)
        BndLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "BndLay", "Boundaries")

        BrkTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "BrkTog", True)
        BrkLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "BrkLay", "Breaklines")

        ConTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ConTog", True)
        ConLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "ConLay", "Contours")

        DatTog.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DatTog", True)
        DatLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "DatLay", "DataPoints")

        ' The layer list is read inside a transaction on the active database, and the transaction
        ' is committed once the combo boxes are filled.
        Using T As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

            Dim I As List(Of String) = SupExtDatabase.LayerList(SupExtDatabase.ActDbs, False)

            ' Each combo box receives its own array built from the same list, so all of them offer
            ' identical layer names.
            AliLay.Items.AddRange(I.ToArray)
            BndLay.Items.AddRange(I.ToArray)
            BrkLay.Items.AddRange(I.ToArray)
            ConLay.Items.AddRange(I.ToArray)
            DatLay.Items.AddRange(I.ToArray)
            ParLay.Items.AddRange(I.ToArray)
            FeaLay.Items.AddRange(I.ToArray)
            PntLay.Items.AddRange(I.ToArray)

            T.Commit()
        End Using
        ' Only under a debugger, and only for a drawing that has a file name, the file box is
        ' prefilled with that name: Site.dwg becomes Site.xml.
        If Debugger.IsAttached AndAlso SupExtEditor.Titled(SupExtEditor.ActEdt) Then
            FilNam.Text = IO.Path.ChangeExtension(SupExtEditor.FullName(SupExtEditor.ActEdt), ".xml")
        End If

        ' Needed for the Escape handling in MainForm_KeyDown.
        KeyPreview = True
        IsInit = False
        Accept.Focus()
    End Sub

    ''' <summary>
    ''' One toggle governs both the pipe layer and the structure layer controls.
    ''' </summary>
    Private Sub NetTog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PipTog.CheckedChanged
        PipLbl.Enabled = PipTog.Checked
        PipLay.Enabled = PipTog.Checked
        StrLbl.Enabled = PipTog.Checked
        StrLay.Enabled = PipTog.Checked
    End Sub

    ''' <summary>
    ''' Opens the help topic keyed by ObjKey in the active editor.
    ''' </summary>
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Disabling the sub-options keeps their check states and layer names, and FormClosing still
    ''' saves them.
    ''' </summary>
    Private Sub SurTog_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SurTog.CheckedChanged
        BndTog.Enabled = SurTog.Checked
        BndLay.Enabled = SurTog.Checked
        BrkTog.Enabled = SurTog.Checked
        BrkLay.Enabled = SurTog.Checked
        ConTog.Enabled = SurTog.Checked
        ConLay.Enabled = SurTog.Checked
        DatTog.Enabled = SurTog.Checked
        DatLay.Enabled = SurTog.Checked
    End Sub

End Class
