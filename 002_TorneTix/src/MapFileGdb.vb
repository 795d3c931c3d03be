Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp

''' <summary>
''' File geodatabase import: the feature classes of a .gdb folder are converted to shape files by
''' GDAL's ogr2ogr (Debian package gdal-bin, OpenFileGDB driver) and read with MapFile.Import, each
''' onto a layer named after its feature class (with an optional prefix).
''' </summary>
Public Class MapFileGdb
    Inherits Form

    ''' <summary>
    ''' Registry key under "MapWorks" that holds the last folder and layer prefix, so the dialog
    ''' reopens with them.
    ''' </summary>
    Private ObjKey As String = "MapFilGdb"
    Private GdbFol As TextBox
    Private LayPre As TextBox

    ''' <summary>
    ''' Builds the dialog. Each text box starts from its stored registry value: the folder defaults
    ''' to empty and the prefix to "GDB-". ImportGdb is handed to DialogRows.AddButtons as the
    ''' button action.
    ''' </summary>
    Public Sub New()
        Dim TblLyo As TableLayoutPanel = DialogRows.NewLayout(Me, "File Geodatabase Import")
        GdbFol = DialogRows.AddRow(TblLyo, "Geodatabase:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "GdbFol", ""))})
        Dim FolBtn As Button = DialogRows.AddRow(TblLyo, "", New Button With {.Text = "Browse (.gdb folder) ..."})
        AddHandler FolBtn.Click, Sub(sender As Object, e As EventArgs)
                                     Using FolDlg As New FolderBrowserDialog
                                         ' The browser opens at the typed path, and cancelling
                                         ' leaves the text unchanged.
                                         FolDlg.SelectedPath = GdbFol.Text
                                         If FolDlg.ShowDialog = DialogResult.OK Then GdbFol.Text = FolDlg.SelectedPath
                                     End Using
                                 End Sub
        LayPre = DialogRows.AddRow(TblLyo, "Layer Prefix:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "LayPre", "GDB-"))})
        DialogRows.AddButtons(Me, TblLyo, AddressOf ImportGdb)
    End Sub

    ''' <summary>
    ''' Returns False when the folder is missing, when ogr2ogr cannot be started or when it exits
    ''' with an error. Returns True once the entities are committed.
    ''' </summary>
    Private Function ImportGdb() As Boolean
        If Not Directory.Exists(GdbFol.Text) Then
            MsgBox("The geodatabase folder does not exist.", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        ' Settings are stored only after the folder check passes, before any conversion is tried.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GdbFol", GdbFol.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "LayPre", LayPre.Text)
        ' Each run gets a new folder named with a GUID. Every .shp file in it is imported below,
        ' so shape files from earlier runs cannot mix in.
        Dim TmpFol As String = Path.Combine(Path.GetTempPath, "MapFileGdb_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(TmpFol)
        Try
            ' With a folder as destination and the "ESRI Shapefile" format, ogr2ogr writes one
            ' shape file per feature class, and those file names become the layer names. Both
            ' paths are quoted so they may contain spaces.
            Dim ConPrc As New ProcessStartInfo("ogr2ogr", "-f ""ESRI Shapefile"" """ & TmpFol & """ """ & GdbFol.Text & """")
            ConPrc.UseShellExecute = False
            ConPrc.CreateNoWindow = True
            ConPrc.RedirectStandardError = True
            Try
                Using ConRun As Process = Process.Start(ConPrc)
                    ' Standard error is read to its end before waiting, so its text is at hand for
                    ' the report when the exit code is nonzero.
                    Dim ErrTxt As String = ConRun.StandardError.ReadToEnd
                    ConRun.WaitForExit()
                    If ConRun.ExitCode <> 0 Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Geodatabase Not Read: " & ErrTxt.Trim, True)
                        Return False
                    End If
                End Using
            Catch ex As System.ComponentModel.Win32Exception
                ' Process.Start raises Win32Exception when it cannot find or run the executable,
                ' which is reported here as GDAL not being installed.
                MsgBox("Reading a file geodatabase needs GDAL's ogr2ogr (gdal-bin).", MsgBoxStyle.Exclamation, Text)
                Return False
            End Try
            Dim EntCnt As Integer = 0
            ' Every feature class goes into model space inside one transaction, so entities reach
            ' the drawing only if Commit is reached.
            Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                For Each ShpFil As String In Directory.GetFiles(TmpFol, "*.shp")
                    ' The layer name is the prefix plus the shape file's base name. For example,
                    ' prefix "GDB-" and "roads.shp" give layer "GDB-roads".
                    Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayPre.Text & Path.GetFileNameWithoutExtension(ShpFil), -1)
                    Dim MapDat As New MapFile
                    ' LayerId is set before Import so that the imported entities are created on
                    ' this layer.
                    MapDat.LayerId = LayOid
                    MapDat.Import(ShpFil)
                    ' A shape file that could not be read adds nothing, and the loop moves on to
                    ' the next one.
                    If Not MapDat.IsValid Then Continue For
                    For Each MapEnt As Entity In MapDat.Entities
                        ModSpc.AppendEntity(MapEnt)
                        ' Each entity is first appended to model space and then registered with
                        ' the transaction as a newly created object.
                        CurTrn.AddNewlyCreatedDBObject(MapEnt, True)
                        EntCnt += 1
                    Next
                Next
                CurTrn.Commit()
            End Using
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Geodatabase Objects Added: " & EntCnt, True)
            Return True
        Finally
            Try
                ' The Finally removes the temporary folder on every exit, including the early
                ' returns after a failed conversion. An IOException while deleting is ignored so
                ' that it does not replace the import's result.
                Directory.Delete(TmpFol, True)
            Catch ex As IOException
            End Try
        End Try
    End Function

End Class
