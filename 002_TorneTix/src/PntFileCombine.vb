' Merges several survey point files into one output file. The user adds input files to a grid,
' where column 0 holds the file name and column 1 its directory. The rows can be reordered, and
' the user picks an output path, whose extension selects a matching export format. On Accept the
' files are read in grid order and merged by point identifier, and the merged list is written
' once.
Imports System.IO
Imports DotNetSupp

Public Class PntFileCombine

    ''' <summary>
    ''' Passed to ShowHelp so the help shown matches this form.
    ''' </summary>
    Private ObjKey As String = "PntFilCmb"

    Private Sub Accept_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles Accept.Click
        Dim OutFNam As String
        Dim PntLst As New List(Of SurveyPoint)
        Dim PntFil As String
        Dim FilLst As List(Of SurveyPoint)
        Dim FndPnt As Boolean
        Dim FilIdx As Integer
        Dim PntIdx As Integer
        Dim PrcIdx As Integer
        ' Nothing happens unless IsValid accepts the output path text.
        If (IsValid(OutFil.Text) = True) Then
            OutFNam = OutFil.Text
            ' Grid order decides precedence because later files overwrite earlier ones. For
            ' example, if file A has point 10 at Northing 100 and file B has point 10 at 105, the
            ' merged list keeps 105, at the position point 10 first took from A.
            For PrcIdx = 0 To PrcGrd.Rows.Count - 1
                PrcGrd.FirstDisplayedScrollingRowIndex = PrcIdx
                PrcGrd.Rows(PrcIdx).Selected = True
                ' PrcAdd stores the directory with a trailing backslash, so plain concatenation
                ' gives the full path.
                PntFil = PrcGrd.Item(1, PrcIdx).Value & PrcGrd.Item(0, PrcIdx).Value
                StaFrm.Text = "Reading File [" & PntFil & "]"
                FilLst = PntFileRead(PntFil)
                ' An empty result is reported as a read error, and the loop moves on to the next
                ' file.
                If FilLst.Count > 0 Then
                    For FilIdx = 0 To FilLst.Count - 1
                        FndPnt = False
                        If PntLst.Count > 0 Then
                            ' Linear scan of the points merged so far. The first match is updated
                            ' in place, so its list position and Point value stay, and only the
                            ' five coordinate and description fields are replaced.
                            For PntIdx = 0 To PntLst.Count - 1
                                If PntLst(PntIdx).Point = FilLst(FilIdx).Point Then
                                    PntLst(PntIdx).Northing = FilLst(FilIdx).Northing
                                    PntLst(PntIdx).Easting = FilLst(FilIdx).Easting
                                    PntLst(PntIdx).Elevation = FilLst(FilIdx).Elevation
                                    PntLst(PntIdx).RawDescription = FilLst(FilIdx).RawDescription
                                    PntLst(PntIdx).FullDescription = FilLst(FilIdx).FullDescription
                                    FndPnt = True
                                    Exit For
                                End If
                            Next
                        End If
                        If FndPnt = False Then
                            ' Points not yet seen are appended in the order they are first met.
                            PntLst.Add(FilLst(FilIdx))
                        End If
                    Next
                Else
                    EchoString(ActEdt, "Error Reading [" & PntFil & "]", True)
                End If
                ' Progress is computed before the row counts as done, so with 4 rows the bar shows
                ' 0, 25, 50 and 75.
                SetValue(OvrPro, CInt((PrcIdx / PrcGrd.Rows.Count) * 100))
                ' Lets the grid selection, scroll position and status text repaint during the
                ' loop.
                DoEvents()
            Next
            Me.Close()
            StaFrm.Text = "Writing File [" & OutFNam & "]"
            ' Output is written only once, after every input file has been merged.
            If PntFileWrite(OutFNam, PntLst) = False Then
                MsgBox("Error Writing File", MsgBoxStyle.Exclamation, "MapWorks")
            End If
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub OrdTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrdTop.Click
        MoveRowsToTop(PrcGrd)
    End Sub

    Private Sub OrdMup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrdMup.Click
        MoveRowsUp(PrcGrd)
    End Sub

    Private Sub OrdMdn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrdMdn.Click
        MoveRowsDown(PrcGrd)
    End Sub

    Private Sub OrdBot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrdBot.Click
        MoveRowsToBottom(PrcGrd)
    End Sub

    Private Sub OrdRev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrdRev.Click

    End Sub

    Private Sub OutFil_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutFil.TextChanged
        Dim Fltr As String
        Dim Indx As Short
        ' The uppercased output extension is matched against the format entries, and the first
        ' entry whose text contains it becomes selected.
        Fltr = Path.GetExtension(OutFil.Text).ToUpper
        For Indx = 0 To ExpFmt.Items.Count - 1
            If ExpFmt.Items(Indx).ToString.ToUpper.Contains(Fltr) = True Then
                ExpFmt.SelectedIndex = Indx
                Exit For
            End If
        Next
    End Sub

    Private Sub OutSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutSel.Click
        Dim FilDlg As New SaveFileDialog
        ' Offers the same export filter list that MainForm_Load puts into ExpFmt.
        FilDlg.Filter = ExtFilters(PntExportFilters)
        FilDlg.Title = "Select Output File"
        If FilDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            OutFil.Text = FilDlg.FileName()
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)
        If Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text
        ' The format list is filled from the export filters, and the first entry is shown as the
        ' default.
        ExpFmt.Items.AddRange(PntExportFilters.ToArray)
        ExpFmt.Text = CType(ExpFmt.Items(0), String)
        Cancel.Focus()
        DoEvents()
    End Sub

    Private Sub PrcAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcAdd.Click
        Dim FilDlg As New OpenFileDialog
        Dim FilDir As String
        Dim FilNam As String
        FilDlg.Filter = ExtFilters(PntImportFilters)
        FilDlg.Title = "Select Data Files"
        FilDlg.Multiselect = True
        If FilDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each FilNam In FilDlg.FileNames
                ' Splits each chosen path into a name and a backslash-terminated directory,
                ' matching the join in Accept_Click.
                FilDir = Path.GetDirectoryName(FilNam) & "\"
                FilNam = Path.GetFileName(FilNam)
                PrcGrd.Rows.Add(New String() {FilNam, FilDir})
            Next
        End If
        Accept.Focus()
    End Sub

    Private Sub PrcClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcClr.Click
        ' Empties the input list, so Accept then merges nothing.
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
