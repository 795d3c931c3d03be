' Batch-converts survey point files from one format to another. The user adds file name and folder
' pairs to the grid through a multi-select dialog and picks an export format. Accept then reads
' each file through PointSupport and writes a file with the same base name and the chosen
' extension into the same folder. The chosen format index is saved to the registry on closing and
' restored on load, under the key held in ObjKey.
Imports MapWinGeoProc
Imports MWLite
Imports Map3D
Imports gView
Imports DotNetSupp
Public Class PntFileConvert
    Dim ObjKey As String = "PntFilCnv"
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        If ExpFmt.Text.Length > 0 Then
            If PrcGrd.RowCount > 0 Then
                Dim FilNam As String
                Dim PntFil As String
                ' The extension is the three characters just before the last one of the format
                ' text. For example, "Text (*.txt)" gives "txt", with the closing parenthesis
                ' dropped. The text must be at least four characters long.
                Dim PntExt As String = ExpFmt.Text.Substring(ExpFmt.Text.Length - 4, 3).ToLower
                For FilIdx As Integer = 0 To PrcGrd.Rows.Count - 1
                    PrcGrd.FirstDisplayedScrollingRowIndex = FilIdx
                    PrcGrd.Rows(FilIdx).Selected = True
                    ' Column 1 holds the folder with its trailing backslash and column 0 the file
                    ' name, as PrcAdd adds them, so joining the two gives the full path.
                    FilNam = PrcGrd.Item(1, FilIdx).Value & PrcGrd.Item(0, FilIdx).Value
                    PntFil = IO.Path.GetDirectoryName(FilNam) & "\" & IO.Path.GetFileNameWithoutExtension(FilNam) & "." & PntExt
                    StaFrm.Text = "Reading File [" & FilNam & "]"
                    Dim SrvPnt As List(Of SurveyPoint) = PointSupport.PntFileRead(FilNam)
                    ' A file that yields no points produces no output file.
                    If SrvPnt.Count > 0 Then
                        StaFrm.Text = "Writing File [" & PntFil & "]"
                        PointSupport.PntFileWrite(PntFil, SrvPnt)
                    End If
                    ' Progress is computed before the index advances, so four files show 0, 25, 50
                    ' and 75 before the form closes.
                    GenForms.SetValue(OvrPro, CInt((FilIdx / PrcGrd.Rows.Count) * 100))
                    ' Lets the status text, row selection and progress bar repaint while the loop
                    ' runs.
                    DotNetSupp.GenSystem.DoEvents()
                Next
                Me.Close()
            Else
                MsgBox("No Files Selected", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("No Output Format Specified", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FmtIdx", ExpFmt.SelectedIndex)
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        ExpFmt.Items.AddRange(PointSupport.PntExportFilters.ToArray)
        ' Restores the last saved format index, falling back to 0 when none is stored.
        ExpFmt.SelectedIndex = CInt(GenRegistry.RegGetValue("MapWorks", ObjKey, "FmtIdx", 0))
        Cancel.Focus()
    End Sub
    Private Sub PrcAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcAdd.Click
        Dim ldInfo As New OpenFileDialog
        With ldInfo
            .Filter = GenSystem.ExtFilters(PointSupport.PntImportFilters)
            .Title = "Select Data Files"
            .Multiselect = True
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim FnPart As String
                Dim FpPart As String
                For Each strFile As String In .FileNames
                    FpPart = IO.Path.GetDirectoryName(strFile) & "\"
                    FnPart = IO.Path.GetFileName(strFile)
                    ' Adds name and folder in grid column order; duplicate files are not filtered
                    ' out.
                    PrcGrd.Rows.Add(FnPart, FpPart)
                Next
            End If
            Accept.Focus()
        End With
    End Sub
    Private Sub PrcClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcClear.Click
        PrcGrd.Rows.Clear()
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
End Class
