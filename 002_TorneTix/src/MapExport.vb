' A dialog that lets the user pick drawing objects and export them either to an ESRI shapefile or
' to another map format through MapFile. Load restores the output choice from the registry and
' seeds the shapefile folder and base name from the drawing. ObjSel hides the form for an
' on-screen selection, keeps the chosen ids in OidLst and enables Accept. Accept builds the output
' path, opens each selected id as an Entity inside one transaction, hands the list to
' MapFile.Export and closes the form. FormClosing writes the output choice back under ObjKey.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp

Public Class MapExport
    ''' <summary>
    ''' Holds the ids from the last successful selection; a cancelled selection leaves the previous
    ''' list in place.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Used both as the registry subkey for saved options and as the help topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "MapFilExp"
    Private WrkDat As Data.DataTable

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' For example, folder "C:\Maps" and base "Parce" give "C:\Maps\Parce.shp". FilChk records
        ' that a required field was blank.
        Dim OutFul As String = ""
        Dim FilChk As Boolean = False
        If OptShp.Checked = True Then
            If ShpPth.Text.Length > 0 Then
                If ShpBas.Text.Length > 0 Then
                    OutFul = ShpPth.Text & "\" & ShpBas.Text & ".shp"
                Else
                    MsgBox("ShapeFile Base is Blank", MsgBoxStyle.Exclamation, Text)
                    FilChk = True
                End If
            Else
                MsgBox("ShapeFile Path is Blank", MsgBoxStyle.Exclamation, Text)
                FilChk = True
            End If
        Else
            If TarFil.Text.Length > 0 Then
                OutFul = TarFil.Text
            Else
                MsgBox("No Output File Designated", MsgBoxStyle.Exclamation, Text)
                FilChk = True
            End If
        End If
        If FilChk = False Then
            ' The export runs inside the transaction because objects opened with GetObject are
            ' only usable while it is open.
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ActBlk As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                EchoString(ActEdt, "DS> Collecting Object Information ... ", False)
                Dim Ents As New List(Of Entity)
                For Each ActOid As ObjectId In OidLst
                    ' Each id must refer to an Entity, since the object returned by GetObject is
                    ' narrowed to Entity when it is added to the list.
                    Ents.Add(ActOid.GetObject(OpenMode.ForRead))
                Next
                EchoString(ActEdt, "DS> Collecting Object Information ... Done.", True)
                Dim MapFile As MapFile = New MapFile
                MapFile.Entities = Ents
                MapFile.Export(OutFul)
                MapFile = Nothing
                ActTrn.Commit()
            End Using
            Me.Close()
        Else
            ' Resetting DialogResult keeps the dialog open after a validation message, so the user
            ' can fill in the missing field.
            Me.DialogResult = DialogResult.None
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("MapWorks", ObjKey, "OptShp", OptShp.Checked)
        RegPutValue("MapWorks", ObjKey, "OptOth", OptOth.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        '---------- Set The Title ----------
        If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)
        ' The "MapWorks" prefix is added only when no debugger is attached.
        If Debugger.IsAttached = False Then Text = "MapWorks " & Text
        OptShp.Checked = RegGetValue("MapWorks", ObjKey, "OptShp", False)
        ' On first use, with nothing stored, the other-format option starts checked and the
        ' shapefile option unchecked.
        OptOth.Checked = RegGetValue("MapWorks", ObjKey, "OptOth", True)
        ShpPth.Text = DwgPath(ActEdt)
        ' Left keeps at most the first five characters of the drawing name, and a shorter name is
        ' kept whole.
        ShpBas.Text = Microsoft.VisualBasic.Strings.Left(DwgName(ActEdt), 5)
        ObjSel.Focus()
    End Sub

    Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click
        ' The form is hidden while the user selects in the drawing and is shown again whatever the
        ' prompt returns.
        FormHide(ActEdt, Me, False)
        Dim SeqRes As PromptSelectionResult = ActEdt.GetSelection
        If SeqRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(SeqRes.Value.GetObjectIds)
            ObjRes.Text = "(" & Format(OidLst.Count) & ") Objects Selected"
            Accept.Enabled = True
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' One handler serves both option buttons, so only the controls of the checked output type stay
    ''' enabled.
    ''' </summary>
    Private Sub OutOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptOth.CheckedChanged, OptShp.CheckedChanged
        ShpLb1.Enabled = OptShp.Checked
        ShpLb2.Enabled = OptShp.Checked
        ShpLb3.Enabled = OptShp.Checked
        ShpPth.Enabled = OptShp.Checked
        ShpBas.Enabled = OptShp.Checked
        ShpSel.Enabled = OptShp.Checked
        TarLbl.Enabled = OptOth.Checked
        TarFil.Enabled = OptOth.Checked
        TarSel.Enabled = OptOth.Checked
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub ShpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShpSel.Click
        Using DlgBox As New FolderBrowserDialog
            DlgBox.Description = "Output Folder"
            DlgBox.ShowNewFolderButton = False
            DlgBox.SelectedPath = DwgPath(ActEdt)
            Dim DlgRes As DialogResult = DlgBox.ShowDialog
            If DlgRes = Windows.Forms.DialogResult.OK Then
                ShpPth.Text = DlgBox.SelectedPath
            End If
        End Using
    End Sub

    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click
        Dim OutFil As List(Of String) = MapSupport.MapExportFilters
        ' Shapefile output has its own folder and base-name fields, so that filter is taken out of
        ' the save dialog's list; Remove does nothing if the entry is absent.
        OutFil.Remove("ESRI Shape File (*.shp)")
        Using DlgBox As New SaveFileDialog
            DlgBox.Filter = ExtFilters(OutFil)
            DlgBox.Title = "Specify Target File"
            ' An existing target file is accepted without an overwrite prompt.
            DlgBox.OverwritePrompt = False
            If DlgBox.ShowDialog = Windows.Forms.DialogResult.OK Then
                TarFil.Text = DlgBox.FileName
            End If
        End Using
    End Sub
End Class
