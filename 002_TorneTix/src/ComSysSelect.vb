' A Windows form for picking a coordinate system. Choosing a category fills a grid of systems, and
' an optional unit filter hides rows. Selecting a row shows its codes and extents and draws its
' bounding rectangle over a world vector map. The chosen code passes in and out through PasVal's
' text: on Shown a preset value selects its category and row, Accept writes the current row's code
' back, and Cancel blanks it. IsInit is shared state that keeps the category and selection
' handlers idle until Load ends and while the grid is being refilled.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.IO
Public Class ComSysSelect
    ''' <summary>
    ''' Starts true so events raised while Load fills the lists do nothing;
    ''' CatLst_SelectedIndexChanged raises it again while adding rows so WrkGrd_SelectionChanged
    ''' ignores the events those rows fire.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Registry subkey for the saved layout, and also the topic passed to help.
    ''' </summary>
    Private ObjKey As String = "SupSysSel"
    ''' <summary>
    ''' The world outline drawn behind every overlay, read from the application's own folder.
    ''' </summary>
    Private VecFil As String = My.Application.Info.DirectoryPath & "\" & "WorldLL.vec"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles Accept.Click
        ' Column 0 holds the system code; with an empty grid PasVal keeps whatever value it
        ' already had.
        If WrkGrd.RowCount > 0 Then
            PasVal.Text = CStr(WrkGrd.Rows(WrkGrd.CurrentCell.RowIndex).Cells(0).Value)
        End If
        Me.Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles Cancel.Click
        ' A blank PasVal is how the caller sees that nothing was chosen.
        PasVal.Text = ""
        Me.Close()
    End Sub
    Private Sub CatLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles CatLst.SelectedIndexChanged
        Dim PrjRecs As List(Of Project.PrjDatRec)
        Dim i, j As Integer
        Dim PrjRec As Project.PrjDatRec
        Dim UniNam As String

        If Not IsInit AndAlso CatLst.SelectedIndex > -1 Then
            ' The unit list is rebuilt from only the units found in this category, with a blank
            ' first entry meaning no filter.
            UniLst.Items.Clear()
            UniLst.Items.Add("")
            WrkGrd.SuspendLayout()
            WrkGrd.Rows.Clear()
            ' Autosizing is switched off for the bulk add and restored afterwards, with the
            ' description column set to fill the remaining width.
            For i = 0 To WrkGrd.ColumnCount - 1
                WrkGrd.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            Next
            IsInit = True
            PrjRecs = Project.Systems(CatLst.Text)
            For Each PrjRec In PrjRecs
                j = WrkGrd.Rows.Add({PrjRec.AutCod, PrjRec.EpsCod, PrjRec.DesStr})
                ' The upper-case unit name stored in the row tag is what
                ' UniLst_SelectedIndexChanged compares against the filter text.
                UniNam = SupExtUnits.UnitName(CType(PrjRec.UniVal, SupExtUnits.UnitEnum)).ToUpper
                If GenStrings.IsValid(UniNam) Then
                    WrkGrd.Rows(j).Tag = UniNam
                    If Not UniLst.Items.Contains(UniNam) Then
                        UniLst.Items.Add(UniNam)
                    End If
                End If
            Next
            IsInit = False
            WrkGrd.AutoResizeColumns()
            WrkGrd.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            WrkGrd.Rows(0).Selected = True
            WrkGrd.ResumeLayout()
            Call GenDataGrid.Sort(WrkGrd, 0, "A")
            ' Rows were added with IsInit raised, so no selection event ran; this direct call
            ' fills the details for the sorted grid's current row.
            WrkGrd_SelectionChanged(Nothing, Nothing)
        End If
        WrkGrd.Focus()
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                                    Handles Me.FormClosing
        ' These values are read back in MainForm_Load; the fourth argument there is the fallback
        ' used when a key is missing.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FrmTop", Me.Top)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FrmLft", Me.Left)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FrmWid", Me.Width)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FrmHgt", Me.Height)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "LstCat", CatLst.Text)
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The product name is prefixed only when no debugger is attached.
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        Me.Left = CInt(GenRegistry.RegGetValue("MapWorks", ObjKey, "FrmLft", Me.Left))
        Me.Top = CInt(GenRegistry.RegGetValue("MapWorks", ObjKey, "FrmTop", Me.Top))
        Me.Width = CInt(GenRegistry.RegGetValue("MapWorks", ObjKey, "FrmWid", Me.Width))
        Me.Height = CInt(GenRegistry.RegGetValue("MapWorks", ObjKey, "FrmHgt", Me.Height))
        SplCon.SplitterDistance = CInt(GenRegistry.RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width))
        CatLst.Items.AddRange(Project.Categories.ToArray)
        ' Default units shown before any category is picked; the category handler replaces them.
        UniLst.Items.AddRange({"FOOT", "METER"})
        ' From here on, category and selection changes take effect.
        IsInit = False
    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles Me.Shown
        Dim i As Integer

        ' Lets the form paint before the vector file is loaded and drawn.
        DotNetSupp.GenSystem.DoEvents()
        GenPanel.ClearAll(DwgVue)
        GenPanel.LoadVectors(DwgVue, VecFil)
        GenPanel.RedrawAll(DwgVue)
        If GenStrings.IsValid(PasVal.Text) Then
            ' Setting the text fires CatLst_SelectedIndexChanged, which fills the grid, so the
            ' search below runs over that category's rows and stops at the first code equal to
            ' PasVal.
            CatLst.Text = Project.FindCategory(PasVal.Text)
            For i = 1 To WrkGrd.RowCount - 1
                If WrkGrd.Rows(i).Cells(0).Value = PasVal.Text Then
                    WrkGrd.CurrentCell = WrkGrd.Item(0, i)
                    WrkGrd.Rows(i).Selected = True
                    WrkGrd.FirstDisplayedScrollingRowIndex = i
                    Exit For
                End If
            Next
        End If
        DotNetSupp.GenSystem.DoEvents()
    End Sub
    Private Sub UniLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles UniLst.SelectedIndexChanged
        Dim NewGrd As Integer = -1
        Dim RowLcv As Integer

        ' Without a category there is nothing to filter, so the unit choice is cleared.
        If CatLst.SelectedIndex > -1 Then
            WrkGrd.SuspendLayout()
            If GenStrings.IsValid(UniLst.Text) Then
                For RowLcv = 0 To WrkGrd.RowCount - 1
                    ' A row stays visible only when its tag equals the chosen unit: choosing METER
                    ' hides rows tagged FOOT and rows with no tag. NewGrd keeps the first visible
                    ' row so it can become current.
                    WrkGrd.Rows(RowLcv).Visible = (WrkGrd.Rows(RowLcv).Tag = UniLst.Text)
                    If NewGrd = -1 AndAlso WrkGrd.Rows(RowLcv).Visible Then NewGrd = RowLcv
                Next
            Else
                For RowLcv = 0 To WrkGrd.RowCount - 1
                    WrkGrd.Rows(RowLcv).Visible = True
                Next
                ' A blank filter shows every row and returns to the first one.
                NewGrd = 0
            End If
            WrkGrd.FirstDisplayedScrollingRowIndex = NewGrd
            WrkGrd.CurrentCell = WrkGrd.Item(0, NewGrd)
            WrkGrd.Rows(NewGrd).Selected = True
            WrkGrd.ResumeLayout()
        Else
            UniLst.SelectedIndex = -1
        End If
    End Sub
    Private Sub WktSho_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles WktSho.Click
        If WrkGrd.CurrentCell Is Nothing Then Exit Sub
        Dim Num As String = WrkGrd.Rows(WrkGrd.CurrentCell.RowIndex).Cells(0).Value
        ' The system's WKT text is written to a fixed temp file name, overwritten each time, and
        ' opened with the default program for .txt files.
        Dim Wkt As String = Project.WktInfo(Num)
        Dim TmpFil As String

        If GenStrings.IsValid(Wkt) Then
            TmpFil = Path.GetTempPath & "tempfile.txt"
            File.WriteAllText(TmpFil, Wkt)
            Call System.Diagnostics.Process.Start(TmpFil)
        End If
    End Sub
    Private Sub XmlSho_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles XmlSho.Click
        If WrkGrd.CurrentCell Is Nothing Then Exit Sub
        Dim Num As String = WrkGrd.Rows(WrkGrd.CurrentCell.RowIndex).Cells(0).Value
        ' The same pattern as WktSho_Click, but the XML goes to a .xml temp file that is opened in
        ' a named browser.
        Dim Xml As String = Project.XmlInfo(Num)
        Dim TmpFil As String

        If GenStrings.IsValid(Xml) Then
            TmpFil = Path.GetTempPath & "tempfile.xml"
            File.WriteAllText(TmpFil, Xml)
            System.Diagnostics.Process.Start("iexplore.exe", TmpFil)
        End If
    End Sub
    Private Sub WrkGrd_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles WrkGrd.SelectionChanged

        If Not IsInit AndAlso WrkGrd.CurrentCell IsNot Nothing Then
            Dim Num As String = WrkGrd.Rows(WrkGrd.CurrentCell.RowIndex).Cells(0).Value
            Dim PrjRec As Project.PrjDatRec = Project.SystemDetails(Num)
            Dim GrfCol As Color = SystemColors.GradientActiveCaption
            ' Both strings use the RGB of GradientActiveCaption and differ only in the leading
            ' value. For example, RGB 185,209,234 gives "255,185,209,234" and "75,185,209,234".
            Dim ClrHi As String = "255," & CStr(GrfCol.R) & "," & CStr(GrfCol.G) & "," & CStr(GrfCol.B)
            Dim ClrLo As String = "75," & CStr(GrfCol.R) & "," & CStr(GrfCol.G) & "," & CStr(GrfCol.B)
            Dim Min, Max As Point3d
            Dim MinLL, MaxLL As Point3d
            Dim Xfr As Transaction

            SysNam.Text = PrjRec.AutCod
            SysNum.Text = CStr(PrjRec.EpsCod)
            SysRef.Text = PrjRec.SysRef
            LatMin.Text = GenFormat.FmtDmsAng(PrjRec.GeoMin.Y, 0)
            LonMin.Text = GenFormat.FmtDmsAng(PrjRec.GeoMin.X, 0)
            LatMax.Text = GenFormat.FmtDmsAng(PrjRec.GeoMax.Y, 0)
            LonMax.Text = GenFormat.FmtDmsAng(PrjRec.GeoMax.X, 0)
            ' Stored projected extents are used when their four values sum to more than zero;
            ' otherwise they are derived from the geographic extents below.
            If PrjRec.CrdMin.Y + PrjRec.CrdMax.Y + PrjRec.CrdMin.X + PrjRec.CrdMax.X > 0 Then
                NorMin.Text = PrjRec.CrdMin.Y.ToString("n0")
                EasMin.Text = PrjRec.CrdMin.X.ToString("n0")
                NorMax.Text = PrjRec.CrdMax.Y.ToString("n0")
                EasMax.Text = PrjRec.CrdMax.X.ToString("n0")
            Else
                ' The transaction on the active drawing wraps the transforms; it is committed on
                ' success and disposed in Finally on either path.
                Xfr = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Try
                    MinLL = New Point3d(PrjRec.GeoMin.X, PrjRec.GeoMin.Y, 0.0)
                    MaxLL = New Point3d(PrjRec.GeoMax.X, PrjRec.GeoMax.Y, 0.0)
                    ' For type P, both corners are transformed from LL84 into the selected system;
                    ' type G uses the latitude and longitude unchanged; any other type leaves Min
                    ' and Max at the origin.
                    If PrjRec.SysTyp = "P" Then
                        Min = Project.TransformPoint("LL84", Num, MinLL)
                        Max = Project.TransformPoint("LL84", Num, MaxLL)
                    ElseIf PrjRec.SysTyp = "G" Then
                        Min = MinLL
                        Max = MaxLL
                    End If
                    NorMin.Text = Min.Y.ToString("n0")
                    EasMin.Text = Min.X.ToString("n0")
                    NorMax.Text = Max.Y.ToString("n0")
                    EasMax.Text = Max.X.ToString("n0")
                    Call Xfr.Commit()
                Finally
                    If Xfr IsNot Nothing Then Call Xfr.Dispose()
                End Try
            End If
            DesVal.Text = PrjRec.DesStr
            Call GenPanel.ClearOverlays(DwgVue)
            ' The view is the geographic extents padded by one unit on each side; extents -10,40
            ' to 5,52 give a window of -11,39 to 6,53.
            Call GenPanel.SetWindow(DwgVue, PrjRec.GeoMin.X - 1.0, PrjRec.GeoMin.Y - 1.0,
                                                PrjRec.GeoMax.X + 1.0, PrjRec.GeoMax.Y + 1.0)
            ' The overlay spec is pipe-separated: R, then min X, min Y, max X, max Y, then the two
            ' colour strings.
            Call GenPanel.AddOverlay(DwgVue, "R|" &
                                                PrjRec.GeoMin.X & "|" & PrjRec.GeoMin.Y & "|" & PrjRec.GeoMax.X & "|" & PrjRec.GeoMax.Y & "|" &
                                                ClrHi & "|" & ClrLo)
            Call GenPanel.RedrawAll(DwgVue)
        End If
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles ShoHlp.Click
        ' ObjKey selects the help topic for this form.
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
