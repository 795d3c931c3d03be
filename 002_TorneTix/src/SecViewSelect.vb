' Lists the section views collected from the active AutoCAD drawing and lets the user step through
' them, zooming the editor to each view's limits and showing its description, elevation range and
' offsets. Load subscribes to document manager events, then calls the document-created and
' document-activated handlers by hand so the list is filled before IsInit is cleared. Each time a
' drawing becomes current, CollectInfo refills the list. HandleDestroyed removes those
' subscriptions, including the command-ended handler on each open document, unless the handle is
' only being recreated.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Public Class SecViewSelect

    ''' <summary>
    ''' Stays True until Load finishes, so SecLst_SelectedIndexChanged ignores selection changes
    ''' raised while the list is first filled.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Holds the view data from the last CollectInfo; SecLst shows only names, so a selection is
    ''' matched back to its data by name.
    ''' </summary>
    Private DatLst As New List(Of ComSections.SectViewData)
    Private ObjKey As String = "SelVueSel"

    Private Sub MainForm_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleDestroyed
        ' When WinForms recreates the handle the form lives on, so removing the handlers here
        ' would leave it deaf to document events.
        If Me.RecreatingHandle = True Then Exit Sub
        RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf Me.DocCreated
        RemoveHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf Me.DocActivated
        RemoveHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf Me.DocToBeDestroyed
        For Each OpnDoc As Document In Application.DocumentManager
            RemoveHandler OpnDoc.CommandEnded, AddressOf Me.DocCommandEnded
        Next
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'the theme is set to dark
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
            'we call the modules
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        'we dd the handlers for document events
        'IMPORTANT WARNING
        'we are supposed to set the handler only once, in the load event of the mainform.
        AddHandler Application.DocumentManager.DocumentCreated, AddressOf Me.DocCreated
        AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf Me.DocActivated
        AddHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf Me.DocToBeDestroyed

        'we start the initialization that is made automatically calling the Document Created and Document Activated Events
        Me.DocCreated(Nothing, Nothing)
        Me.DocActivated(Nothing, Nothing)

        'the initialization is ended
        Me.IsInit = False

    End Sub

    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, Me.ObjKey)
    End Sub

    Private Sub LstUpd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstUpd.Click
        Me.CollectInfo()
    End Sub

    Private Sub BakFst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BakFst.Click
        ' The guard keeps an empty list from being given index 0.
        If Me.SecLst.Items.Count > 0 Then
            Me.SecLst.SelectedIndex = 0
        End If
    End Sub

    Private Sub BakOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BakOne.Click
        If Me.SecLst.SelectedIndex > 0 Then
            Me.SecLst.SelectedIndex -= 1
        End If
    End Sub

    Private Sub ForOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForOne.Click
        If Me.SecLst.SelectedIndex < Me.SecLst.Items.Count - 1 Then
            Me.SecLst.SelectedIndex += 1
        End If
    End Sub

    Private Sub ForLst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForLst.Click
        ' On an empty list Items.Count - 1 is -1, which clears the selection instead of choosing
        ' an item.
        Me.SecLst.SelectedIndex = SecLst.Items.Count - 1
    End Sub

    Private Sub SecLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecLst.SelectedIndexChanged

        If Me.IsInit = True Then Exit Sub

        ' If no name matches, SelDat keeps its default values, and the zoom and text boxes use
        ' them.
        Dim SelDat As New ComSections.SectViewData
        For Each DatEle As ComSections.SectViewData In Me.DatLst
            ' The first entry with a matching name wins; since CollectInfo lists each name once,
            ' later entries sharing that name are never shown.
            If DatEle.NamStr.Equals(SecLst.Text) = True Then
                SelDat = DatEle
                Exit For
            End If
        Next

        'we zoom in the geo limits
        SupExtEditor.ZoomWindow(SupExtEditor.ActEdt(), SelDat.GeoMin, SelDat.GeoMax, 0.15F)

        ' For example, with three items and index 2 selected, both back buttons are enabled and
        ' both forward buttons are disabled.
        Me.BakOne.Enabled = Not (Me.SecLst.SelectedIndex = 0)
        Me.BakFst.Enabled = Me.BakOne.Enabled
        Me.ForOne.Enabled = Not (Me.SecLst.SelectedIndex = Me.SecLst.Items.Count - 1)
        Me.ForLst.Enabled = Me.ForOne.Enabled

        'we fill the text box
        Me.DesTxt.Text = SelDat.DesStr
        Me.ElvMin.Text = SelDat.ElvMin.ToString("0.00")
        Me.ElvMax.Text = SelDat.ElvMax.ToString("0.00")
        Me.OfsMin.Text = SelDat.OfsLft.ToString("0.00")
        Me.OfsMax.Text = SelDat.OfsRgt.ToString("0.00")

    End Sub

    Private Sub CollectInfo()

        ' The list is replaced rather than appended to, so data from a previously active drawing
        ' does not linger.
        Me.DatLst = New List(Of ComSections.SectViewData)(ComSections.ViewGetSelection(True))
        Me.SecLst.Items.Clear()
        For Each ViwDat As ComSections.SectViewData In Me.DatLst
            ' Views sharing a name appear once in the list.
            If Me.SecLst.Items.Contains(ViwDat.NamStr) = False Then
                Me.SecLst.Items.Add(ViwDat.NamStr)
            End If
        Next

    End Sub

    Private Sub DocActivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        CollectInfo()
    End Sub

    Private Sub DocCreated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)

        'we add the handlers
        Dim NewDoc As Document = If(e IsNot Nothing, e.Document, Application.DocumentManager.MdiActiveDocument)
        ' With no active document the fallback gives Nothing and no handler is attached, but the
        ' form is still enabled.
        If NewDoc IsNot Nothing Then
            AddHandler NewDoc.CommandEnded, AddressOf Me.DocCommandEnded
        End If

        'we enable the control
        Me.Enabled = True
    End Sub

    Private Sub DocCommandEnded(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)

    End Sub

    Private Sub DocToBeDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)

    End Sub
End Class
