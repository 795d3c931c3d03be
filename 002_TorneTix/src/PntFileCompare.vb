' A form that compares two survey point files by point name and lists both sets of coordinates
' side by side in a grid. Load restores the comparison and report decimal settings from the
' registry, and closing saves them. The two select buttons fill the path boxes that Process reads.
' Process gives one row per primary point, filled in from the first secondary point with the same
' name, then appends rows for secondary points that have no primary match. The toolbar handlers
' hand the grid, as it stands, to copy and export routines.
Imports DotNetSupp

Public Class PntFileCompare

    ''' <summary>
    ''' Used both as the registry key for this form's settings and as the help topic passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PntFilCmp"

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The box text is stored as typed, with no validation, and Load reads it back the same
        ' way.
        Call GenRegistry.RegPutValue("MapWorks", ObjKey, "CmpDec", CmpDec.Text)
        Call GenRegistry.RegPutValue("MapWorks", ObjKey, "RepDec", RepDec.Text)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Call Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            Call GenForms.SetDark(Me, AppUseBlu)
        End If

        If Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If
        ' The defaults apply only when nothing has been saved yet: 2 places for comparison and 3
        ' for display.
        CmpDec.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "CmpDec", "2")
        RepDec.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "RepDec", "3")

        If Diagnostics.Debugger.IsAttached Then
            PriFil.Text = "E:\MapData\PointFiles\PntFilCmp-Pri.auf"
            SecFil.Text = "E:\MapData\PointFiles\PntFilCmp-Sec.auf"
        End If

        ' Lets the form's KeyDown see Escape before the focused control does, so Escape closes the
        ' form from any field.
        KeyPreview = True
    End Sub

    Private Sub PriSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PriSel.Click
        Dim OpnDlg As New OpenFileDialog

        ' Uses the same point-import filter list as SecSel, so both files accept the same formats.
        OpnDlg.Filter = GenSystem.ExtFilters(PointSupport.PntImportFilters())
        OpnDlg.Title = "Select Primary File"
        If OpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            PriFil.Text = OpnDlg.FileName
        End If
    End Sub

    Private Sub Process_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Process.Click
        Dim PriStn, SecStn As String
        Dim PriNor, PriEas, PriElv As String
        Dim SecNor, SecEas, SecElv As String
        Dim DifNor, DifEas, DifElv As String
        Dim DirVal, DirDis, RepFrm As String
        Dim CmpPlc As Integer
        Dim PriPnt As SurveyPoint
        Dim PriPnts As List(Of SurveyPoint)
        Dim SecPnt As SurveyPoint
        Dim SecPnts As List(Of SurveyPoint)
        Dim PriItm As Integer
        Dim SecItm As Integer
        Dim FndFlg As Boolean
        Dim FndIdx As Integer
        Dim BakDst As Double
        Dim BakVal As Double

        ' Builds a fixed-point format string, so RepDec "3" gives "F3" and a northing of 1234.5
        ' shows as "1234.500". CmpPlc only sets the rounding used to decide whether two values
        ' differ.
        RepFrm = "F" & RepDec.Text
        CmpPlc = GenStrings.ToInteger(CmpDec.Text)
        PriPnts = PointSupport.PntFileRead(PriFil.Text)
        SecPnts = PointSupport.PntFileRead(SecFil.Text)

        ' An empty list from either read is reported as a read error, and the grid keeps its
        ' previous contents.
        If PriPnts.Count > 0 Then
            If SecPnts.Count > 0 Then
                Me.Cursor = Cursors.WaitCursor
                GenSystem.DoEvents()

                ResGrd.SuspendLayout()
                ResGrd.Rows.Clear()
                For PriItm = 0 To PriPnts.Count - 1
                    PriPnt = PriPnts(PriItm)
                    PriStn = PriPnt.Point
                    PriNor = PriPnt.Northing.ToString(RepFrm)
                    PriEas = PriPnt.Easting.ToString(RepFrm)
                    PriElv = PriPnt.Elevation.ToString(RepFrm)
                    ' These are reset for each primary point, so a point with no secondary match
                    ' gets blank secondary, difference and direction cells.
                    SecNor = ""
                    SecEas = ""
                    SecElv = ""
                    DifNor = ""
                    DifEas = ""
                    DifElv = ""
                    DirVal = ""
                    DirDis = ""
                    For SecItm = 0 To SecPnts.Count - 1
                        SecPnt = SecPnts(SecItm)
                        ' Names must match exactly. Exit For means only the first secondary point
                        ' with that name is used, and any later duplicates are ignored.
                        If SecPnt.Point = PriPnt.Point Then
                            SecNor = SecPnt.Northing.ToString(RepFrm)
                            SecEas = SecPnt.Easting.ToString(RepFrm)
                            SecElv = SecPnt.Elevation.ToString(RepFrm)
                            ' A difference is shown only when the rounded values differ. With
                            ' CmpPlc 2, 100.004 and 100.001 both round to 100.00 and stay blank.
                            ' With 100.012 and 100.004 they round to 100.01 and 100.00, so the
                            ' cell shows secondary minus primary, 0.008 in F3.
                            If Math.Round(SecPnt.Easting, CmpPlc) <> Math.Round(PriPnt.Easting, CmpPlc) Then
                                DifEas = GenDouble.Subtract(SecPnt.Easting, PriPnt.Easting).ToString(RepFrm)
                            End If
                            If Math.Round(SecPnt.Northing, CmpPlc) <> Math.Round(PriPnt.Northing, CmpPlc) Then
                                DifNor = GenDouble.Subtract(SecPnt.Northing, PriPnt.Northing).ToString(RepFrm)
                            End If
                            If Math.Round(SecPnt.Elevation, CmpPlc) <> Math.Round(PriPnt.Elevation, CmpPlc) Then
                                DifElv = GenDouble.Subtract(SecPnt.Elevation, PriPnt.Elevation).ToString(RepFrm)
                            End If
                            ' The distance uses unrounded locations, so a bearing and distance can
                            ' appear even when every difference cell is blank. A NaN result and a
                            ' zero result both leave the direction columns empty.
                            BakDst = SupExtMath.Distance(PriPnt.Location, SecPnt.Location, True)
                            If Double.IsNaN(BakDst) Then
                                Exit For
                            ElseIf BakDst <> 0 Then
                                ' The azimuth runs from the primary location to the secondary
                                ' location.
                                BakVal = SupExtMath.Azimuth(PriPnt.Location, SecPnt.Location)
                                DirVal = GenFormat.FmtDmsAng(BakVal, 0)
                                DirDis = BakDst.ToString(RepFrm)
                            End If
                            Exit For
                        End If
                    Next
                    ' The difference cells go in easting, northing, elevation order, while the
                    ' coordinate cells go in northing, easting, elevation order. The argument
                    ' order must match the grid's column layout.
                    ResGrd.Rows.Add(PriStn, PriNor, PriEas, PriElv, SecNor, SecEas, SecElv, DifEas, DifNor, DifElv, DirVal, DirDis)
                Next
                ' Second pass: each secondary point whose name matches no primary point is added
                ' with its name in the station column and blank primary, difference and direction
                ' cells. This pass and the first both compare every pair of points.
                For SecItm = 0 To SecPnts.Count - 1
                    FndFlg = False
                    SecPnt = SecPnts(SecItm)
                    For PriItm = 0 To PriPnts.Count - 1
                        PriPnt = PriPnts(PriItm)
                        If SecPnt.Point = PriPnt.Point Then
                            FndFlg = True
                            Exit For
                        End If
                    Next
                    If FndFlg = False Then
                        PriStn = SecPnt.Point
                        SecNor = SecPnt.Northing.ToString(RepFrm)
                        SecEas = SecPnt.Easting.ToString(RepFrm)
                        SecElv = SecPnt.Elevation.ToString(RepFrm)
                        ResGrd.Rows.Add(PriStn, "", "", "", SecNor, SecEas, SecElv, "", "", "", "", "")
                    End If
                Next
                ResGrd.ResumeLayout()
                ' Clears the current cell so no row appears selected after the grid is refilled.
                ResGrd.CurrentCell = Nothing
                ' Right-aligns every column again on each run, including the station name column.
                For FndIdx = 0 To ResGrd.ColumnCount - 1
                    ResGrd.Columns(FndIdx).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

                ' Keeps both source paths on the grid's Tag, separated by a newline.
                ResGrd.Tag = "Primary: " & PriFil.Text & ControlChars.NewLine & "Secondary:" & SecFil.Text

                ' Restores the cursor only on the success path; the error branches never change
                ' it.
                Me.Cursor = Cursors.Default
                GenSystem.DoEvents()
            Else
                MsgBox("Error Reading Secondary File", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "MapWorks")
            End If
        Else
            MsgBox("Error Reading Primary File", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "MapWorks")
        End If
    End Sub

    Private Sub SecSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecSel.Click
        Dim OpnDlg As New OpenFileDialog

        OpnDlg.Filter = GenSystem.ExtFilters(PointSupport.PntImportFilters())
        OpnDlg.Title = "Select Secondary File"
        If OpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            SecFil.Text = OpnDlg.FileName
        End If
    End Sub

    Private Sub HelpShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub


    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        ' This and the other toolbar handlers act on whatever the grid currently holds, which is
        ' empty if Process has not run successfully.
        Call GenDataGrid.Copy(ResGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(ResGrd, False)
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(ResGrd)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        GenDataGrid.SendToFile(ResGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(ResGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(ResGrd, False)
    End Sub

End Class
