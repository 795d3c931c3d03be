Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Point file harvest: scans a folder (and, when asked, its subfolders) for point files of the
''' importable formats and indexes them, as the drawing harvest does for drawings: a comma
''' separated report of each file's point count and extents and, when asked, each file's extents
''' drawn as a labelled rectangle.
''' </summary>
Public Class PntFileHarvest
    Inherits Form

    ''' <summary>
    ''' Registry subkey under "MapWorks" holding this dialog's four remembered values: the folder,
    ''' the subfolder flag, the report path and the draw flag. New reads them back and Harvest
    ''' writes them.
    ''' </summary>
    Private ObjKey As String = "PntFilHar"
    Private SrcFol As TextBox
    Private SubFol As CheckBox
    Private RepFil As TextBox
    Private DrwExt As CheckBox

    ''' <summary>
    ''' Each row starts from its saved value or, the first time, from its default: an empty folder
    ''' and report path, with both check boxes ticked. Harvest is handed to the button row as the
    ''' action to run.
    ''' </summary>
    Public Sub New()
        Dim TblLyo As TableLayoutPanel = DialogRows.NewLayout(Me, "Point File Harvest")
        SrcFol = DialogRows.AddRow(TblLyo, "Folder:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "SrcFol", ""))})
        Dim FolBtn As Button = DialogRows.AddRow(TblLyo, "", New Button With {.Text = "Browse Folder ..."})
        AddHandler FolBtn.Click, Sub(sender As Object, e As EventArgs)
                                     ' The browser opens at whatever folder is typed in the box,
                                     ' and Cancel leaves that text unchanged.
                                     Using FolDlg As New FolderBrowserDialog
                                         FolDlg.SelectedPath = SrcFol.Text
                                         If FolDlg.ShowDialog = DialogResult.OK Then SrcFol.Text = FolDlg.SelectedPath
                                     End Using
                                 End Sub
        SubFol = DialogRows.AddRow(TblLyo, "", New CheckBox With {.Text = "Include Subfolders", .Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "SubFol", True))})
        RepFil = DialogRows.AddRow(TblLyo, "Report File:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "RepFil", ""))})
        DrwExt = DialogRows.AddRow(TblLyo, "", New CheckBox With {.Text = "Draw File Extents", .Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwExt", True))})
        DialogRows.AddButtons(Me, TblLyo, AddressOf Harvest)
    End Sub

    ''' <summary>
    ''' Returns False only when the folder does not exist, which leaves the settings unsaved and the
    ''' drawing untouched. Otherwise it returns True even when no file gave points, after echoing
    ''' how many matching files were harvested.
    ''' </summary>
    Private Function Harvest() As Boolean
        If Not Directory.Exists(SrcFol.Text) Then
            MsgBox("The folder does not exist.", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        ' Settings are saved only once the folder is known to exist, so a mistyped path is not
        ' remembered for next time.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SrcFol", SrcFol.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SubFol", SubFol.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "RepFil", RepFil.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwExt", DrwExt.Checked)
        Dim FilLst As New List(Of String)
        For Each FilNam As String In Directory.GetFiles(SrcFol.Text, "*.*", If(SubFol.Checked, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
            ' A file is kept only when GenSystem.ExtContains finds its extension among the point
            ' import filters; every other file matched by the wildcard is dropped here.
            If GenSystem.ExtContains(PointSupport.PntImportFilters, Path.GetExtension(FilNam)) Then FilLst.Add(FilNam)
        Next
        ' Sorting by full path fixes the order of both the report rows and the drawn rectangles.
        FilLst.Sort()
        ' The header is the first report line, which is why the closing count subtracts one.
        Dim RepLin As New List(Of String) From {"File,Points,MinEasting,MinNorthing,MaxEasting,MaxNorthing,MinElevation,MaxElevation"}
        ' Invariant formatting always writes a point as decimal separator, so 1234.5 becomes
        ' 1234.500 and never 1234,500, which would split into an extra field.
        Dim InvCul As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            ' The layer is looked up or added only when extents are drawn. The null id is never
            ' applied, because the drawing step tests the same check box.
            Dim LayOid As ObjectId = If(DrwExt.Checked, SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, "POINT-FILE-EXTENTS", -1), ObjectId.Null)
            For Each FilNam As String In FilLst
                Dim PntFil As New PointFile
                Try
                    ' A file whose import throws is echoed with its name and skipped. It still
                    ' counts in the total but not in the harvested number.
                    PntFil.Import(FilNam)
                Catch ex As System.Exception
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Path.GetFileName(FilNam) & "] " & ex.Message, True)
                    Continue For
                End Try
                ' A missing point list counts as zero points.
                Dim PntNum As Integer = If(PntFil.SurveyPoints Is Nothing, 0, PntFil.SurveyPoints.Count)
                ' Invalid files and files without points are skipped with no message.
                If Not PntFil.IsValid OrElse PntNum = 0 Then Continue For
                Dim FilExt As Extents3d = PntFil.Extents
                ' The path is quoted so that commas in folder names stay in one field. The fields
                ' follow the header: minimum X and Y, maximum X and Y, then minimum and maximum Z.
                RepLin.Add(String.Join(",", New String() {"""" & FilNam & """", PntNum.ToString,
                    FilExt.MinPoint.X.ToString("0.000", InvCul), FilExt.MinPoint.Y.ToString("0.000", InvCul),
                    FilExt.MaxPoint.X.ToString("0.000", InvCul), FilExt.MaxPoint.Y.ToString("0.000", InvCul),
                    FilExt.MinPoint.Z.ToString("0.000", InvCul), FilExt.MaxPoint.Z.ToString("0.000", InvCul)}))
                If DrwExt.Checked Then
                    Dim ExtPln As New Polyline
                    ExtPln.SetDatabaseDefaults()
                    ' The corners run anticlockwise from the minimum corner: extents (10,20) to
                    ' (50,80) give (10,20), (50,20), (50,80) and (10,80), and Closed adds the edge
                    ' back to the start. The rectangle lies flat at elevation zero.
                    ExtPln.AddVertexAt(0, New Point2d(FilExt.MinPoint.X, FilExt.MinPoint.Y), 0, 0, 0)
                    ExtPln.AddVertexAt(1, New Point2d(FilExt.MaxPoint.X, FilExt.MinPoint.Y), 0, 0, 0)
                    ExtPln.AddVertexAt(2, New Point2d(FilExt.MaxPoint.X, FilExt.MaxPoint.Y), 0, 0, 0)
                    ExtPln.AddVertexAt(3, New Point2d(FilExt.MinPoint.X, FilExt.MaxPoint.Y), 0, 0, 0)
                    ExtPln.Closed = True
                    ' Set after SetDatabaseDefaults so that the extents layer replaces the current
                    ' layer.
                    ExtPln.LayerId = LayOid
                    ModSpc.AppendEntity(ExtPln)
                    CurTrn.AddNewlyCreatedDBObject(ExtPln, True)
                    Dim ExtTxt As New DBText
                    ExtTxt.SetDatabaseDefaults()
                    ' Gives a label such as "site.txt (250)": the name without its folder, then
                    ' the point count.
                    ExtTxt.TextString = Path.GetFileName(FilNam) & " (" & PntNum & ")"
                    ExtTxt.Height = SupExtDatabase.ActDbs.Textsize
                    ' The baseline sits half a text height above the top-left corner: a height of
                    ' 2.5 and a top of 80 put it at 81.25.
                    ExtTxt.Position = New Point3d(FilExt.MinPoint.X, FilExt.MaxPoint.Y + ExtTxt.Height * 0.5, 0)
                    ExtTxt.LayerId = LayOid
                    ModSpc.AppendEntity(ExtTxt)
                    CurTrn.AddNewlyCreatedDBObject(ExtTxt, True)
                End If
            Next
            ' One commit covers all files, so an exception before it discards every rectangle and
            ' label from this run.
            CurTrn.Commit()
        End Using
        ' Written only after the drawing is committed and only when IsValid accepts the path. An
        ' existing file is overwritten, and when no file was harvested it holds just the header.
        If GenStrings.IsValid(RepFil.Text) Then File.WriteAllLines(RepFil.Text, RepLin.ToArray)
        ' With five matching files of which three gave points, this echoes "3 of 5".
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Point Files Harvested: " & (RepLin.Count - 1) & " of " & FilLst.Count, True)
        Return True
    End Function

End Class
