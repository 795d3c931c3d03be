' Imports a list of map files into model space of the active AutoCAD drawing through a grid-driven
' dialog. Files are added with an open-file dialog, and each row records the file name, layer
' name, detected projection code and folder. Accept loads each row through MapFile, optionally
' keeps only entities that touch a limits window, and appends them in one transaction. When the
' row's code differs from the drawing's code, the appended entities are reprojected, and DBPoints
' carrying a name or point xdata key become survey points. Two toolbar check states are read from
' the registry on load and written back on closing.
Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class MapImport

    ''' <summary>
    ''' Shared key that names this dialog's registry section and its help topic.
    ''' </summary>
    Private ObjKey As String = "MapFilImp"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click

        ' An empty grid only shows a message, so no transaction is opened.
        If PrcGrd.RowCount > 0 Then
            Dim EntExt As Extents3d = New Extents3d
            Dim DbsLim As Extents3d = New Extents3d
            ' DbsLim stays an empty Extents3d unless limits are on. CDbl throws on non-numeric
            ' limit text before any transaction starts.
            If LimApp.Checked Then
                Dim FrtPnt As Point3d = New Point3d(CDbl(LimLlx.Text), CDbl(LimLly.Text), 0#)
                Dim ScnPnt As Point3d = New Point3d(CDbl(LimUrx.Text), CDbl(LimUry.Text), 0#)
                DbsLim = New Extents3d(FrtPnt, ScnPnt)
            End If
            Dim MapDbs As Database = Application.DocumentManager.MdiActiveDocument.Database()
            ' One transaction covers every row and is committed only after the last one, so an
            ' exception in any row leaves the Using block uncommitted and discards all rows'
            ' entities.
            Using OnceTrn As Transaction = MapDbs.TransactionManager.StartTransaction()
                Using SpnBtr As BlockTableRecord = ModelSpace(ActDbs(), OpenMode.ForWrite)
                    Dim FrmCod As String = ""
                    ' FrmCod stays empty when TbrSys is disabled, which MainForm_Load does for a
                    ' drawing without a valid code. The code comparisons below then fail and
                    ' entities are inserted untransformed.
                    If TbrSys.Enabled Then FrmCod = DwgCodeGet()
                    For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
                        StaLbl.Text = "Processing: " & PrcGrd.Item(0, RowIdx).Value
                        GenSystem.DoEvents()
                        ' Column layout follows TbrOpn_Click: 0 is the name with extension, 1 is
                        ' the base name, 2 is the projection code and 3 is the folder ending in a
                        ' backslash. Joining 3 and 0 rebuilds the full path.
                        Dim DwgFil As String = PrcGrd.Item(3, RowIdx).Value & PrcGrd.Item(0, RowIdx).Value
                        Dim LayNam As String = CStr(PrcGrd.Item(1, RowIdx).Value)
                        Dim ToCod As String = CStr(PrcGrd.Item(2, RowIdx).Value)
                        Dim MapLay As ObjectId = LayerAdd(MapDbs, LayNam, -1)
                        Dim FilDat As MapFile = New MapFile()
                        FilDat.LayerId = MapLay : FilDat.Extended = TbrInf.Checked : FilDat.Import(DwgFil)
                        If FilDat.IsValid Then
                            Dim FilExt As Extents3d = New Extents3d()
                            Dim EntLst As New List(Of ObjectId)
                            If Not LimApp.Checked Then
                                AppUpdAct = True
                                For Each MapEnt As Entity In FilDat.Entities()
                                    FilExt.AddExtents(MapEnt.GeometricExtents())
                                    SpnBtr.AppendEntity(MapEnt) : OnceTrn.AddNewlyCreatedDBObject(MapEnt, True)
                                    ' Only the ObjectId is kept after appending; the entities are
                                    ' reopened by id later for reprojection and point conversion.
                                    EntLst.Add(MapEnt.ObjectId) : MapEnt.Dispose()
                                Next MapEnt
                                AppUpdAct = False
                            Else
                                ' The limits are typed in drawing coordinates, but entities are
                                ' still in the file's system here. The window is therefore
                                ' converted from FrmCod to ToCod before testing.
                                Dim LimExt As New Extents3d(DbsLim.MinPoint(), DbsLim.MaxPoint())
                                If IsValid(ToCod) AndAlso IsValid(FrmCod) AndAlso UCase(ToCod) <> UCase(FrmCod) Then
                                    LimExt = TransformExtents(FrmCod, ToCod, LimExt)
                                End If
                                For Each MapEnt As Entity In FilDat.Entities()
                                    ' An entity is kept as soon as any one of its points lies
                                    ' inside the window. For example, a line with one end inside
                                    ' and one outside is imported.
                                    Dim IsWin As Boolean = True
                                    For Each EntPnt As Point3d In SupExtEntity.Points(MapEnt, 0.0)
                                        If LimExt.Encloses(EntPnt, False) Then IsWin = False : Exit For
                                    Next EntPnt
                                    If Not IsWin Then
                                        FilExt.AddExtents(MapEnt.GeometricExtents())
                                        SpnBtr.AppendEntity(MapEnt) : OnceTrn.AddNewlyCreatedDBObject(MapEnt, True)
                                        EntLst.Add(MapEnt.ObjectId)
                                    End If
                                    ' Entities outside the window are disposed without ever being
                                    ' added to the database.
                                    MapEnt.Dispose()
                                Next MapEnt
                            End If
                            ' Reprojection runs after appending because ProjectX works on the
                            ' ObjectIds in the open transaction. FilExt is converted too, so the
                            ' final zoom uses drawing coordinates.
                            If IsValid(ToCod) AndAlso IsValid(FrmCod) AndAlso UCase(ToCod) <> UCase(FrmCod) Then
                                Using ToSys As ProjectX = New ProjectX(ToCod, FrmCod)
                                    ToSys.TransformObjects(EntLst) : ToSys.TransformExtents(FilExt)
                                    EntExt.AddExtents(FilExt)
                                End Using
                            End If
                            EntExt.AddExtents(FilExt)
                            Dim LblLst As New List(Of ObjectId)
                            Dim NamLst As New List(Of SurveyPoint)
                            ' Xdata keys are matched after uppercasing, so "name" or "Point" also
                            ' qualify. The first matching key in dictionary order wins.
                            Dim KeyLst As New List(Of String)({"NAME", "POINT"})
                            For Each MapId As ObjectId In EntLst
                                Dim MapEnt As Entity = MapId.GetObject(OpenMode.ForRead)
                                If TypeOf MapEnt Is DBPoint Then
                                    Dim EntKey As String = ""
                                    Dim EntVal As String = ""
                                    Dim ExtDat As Dictionary(Of String, String) = SupExtEntity.GetExtended(MapEnt, "DSMW_XDATA")
                                    For Each MapKvp As KeyValuePair(Of String, String) In ExtDat
                                        If KeyLst.Contains(MapKvp.Key.ToUpper) Then
                                            EntKey = MapKvp.Key
                                            EntVal = MapKvp.Value
                                            Exit For
                                        End If
                                    Next MapKvp
                                    ' A point needs both a key and a value to become a survey
                                    ' point; other DBPoints stay as plain entities.
                                    If IsValid(EntKey) AndAlso IsValid(EntVal) Then
                                        Dim SurPnt As New SurveyPoint()
                                        Using EntPnt As DBPoint = CType(MapEnt, DBPoint)
                                            SurPnt.Point = EntVal : SurPnt.Location = EntPnt.Position()
                                            ' Removing the name key leaves only extra attributes.
                                            ' CMT is then moved into the description. For example,
                                            ' {NAME:"P1", CMT:"Fence", H:"2"} gives Point "P1",
                                            ' RawDescription "Fence" and Extended {H:"2"}.
                                            ExtDat.Remove(EntKey)
                                            If ExtDat.Count > 0 Then
                                                If ExtDat.ContainsKey("CMT") Then SurPnt.RawDescription = ExtDat("CMT") : ExtDat.Remove("CMT")
                                                SurPnt.Extended = ExtDat
                                            End If
                                            ' Without a CMT entry, the description falls back to
                                            ' the point name unless PntUseNam is set.
                                            If IsInvalid(SurPnt.RawDescription) AndAlso Not PntUseNam Then SurPnt.RawDescription = EntVal
                                            NamLst.Add(SurPnt) : LblLst.Add(MapId)
                                        End Using
                                    End If
                                End If
                            Next MapId
                            If NamLst.Count > 0 Then
                                Dim LayFil As String = IO.Path.GetFileNameWithoutExtension(DwgFil)
                                ' The file's base name is passed as the point layer only when the
                                ' file yields two or more points. A single point gets an empty
                                ' string.
                                Dim PntLay As String = CStr(IIf(NamLst.Count > 1, LayFil, ""))
                                Points.Add(NamLst, False, PntLay)
                                ' The converted DBPoints are erased so each point is not left in
                                ' the drawing twice, once as a raw point and once as a survey
                                ' point.
                                ObjectErase(ActDbs(), LblLst)
                            End If
                        End If
                        FilDat = Nothing
                    Next RowIdx
                    StaLbl.Text = "Processing Complete !!!"
                    ' EntExt is the union of every row's kept entities after any reprojection.
                    If TbrZom.Checked Then ZoomWindow(ActEdt(), EntExt.MinPoint(), EntExt.MaxPoint(), 0.05F)
                    EchoString(ActEdt(), "DS> Committing Transaction ... ", False) : GenSystem.DoEvents()
                    OnceTrn.Commit() : EchoString(ActEdt(), "DS> Committing Transaction ... Done.", True) : GenSystem.DoEvents()
                End Using
            End Using
            Me.Close()
        Else
            MsgBox("Nothing To Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub LimApp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LimApp.Click

        ' Also called from MainForm_Load with Nothing arguments, so the limit fields start
        ' matching the checkbox.
        LimLb1.Enabled = LimApp.Checked
        LimLlx.Enabled = LimApp.Checked
        LimLb2.Enabled = LimApp.Checked
        LimLly.Enabled = LimApp.Checked
        LimLb3.Enabled = LimApp.Checked
        LimUrx.Enabled = LimApp.Checked
        LimLb4.Enabled = LimApp.Checked
        LimUry.Enabled = LimApp.Checked
        LimPik.Enabled = LimApp.Checked

    End Sub

    Private Sub LimPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimPik.Click

        ' The form is hidden so the user can pick in the drawing. It is shown again whether or not
        ' the prompts succeed.
        FormHide(ActEdt(), Me, False)
        Dim FrtOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> First Corner")
        Dim FrtRes As PromptPointResult = ActEdt().GetPoint(FrtOpt)
        If FrtRes.Status = PromptStatus.OK Then
            ' The corner prompt rubber-bands a rectangle from the first point.
            Dim ScnOpt As PromptCornerOptions = New PromptCornerOptions(vbCrLf & "DS> Other Corner", FrtRes.Value())
            Dim ScnRes As PromptPointResult = ActEdt().GetCorner(ScnOpt)
            If ScnRes.Status = PromptStatus.OK Then
                ' Extents3d orders the corners. Picking (500,200) and then (100,300) gives Llx
                ' 100, Lly 200, Urx 500 and Ury 300. The one-decimal text means Accept parses
                ' values rounded to 0.1.
                Dim WinExt As Extents3d = New Extents3d() : WinExt.AddPoint(FrtRes.Value()) : WinExt.AddPoint(ScnRes.Value())
                LimLlx.Text = WinExt.MinPoint.X.ToString("0.0") : LimLly.Text = WinExt.MinPoint.Y.ToString("0.0")
                LimUrx.Text = WinExt.MaxPoint.X.ToString("0.0") : LimUry.Text = WinExt.MaxPoint.Y.ToString("0.0")
            End If
        End If
        FormShow(ActEdt(), Me, False)

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Runs on every close, so the states are saved after both Accept and Cancel.
        RegPutValue("MapWorks", ObjKey, "TbrInf", TbrInf.Checked)
        RegPutValue("MapWorks", ObjKey, "TbrZom", TbrZom.Checked)

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        If DarkTheme(ActEdt()) Then SetDark(Me, AppUseBlu)
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        ' True and False are the defaults returned when nothing has been stored yet.
        TbrInf.Checked = CBool(RegGetValue("MapWorks", ObjKey, "TbrInf", True))
        TbrZom.Checked = CBool(RegGetValue("MapWorks", ObjKey, "TbrZom", False))
        ' The drawing code is read inside a transaction on the active database, which is then
        ' committed.
        Using DwgTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim DwgCod As String = DwgCodeGet()
            If IsValid(DwgCod) Then
                Dim PrjRec As PrjDatRec = SystemDetails(DwgCod)
                Me.Text = Me.Text & " - " & DisplayDescription(PrjRec)
            Else
                ' Without a drawing code, reprojection is impossible, so the code column and the
                ' system picker are hidden.
                PrcGrd.Columns("CrdSys").Visible = False : TbrSys.Enabled = False
            End If
            DwgTrn.Commit()
        End Using
        LimApp_Click(Nothing, Nothing)

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt(), ObjKey)

    End Sub

    Private Sub TbrOpn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrOpn.Click

        Dim OpnDlg As New OpenFileDialog
        OpnDlg.Filter = ExtFilters(MapImportFilters)
        OpnDlg.Title = "Select Map Files" : OpnDlg.Multiselect = True
        If OpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each FilNam As String In OpnDlg.FileNames
                ' A trailing backslash is appended so Accept can rebuild the path by plain
                ' concatenation.
                Dim FilPth As String = IO.Path.GetDirectoryName(FilNam) & "\"
                Dim FilNlx As String = IO.Path.GetFileName(FilNam)
                Dim FilBas As String = IO.Path.GetFileNameWithoutExtension(FilNam)
                Dim PrjCdx As String = FindProjection(FilNam)
                ' The argument order fixes the column indexes 0 to 3 that Accept reads.
                PrcGrd.Rows.Add(FilNlx, FilBas, PrjCdx, FilPth)
            Next FilNam
        End If

    End Sub

    Private Sub TbrNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrNew.Click

        PrcGrd.Rows.Clear()

    End Sub

    Private Sub TbrSys_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSys.Click

        Dim NewCod As String = SelectSystem("")
        ' An empty result leaves the rows unchanged; otherwise only the selected rows receive the
        ' new code.
        If NewCod.Length > 0 Then
            For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
                If PrcGrd.Rows(RowIdx).Selected Then
                    PrcGrd.Item(2, RowIdx).Value = NewCod
                End If
            Next RowIdx
        End If

    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCpy.Click

        ' This and the remaining toolbar handlers each pass the whole grid to an export helper
        ' without changing its rows.
        GenDataGrid.SendToClipboard(PrcGrd)

    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click

        GenDataGrid.SendToExcel(PrcGrd, True)

    End Sub

    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrBro.Click

        SendToBrowser(PrcGrd)

    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSav.Click

        GenDataGrid.SendToFile(PrcGrd)

    End Sub

    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrTbl.Click

        SendToTable(PrcGrd)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click

        GenDataGrid.SendToWord(PrcGrd, True)

    End Sub

End Class
