' Shows the JPG images of a chosen folder as thumbnails in a grid, one row per file. Clicking a
' row shows that image's geotag values. When a drawing code is set and is not "LL84", the click
' also projects the position into drawing coordinates and can zoom there and draw a view-direction
' arrow. The folder and the two checkbox options are stored in the registry under "MapWorks" and
' ObjKey. AutoCAD document events keep DwgCod current and call DrawClear; Load attaches those
' handlers and Disposed detaches them.
Imports Autodesk.AutoCAD
Imports DotNetSupp

Public Class ImgThumbReview
    Private ObjKey As String = "ImgThmRev"
    ''' <summary>
    ''' Read once when the form is built, defaulting to "C:\"; FolSel replaces it and
    ''' HandleDestroyed saves it back.
    ''' </summary>
    Private LstFol As String = GenRegistry.RegGetValue("MapWorks", ObjKey, "LstFol", "C:\")
    Private Sub FilGrd_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FilGrd.CellClick
        ' Header clicks report row -1 and carry no file.
        If e.RowIndex < 0 Then Exit Sub
        ' FillGrid stores the full file path in each row's Tag.
        Dim Fil As String = FilGrd.Rows(e.RowIndex).Tag
        FilNam.Text = IO.Path.GetFileName(Fil)
        Dim Inf As GenImage.ImageInfo = GenImage.GetGeoInfo(Fil)
        LatVal.Text = GenFormat.FmtLatitude(Inf.LatVal, 0)
        LonVal.Text = GenFormat.FmtLongitude(Inf.LngVal, 0)
        AltVal.Text = Inf.AltVal.ToString("0.000")
        AziVal.Text = GenFormat.FmtDmsAng(Inf.VueDir, 0)
        DisVal.Text = Inf.VueDis.ToString("0.000")
        ' DocToBeDestroyed blanks DwgCod, so nothing is projected or drawn while no drawing code
        ' is known.
        If GenStrings.IsValid(DwgCod.Text) Then
            Using trx As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Pt As Geometry.Point3d = New Geometry.Point3d(Inf.LngVal, Inf.LatVal, Inf.AltVal)
                ' X is longitude and Y is latitude. An all-zero position and the "LL84" code both
                ' skip projection, zoom and drawing.
                If Not Pt.Equals(Geometry.Point3d.Origin) AndAlso Not DwgCod.Text = "LL84" Then
                    Pt = Project.FromLatLon(Pt, -1)
                    If ZomOpt.Checked Then
                        EchoString(ActEdt, "DS> Zooming to (" & ToStringXYZ(Pt, "") & ")", True)
                        ZoomCenter(ActEdt, Pt, 0)
                        AppActivate(Caption(ActEdt))
                        ' Shaft length is 48 pixels in drawing units, so the arrow keeps one
                        ' screen size at any zoom; each barb is half that length.
                        Dim D As Double = PixelUnits(48)
                        Dim A As Double
                        ' B is the shaft tip along VueDir, and A is the back azimuth. For a VueDir
                        ' of 30, A is 210, so the barbs leave B at 195 and 225 to form the
                        ' arrowhead.
                        Dim B As Geometry.Point3d = PntPolar(Pt, Inf.VueDir, D, Double.MinValue)
                        A = DotNetSupp.GenMath.AzimuthNormal(Inf.VueDir + 180)
                        ActEdt.DrawVector(Pt, B, 1, True)
                        ActEdt.DrawVector(B, PntPolar(B, A - 15, D * 0.5, Double.MinValue), 1, True)
                        ActEdt.DrawVector(B, PntPolar(B, A + 15, D * 0.5, Double.MinValue), 1, True)
                        AppActivate(Caption(ActEdt))
                    End If
                End If
                ' The transaction is committed even when nothing was projected or drawn.
                trx.Commit()
            End Using
        End If
    End Sub
    Private Sub FolSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolSel.Click
        ' Both the folder dialog and the later drawing calls need an open document.
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count > 0 Then
            Using D As FolderBrowserDialog = New FolderBrowserDialog
                D.Description = "Select Image Folder"
                D.ShowNewFolderButton = True
                If GenStrings.IsValid(LstFol) Then D.SelectedPath = LstFol
                Dim DlgRes As DialogResult = D.ShowDialog
                If DlgRes = DialogResult.OK Then
                    LstFol = D.SelectedPath
                    ' Saved at once and again on HandleDestroyed.
                    GenRegistry.RegPutValue("MapWorks", ObjKey, "LstFol", LstFol)
                    StaLab.Text = LstFol
                    Call FillGrid()
                End If
            End Using
        End If
    End Sub
    Private Sub LstRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstRef.Click
        Call FillGrid()
    End Sub
    Private Sub ImgInf_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImgInf.CheckedChanged
        InfLyo.Visible = ImgInf.Checked
    End Sub
    ''' <summary>
    ''' Thumbnail width comes from StaStr's width, so each resize reloads and rescales every image
    ''' from disk.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Call FillGrid()
    End Sub
    Private Sub MainForm_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        GenRegistry.RegPutValue("MapWorks", ObjKey, "LstFol", LstFol)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ImgInf", ImgInf.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ZomOpt", ZomOpt.Checked)
    End Sub
    ''' <summary>
    ''' Detaching stops DocumentManager from calling into a disposed form.
    ''' </summary>
    Private Sub MainForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocToBeDestroyed
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
        ' Both options default to checked when the registry holds no value.
        ImgInf.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "ImgInf", True))
        ZomOpt.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "ZomOpt", True))
        InfLyo.Visible = ImgInf.Checked
        If GenStrings.IsValid(LstFol) Then
            If IO.Directory.Exists(LstFol) Then
                StaLab.Text = LstFol
                Call FillGrid()
            Else
                StaLab.Text = "Symbol Folder Doesn't Exist!"
            End If
        End If
        AddHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocToBeDestroyed
        ' The handlers are called directly with Nothing to set DwgCod and clear graphics for the
        ' document already open.
        Call DocCreated(Nothing, Nothing)
        Call DocActivated(Nothing, Nothing)
        DwgCod.Text = Project.DwgCodeGet()
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        If Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count > 0 Then
            ShowHelp(ActEdt, ObjKey)
        End If
    End Sub
    Private Sub DocActivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        DwgCod.Text = Project.DwgCodeGet()
        DrawClear(ActEdt)
    End Sub
    Private Sub DocCreated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        DwgCod.Text = Project.DwgCodeGet()
        DrawClear(ActEdt)
    End Sub
    Private Sub DocToBeDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        DrawClear(ActEdt)
        DwgCod.Text = ""
    End Sub
    Private Sub FillGrid()
        ' W is measured before the folder check; thumbnails are 25 units narrower than StaStr.
        Dim W As Single = StaStr.Width - 25
        If Not IO.Directory.Exists(LstFol) Then Exit Sub
        ' Only files matching *.jpg are listed, sorted by full path.
        Dim F() As String = IO.Directory.GetFiles(LstFol, "*.jpg")
        Dim L As New List(Of String)(F)
        L.Sort()
        FilGrd.SuspendLayout()
        ' Old thumbnails are disposed before the rows are cleared so their bitmaps are released.
        For Each Row As DataGridViewRow In FilGrd.Rows
            Dim Old As Image = TryCast(Row.Cells(0).Value, Image)
            If Old IsNot Nothing Then Old.Dispose()
        Next
        FilGrd.Rows.Clear()
        If L.Count > 0 Then
            For Each C As String In L
                Dim Bmp As Bitmap, Img As Image = Image.FromFile(C)
                ' Keeps aspect ratio: with W of 200, a 4000 by 3000 image gives H of 150.
                Dim H As Integer = CInt(W * Img.Height / Img.Width)
                Bmp = Img.GetThumbnailImage(W, H, Nothing, Nothing)
                ' The full image is disposed as soon as its thumbnail exists, so only the small
                ' bitmap stays in memory.
                Img.Dispose()
                Dim R As Integer = FilGrd.Rows.Add(Bmp)
                FilGrd.Rows(R).Tag = C
                ' Rows are 5 percent taller than the thumbnail: a height of 150 gives 158.
                FilGrd.Rows(FilGrd.RowCount - 1).Height = CInt(Bmp.Height * 1.05)
            Next
        End If
        ' Clearing the current cell leaves no row selected after a reload.
        FilGrd.CurrentCell = Nothing
        FilGrd.ResumeLayout()
        FilGrd.AutoResizeColumns()
    End Sub
End Class
