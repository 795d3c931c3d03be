Imports System.IO
Imports System.Windows.Forms
Imports DotNetSupp

''' <summary>
''' Surface multi processing: converts a list of surface files in one run to another format,
''' written beside each source (or into an output folder). Grids go to grid formats and
''' triangulations to TIN formats; a grid written as a TIN is triangulated from its nodes first.
''' </summary>
Public Class SurMultiProc
    Inherits Form

    ''' <summary>
    ''' Registry section, under "MapWorks", where the chosen output format and output folder are
    ''' stored between runs.
    ''' </summary>
    Private ObjKey As String = "SurMulPrc"
    Private FilLst As ListBox
    Private OutFmt As ComboBox
    Private OutFol As TextBox

    Public Sub New()
        Dim TblLyo As TableLayoutPanel = DialogRows.NewLayout(Me, "Surface Multi Processor")
        ' Multi-extended selection lets Remove Selected drop several files at once.
        FilLst = DialogRows.AddRow(TblLyo, "Files:", New ListBox With {.Height = 140, .SelectionMode = SelectionMode.MultiExtended})
        Dim AddBtn As Button = DialogRows.AddRow(TblLyo, "", New Button With {.Text = "Add Files ..."})
        AddHandler AddBtn.Click, AddressOf AddFiles
        Dim RemBtn As Button = DialogRows.AddRow(TblLyo, "", New Button With {.Text = "Remove Selected"})
        AddHandler RemBtn.Click, Sub(sender As Object, e As EventArgs)
                                     ' The selection is copied first because removing items from
                                     ' the list box changes SelectedItems while it is being
                                     ' enumerated.
                                     For Each SelItm As Object In New ArrayList(FilLst.SelectedItems)
                                         FilLst.Items.Remove(SelItm)
                                     Next
                                 End Sub
        OutFmt = DialogRows.AddRow(TblLyo, "Output Format:", New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList})
        Dim FmtLst As New List(Of String)
        ' Grid and TIN export filters share one sorted list. Whether the chosen text belongs to
        ' TinExportFilters later decides TIN or grid output.
        FmtLst.AddRange(GridSupport.GrdExportFilters)
        FmtLst.AddRange(TinSupport.TinExportFilters)
        FmtLst.Sort()
        OutFmt.Items.AddRange(FmtLst.ToArray)
        ' On a drop-down list, setting Text selects an item only when it matches one exactly.
        ' Otherwise SelectedIndex stays -1 and the next line falls back to the first format.
        OutFmt.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "OutFmt", ""))
        If OutFmt.SelectedIndex < 0 AndAlso OutFmt.Items.Count > 0 Then OutFmt.SelectedIndex = 0
        ' An empty folder means each output file is written beside its source.
        OutFol = DialogRows.AddRow(TblLyo, "Output Folder:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "OutFol", ""))})
        DialogRows.AddButtons(Me, TblLyo, AddressOf Process)
    End Sub

    ''' <summary>
    ''' Files already in the list are skipped, so each path is converted at most once per run.
    ''' </summary>
    Private Sub AddFiles(ByVal sender As Object, ByVal e As EventArgs)
        Using FilDlg As New OpenFileDialog
            Dim FltLst As New List(Of String)
            FltLst.AddRange(GridSupport.GrdImportFilters)
            FltLst.AddRange(TinSupport.TinImportFilters)
            FltLst.Sort()
            FilDlg.Filter = GenSystem.ExtFilters(FltLst)
            FilDlg.Multiselect = True
            FilDlg.Title = "Select Surface Files"
            If FilDlg.ShowDialog = DialogResult.OK Then
                For Each FilNam As String In FilDlg.FileNames
                    If Not FilLst.Items.Contains(FilNam) Then FilLst.Items.Add(FilNam)
                Next
            End If
        End Using
    End Sub

    Private Function Process() As Boolean
        If FilLst.Items.Count = 0 OrElse OutFmt.SelectedIndex < 0 Then
            MsgBox("Add files and choose an output format.", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        ' An empty folder is accepted. Only a folder that is named but does not exist stops the
        ' run.
        If GenStrings.IsValid(OutFol.Text) AndAlso Not Directory.Exists(OutFol.Text) Then
            MsgBox("The output folder does not exist.", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        ' The settings are saved before any conversion, so they persist even when every file
        ' fails.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutFmt", OutFmt.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutFol", OutFol.Text)
        ' The extension inside "Description (*.ext)".
        Dim FmtStr As String = OutFmt.Text
        ' For "ASCII Grid (*.asc)", LastIndexOf finds the "*", +1 starts at ".asc)", and the trim
        ' leaves ".asc", which ChangeExtension accepts with its dot.
        Dim OutExt As String = FmtStr.Substring(FmtStr.LastIndexOf("*.") + 1).TrimEnd(")"c)
        Dim TinOut As Boolean = TinSupport.TinExportFilters.Contains(FmtStr)
        ' The option is only passed to grid exports; TIN outputs ignore it.
        Dim FilOpt As Integer = GridSupport.GrdOutputOption(FmtStr)
        Dim DonCnt As Integer = 0
        For Each SrcFil As String In FilLst.Items
            ' For example, source C:\a\site.asc with folder D:\out and ".grd" gives
            ' D:\out\site.grd. With no folder it gives C:\a\site.grd.
            Dim TarFil As String = Path.ChangeExtension(If(GenStrings.IsValid(OutFol.Text), Path.Combine(OutFol.Text, Path.GetFileName(SrcFil)), SrcFil), OutExt)
            ' The full paths are compared case-insensitively. A target equal to its source is
            ' skipped and not counted, so a file is never written over itself.
            If String.Equals(Path.GetFullPath(TarFil), Path.GetFullPath(SrcFil), StringComparison.OrdinalIgnoreCase) Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Path.GetFileName(SrcFil) & "] Already In That Format", True)
                Continue For
            End If
            Dim SrcExt As String = Path.GetExtension(SrcFil)
            Dim DonOne As Boolean = False
            ' Grid import filters are checked first, so an extension listed in both kinds is read
            ' as a grid. An extension in neither leaves DonOne False and is reported as not
            ' converted.
            If GenSystem.ExtContains(GridSupport.GrdImportFilters, SrcExt) Then
                Dim SrcGrd As New GridFile
                SrcGrd.Import(SrcFil, False)
                If SrcGrd.IsValid Then
                    If TinOut Then
                        Dim NewTin As New TinSurface
                        NewTin.SetPoints(SrcGrd.Points)
                        ' AndAlso saves the file only when the triangulation was built.
                        DonOne = NewTin.Build(False) AndAlso NewTin.SaveFile(TarFil, 0)
                    Else
                        DonOne = SrcGrd.Export(TarFil, FilOpt)
                    End If
                End If
            ElseIf GenSystem.ExtContains(TinSupport.TinImportFilters, SrcExt) Then
                If TinOut Then
                    Dim SrcTin As New TinFile
                    SrcTin.Import(SrcFil, False)
                    DonOne = SrcTin.IsValid AndAlso SrcTin.Export(TarFil, 0)
                Else
                    ' A TIN-to-grid request is reported here and counted as not converted.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Path.GetFileName(SrcFil) & "] A Triangulation Needs A Grid Cell Size, Use Surface Convert", True)
                End If
            End If
            If DonOne Then DonCnt += 1
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Path.GetFileName(SrcFil) & "] " & If(DonOne, "Written: " & TarFil, "Not Converted"), True)
        Next
        ' The total counts every listed file, including skipped and failed ones.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Files Converted: " & DonCnt & " of " & FilLst.Items.Count, True)
        Return True
    End Function

End Class
