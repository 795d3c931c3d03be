Imports System.IO

''' <summary>
''' Shows a browser for drawing symbols. The subfolders of a symbol root folder, kept in the
''' registry, fill FolLst, and the .dwg files of the selected subfolder fill FilGrd with thumbnails
''' scaled by SclFac. Double-clicking a thumbnail sends an insert command for that file to the
''' active CAD editor, and a download button extracts a sample library into the root and then
''' reloads the folder list. The shared IsInit flag is true from construction until Load ends and
''' again while FillList rebuilds the list, and FillGrid does nothing while it is set. Most handlers
''' return early when no drawing document is open.
''' </summary>
Public Class GenSymMan
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Starts True so that selection and scale changes fired while the control is being built do
    ''' not rebuild the grid.
    ''' </summary>
    Private IsInit As Boolean = True
    Private ObjKey As String = "GenSymMan"
    ''' <summary>
    ''' Read once when the control is constructed, falling back to the default folder; FolSel_Click
    ''' later updates both this field and the registry.
    ''' </summary>
    Private SymFol As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "SymFol", MapDefault.GenSymFol))

    Private Sub FilGrd_CellContentDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles FilGrd.CellContentDoubleClick
        Dim InsNam As String

        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count = 0 Then Exit Sub

        ' Only the thumbnail column reacts; the full file path comes from the Tag of column 1,
        ' which FillGrid sets.
        If e.ColumnIndex = 0 Then
            Try
                ' If the editor window cannot be activated, the exception goes to the Catch, and
                ' nothing is inserted.
                AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt))

                InsNam = FilGrd.Item(1, e.RowIndex).Tag.ToString

                'INSERT BLOCK INTO CAD
                If SupExtEditor.ProductType(SupExtEditor.ActEdt) = SupExtEditor.ProductEnum.IntelliCAD Then
                    ' In this branch the path is quoted, written with forward slashes and ended by
                    ' a space, so C:\Sym\Road\Stop.dwg is sent as "C:/Sym/Road/Stop.dwg". Other
                    ' editors get the raw path between carriage returns.
                    InsNam = InsNam.Replace("\", "/")
                    SupExtEditor.SendCommand(SupExtEditor.ActEdt, "_-Insert """ & InsNam & """ ", False, True, True)
                Else
                    SupExtEditor.SendCommand(SupExtEditor.ActEdt, "_-Insert" & vbCr & InsNam & vbCr, False, True, True)
                End If
            Catch Ex As Exception
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable To Set Focus to CAD Engine !!!", True)
            End Try
        End If
    End Sub
    Private Sub FolLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FolLst.SelectedIndexChanged

        'EXIT IF NO CAD APPS
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count = 0 Then Exit Sub

        ' This is how the grid is refreshed after FillList, because setting SelectedIndex to 0
        ' raises this event once the flag is False again.
        If Not IsInit Then Call FillGrid()
    End Sub
    Private Sub FolSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FolSel.Click

        'EXIT IF NO CAD APPS
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count = 0 Then Exit Sub

        Using ObjDlg As New FolderBrowserDialog
            With ObjDlg
                .Description = "Select Symbol Folder"
                .ShowNewFolderButton = True
                ' The dialog opens at the current folder only when the saved value is a valid
                ' string.
                If DotNetSupp.GenStrings.IsValid(SymFol) Then .SelectedPath = SymFol

                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    SymFol = .SelectedPath
                    'SAVE TO REGISTRY
                    DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "SymFol", SymFol)
                    StaLab.Text = SymFol

                    'UPDATE FOLLST
                    WebLod.Enabled = True
                    ' If the new root has no subfolders, no index is selected, so the grid keeps
                    ' its old rows.
                    Call FillList()
                    If FolLst.Items.Count > 0 Then
                        FolLst.SelectedIndex = 0
                        SymInf.Enabled = True
                    End If
                End If

            End With
        End Using
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'COLOR ADJUSTMENT
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)

        'SET TEXT PROPERTY
        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If

        'IMAGE SCALE FACTOR
        SclFac.Text = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "SclFac", "0.3"))

        ' FillList clears IsInit at its end, so selecting index 0 below already fills the grid
        ' through the change event before the explicit FillGrid call.
        If DotNetSupp.GenStrings.IsValid(SymFol) Then
            If IO.Directory.Exists(SymFol) Then
                StaLab.Text = SymFol

                'ENABLE THE DOWNLOAD OPTION
                WebLod.Enabled = True

                'FILL THE FOLDER LIST
                Call FillList()

                'SELECT FIRST ENTRY
                If FolLst.Items.Count > 0 Then
                    FolLst.SelectedIndex = 0
                    SymInf.Enabled = True
                End If

                'FILL THE GRID
                Call FillGrid()
            Else
                ' In both failure branches the lists stay empty, but IsInit is still cleared at
                ' the end.
                StaLab.Text = "Symbol Folder Doesn't Exist!"
            End If
        Else
            StaLab.Text = "Use System Settings to set symbol folder!"
        End If
        ' From here on, user changes to the folder or scale rebuild the grid.
        IsInit = False
    End Sub
    Private Sub SclFac_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SclFac.SelectedIndexChanged
        'EXIT IF NO CAD APPS
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count = 0 Then Exit Sub

        Call FillGrid()
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        'EXIT IF NO CAD APPS
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count = 0 Then Exit Sub

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub SymInf_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SymInf.Click

        'EXIT IF NO CAD APPS
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count = 0 Then Exit Sub

        ' FilGrd.CurrentCell is Nothing when no row is selected, for example in an empty grid.
        If FilGrd.CurrentCell Is Nothing Then Exit Sub

        Dim FilNam As String = CStr(FilGrd.Item(1, FilGrd.CurrentCell.RowIndex).Tag)
        MsgBox(SupExtEditor.DwgInformation(FilNam), MsgBoxStyle.OkOnly, "Drawing Properties")
    End Sub
    Private Sub WebLod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WebLod.Click

        Dim SymUrl As String
        Dim AnsVal As MsgBoxResult
        Dim SymZip As String
        Dim TmrStr As DateTime

        'EXIT IF NO CAD APPS
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count = 0 Then Exit Sub

        ' Directory.Exists is False for an empty or invalid path, so this also covers a folder
        ' that was never set.
        If Not IO.Directory.Exists(SymFol) Then
            MsgBox("Select Symbol Folder First", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If

        AnsVal = MsgBox("Download Sample Symbol Library?" & vbCrLf & vbCrLf & _
                        "The drawing files will be extracted to the target" & vbCrLf & _
                        "folders, replacing existing files of the same name!", _
                        MsgBoxStyle.OkCancel, "MapWorks Symbols")
        If AnsVal <> MsgBoxResult.Ok Then Exit Sub

        SymUrl = "https://symbols.example/patches/symbols.zip"
        SymZip = Path.GetTempPath & "symbols.zip"
        ' File.Delete does not throw when the file is missing, so this only clears a copy left
        ' over from an earlier run.
        File.Delete(SymZip)

        ' One start time is used for both messages, so the extraction message reports the time
        ' elapsed since the download began.
        TmrStr = Microsoft.VisualBasic.Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Downloading Library ... ", False)
        ' DoEvents lets the echoed text appear before the synchronous download blocks the UI
        ' thread.
        DotNetSupp.GenSystem.DoEvents()
        My.Computer.Network.DownloadFile(SymUrl, SymZip)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Downloading Library ... " & Microsoft.VisualBasic.Now.Subtract(TmrStr).TotalSeconds.ToString("0.000 Seconds"), True)
        DotNetSupp.GenSystem.DoEvents()

        ' When no file arrives, the handler returns without extracting or reloading the list.
        If Not File.Exists(SymZip) Then Exit Sub
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Extracting Library ... ", False)
        DotNetSupp.GenSystem.DoEvents()
        DotNetSupp.GenCompression.DecompressZip(SymZip, SymFol)
        File.Delete(SymZip)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Extracting Library ... " & Microsoft.VisualBasic.Now.Subtract(TmrStr).TotalSeconds.ToString("0.000 Seconds"), True)
        DotNetSupp.GenSystem.DoEvents()

        'UPDATE
        Call FillList()
        If FolLst.Items.Count > 0 Then
            FolLst.SelectedIndex = 0
            SymInf.Enabled = True
        End If

    End Sub
    Private Sub FillGrid()
        If IsInit Then Exit Sub

        ' CSng throws if the scale text is not numeric; the default is 0.3.
        Dim ImgSiz As Single = CSng(SclFac.Text)
        Dim FilPat As String = SymFol & "\" & FolLst.Text
        Dim FilLst() As String = IO.Directory.GetFiles(FilPat, "*.dwg")
        Dim ImgMap As Bitmap
        Dim FilNam As String

        FilGrd.SuspendLayout()
        ' Images are collected before the rows are cleared and disposed afterwards, so no bitmap
        ' is released while a row still shows it.
        Dim OldImg As New System.Collections.Generic.List(Of Image)
        For Each OldRow As DataGridViewRow In FilGrd.Rows
            If TypeOf OldRow.Cells(0).Value Is Image Then OldImg.Add(CType(OldRow.Cells(0).Value, Image))
        Next
        FilGrd.Rows.Clear()
        For Each Img As Image In OldImg
            Img.Dispose()
        Next

        If FilLst.Length > 0 Then
            'SET THUMBNAIL TO SCALE * SIZE
            For Each FilNam In FilLst
                ImgMap = SupExtEditor.DwgBitmap(FilNam, ImgSiz)
                FilGrd.Rows.Add(ImgMap, Path.GetFileNameWithoutExtension(FilNam))
                ' The full path in the Tag is what the insert and the drawing-information handlers
                ' read.
                FilGrd.Item(1, FilGrd.RowCount - 1).Tag = FilNam
                ' Each row is made 15% taller than its thumbnail, so a 200-pixel image gets a
                ' 230-pixel row; rows with no image keep the default height.
                If Not ImgMap Is Nothing Then FilGrd.Rows(FilGrd.RowCount - 1).Height = CInt(ImgMap.Height * 1.15)
            Next
        End If

        FilGrd.ResumeLayout()
        FilGrd.AutoResizeColumns()
    End Sub
    Private Sub FillList()
        ' Setting the flag stops FolLst_SelectedIndexChanged from rebuilding the grid while items
        ' are cleared and added.
        IsInit = True
        FolLst.Items.Clear()
        Dim FolArr() As String = IO.Directory.GetDirectories(SymFol, "*.*")
        Dim FolNam As String
        For Each FolNam In FolArr
            ' Strips the root and its separator, so with root "C:\Sym\" the trimmed length is 6,
            ' and "C:\Sym\Road" becomes "Road". FillGrid adds the backslash back when it joins the
            ' root and this name.
            FolLst.Items.Add(FolNam.Substring(SymFol.TrimEnd("\"c).Length + 1))
        Next
        IsInit = False
    End Sub
End Class
