' Exports selected TIN and grid surfaces from the active drawing to files in a chosen folder. On
' load, the form sorts the drawing's surface names into two lists by their type tag. It fills the
' two format combo boxes from the TIN and grid export filters and restores the last chosen format
' indices from the registry; closing the form saves them back. Accept builds each output path from
' the folder, the surface name and an extension cut from the chosen filter text. It then calls
' Surfaces.Export for each selected name inside one transaction, echoing progress and failures to
' the command line.
#Region " Imports "

Imports System.Collections.Generic
Imports System.Diagnostics

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports DotNetSupp

#End Region

Public Class SurFileExport

#Region " Class Common Variables "

  ''' <summary>
  ''' Registry subkey under "MapWorks" for the saved format indices, and also the help topic key
  ''' passed to ShowHelp.
  ''' </summary>
  Private ObjKey As String = "SurFilExp"

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    ' These indices are read back in MainForm_Load and checked against the refilled combo boxes.
    GenRegistry.RegPutValue("MapWorks", ObjKey, "TinInd", TinFmt.SelectedIndex)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "GrdInd", GrdFmt.SelectedIndex)

  End Sub

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    ' Escape reaches the form even while a child control has focus because Load sets KeyPreview.
    If e.KeyCode = Keys.Escape Then Me.Close()

  End Sub

