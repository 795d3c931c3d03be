' Lets the user browse folders for surface files and show the selected file's extents in the
' active drawing. The folder tree loads lazily: drives sit under a "My Computer" root, and each
' unopened folder holds a "." placeholder child that is swapped for real subfolders when it is
' expanded. Selecting a folder sets CurPth and refills the file list with files whose extensions
' appear in the grid or TIN import filters. Clicking a row passes the full path to Preview. The
' IsInit flag mutes the tree and list handlers while they are rebuilt. The working folder and
' splitter width are kept in the registry between sessions.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Handlers share CurPth as the folder being shown and IsInit as the guard against reacting to
''' events raised while controls are filled.
''' </summary>
Public Class SurReview

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Declare variables

    Private LstPth As String
    ''' <summary>
    ''' Starts True so tree and list events raised before DirTreInit and MainForm_Load finish do
    ''' nothing.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' CurPth is both the folder whose files are listed and the key of the selected tree node;
    ''' WrkPth is the folder remembered in the registry.
    ''' </summary>
    Private WrkPth As String, CurPth As String, CurFil As String
    ''' <summary>
    ''' ExtProcess reads only the X and Y of MinPnt and MaxPnt as opposite corners of the extent
    ''' rectangle.
    ''' </summary>
    Private GrdHed As GridHeader, GrdDat(,) As Double, TinHed As OldHeader, TinPts() As Point3d,
    TinLnk() As TinTriangle, TinEdg() As TinEdge, MinPnt As Point3d, MaxPnt As Point3d
    ''' <summary>
    ''' Used both as the registry subkey for this form's settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SurFilRev"

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Cancel form

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        WrkPth = CurPth
        Me.Close()

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Copy file name to clipboard

    Private Sub CpyClp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CpyClp.Click

        Clipboard.SetText(CurFil)

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Add children to parent node

    Private Sub DirTreAdd(ByVal ParNod As TreeNode)

        ' Node keys are full folder paths, so ParNod.Name gives the directory whose subfolders are
        ' read.
        If ParNod IsNot Nothing Then
            If ParNod.FullPath <> LstPth Then
                Dim ChiNod As New TreeNode, ParDir As New IO.DirectoryInfo(ParNod.Name)
                ' The attribute test below is an exact match on the whole value, not a flag test,
                ' so a folder carrying any combination not in this list is left out.
                Dim SubDir As IO.DirectoryInfo, AttLst As New List(Of Integer) From {16, 17, 48, 8208, 8240}, SubAry As IO.DirectoryInfo() = {}
                Try
                    ' An unreadable folder leaves SubAry empty, so the node simply gets no
                    ' children.
                    SubAry = ParDir.GetDirectories()
                Catch ex As UnauthorizedAccessException
                End Try
                For Each SubDir In SubAry
                    If AttLst.Contains(SubDir.Attributes) Then
                        ChiNod = ParNod.Nodes.Add(SubDir.FullName, SubDir.Name, 5, 5)
                        Try
                            ' A folder that has subfolders gets a "." placeholder so the tree
                            ' shows an expand box without reading deeper levels yet.
                            If SubDir.GetDirectories().GetUpperBound(0) >= 0 Then ChiNod.Nodes.Add(".")
                        Catch ex As UnauthorizedAccessException
                        End Try
                    End If
                Next SubDir
            End If
            ' Recorded even when nothing was added, so only the most recent node is protected from
            ' a repeat load.
            LstPth = ParNod.FullPath
        End If

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Process events

    Private Sub DirTre_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DirTre.AfterExpand

        If Not IsInit Then
            ' A first child of "." means the node has not been loaded yet; removing the
            ' placeholder before DirTreAdd leaves only real subfolders.
            If e.Node.FirstNode.Text = "." Then
                DirTre.Nodes.Remove(e.Node.FirstNode)
                DirTreAdd(e.Node)
            End If
        End If

    End Sub

    Private Sub DirTre_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DirTre.AfterSelect

        If Not IsInit Then
            ' A node with no children at all, neither placeholder nor subfolders, is given one
            ' load attempt when selected.
            If e.Node.Nodes.Count = 0 Then DirTreAdd(e.Node)
            ' For the top node this is "Root", which is not a folder, so FileListFill leaves the
            ' list unchanged and the closing handler does not save it.
            CurPth = DirTre.SelectedNode.Name
            FileListFill()
            ' Clearing the current cell means no file is previewed until the user clicks a row.
            FilLst.CurrentCell = Nothing
        End If

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Initialize list of roots

    Private Sub DirTreInit()

        Dim RtnNod As TreeNode, Drives() As IO.DriveInfo, LclDriv As IO.DriveInfo, RawPth As String, LngPth As String, IcoIdx As Short, TrvNod As TreeNode

        ' Initialize controls
        IsInit = True
        ' Clearing the tree also clears the selection, so IsInit is raised first to keep
        ' AfterSelect from acting on a half-built tree.
        DirTre.Nodes.Clear()
        ' Get drives
        RtnNod = DirTre.Nodes.Add("Root", "My Computer", 0, 0)
        Drives = IO.DriveInfo.GetDrives()
        For Each LclDriv In Drives
            If LclDriv.IsReady Then
                Select Case LclDriv.DriveType
                    Case IO.DriveType.CDRom
                        IcoIdx = 2
                    Case IO.DriveType.Fixed
                        IcoIdx = 1
                    Case IO.DriveType.Network
                        IcoIdx = 3
                    Case IO.DriveType.Removable
                        IcoIdx = 4
                    Case Else
                        IcoIdx = 2
                End Select
                RawPth = LclDriv.RootDirectory.ToString().ToUpper()
                ' For a root of "C:\" the trailing backslash is cut, giving a label such as "Data
                ' (C:) ", while the node key stays "C:\" to match the path keys DirTreSet builds.
                LngPth = LclDriv.VolumeLabel & " (" & Mid$(RawPth, 1, Len(RawPth) - 1) & ") "
                TrvNod = RtnNod.Nodes.Add(RawPth, LngPth, IcoIdx, IcoIdx)
                ' Every ready drive gets a placeholder without checking for subfolders, so
                ' expanding an empty drive just removes it.
                TrvNod.Nodes.Add(".")
            End If
        Next LclDriv
        ' Expand root
        RtnNod.Expand()
        ' Reset flags
        IsInit = False

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Set defined tree path

    Private Sub DirTreSet(ByVal TarFol As String)

        Dim FolPrt As String(), TrgNod As TreeNode, ParNod As TreeNode, FndNod() As TreeNode, LclKey As String = ""
        Dim I As Int16

        ' Check for path
        If IO.Directory.Exists(TarFol) Then
            ' The tree will initially contain only the root node.
            ' Check for target path in tree above root
            TrgNod = DirTre.Nodes(TarFol)
            ' If the tree doesn't contain the target, get it.
            If TrgNod Is Nothing Then
                ' Rebuilds node keys one level at a time; "C:\Data\Surveys" splits into "C:",
                ' "Data", "Surveys" and gives keys "C:\", "C:\Data" and "C:\Data\Surveys",
                ' matching the drive key format and DirectoryInfo.FullName.
                FolPrt = Split(TarFol, "\")
                For I = 0 To UBound(FolPrt)
                    If I = 0 Then
                        LclKey = LclKey & FolPrt(I) & "\"
                    ElseIf I = 1 Then
                        LclKey = LclKey & FolPrt(I)
                    Else
                        LclKey = LclKey & "\" & FolPrt(I)
                    End If
                    ' Find searches the whole tree, so each level is found once its parent has
                    ' been loaded in the previous pass.
                    FndNod = DirTre.Nodes.Find(LclKey, True)
                    If FndNod.Length > 0 Then
                        ParNod = FndNod(0)
                        ' Loading before Expand sets LstPth, so the AfterExpand that follows only
                        ' strips the placeholder and does not add the children again.
                        DirTreAdd(ParNod)
                        ParNod.Expand()
                    End If
                Next I
            End If
        End If
        ' Reset to see target node
        TrgNod = DirTre.Nodes(TarFol)
        DirTre.SelectedNode = TrgNod
        DirTre.Focus()

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Extent commands

    Private Sub ExtDrw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtDrw.Click

        ExtProcess("D")

    End Sub

    Private Sub ExtSho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtSho.Click

        ExtProcess("S")

    End Sub

    Private Sub ExtZom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtZom.Click

        ExtProcess("Z")

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** File Review Process

    Private Sub FilLst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilLst.Click

        Dim RawFil As String, LngFil As String

        ' Make sure list is populated
        If IsInit = True Then Exit Sub
        ' Clicks on an empty list or outside any row leave the preview as it is.
        If FilLst.Rows.Count = 0 Then Exit Sub
        If FilLst.CurrentCell Is Nothing Then Exit Sub
        ' Get name of selected file
        RawFil = CStr(FilLst(0, FilLst.CurrentCell.RowIndex).Value)
        ' Column 0 holds the bare file name added by FileListFill, so joining it to CurPth gives
        ' the full path.
        LngFil = CurPth & "\" & RawFil
        ' Check for file
        If Not IO.File.Exists(LngFil) Then Exit Sub
        ' Display file attributes
        Preview(LngFil)

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Fill file list for current path

    Private Sub FileListFill()

        If IsInit = True Then Exit Sub
        If Not IO.Directory.Exists(CurPth) Then Exit Sub
        FilLst.Rows.Clear()
        Dim RawNam As String, LngSiz As String, VerDat As String, TypDsc As String, ParDir As New IO.DirectoryInfo(CurPth), FilTyp As New List(Of String)
        ' Filter entries take the form "*.ext"; extensions are compared without regard to case.
        FilTyp.AddRange(ExtString(GrdImportFilters()).Split(";"c))
        ' Grid and TIN extensions share one list, so a file matching either format is shown.
        FilTyp.AddRange(ExtString(TinImportFilters()).Split(";"c))
        ' Set initialization flag so all redundant events don't fire
        IsInit = True
        Dim LclFil As IO.FileInfo, FilAry As IO.FileInfo() = {}
        Try
            FilAry = ParDir.GetFiles("*.*")
        Catch ex As UnauthorizedAccessException
        End Try
        For Each LclFil In FilAry
            ' For "Site.TIN" the extension ".TIN" becomes "*.TIN", which matches a "*.tin" filter
            ' entry because the comparison ignores case.
            If FilTyp.Exists(Function(T) String.Equals(T, "*" & LclFil.Extension, StringComparison.OrdinalIgnoreCase)) Then
                RawNam = LclFil.Name
                ' Sizes are whole kilobytes with grouping, so 2,560,000 bytes shows as "2,500 kb"
                ' and files under 512 bytes show "0 kb".
                LngSiz = Format(FileLen(LclFil.FullName) / 1024, "###,###,##0") & " kb"
                VerDat = CStr(LclFil.LastWriteTime)
                TypDsc = SurImpFmtDesc(LclFil.Extension)
                FilLst.Rows.Add(RawNam, LngSiz, VerDat, TypDsc)
            End If
        Next LclFil
        IsInit = False

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Form help

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click

        ShowHelp(ActEdt(), ObjKey)

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Form close

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Save registry settings
        If Not CurPth = "Root" And InStr(CurPth, "\") > 0 Then RegPutValue("MapWorks", ObjKey, "WrkPth", CurPth)
        RegPutValue("MapWorks", ObjKey, "HdrOnl", HdrOnl.Checked)
        RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Form load

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim TreNod() As TreeNode

        ' Set look
        If DarkTheme(ActEdt()) Then SetDark(Me, AppUseBlu)
        ' Set caption
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        ' Get registry settings
        WrkPth = CStr(RegGetValue("MapWorks", ObjKey, "WrkPth", CurDir()))
        ' When no value is stored, the current panel width is used, so the splitter stays where
        ' the designer put it.
        SplCon.SplitterDistance = CInt(RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width))
        ' Initialize tree
        CurPth = WrkPth
        DirTreInit()
        ' DirTreInit clears IsInit, so the expansions made here already run the AfterExpand
        ' handler.
        DirTreSet(CurPth)
        ' Selecting the found node raises AfterSelect; CurPth is then taken from the node key so
        ' it matches the tree exactly.
        TreNod = DirTre.Nodes.Find(CurPth, True)
        If TreNod.Length > 0 Then
            DirTre.SelectedNode = TreNod(0)
            CurPth = DirTre.SelectedNode.Name
        End If
        ' Initialize file list
        FileListFill()
        ' IsInit is cleared after this point, and no row is selected, so nothing is previewed when
        ' the form opens.
        FilLst.CurrentCell = Nothing
        IsInit = False
        ' Set focus
        Cancel.Focus()

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Toolbar actions

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click

        SendToClipboard(ResGrd)

    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click

        SendToFile(ResGrd)

    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click

        SendToBrowser(ResGrd)

    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click

        If FilLst.CurrentCell Is Nothing Then Exit Sub
        ' The table export gets the full file path with forward slashes in the grid's Tag.
        ResGrd.Tag = (CurPth & "\" & FilLst(0, FilLst.CurrentCell.RowIndex).Value).Replace("\", "/")
        SendToTable(ResGrd)

    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        SendToExcel(ResGrd, False)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        SendToWord(ResGrd, False)

    End Sub

    ' *************************************************************************************************************
    ' *************************************************************************************************************
    ' ***** Extent process

    Private Sub ExtProcess(ProCmd As String)

        ' The corners are copied into locals, so every branch works from the same two points.
        Dim LclPt3 As Point3d, OrgPt As Point3d = MinPnt, ExtPt As Point3d = MaxPnt, LclTrs As Transaction, LclPly As Polyline,
        LclBtr As BlockTableRecord

        Select Case ProCmd
            Case "D"
                LclTrs = ActDbs().TransactionManager.StartTransaction()
                Using LclTrs
                LclBtr = ModelSpace(ActDbs(), OpenMode.ForWrite)
                ' Four vertices are made in the order min, (min X, max Y), max, (max X, min Y);
                ' for MinPnt (0,0) and MaxPnt (100,50) this gives (0,0), (0,50), (100,50),
                ' (100,0), and Closed adds the last side.
                LclPly = New Polyline(4)
                LclPly.SetDatabaseDefaults()
                LclPly.ColorIndex = ColorByLayer
                LclPly.Closed = True
                LclPly.AddVertexAt(0, New Point2d(OrgPt.X, OrgPt.Y), 0, 0, 0)
                LclPly.AddVertexAt(1, New Point2d(OrgPt.X, ExtPt.Y), 0, 0, 0)
                LclPly.AddVertexAt(2, New Point2d(ExtPt.X, ExtPt.Y), 0, 0, 0)
                LclPly.AddVertexAt(3, New Point2d(ExtPt.X, OrgPt.Y), 0, 0, 0)
                LclBtr.AppendEntity(LclPly)
                ' The new polyline must be registered with the transaction as well as appended,
                ' and the Commit below keeps it when the Using block disposes the transaction.
                LclTrs.AddNewlyCreatedDBObject(LclPly, True)
                LclTrs.Commit()
                End Using
            Case "S"
                ' Traces the same rectangle as four segments through GrDraw with Z set to zero,
                ' without adding anything to the database; UpdateScreen then refreshes the view.
                LclPt3 = New Point3d(OrgPt.X, OrgPt.Y, 0)
                GrDraw(LclPt3, New Point3d(OrgPt.X, ExtPt.Y, 0), 1, True)
                LclPt3 = New Point3d(OrgPt.X, ExtPt.Y, 0)
                GrDraw(LclPt3, New Point3d(ExtPt.X, ExtPt.Y, 0), 1, True)
                LclPt3 = New Point3d(ExtPt.X, ExtPt.Y, 0)
                GrDraw(LclPt3, New Point3d(ExtPt.X, OrgPt.Y, 0), 1, True)
                LclPt3 = New Point3d(ExtPt.X, OrgPt.Y, 0)
                GrDraw(LclPt3, New Point3d(OrgPt.X, OrgPt.Y, 0), 1, True)

                ActEdt().UpdateScreen()
            Case "Z"
                ZoomWindow(ActEdt(), OrgPt, ExtPt, 0.1F)
        End Select

        ' Lets pending window messages run so the form and drawing repaint before control returns.
        DoEvents()

    End Sub

End Class
