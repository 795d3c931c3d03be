' A folder browser that shows drives and folders in a tree, lists the files whose extensions match
' the point import filters, and previews a chosen file's survey points in a result grid. Splitter
' positions and the last folder are read from the registry on load and written on closing. While
' IsInit is True, the tree and grid handlers do nothing, so the code can rebuild those controls
' without firing them. The tree fills lazily: a node with subfolders gets a "." placeholder child,
' which is swapped for real children when the node is first expanded. Selecting a folder fills the
' file list. Clicking a file, changing the decimals or toggling the comma option previews the file
' again, and the toolbar exports the result grid.
Imports System.IO
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenFormat
Imports DotNetSupp.GenDataGrid

Public Class PntFileView
    ''' <summary>
    ''' FullPath of the last node DirTreAdd handled; a repeat call for the same node adds no
    ''' children, so the nodes are not added twice.
    ''' </summary>
    Private LstPth As String             'Temp Directory Tree Path
    Private WrkPth As String             'Working Path
    Private CurPth As String             'Current Path
    ''' <summary>
    ''' While True, the AfterExpand, AfterSelect, file click and FilLstFill handlers do nothing.
    ''' </summary>
    Private IsInit As Boolean            'Initialization Flag
    Private ObjKey As String = "PntFilVue"  'Object Key
    ''' <summary>
    ''' Subfolders whose full path matches an entry here are never added to the tree.
    ''' </summary>
    Private InvLst As New List(Of String) From {"C:\PerfLogs", "C:\$Recycle.Bin", "C:\Windows"} 'Filter List

    'Handle Cancel Button Click
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        ' The folder stored in the registry is CurPth, written in FormClosing, not WrkPth.
        WrkPth = CurPth
        Me.Close()
    End Sub

    'Handle Directory Tree State Change Event
    Private Sub DirTre_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DirTre.AfterExpand
        ' Only a node still holding its "." placeholder is filled; once real children exist, the
        ' first child is a folder and later expands skip this.
        If Not IsInit AndAlso e.Node.FirstNode.Text = "." Then
            DirTre.Nodes.Remove(e.Node.FirstNode)
            DirTreAdd(e.Node)
        End If
    End Sub

    'Handle Directory Tree Selection Change Event
    Private Sub DirTre_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DirTre.AfterSelect
        If Not IsInit Then
            ' A node with no children at all is filled on selection; its Name is its key, which is
            ' the full folder path, the drive root such as "C:\", or "Root".
            If e.Node.Nodes.Count = 0 Then DirTreAdd(e.Node)
            CurPth = DirTre.SelectedNode.Name
            FilLstFill()
        End If
    End Sub

    'Handle File Grid Click Event
    Private Sub FilLst_Click(sender As Object, e As System.EventArgs) Handles FilLst.Click
        If Not IsInit AndAlso FilLst.Rows.Count > 0 AndAlso FilLst.CurrentCell IsNot Nothing Then
            Dim SrcNam, SelNam As String
            ' Column 0 holds the file name, which is joined to the current folder, and only an
            ' existing file is previewed.
            SelNam = FilLst(0, FilLst.CurrentCell.RowIndex).Value
            SrcNam = CurPth + "\" + SelNam
            If File.Exists(SrcNam) Then Preview(SrcNam)
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    'Handle Form Closing Event
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("MapWorks", ObjKey, "MainSplit", SplCon.SplitterDistance)
        RegPutValue("MapWorks", ObjKey, "RightSplit", HorSpl.SplitterDistance)
        ' The My Computer node ("Root") and any path without a backslash are never stored, so the
        ' next load does not start there.
        If CurPth <> "Root" And InStr(CurPth, "\") > 0 Then RegPutValue("MapWorks", ObjKey, "WrkPth", CurPth)
    End Sub

    'Handle Form Load Event
    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu) 'Apply Dark Theme
        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " + Me.Text                     'Title 
        End If
        ' With no stored value, the splitter starts at a quarter of the form width, or of its
        ' height for the right split.
        SplCon.SplitterDistance = RegGetValue("MapWorks", ObjKey, "MainSplit", Me.Width * 0.25)
        HorSpl.SplitterDistance = RegGetValue("MapWorks", ObjKey, "RightSplit", Me.Height * 0.25)
        ' Falls back to the process current directory on first use.
        WrkPth = RegGetValue("MapWorks", ObjKey, "WrkPth", CurDir)
        CurPth = WrkPth
        DirTreInit()
        DirTreSet(CurPth)
        ' The search runs through all levels and matches on node keys, which hold full paths, so
        ' it finds the node DirTreSet expanded.
        Dim Nod As TreeNode() = DirTre.Nodes.Find(CurPth, True)
        If Nod.Length > 0 Then
            DirTre.SelectedNode = Nod(0)
            CurPth = DirTre.SelectedNode.Name
        End If
        FilLstFill()
        ' Deselects the first row so no file looks chosen until it is clicked.
        If FilLst.Rows.Count > 0 Then FilLst.Rows(0).Selected = False
        Cancel.Focus()
        IsInit = False
    End Sub

    'Handle Number of Decimals Change Event
    Private Sub NumDec_TextChanged(sender As Object, e As System.EventArgs) Handles NumDec.TextChanged
        ' Previews the current row again so the new decimal count shows.
        FilLst_Click(Nothing, Nothing)
    End Sub

    'Hanlde Tool Bar Copy Click Event 
    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        GenDataGrid.Copy(ResGrd)
    End Sub

    'Handle Tool Bar Send to Excel Click Event
    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SendToExcel(ResGrd, False)
    End Sub

    'Handle Tool Bar Display in Browser Click Event
    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(ResGrd)
    End Sub

    'Hanlde Tool Bar Save Click Event 
    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        SendToFile(ResGrd)
    End Sub

    'Handle Tool Bar Send To Table Click Event
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(ResGrd)
    End Sub

    'Handle Tool Bar Send To Word Click Event
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SendToWord(ResGrd, False)
    End Sub

    'Handle Use Comma
    Private Sub UseCom_Click(sender As Object, e As System.EventArgs) Handles UseCom.Click
        FilLst_Click(Nothing, Nothing)
    End Sub

    Private Sub DirTreAdd(ParNod As TreeNode)
        If ParNod IsNot Nothing Then
            If ParNod.FullPath <> LstPth Then
                Dim ChdNod As New TreeNode
                Dim DirNfo As New DirectoryInfo(ParNod.Name)
                Dim SubNfo As DirectoryInfo
                Dim Att As String
                For Each SubNfo In DirNfo.GetDirectories()
                    ' Child keys are full paths, so Nodes.Find can locate a folder by its path;
                    ' image index 5 is used for every folder.
                    If Not GenStrings.Contains(InvLst, SubNfo.FullName, True) Then
                        Att = SubNfo.Attributes.ToString
                        ' Attributes.ToString gives the flag names, e.g. "Hidden, Directory", so
                        ' this substring test drops hidden and system folders.
                        If Not Att.Contains("Hidden") AndAlso Not Att.Contains("System") Then
                            ChdNod = ParNod.Nodes.Add(SubNfo.FullName, SubNfo.Name, 5, 5)
                            Try
                                ' The placeholder is added only when at least one subfolder exists
                                ' (GetUpperBound is -1 for an empty array). A folder that refuses
                                ' access gets no placeholder and so shows no expand sign.
                                If SubNfo.GetDirectories().GetUpperBound(0) >= 0 Then ChdNod.Nodes.Add(".")
                            Catch ex As UnauthorizedAccessException
                            End Try
                        End If
                    End If
                Next
            End If
            ' Set even when the node was skipped.
            LstPth = ParNod.FullPath
        End If
    End Sub

    'Direcoty Tree init
    Private Sub DirTreInit()
        IsInit = True
        DirTre.Nodes.Clear()                                        'Clear Directory Tree
        ' The root key "Root" is the value CurPth takes when My Computer is selected.
        Dim ParNod As TreeNode = DirTre.Nodes.Add("Root", "My Computer", 0, 0)
        Dim DriLst As DriveInfo() = DriveInfo.GetDrives()
        Dim DriNfo As DriveInfo
        Dim DriNam, DisNam As String
        Dim ImaPos As Integer
        Dim CldNod As TreeNode
        For Each DriNfo In DriLst
            If DriNfo.IsReady Then
                ' The drive type picks the icon; CD drives and unlisted types share image 2.
                Select Case DriNfo.DriveType
                    Case DriveType.CDRom
                        ImaPos = 2
                    Case DriveType.Fixed
                        ImaPos = 1
                    Case DriveType.Network
                        ImaPos = 3
                    Case DriveType.Removable
                        ImaPos = 4
                    Case Else
                        ImaPos = 2
                End Select
                DriNam = DriNfo.RootDirectory.ToString.ToUpper
                ' E.g. root "C:\" and label "Data" give key "C:\" and text "Data (C:) ". The key
                ' keeps its trailing backslash to match the first segment DirTreSet builds.
                DisNam = DriNfo.VolumeLabel + " (" + Mid(DriNam, 1, Len(DriNam) - 1) + ") "
                CldNod = ParNod.Nodes.Add(DriNam, DisNam, ImaPos, ImaPos)
                ' Every ready drive gets a placeholder without checking for subfolders.
                CldNod.Nodes.Add(".")
            End If
        Next
        ParNod.Expand()
        IsInit = False
    End Sub

    'Set Directory Tree Select to Target Path
    Private Sub DirTreSet(TarFol As String)
        Dim ChdNod As TreeNode
        If Directory.Exists(TarFol) Then                         'Path Exists
            ChdNod = DirTre.Nodes(TarFol)
            If ChdNod Is Nothing Then                           'Expand Directory Tree
                Dim ParNod As TreeNode                          'Parent Node
                Dim StrArr() As String                          'String Array
                Dim StrTmp As String = ""                       'Temp 
                Dim StrCnt As Integer                           'String Count
                ' E.g. "D:\Survey\Jobs" splits into "D:", "Survey", "Jobs", so StrTmp becomes
                ' "D:\", then "D:\Survey", then "D:\Survey\Jobs", matching the keys from DriNam
                ' and SubNfo.FullName.
                StrArr = Split(TarFol, "\")                     'Create Array
                For StrCnt = 0 To UBound(StrArr)
                    If StrCnt = 0 Then
                        StrTmp += StrArr(StrCnt) + "\"
                    ElseIf StrCnt = 1 Then
                        StrTmp += StrArr(StrCnt)
                    Else
                        StrTmp += "\" + StrArr(StrCnt)
                    End If
                    Dim Nods As TreeNode() = DirTre.Nodes.Find(StrTmp, True)
                    If Nods.Length > 0 Then
                        ParNod = Nods(0)
                        ' Each level is filled and expanded before the next loop pass, so the next
                        ' level's node exists when Find looks for it.
                        DirTreAdd(ParNod)
                        ParNod.Expand()
                    End If
                Next
            End If
        End If
        ChdNod = DirTre.Nodes(TarFol)
        DirTre.SelectedNode = ChdNod
        DirTre.Focus()
    End Sub

    'Folder List Fill
    Private Sub FilLstFill()
        If Not IsInit AndAlso Directory.Exists(CurPth) Then     'DataGridFill
            FilLst.Rows.Clear()                                 'Clear Content
            Dim DirNfo As New DirectoryInfo(CurPth)             'Directory Info
            Dim FilNfo As FileInfo                              'File Information
            Dim FilNam, FilSiz, FilMod, FilTyp As String        'File Name, Size and Modified Date
            Dim FilExt As New List(Of String)                   'Extension List
            ' The filter string splits on ";" into patterns; a file matches when "*" plus its
            ' lower-case extension is one of them, e.g. ".TXT" gives "*.txt".
            FilExt.AddRange(ExtString(PntImportFilters).Split(";"))
            ' Keeps the grid's own events from acting while rows are added.
            IsInit = True
            For Each FilNfo In DirNfo.GetFiles("*.*")
                If FilExt.Contains("*" + FilNfo.Extension.ToLower) Then
                    FilNam = FilNfo.Name                        'File Name
                    ' Size is shown in kilobytes, e.g. 2,560 bytes gives "3 kb". Files under 512
                    ' bytes round to zero, which this format prints as "0 kb".
                    FilSiz = Format(FileLen(FilNfo.FullName) / 1024, "###,###,##0") + " kb"
                    FilMod = CStr(FilNfo.LastWriteTime)         'Modified Date
                    FilTyp = PntExtDesc(FilNfo.Extension)       'File Type
                    FilLst.Rows.Add(FilNam, FilSiz, FilMod, FilTyp)
                End If
            Next
            IsInit = False
        End If
    End Sub

    'Preview File
    Private Sub Preview(SrcNam As String)
        DatFrm.Text = "File Data [" + SrcNam + "]"
        Dim PntLst As List(Of SurveyPoint) = PntFileRead(SrcNam)
        If PntLst.Count > 0 Then
            Dim PNam, Nor, Eas, Elv, Des As String              'Point Name and Coordinates
            Dim Row, Col As Integer
            ResGrd.Rows.Clear()                                 'Clear Grid
            ResGrd.SuspendLayout()                              'Suspend Layout
            ' One format string, built from the decimals text and the comma option, is applied to
            ' northing, easting and elevation.
            Dim NumFmt As String = FormatStr(NumDec.Text, UseCom.Checked)                        'Decimal Format

            For Row = 0 To PntLst.Count - 1
                PNam = PntLst(Row).Point                        'Point Name
                Nor = Format(PntLst(Row).Northing, NumFmt)      'Northing
                Eas = Format(PntLst(Row).Easting, NumFmt)       'Easting
                Elv = Format(PntLst(Row).Elevation, NumFmt)     'Elevation
                Des = PntLst(Row).RawDescription                'Description
                ResGrd.Rows.Add(PNam, Nor, Eas, Elv, Des)       'Add Row
                ' E.g. row 49 of 200 gives 24.5, which CInt rounds to the even 24. The last row
                ' gives (n-1)/n, so the bar is set to 100 after the loop.
                SetValue(ProBar, CInt(Row / PntLst.Count * 100)) 'Progress Bar
            Next

            ' Every column except the last (description) is right aligned and sized to its
            ' contents.
            For Col = 0 To ResGrd.ColumnCount - 2               'Format Columns
                ResGrd.Columns(Col).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ResGrd.Columns(Col).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Next
            ResGrd.ResumeLayout()
            SetValue(ProBar, 100)                               'Progress Bar
        End If
        DatFrm.Text += " (" + CStr(ResGrd.Rows.Count) + ") Points"
    End Sub

    ''' <summary>
    ''' Returns the description of the first import filter whose text contains the extension,
    ''' compared in upper case, or an empty string when none matches. The description is the text
    ''' before the "(" minus the one character in front of it, trimmed; e.g. "Text Points (*.txt)"
    ''' has "(" at 13, so Mid takes 11 characters, "Text Points".
    ''' </summary>
    Private Function PntExtDesc(FilExt As String) As String
        Dim Ext As String = ""
        For Each Flt In PntImportFilters()
            If Flt.ToUpper.Contains(FilExt.ToUpper) Then
                Dim Idx As Integer = InStr(Flt, "(")
                Ext = Mid(Flt, 1, Idx - 2).Trim
                Exit For
            End If
        Next
        Return Ext
    End Function
End Class