#End Region

  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    Dim Ind0, Ind1 As Integer
    Dim Trans As Transaction
    Dim SurDct As Dictionary(Of String, String)
    ' The dark theme is applied only when the active editor reports a dark theme.
    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

    If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

    ' When nothing has been stored yet, the first format is the default.
    Ind0 = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "TinInd", 0)
    Ind1 = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "GrdInd", 0)
    ' The surface name query runs inside a transaction on the active database, and the Finally
    ' disposes it even if the query throws.
    Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
    Try
      SurDct = Surfaces.GetNameDict()
      For Each SurStr As KeyValuePair(Of String, String) In SurDct
        ' Names tagged with any value other than "TIN" or "GRID" appear in neither list.
        If SurStr.Value = "TIN" Then TinLst.Items.Add(SurStr.Key)
        If SurStr.Value = "GRID" Then GrdLst.Items.Add(SurStr.Key)
      Next
      Trans.Commit()
    Finally
      If Trans IsNot Nothing Then Trans.Dispose()
    End Try
    TinFmt.Items.AddRange(TinSupport.TinExportFilters().ToArray)
    ' A stored index past the end of the current filter list falls back to the first filter; for
    ' example, 5 with only 3 filters gives 0.
    TinFmt.SelectedIndex = IIf(Ind0 < TinFmt.Items.Count, Ind0, 0)
    GrdFmt.Items.AddRange(GridSupport.GrdExportFilters.ToArray)
    GrdFmt.SelectedIndex = IIf(Ind1 < GrdFmt.Items.Count, Ind1, 0)

    Me.KeyPreview = True

    If Debugger.IsAttached Then
      FolNam.Text = "D:\UserData"
    Else
      FolNam.Text = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
    End If

    TinSel.Enabled = False
    GrdSel.Enabled = False

  End Sub

  Private Sub MainForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

    ' With no surfaces of either kind, Accept is disabled, leaving only Cancel or Escape.
    If TinLst.Items.Count + GrdLst.Items.Count = 0 Then
      MsgBox("Drawing Contains No Surfaces", MsgBoxStyle.Exclamation, Me.Text)
      Me.Accept.Enabled = False
    End If

  End Sub

  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

    Dim Ext As String
    Dim Fnm As String
    Dim ExpFnm As String
    Dim GrdOpt As Integer
    Dim GrdExt As String
    Dim Nam As String
    Dim Trans As Transaction

    If GenStrings.IsValid(FolNam.Text) Then
      ' A trailing backslash is ensured so the name is appended as a file inside the folder; for
      ' example, "C:\Out" plus surface "Site" gives "C:\Out\Site." followed by the extension.
      FolNam.Text &= IIf(FolNam.Text.EndsWith("\"), "", "\")
      If TinLst.SelectedItems.Count + GrdLst.SelectedItems.Count > 0 Then
        Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Try
          If TinLst.SelectedItems.Count > 0 Then
            ' The extension is computed once and shared by every selected TIN.
            Ext = Me.FilterExt(TinFmt.Text)
            For Each Nam In TinLst.SelectedItems
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing TIN (" & Nam & ") ...", True)
              Fnm = Me.FolNam.Text & Nam & "." & Ext
              ' TINs pass export option 0, while grids pass the option derived from the grid
              ' filter. A failed export is only echoed, and the loop goes on to the next name.
              If Not Surfaces.Export(Nam, Fnm, 0) Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Exporting (" & Nam & ")", True)
            Next
          End If
          If GrdLst.SelectedItems.Count > 0 Then
            GrdOpt = GridSupport.GrdOutputOption(GrdFmt.Text)
            GrdExt = Me.FilterExt(Me.GrdFmt.Text)
            For Each Nam In GrdLst.SelectedItems
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Grid (" & Nam & ") ...", True)
              ExpFnm = Me.FolNam.Text & Nam & "." & GrdExt
              If Not Surfaces.Export(Nam, ExpFnm, GrdOpt) Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Exporting (" & Nam & ")", True)
            Next
          End If
          ' The transaction is committed after all exports, and the form then closes whether or
          ' not some exports failed.
          Trans.Commit()
        Finally
          If Trans IsNot Nothing Then Trans.Dispose()
        End Try
        Me.Close()
      Else
        MsgBox("No Surfaces Selected", MsgBoxStyle.Exclamation, Me.Text)
      End If
    Else
      MsgBox("Output Folder Error", MsgBoxStyle.Exclamation, Me.Text)
    End If

  End Sub

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

    Me.Close()

  End Sub

  Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click

    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, Me.ObjKey)

  End Sub

  Private Sub FolSel_Click(sender As System.Object, e As EventArgs) Handles FolSel.Click

    Using FBD As New FolderBrowserDialog()

      FBD.Description = "Select Folder"
      FBD.ShowNewFolderButton = False
      ' The browser opens at the current folder when one is set, and Cancel leaves the text
      ' unchanged.
      If FolNam.Text.Length > 0 Then FBD.SelectedPath = FolNam.Text

      Select Case FBD.ShowDialog()
        Case DialogResult.OK : FolNam.Text = FBD.SelectedPath
        Case DialogResult.Cancel : ' nothing required
      End Select

    End Using

  End Sub

  Private Sub TinSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TinSel.Click

  End Sub

  Private Sub TinAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TinAll.Click

    ' Every item is selected one index at a time because a multi-select list has no single
    ' select-all call.
    For Ind As Integer = 0 To TinLst.Items.Count - 1
      TinLst.SetSelected(Ind, True)
    Next

  End Sub

  Private Sub TinNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TinNon.Click

    For Ind As Integer = 0 To TinLst.Items.Count - 1
      TinLst.SetSelected(Ind, False)
    Next

  End Sub

  Private Sub GrdSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrdSel.Click

  End Sub

  Private Sub GrdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrdAll.Click

    For Ind As Integer = 0 To GrdLst.Items.Count - 1
      GrdLst.SetSelected(Ind, True)
    Next

  End Sub

  Private Sub GrdNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrdNon.Click

    For Ind As Integer = 0 To GrdLst.Items.Count - 1
      GrdLst.SetSelected(Ind, False)
    Next

  End Sub

  ''' <summary>
  ''' Returns the three characters that start three places after the first "(". For "Points
  ''' (*.abc)", "(" is at index 7, so the read starts at 10 and gives "abc"; longer extensions are
  ''' cut to three letters.
  ''' </summary>
  Private Function FilterExt(ByVal FltStr As String) As String

    Dim IndR As Integer
    Dim Ext As String

    IndR = FltStr.IndexOf("(")
    Ext = FltStr.Substring(IndR + 3, 3)

    Return Ext

  End Function

End Class
