' Drives a form that converts surface files between grid, triangulation and point formats, either
' one file at a time or as a batch. Radio-button handlers keep SrcFmt and TarFmt in step with the
' chosen source and target types, and the file dialogs take their filters from those two fields.
' Accept_Click acts on the selected tab. The single page loads the source into a GridSurface or
' TinSurface, converts through ConvertGrid or ApplyTriangulation when the types differ, and writes
' the target. The batch page repeats this for each grid row, taking formats from file extensions
' through SurImpType and SurExpType. The output folder is kept in the registry, saved on closing
' and restored on load.
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp

Public Class SurConvert

    '
    '   Export Options
    '
    Private GrdOpt As Integer
    ''' <summary>
    ''' Output options passed to SaveFile. GrdOpt is set from the chosen save-dialog filter in
    ''' TarSel_Click, and each keeps its last value until then.
    ''' </summary>
    Private TinOpt As Integer
    '
    '   Formats
    '
    Private SrcFmt As String = "GRD"
    ''' <summary>
    ''' Both start as "GRD" to match the grid radio buttons, and they are changed only by the radio
    ''' handlers and the debug preset in MainForm_Load.
    ''' </summary>
    Private TarFmt As String = "GRD"
    '
    '   Grid Arrays
    '
    Private GrdHed As GridSupport.GridHeader
    Private GrdDat(,) As Double
    '
    '   TIN Arrays
    '
    Private TinHed As TinSupport.OldHeader
    Private TinLnk() As TinSupport.TinTriangle
    Private TinEdg() As TinSupport.TinEdge
    Private TinPts() As Autodesk.AutoCAD.Geometry.Point3d
    '
    '   System
    '
    Private ObjKey As String = "SurFilCvt"

    ''' <summary>
    ''' Parses the target size once, up front; of all the paths, only the TIN-to-grid ones pass it
    ''' to the GridSurface constructor.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        '
        '   Globals
        '
        Dim TarSiz As Double = GenStrings.ToDouble(Me.TarSiz.Text)
        '
        '   Determine Page
        '
        Dim PagKey As String = Me.TabCon.SelectedTab.Name
        '
        '   Process Page
        '
        Select Case PagKey
            ' Single-file page: both file boxes must be filled, and SrcFmt and TarFmt pick the
            ' read and write paths.
            Case Is = "CnvSng"

                If GenStrings.IsValid(Me.SrcFil.Text) Then
                    If GenStrings.IsValid(Me.TarFil.Text) Then

                        Select Case Me.SrcFmt

                            Case Is = "GRD"
                                '
                                '   Read Source Grid
                                '
                                Me.StaLbl.Text = "Reading the specified grid file into memory."
                                ' DoEvents after each status text lets the label repaint before
                                ' the blocking load or save that follows.
                                GenSystem.DoEvents()
                                '
                                Dim OldGrd As New GridSurface
                                OldGrd.LoadFile(Me.SrcFil.Text)
                                '
                                '   Write Target
                                '
                                Select Case Me.TarFmt

                                    Case Is = "GRD"
                                        Me.StaLbl.Text = "Writing the data to the export file."
                                        GenSystem.DoEvents()
                                        ' A grid-to-grid write is a straight re-save, and GrdOpt
                                        ' selects the output variant.
                                        OldGrd.SaveFile(Me.TarFil.Text, Me.GrdOpt)

                                    Case Is = "TIN"
                                        '
                                        '   Convert Grid To Triangulation
                                        '
                                        Me.StaLbl.Text = "Converting the grid to a triangulation."
                                        GenSystem.DoEvents()
                                        Dim NewTin As New TinSurface
                                        ' A new TinSurface is built from the loaded grid, so the
                                        ' grid must be fully loaded before this call.
                                        NewTin.ConvertGrid(OldGrd)
                                        '
                                        '   Write New Triangulation
                                        '
                                        Me.StaLbl.Text = "Writing the data to the export file."
                                        GenSystem.DoEvents()
                                        NewTin.SaveFile(Me.TarFil.Text, Me.TinOpt)
                                        NewTin = Nothing

                                    Case Is = "CSV"
                                        '
                                        '   Extract Grid Points
                                        '
                                        Me.StaLbl.Text = "Extracting grid points to export file."
                                        GenSystem.DoEvents()
                                        Dim OldPts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = OldGrd.GetPoints
                                        ' For CSV the grid is flattened to a list of 3D points and
                                        ' written through SupExtPoint3d.Save rather than a surface
                                        ' SaveFile.
                                        SupExtPoint3d.Save(OldPts, Me.TarFil.Text)
                                        OldPts.Clear()

                                    ' An unmatched target format writes nothing, but the form
                                    ' still closes below.
                                    Case Else

                                End Select

                                OldGrd = Nothing

                                ' The form closes after any recognised source type, whether or not
                                ' a target was written.
                                Me.Close()

                            Case Is = "TIN"
                                '
                                '   Read Source TIN
                                '
                                Me.StaLbl.Text = "Reading the specified triangulation file into memory."
                                GenSystem.DoEvents()
                                '
                                Dim OldTin As New TinSurface
                                OldTin.LoadFile(Me.SrcFil.Text)
                                '
                                '   Write Target
                                '
                                Select Case Me.TarFmt

                                    Case Is = "GRD"
                                        '
                                        '   Convert TIN To Grid
                                        '
                                        Me.StaLbl.Text = "Converting the triangulation to grid."
                                        GenSystem.DoEvents()
                                        ' The new grid takes its bounds from the TIN's extents and
                                        ' its size from TarSiz, and GenDateTime.DateTimeKey
                                        ' supplies the first constructor argument.
                                        Dim NewGrd As New GridSurface(GenDateTime.DateTimeKey, OldTin.Extents, TarSiz)
                                        ' Fills the empty grid from the triangulation; this must
                                        ' run before SaveFile or the grid is written unfilled.
                                        NewGrd.ApplyTriangulation(OldTin)
                                        '
                                        '   Write New Grid
                                        '
                                        Me.StaLbl.Text = "Writing the data to the export file."
                                        GenSystem.DoEvents()
                                        NewGrd.SaveFile(Me.TarFil.Text, Me.GrdOpt)

                                    Case Is = "TIN"
                                        Me.StaLbl.Text = "Writing the data to the export file."
                                        GenSystem.DoEvents()
                                        OldTin.SaveFile(Me.TarFil.Text, Me.TinOpt)

                                    Case Is = "CSV"
                                        Me.StaLbl.Text = "Writing the data to the export file."
                                        GenSystem.DoEvents()
                                        ' The TIN's vertex list is written directly as points; no
                                        ' triangle data goes into the CSV.
                                        SupExtPoint3d.Save(OldTin.Points, Me.TarFil.Text)

                                    Case Else

                                End Select

                                OldTin = Nothing

                                Me.Close()

                            ' An unknown SrcFmt leaves the form open with nothing written.
                            Case Else

                        End Select

                    Else
                        MsgBox("Target File Not Specified", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                Else
                    MsgBox("Source File Not Specified", MsgBoxStyle.Exclamation, Me.Text)
                End If

            ' Batch page: needs an export format and at least one listed file.
            Case Is = "CnvMul"
                If Me.ExpFmt.Text.Length > 0 Then
                    If Me.MulGrd.RowCount > 0 Then
                        '
                        '   Define Export
                        '
                        Dim ExtStr As String = ""
                        ' Takes the extension from the end of the filter label. For "Comma
                        ' Separated Values X,Y,Z (*.csv)" the last five characters are ".csv)", so
                        ' four from there give ".csv". This works for three-letter extensions. A
                        ' label ending in a four-letter extension would yield no dot, and the
                        ' lookup below would return an empty type.
                        Dim ExpTyp As String = Me.ExpFmt.Text.Substring(Me.ExpFmt.Text.Length - 5, 4).ToLower
                        ' ".csv" has length 4, so SurExpType runs it through GetExtension to get
                        ' "CSV" and returns "PNT".
                        Dim ExpOpt As String = SurExpType(ExpTyp)
                        '
                        '   Load Files To Be Processed
                        '
                        For Idx As Integer = 0 To Me.MulGrd.Rows.Count - 1

                            ' Scrolling to and selecting the current row shows which file is being
                            ' processed.
                            Me.MulGrd.FirstDisplayedScrollingRowIndex = Idx
                            Me.MulGrd.Rows(Idx).Selected = True
                            '
                            '   Define Source File
                            '
                            Dim SrcFul As String = Me.MulGrd.Item(1, Idx).Value & Me.MulGrd.Item(0, Idx).Value
                            '
                            '   Define Target File
                            '
                            Dim TarFul As String = System.IO.Path.ChangeExtension(SrcFul, ExpTyp)
                            If Me.OutFol.Text.Length > 0 Then
                                ' A chosen output folder overrides the source folder while keeping
                                ' the new file name.
                                TarFul = System.IO.Path.Combine(Me.OutFol.Text, System.IO.Path.GetFileName(TarFul))
                            End If
                            '
                            '   Define Source Import Format
                            '
                            Dim ImpTyp As String = System.IO.Path.GetExtension(SrcFul).Replace(".", "").ToUpper
                            Dim ImpOpt As String = SurImpType(ImpTyp)
                            '
                            '   Read Source
                            '
                            Select Case ImpOpt

                                Case Is = "GRD"
                                    Dim OldGrd As New GridSurface
                                    OldGrd.LoadFile(SrcFul)
                                    '
                                    '   Write Target
                                    '
                                    Select Case ExpOpt

                                        Case Is = "GRD"
                                            OldGrd.SaveFile(TarFul, Me.GrdOpt)

                                        Case Is = "TIN"
                                            Dim NewTin As New TinSurface
                                            NewTin.ConvertGrid(OldGrd)
                                            NewTin.SaveFile(TarFul, Me.TinOpt)
                                            NewTin = Nothing

                                        Case Is = "PNT"
                                            Dim OldPts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = OldGrd.GetPoints
                                            SupExtPoint3d.Save(OldPts, TarFul)
                                            OldPts.Clear()

                                        Case Else

                                    End Select

                                    OldGrd = Nothing

                                Case Is = "TIN"

                                    Dim OldTin As New TinSurface
                                    OldTin.LoadFile(SrcFul)
                                    '
                                    '   Write Target
                                    '
                                    Select Case ExpOpt

                                        Case Is = "GRD"
                                            Dim NewGrd As New GridSurface(GenDateTime.DateTimeKey, OldTin.Extents, TarSiz)
                                            NewGrd.ApplyTriangulation(OldTin)
                                            NewGrd.SaveFile(TarFul, Me.GrdOpt)

                                        ' A TIN source with a CSV export is written through the
                                        ' TIN's own SaveFile to the .csv path, unlike the single
                                        ' page, which uses SupExtPoint3d.Save.
                                        Case Is = "TIN", "PNT"
                                            OldTin.SaveFile(TarFul, Me.TinOpt)

                                        Case Else

                                    End Select

                                    OldTin = Nothing

                                Case Else

                            End Select
                            '
                            '   Display Status
                            '
                            Dim PctVal As String = Format((Idx / Me.MulGrd.Rows.Count) * 100, "") & "%"
                            SupExtEditor.SetStatus(SupExtEditor.ActEdt, PctVal)
                            GenSystem.DoEvents()

                        Next

                        ' Clears the editor status once every row has been processed.
                        SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
                        GenSystem.DoEvents()

                        Me.Close()

                    Else
                        MsgBox("No Files Selected", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                Else
                    MsgBox("No Output Format Specified", MsgBoxStyle.Exclamation, Me.Text)
                End If

            Case Else

        End Select

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Saves the output folder under the form's ObjKey so that MainForm_Load can restore it
        ' next time.
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "OutFol", Me.OutFol.Text)

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '
        '   Dark Theme Support
        '
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            ' Themes the form to match the editor when the editor uses a dark theme.
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        '
        '   Version
        '
        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If
        '
        '   Recall Settings
        '
        Me.OutFol.Text = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "OutFol", "")
        '
        '   Debug
        '
        If Debugger.IsAttached Then
            ' When a debugger is attached, the single page is preset to a TIN-to-TIN conversion.
            ' The explicit format assignments keep SrcFmt and TarFmt matching the checked radio
            ' buttons.
            Me.SrcFil.Text = "E:\MapData\Surfaces\ADF Files\hill_tin\tdenv.adf"
            Me.SrcTin.Checked = True
            Me.SrcFmt = "TIN"
            Me.TarFil.Text = "D:\Temp\Trash.mst"
            Me.TarTin.Checked = True
            Me.TarFmt = "TIN"
        End If
        '
        '   Prepare Multiple Convert
        '
        Me.MulFillOpts()

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, Me.ObjKey)
    End Sub

    Private Sub SrcGrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcGrd.Click
        Me.SrcFmt = "GRD"
    End Sub

    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click

        Dim SrcDlg As New System.Windows.Forms.OpenFileDialog

        ' The open-file filter follows the current source format, so the source radio must be set
        ' before browsing.
        Select Case Me.SrcFmt
            Case Is = "GRD"
                SrcDlg.Filter = GenSystem.ExtFilters(GridSupport.GrdImportFilters)
            Case Is = "TIN"
                SrcDlg.Filter = GenSystem.ExtFilters(TinSupport.TinImportFilters)
        End Select

        SrcDlg.Title = "Open Source File"

        If SrcDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.SrcFil.Text = SrcDlg.FileName
        End If


    End Sub

    Private Sub SrcTin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcTin.Click
        Me.SrcFmt = "TIN"
    End Sub

    Private Sub TarGrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarGrd.Click
        Me.TarFmt = "GRD"
    End Sub

    Private Sub TarCsv_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TarCsv.CheckedChanged
        Me.TarFmt = "CSV"
    End Sub

    ''' <summary>
    ''' Handles both source radio buttons. The target type is reset to match the source, so picking
    ''' a source defaults to a same-format conversion, and TarFmt is set to agree.
    ''' </summary>
    Private Sub SourceTypeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SrcGrd.CheckedChanged, SrcTin.CheckedChanged
        Me.TarGrd.Checked = Me.SrcGrd.Checked
        Me.TarTin.Checked = Me.SrcTin.Checked
        Me.TarFmt = IIf(Me.TarGrd.Checked, "GRD", "TIN")
    End Sub

    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click

        Dim TarDlg As New System.Windows.Forms.SaveFileDialog

        ' The save filter follows TarFmt. Any other value leaves the dialog without a filter.
        Select Case TarFmt
            Case Is = "GRD"
                TarDlg.Filter = GenSystem.ExtFilters(GridSupport.GrdExportFilters)
            Case Is = "TIN"
                TarDlg.Filter = GenSystem.ExtFilters(TinSupport.TinExportFilters)
            Case Is = "CSV"
                TarDlg.Filter = "Comma Separated Values File (*.csv)|*.csv"
        End Select

        TarDlg.Title = "Specify Target File"
        '
        '   Default False Let Option Handles It
        '
        TarDlg.OverwritePrompt = False

        If TarDlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            Me.TarFil.Text = TarDlg.FileName

            ' GrdOpt is updated only for a grid target with a .grd extension. It is derived from
            ' the filter picked in the dialog, so one extension can map to different output
            ' options.
            If Me.TarFmt = "GRD" Then
                If System.IO.Path.GetExtension(Me.TarFil.Text).ToUpper = ".GRD" Then
                    Dim StrFmt As String = GenForms.FilterString(TarDlg)
                    Me.GrdOpt = GridSupport.GrdOutputOption(StrFmt)
                End If
            End If

        End If


    End Sub

    Private Sub TarTin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarTin.Click
        Me.TarFmt = "TIN"
    End Sub

    Private Sub MulFillOpts()
        ' CSV is added by hand because neither export filter list includes it, and it is selected
        ' as the default.
        Dim Str0 As String = "Comma Separated Values X,Y,Z (*.csv)"
        Me.ExpFmt.Items.AddRange(GridSupport.GrdExportFilters.ToArray)
        Me.ExpFmt.Items.AddRange(TinSupport.TinExportFilters.ToArray)
        Me.ExpFmt.Items.Add(Str0)
        ' The combined grid and TIN export labels are sorted alphabetically with the CSV entry.
        Me.ExpFmt.Sorted = True
        Me.ExpFmt.Text = Str0

    End Sub

    Private Sub MulAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MulAdd.Click
        '
        '   Prompt User
        '
        Dim MulDlg As New System.Windows.Forms.OpenFileDialog
        MulDlg.Title = "Select Data Files"
        MulDlg.Filter = GenSystem.ExtFilters(GridSupport.GrdExportFilters)
        MulDlg.Multiselect = True

        If MulDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            '
            '   Add To Grid
            '
            For Each ObjFil As String In MulDlg.FileNames
                ' A trailing backslash is added so that Accept_Click can build the path by plain
                ' concatenation.
                Dim NamPth As String = System.IO.Path.GetDirectoryName(ObjFil) & "\"
                Dim NamFil As String = System.IO.Path.GetFileName(ObjFil)
                ' Rows are appended without a duplicate check, so a file picked twice is converted
                ' twice.
                Me.MulGrd.Rows.Add(NamFil, NamPth)
            Next
        End If

    End Sub

    Private Sub MulClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MulClr.Click
        ' Empties the batch list; Accept_Click then reports "No Files Selected".
        Me.MulGrd.Rows.Clear()
    End Sub

    Private Sub MulSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MulSel.Click
        '
        '   Variables
        '
        Dim Rsp As System.Windows.Forms.DialogResult
        '
        '   Ask
        '
        Dim FolDlg As New System.Windows.Forms.FolderBrowserDialog
        FolDlg.Description = "Select Folder"
        FolDlg.ShowNewFolderButton = False

        ' The browser opens at the current output folder when one is set.
        If Me.OutFol.Text.Length > 0 Then
            FolDlg.SelectedPath = Me.OutFol.Text
        End If

        Rsp = FolDlg.ShowDialog

        If Rsp = System.Windows.Forms.DialogResult.OK Then
            ' Leaving the dialog without OK keeps the previous folder.
            Me.OutFol.Text = FolDlg.SelectedPath
        End If

    End Sub

    ''' <summary>
    ''' Maps an extension, with or without a dot, to "PNT", "GRD" or "TIN" for writing, or to an
    ''' empty string when no export list matches. A three-character input is taken as the bare
    ''' extension, and anything else is treated as a path or dotted extension.
    ''' </summary>
    Private Function SurExpType(ByVal ChkStr As String) As String
        '
        '   Check Type Or Extension
        '
        Dim ExpStr As String = ""

        If ChkStr.Length = 3 Then
            ChkStr = ChkStr.ToUpper
        Else
            ChkStr = System.IO.Path.GetExtension(ChkStr).Replace(".", "").ToUpper
        End If

        ' CSV is checked first and never looked up in the filter lists.
        If ChkStr = "CSV" Then

            ExpStr = "PNT"

        Else

            ' Grid filters are searched before TIN filters, so an extension found in both counts
            ' as "GRD". InStrRev returns the match position, and any nonzero value counts as true.
            For Each ObjFmt As String In GridSupport.GrdExportFilters
                If InStrRev(ObjFmt.ToUpper, "*." & ChkStr) Then
                    ExpStr = "GRD"
                    Exit For
                End If
            Next

            If ExpStr = "" Then
                For Each ObjFmt As String In TinSupport.TinExportFilters
                    If InStrRev(ObjFmt.ToUpper, "*." & ChkStr) Then
                        ExpStr = "TIN"
                        Exit For
                    End If
                Next
            End If

        End If

        Return ExpStr

    End Function

    ''' <summary>
    ''' Mirrors SurExpType but searches the import filter lists, giving the type a source file
    ''' should be read as.
    ''' </summary>
    Private Function SurImpType(ByVal ChkStr As String) As String
        '
        '   Check Type Or Extension
        '
        Dim ImpStr As String = ""

        If ChkStr.Length = 3 Then
            ChkStr = ChkStr.ToUpper
        Else
            ChkStr = System.IO.Path.GetExtension(ChkStr).Replace(".", "").ToUpper
        End If

        If ChkStr = "CSV" Then

            ImpStr = "PNT"

        Else

            ' As with export, grid import filters take precedence over TIN import filters for a
            ' shared extension.
            For Each ObjFmt As String In GridSupport.GrdImportFilters
                If InStrRev(ObjFmt.ToUpper, "*." & ChkStr) Then
                    ImpStr = "GRD"
                    Exit For
                End If
            Next

            If ImpStr = "" Then
                For Each ObjFmt As String In TinSupport.TinImportFilters
                    If InStrRev(ObjFmt.ToUpper, "*." & ChkStr) Then
                        ImpStr = "TIN"
                        Exit For
                    End If
                Next
            End If

        End If

        ' An empty result sends the caller's Select Case to Case Else, so the file is neither read
        ' nor written.
        Return ImpStr

    End Function


End Class
