Imports System.IO
Imports System.Net

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Partial Public Class ImgTmsTiles

    ''' <summary>
    ''' Code passed as the source system whenever the drawing-window extents are transformed to
    ''' "LL84"; it is read once during load.
    ''' </summary>
    Dim DwgSys As String

    ''' <summary>
    ''' Full path of the assembled mosaic that TileGenerate writes to the temp folder. ImgIns_Click
    ''' copies it next to the drawing and takes its extension from it, and FormClosing deletes it.
    ''' </summary>
    Dim TmpFil As String

    ''' <summary>
    ''' Set only while TabCon_Selected rebuilds the zoom list, so that ZomLev_SelectedIndexChanged
    ''' ignores the index changes caused by clearing the list.
    ''' </summary>
    Dim IsInit As Boolean
    Dim DatChg As Boolean
    ''' <summary>
    ''' Checked together with IsInit; while True, zoom selection changes are ignored.
    ''' </summary>
    Dim SelChg As Boolean

    ''' <summary>
    ''' WldExt converted to LL84; TileWindow derives the tile range for a zoom level from this
    ''' value.
    ''' </summary>
    Dim GeoExt As Extents3d
    ''' <summary>
    ''' Extents of the editor's current view in drawing units, captured once on load; every later
    ''' zoom change works from this same window.
    ''' </summary>
    Dim WldExt As Extents3d

    ''' <summary>
    ''' Current tile range. TileGenerate loops from the minimum to the maximum row and column
    ''' inclusive and sizes its bitmap from RowCnt and ColCnt, so the counts must match those
    ''' bounds. A TotCnt of zero makes the view show the placeholder message instead of a grid.
    ''' </summary>
    Dim TilWin As RowColWind

    ''' <summary>
    ''' Brush for the placeholder text. SetIcons switches it to white under the dark theme.
    ''' </summary>
    Dim MsgCol As Brush = Brushes.Black

    ''' <summary>
    ''' Registry subkey for the saved settings and the help topic passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "ImgTmsTil"

    ''' <summary>
    ''' Attaches the WinPik click handler at construction, since WinPik_Click is not wired through a
    ''' Handles clause.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler WinPik.Click, AddressOf WinPik_Click
    End Sub

#Region "*****Image Insertion" '--------------------------------Module's Commands-------------------------------

    ''' <summary>
    ''' Places the mosaic built by TileGenerate in model space. The file is copied beside the
    ''' drawing under a descriptive name and sized and rotated from the tile window's corners in
    ''' drawing coordinates. The button is only enabled after GenImg has run, so TmpFil and TilWin
    ''' match.
    ''' </summary>
    Private Sub ImgIns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImgIns.Click
        Using myTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim myBtr As BlockTableRecord
            myBtr = ModelSpace(ActDbs, OpenMode.ForWrite)

            Dim myRim As RasterImage
            Dim myBdf As RasterImageDef

            Dim myDir As String
            Dim myCod As String

            Dim myStr As String

            myDir = Path.GetDirectoryName(ActDbs.Filename) & "\"
            myCod = SrvCod.Text

            Dim myRng As List(Of Point3d)
            ' Name pattern is code, zoom, then first and last tile as row-col. For example, rows
            ' 50000..50001 and columns 30000..30002 at zoom 17 with code EWI give "EWI 17
            ' 50000-30000 50001-30002.jpg".
            myStr = myDir & myCod & " " & ZomLev.Text & " " & TilWin.RowMin & "-" & TilWin.ColMin & " " & TilWin.RowMax & "-" & TilWin.ColMax & Path.GetExtension(TmpFil).ToLower
            ' The four corner points are indexed 0..3 below. Edges 0-3 and 1-2 give the width and
            ' direction; edges 0-1 and 2-3 give the height.
            myRng = TileExtents(TilWin, CInt(ZomLev.Text))

            Dim UtmRng As List(Of Point3d) = FromLatLon(myRng, -1)

            Dim myWid As Double
            Dim myHgt As Double
            Dim myAzm As Double

            ' After conversion the opposite edges are not exactly parallel or equal, so each pair
            ' is averaged. For example, widths of 1000.2 and 999.8 give 1000.0.
            myAzm = (Azimuth(UtmRng(0), UtmRng(3)) + Azimuth(UtmRng(1), UtmRng(2))) * 0.5
            myWid = (Distance(UtmRng(0), UtmRng(3), False) + Distance(UtmRng(1), UtmRng(2), False)) * 0.5
            myHgt = (Distance(UtmRng(0), UtmRng(1), False) + Distance(UtmRng(2), UtmRng(3), False)) * 0.5

            ' Overwrites any earlier image with the same name, so regenerating the same window
            ' replaces the file on disk.
            File.Copy(TmpFil, myStr, True)

            myBdf = ImageLoad(ActDbs, myStr)
            ' The image is anchored at corner 0 with the averaged width and height.
            myRim = AddImage(myBtr, myBdf, UtmRng(0), myWid, myHgt)
            ' Turns the averaged edge azimuth into the rotation angle. An azimuth of 90 gives zero
            ' rotation; 89.5 gives 0.5 degrees, converted to radians.
            myRim.Rotation = GenMath.Deg2Rad(90.0 - myAzm)
            MoveToBottom(myBtr, myRim.ObjectId)

            ' Committed before the warning is echoed and the form closes.
            myTrans.Commit()
        End Using
        EchoString(ActEdt, "The imported image(s) should be used for general reference", True)
        EchoString(ActEdt, "only.  Use extreme caution when tracing geometry onto images", True)
        EchoString(ActEdt, "especially if the image represents a large scale area!", True)

        Close()
    End Sub

#End Region

#Region "*****Form Specific" '--------------------------------Form's Code-------------------------------

    ''' <summary>
    ''' Writes every configuration field back under MapWorks/ObjKey, including blank ones, so the
    ''' next load restores exactly what was on screen. It then removes the temporary mosaic.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("MapWorks", ObjKey, "SrvKey", SrvKey.Text)
        RegPutValue("MapWorks", ObjKey, "SrvCod", SrvCod.Text)
        RegPutValue("MapWorks", ObjKey, "SrvDes", SrvDes.Text)
        RegPutValue("MapWorks", ObjKey, "SrvUrl", SrvUrl.Text)
        RegPutValue("MapWorks", ObjKey, "SecPro", SecPro.Text)
        RegPutValue("MapWorks", ObjKey, "FilExt", FilExt.Text)
        RegPutValue("MapWorks", ObjKey, "ZomMin", ZomMin.Text)
        RegPutValue("MapWorks", ObjKey, "ZomMax", ZomMax.Text)
        RegPutValue("MapWorks", ObjKey, "RefUrl", RefUrl.Text)
        RegPutValue("MapWorks", ObjKey, "LonMin", LonMin.Text)
        RegPutValue("MapWorks", ObjKey, "LatMin", LatMin.Text)
        RegPutValue("MapWorks", ObjKey, "LonMax", LonMax.Text)
        RegPutValue("MapWorks", ObjKey, "LatMax", LatMax.Text)
        RegPutValue("MapWorks", ObjKey, "UsrNam", UsrNam.Text)
        RegPutValue("MapWorks", ObjKey, "PasWrd", PasWrd.Text)
        RegPutValue("MapWorks", ObjKey, "ApiKey", ApiKey.Text)

        If File.Exists(TmpFil) = True Then
            File.Delete(TmpFil)
        End If
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Restores saved settings, falling back to the literal defaults when a value is absent. It
    ''' then reads the drawing's system code inside a transaction, captures the current view and
    ''' converts it to lat/long. DwgSys and WldExt must be set before WindowCalcLatLong runs.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then
            SetDark(Me, AppUseBlu)
            SetIcons()
        End If

        ' The product prefix is added to the title only when no debugger is attached.
        If System.Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If

        SrvKey.Text = RegGetValue("MapWorks", ObjKey, "SrvKey", "ESRI World Imagery")
        SrvCod.Text = RegGetValue("MapWorks", ObjKey, "SrvCod", "EWI")
        SrvDes.Text = RegGetValue("MapWorks", ObjKey, "SrvDes", "ESRI ArcGIS World Imagery (Copyright Esri, DigitalGlobe, GeoEye, i-cubed, USDA FSA, USGS, AEX, Getmapping, Aerogrid, IGN, IGP, swisstopo, and the GIS User Community)")
        SrvUrl.Text = RegGetValue("MapWorks", ObjKey, "SrvUrl", "http://server.arcgisonline.com/arcgis/rest/services/World_Imagery/MapServer/tile/[z]/[y]/[x].jpg")
        SecPro.Text = RegGetValue("MapWorks", ObjKey, "SecPro", "Default")
        FilExt.Text = RegGetValue("MapWorks", ObjKey, "FilExt", "JPG")
        ZomMin.Text = RegGetValue("MapWorks", ObjKey, "ZomMin", "10")
        ZomMax.Text = RegGetValue("MapWorks", ObjKey, "ZomMax", "19")
        RefUrl.Text = RegGetValue("MapWorks", ObjKey, "RefUrl", "http://links.esri.com/agol_tou")
        LonMin.Text = RegGetValue("MapWorks", ObjKey, "LonMin", "-180.0")
        LatMin.Text = RegGetValue("MapWorks", ObjKey, "LatMin", "-90.0")
        LonMax.Text = RegGetValue("MapWorks", ObjKey, "LonMax", "180.0")
        LatMax.Text = RegGetValue("MapWorks", ObjKey, "LatMax", "90.0")
        UsrNam.Text = RegGetValue("MapWorks", ObjKey, "UsrNam", "")
        PasWrd.Text = RegGetValue("MapWorks", ObjKey, "PasWrd", "")
        ApiKey.Text = RegGetValue("MapWorks", ObjKey, "ApiKey", "")

        Using myTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            DwgSys = DwgCodeGet()

            Dim myPrd As PrjDatRec = SystemDetails(DwgSys)
            Me.Text = Me.Text & " - " & DisplayDescription(myPrd)

            myTrans.Commit()
        End Using

        ' The window is captured here only; later zoom levels reuse this extent rather than the
        ' live view.
        WldExt = SupExtPoint3d.Extents(CurrWindow(ActEdt))

        GeoExt = TransformExtents(DwgSys, "LL84", WldExt)
        WindowCalcLatLong()

        WindowViewReset()
        ZoomReset()

        Me.KeyPreview = True
        IsInit = False
    End Sub

    Private Sub MainForm_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Keeps the tile label stretching with the form, leaving a fixed 600-pixel margin for the
        ' other controls.
        TilLbl.Width = Me.Width - 600
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The tag holds RefUrl, placed there by WindowViewReset; an empty tag does nothing.
    ''' </summary>
    Private Sub StaNot_Click(sender As Object, e As System.EventArgs) Handles StaNot.Click
        If StaNot.Tag IsNot Nothing AndAlso StaNot.Tag.ToString.Length > 0 Then
            OpenWebLink(StaNot.Tag.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Launches the value in the default browser only when it parses as an absolute http or https
    ''' URI. Anything else, such as a relative path or another scheme, is silently ignored.
    ''' </summary>
    Private Sub OpenWebLink(ByVal value As String)
        Dim myUri As Uri = Nothing
        If Uri.TryCreate(value.Trim, UriKind.Absolute, myUri) AndAlso (myUri.Scheme = Uri.UriSchemeHttp OrElse myUri.Scheme = Uri.UriSchemeHttps) Then
            System.Diagnostics.Process.Start(myUri.AbsoluteUri)
        End If
    End Sub

    Private Sub StaLbl_MouseEnter(sender As Object, e As System.EventArgs) Handles StaNot.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub StaLbl_MouseLeave(sender As Object, e As System.EventArgs) Handles StaNot.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returning to the first tab zeroes the tile count so the view shows the placeholder. It then
    ''' rebuilds the zoom list from possibly edited ZomMin/ZomMax values, with IsInit suppressing
    ''' the zoom handler meanwhile.
    ''' </summary>
    Private Sub TabCon_Selected(sender As Object, e As System.Windows.Forms.TabControlEventArgs) Handles TabCon.Selected
        If e.TabPageIndex = 0 Then
            IsInit = True

            TilWin.TotCnt = 0

            WindowViewReset()
            ZoomReset()

            IsInit = False
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the lat/long extents and the tile window for the chosen zoom, echoing the window
    ''' to four decimals. It does nothing until a zoom level has been chosen.
    ''' </summary>
    Private Sub WindowCalcLatLong()
        If GenStrings.IsValid(ZomLev.Text) = True Then
            GeoExt = TransformExtents(DwgSys, "LL84", WldExt)
            EchoString(ActEdt, "DS> Lat/Long Window (" & GeoExt.MinPoint.X.ToString("N4") & "," & GeoExt.MinPoint.Y.ToString("N4") & ")-(" & GeoExt.MaxPoint.X.ToString("N4") & "," & GeoExt.MaxPoint.Y.ToString("N4") & ")", True)

            TilWin = TileWindow(GeoExt, CInt(ZomLev.Text))
            WindowViewReset()
        End If
    End Sub

    ''' <summary>
    ''' With tiles, the view becomes a blank canvas of 256 pixels per tile with the grid drawn on
    ''' it; for example, 3 columns by 2 rows gives 768 by 512. Without tiles, the panel-sized
    ''' placeholder message is shown. Both paths refresh the service labels and link.
    ''' </summary>
    Private Sub WindowViewReset()
        If TilWin.TotCnt > 0 Then
            Try
                VuePic.Image = New Bitmap(TilWin.ColCnt * 256, TilWin.RowCnt * 256)
                TileDrawGrid()

            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        Else
            VuePic.Image = New Bitmap(VuePan.Width, VuePan.Height)

            Dim myRct As Rectangle
            myRct = New Rectangle(New Point(0, 0), New Size(VuePan.Width, VuePan.Height))

            Dim myStr As String
            myStr = "Confirm configuration and" & vbCrLf & "select desired zoom level !"

            Dim myFnt As Font
            myFnt = New Font("Arial", 16)

            Using myGrp = Graphics.FromImage(VuePic.Image)

                Using myFmt As New StringFormat
                    myFmt.Alignment = StringAlignment.Center
                    myFmt.LineAlignment = StringAlignment.Center

                    myGrp.DrawString(myStr, myFnt, MsgCol, myRct, myFmt)
                End Using
            End Using

            TilLbl.Text = SrvCod.Text & " 0 Rows, 0 Columns, 0 Tiles"
            VuePic.Refresh()
        End If

        SrvLbl.Text = SrvKey.Text & ":"
        StaNot.Text = SrvDes.Text
        StaNot.Tag = RefUrl.Text
    End Sub

    ''' <summary>
    ''' Clears the selection before the items, then lists every integer from ZomMin to ZomMax
    ''' inclusive; for example, 10 and 19 give ten levels. Non-numeric bounds, or a minimum above
    ''' the maximum, leave the list empty.
    ''' </summary>
    Private Sub ZoomReset()
        ZomLev.SelectedIndex = -1
        ZomLev.Items.Clear()

        If IsNumeric(ZomMin.Text) AndAlso IsNumeric(ZomMax.Text) Then
            For Lop As Integer = CInt(ZomMin.Text) To CInt(ZomMax.Text)
                ZomLev.Items.Add(Lop)
            Next
        End If
    End Sub

#End Region

#Region "*****Server Revision" '--------------------------------Form's Buttons------------------------------

    ''' <summary>
    ''' Loads a .tms file written by TmsSav_Click under the same "TMS Config 9.0" header. Each of
    ''' the sixteen keys is read by direct index, so each must be present in the dictionary
    ''' ReadIniFile fills.
    ''' </summary>
    Private Sub TmsLod_Click(sender As System.Object, e As System.EventArgs) Handles TmsLod.Click
        Using myDlg As New OpenFileDialog
            myDlg.Filter = "TMS Configuration Files (*.tms)|*.tms"
            myDlg.Title = "Select Config File"
            myDlg.InitialDirectory = MapDefault.GenDatFol

            If myDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim myCol As Dictionary(Of String, String)
                myCol = New Dictionary(Of String, String)

                ReadIniFile(myCol, myDlg.FileName, "TMS Config 9.0")

                SrvKey.Text = myCol("SrvKey")
                SrvCod.Text = myCol("SrvCod")
                SrvDes.Text = myCol("SrvDes")
                SrvUrl.Text = myCol("SrvUrl")
                SecPro.Text = myCol("SecPro")
                FilExt.Text = myCol("FilExt")
                ZomMin.Text = myCol("ZomMin")
                ZomMax.Text = myCol("ZomMax")
                RefUrl.Text = myCol("RefUrl")
                LonMin.Text = myCol("LonMin")
                LatMin.Text = myCol("LatMin")
                LonMax.Text = myCol("LonMax")
                LatMax.Text = myCol("LatMax")
                UsrNam.Text = myCol("UsrNam")
                PasWrd.Text = myCol("PasWrd")
                ApiKey.Text = myCol("ApiKey")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Blanks the configuration for a new server. The protocol returns to "Default", and the combo
    ''' boxes are cleared by index rather than by text.
    ''' </summary>
    Private Sub TmsNew_Click(sender As System.Object, e As System.EventArgs) Handles TmsNew.Click
        SrvKey.Text = ""
        SrvCod.Text = ""
        SrvDes.Text = ""
        SrvUrl.Text = ""
        SecPro.Text = "Default"
        FilExt.SelectedIndex = -1
        ZomMin.SelectedIndex = -1
        ZomMax.SelectedIndex = -1
        RefUrl.Text = ""
        LonMin.Text = ""
        LatMin.Text = ""
        LonMax.Text = ""
        LatMax.Text = ""
        UsrNam.Text = ""
        PasWrd.Text = ""
        ApiKey.Text = ""
    End Sub

    ''' <summary>
    ''' Opens the reference link only when it is non-blank; OpenWebLink further limits it to http or
    ''' https.
    ''' </summary>
    Private Sub TmsRef_Click(sender As System.Object, e As System.EventArgs) Handles TmsRef.Click
        If GenStrings.IsValid(RefUrl.Text) = True Then
            OpenWebLink(RefUrl.Text)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of TmsLod_Click: the same sixteen keys and section header, so a saved file loads back
    ''' field for field.
    ''' </summary>
    Private Sub TmsSav_Click(sender As System.Object, e As System.EventArgs) Handles TmsSav.Click
        Using myDlg As New SaveFileDialog
            myDlg.Filter = "TMS Configuration Files (*.tms)|*.tms"
            myDlg.Title = "Select Config File"
            myDlg.InitialDirectory = MapDefault.GenDatFol

            If myDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim myCol As Dictionary(Of String, String)
                myCol = New Dictionary(Of String, String)

                myCol.Add("SrvKey", SrvKey.Text)
                myCol.Add("SrvCod", SrvCod.Text)
                myCol.Add("SrvDes", SrvDes.Text)
                myCol.Add("SrvUrl", SrvUrl.Text)
                myCol.Add("SecPro", SecPro.Text)
                myCol.Add("FilExt", FilExt.Text)
                myCol.Add("ZomMin", ZomMin.Text)
                myCol.Add("ZomMax", ZomMax.Text)
                myCol.Add("RefUrl", RefUrl.Text)
                myCol.Add("LonMin", LonMin.Text)
                myCol.Add("LatMin", LatMin.Text)
                myCol.Add("LonMax", LonMax.Text)
                myCol.Add("LatMax", LatMax.Text)
                myCol.Add("UsrNam", UsrNam.Text)
                myCol.Add("PasWrd", PasWrd.Text)
                myCol.Add("ApiKey", ApiKey.Text)

                WriteIniFile(myCol, myDlg.FileName, "TMS Config 9.0")
            End If
        End Using
    End Sub

    Private Sub TmsWeb_Click(sender As System.Object, e As System.EventArgs) Handles TmsWeb.Click
        System.Diagnostics.Process.Start("http://www.alremex.com/tmslist.htm")
    End Sub

#End Region

#Region "*****Window Revision" '--------------------------------Form's Buttons------------------------------

    ''' <summary>
    ''' Swaps in the light "-LT" icon variants and a white message brush. It is called only when the
    ''' dark theme is active.
    ''' </summary>
    Private Sub SetIcons()
        TilRat.Image = ImgLst.Images("RowAddTop-LT")
        TilRab.Image = ImgLst.Images("RowAddBot-LT")
        TilRrt.Image = ImgLst.Images("RowDelTop-LT")
        TilRrb.Image = ImgLst.Images("RowDelBot-LT")
        TilCal.Image = ImgLst.Images("ColAddLft-LT")
        TilCar.Image = ImgLst.Images("ColAddRgt-LT")
        TilCrl.Image = ImgLst.Images("ColDelLft-LT")
        TilCrr.Image = ImgLst.Images("ColDelRgt-LT")

        MsgCol = Brushes.White
    End Sub

    ''' <summary>
    ''' Each add button widens the window by one tile on one side and regenerates at once, fetching
    ''' any tiles not yet cached.
    ''' </summary>
    Private Sub TilCal_Click(sender As System.Object, e As System.EventArgs) Handles TilCal.Click
        TilWin.ColMin = TilWin.ColMin - 1
        TileGenerate()
    End Sub

    Private Sub TilCar_Click(sender As System.Object, e As System.EventArgs) Handles TilCar.Click
        TilWin.ColMax = TilWin.ColMax + 1
        TileGenerate()
    End Sub

    ''' <summary>
    ''' A removal needs a bound difference above zero, so at least one column always remains. With
    ''' ColMin 5 and ColMax 5, nothing happens.
    ''' </summary>
    Private Sub TilCrl_Click(sender As System.Object, e As System.EventArgs) Handles TilCrl.Click
        If TilWin.ColMax - TilWin.ColMin > 0 Then
            TilWin.ColMin = TilWin.ColMin + 1
            TileGenerate()
        End If
    End Sub

    Private Sub TilCrr_Click(sender As System.Object, e As System.EventArgs) Handles TilCrr.Click
        If TilWin.ColMax - TilWin.ColMin > 0 Then
            TilWin.ColMax = TilWin.ColMax - 1
            TileGenerate()
        End If
    End Sub

    Private Sub TilRab_Click(sender As System.Object, e As System.EventArgs) Handles TilRab.Click
        TilWin.RowMax = TilWin.RowMax + 1
        TileGenerate()
    End Sub

    ''' <summary>
    ''' Lowering RowMin adds a row at the top of the mosaic, because TileGenerate draws RowMin first
    ''' at y = 0.
    ''' </summary>
    Private Sub TilRat_Click(sender As System.Object, e As System.EventArgs) Handles TilRat.Click
        TilWin.RowMin = TilWin.RowMin - 1
        TileGenerate()
    End Sub

    Private Sub TilRrb_Click(sender As System.Object, e As System.EventArgs) Handles TilRrb.Click
        If TilWin.RowMax - TilWin.RowMin > 0 Then
            TilWin.RowMax = TilWin.RowMax - 1
            TileGenerate()
        End If
    End Sub

    ''' <summary>
    ''' As with columns, the last remaining row cannot be removed.
    ''' </summary>
    Private Sub TilRrt_Click(sender As System.Object, e As System.EventArgs) Handles TilRrt.Click
        If TilWin.RowMax - TilWin.RowMin > 0 Then
            TilWin.RowMin = TilWin.RowMin + 1
            TileGenerate()
        End If
    End Sub

#End Region

#Region "*****Image Revision" '--------------------------------Form's Buttons------------------------------

    ''' <summary>
    ''' Builds the mosaic for the current window, then allows insertion of the result.
    ''' </summary>
    Private Sub GenImg_Click(sender As System.Object, e As System.EventArgs) Handles GenImg.Click
        TileGenerate()

        ImgIns.Enabled = True
    End Sub

    ''' <summary>
    ''' Recomputes the tile window for the new zoom from the fixed GeoExt and shows an empty grid.
    ''' Insertion is disabled because any generated mosaic belongs to the old zoom.
    ''' </summary>
    Private Sub ZomLev_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZomLev.SelectedIndexChanged
        If IsInit = False AndAlso SelChg = False AndAlso SupExtExtents3d.IsValid(WldExt) = True Then
            TilWin = TileWindow(GeoExt, CInt(ZomLev.Text))
            WindowViewReset()
            TileDrawGrid()
            ImgIns.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Red lines are drawn every 256 pixels. The loops run to the full count, so the last line
    ''' falls on the image's width or height, just past the final pixel. The border is therefore
    ''' drawn at width-1 and height-1 to stay inside.
    ''' </summary>
    Private Sub TileDrawGrid()
        Using myGrp As Graphics = Graphics.FromImage(VuePic.Image)
            Using myPen As New Pen(Color.Red, 1)
                Dim myTmp As Integer
                For Lop As Integer = 1 To TilWin.RowCnt
                    myTmp = Lop * 256
                    myGrp.DrawLine(myPen, 0, myTmp, VuePic.Image.Width, myTmp)
                Next
                For Lop As Integer = 1 To TilWin.ColCnt
                    myTmp = Lop * 256
                    myGrp.DrawLine(myPen, myTmp, 0, myTmp, VuePic.Image.Height)
                Next
                myGrp.DrawRectangle(myPen, 0, 0, VuePic.Image.Width - 1, VuePic.Image.Height - 1)
            End Using
        End Using

        VuePic.Refresh()

        TilLbl.Text = SrvCod.Text & " " & TilWin.RowCnt & " Rows, " & TilWin.ColCnt & " Columns, " & TilWin.TotCnt & " Tiles"
    End Sub

    ''' <summary>
    ''' Builds the mosaic row by row. Each tile is read from the local cache if present, otherwise
    ''' downloaded and cached, then drawn into place. The result is saved to a temp file and
    ''' reloaded as the preview. A count of zero does nothing.
    ''' </summary>
    Private Sub TileGenerate()
        If TilWin.TotCnt > 0 Then
            Try
                Dim mySrv As String = SrvCod.Text

                Dim myStr As String = "DS> Generating " & mySrv & "-" & ZomLev.Text & " Image, " & TilWin.RowCnt & " Rows, " & TilWin.ColCnt & " Cols, " & TilWin.TotCnt & " Tiles"
                EchoString(ActEdt, myStr, False)

                Dim myWeb As Integer = 0
                Dim myUrl As String = SrvUrl.Text
                ' Two-digit zoom is used only in cache names; for example, "9" becomes "09". The
                ' URL receives the unpadded text.
                Dim myZom As String = Format(CSng(ZomLev.Text), "00")

                Dim myImg As Bitmap
                myImg = New Bitmap(TilWin.ColCnt * 256, TilWin.RowCnt * 256)

                Using myGrp As Graphics = Graphics.FromImage(myImg)
                    myGrp.Clear(Color.Transparent)

                    Dim myTioY As Integer = 0

                    Dim myTilPut As Rectangle

                    ProgressInit(ActEdt, "Assembling: ", TilWin.TotCnt)
                    For Lop1 As Long = TilWin.RowMin To TilWin.RowMax
                        Dim myTioX As Integer = 0

                        For Lop As Integer = TilWin.ColMin To TilWin.ColMax
                            Dim myTilFil As String
                            ' Cache names put the column before the row, such as
                            ' EWI-17-30000-50000.jpg, which is the reverse of the inserted file's
                            ' row-col naming.
                            myTilFil = MapDefault.GenWebFol & "\" & mySrv & "-" & myZom & "-" & Lop & "-" & Lop1 & "." & FilExt.Text.ToLower

                            Dim myTilImg As Bitmap = Nothing

                            If File.Exists(myTilFil) = False Then
                                Dim myUsr As String = UsrNam.Text
                                Dim myPsw As String = PasWrd.Text

                                Dim myKey As String = ApiKey.Text

                                ' Fills the URL placeholders. For a ".../tile/[z]/[y]/[x].jpg"
                                ' pattern at zoom 17, column 30000 and row 50000, it gives
                                ' ".../tile/17/50000/30000.jpg"; [ApiKey] takes the key text.
                                Dim mySvr As String = myUrl.Replace("[z]", ZomLev.Text).Replace("[x]", Lop).Replace("[y]", Lop1).Replace("[ApiKey]", myKey)

                                ' SecurityProtocol is process-wide and is set before every
                                ' request. Text matching none of the cases leaves whatever setting
                                ' was last in effect.
                                Select Case SecPro.Text
                                    Case = "Default"
                                        ServicePointManager.SecurityProtocol = SecurityProtocolType.SystemDefault
                                    Case = "SSL3"
                                        ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3
                                    Case = "TLS1.0"
                                        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls
                                    Case = "TLS1.1"
                                        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11
                                    Case = "TLS1.2"
                                        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                                    Case = "TLS1.3"
                                        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls13
                                End Select

                                Dim armywebrequest = CType(WebRequest.Create(mySvr), HttpWebRequest)
                                armywebrequest.UserAgent = "AlreMex TorneTix"

                                ' Credentials are attached only when both the user name and
                                ' password pass GenStrings.IsValid.
                                If GenStrings.IsValid(myUsr) = True AndAlso GenStrings.IsValid(myPsw) = True Then
                                    armywebrequest.Credentials = New NetworkCredential(myUsr, myPsw)
                                End If

                                Using armywebresponse = CType(armywebrequest.GetResponse(), HttpWebResponse)
                                    Using myCrt As Image = Image.FromStream(armywebresponse.GetResponseStream)

                                        ' The decoded tile is copied into a new Bitmap so it stays
                                        ' usable after the response stream and image are disposed.
                                        myTilImg = New Bitmap(myCrt)

                                        myCrt.Save(myTilFil)
                                    End Using
                                End Using

                                ' Counts downloads only, for the cached-percentage report.
                                myWeb = myWeb + 1
                            Else
                                ' Image.FromFile keeps the file locked until disposed, so the tile
                                ' is copied and the file released at once.
                                Using myFil As Image = Image.FromFile(myTilFil)
                                    myTilImg = New Bitmap(myFil)
                                End Using
                            End If

                            ' Tiles advance 256 pixels right per column and down per row, with
                            ' RowMin and ColMin at the top-left.
                            myTilPut = New Rectangle(New Point(myTioX, myTioY), New Size(256, 256))

                            myGrp.DrawImage(myTilImg, myTilPut)
                            myTilImg.Dispose()
                            myTioX += 256

                            ProgressBump(ActEdt)
                        Next

                        myTioY += 256
                    Next
                    ProgressStop(ActEdt)
                End Using

                ' Cached share is tiles minus downloads over tiles; 12 tiles with 3 downloaded
                ' report 75%. TotCnt is above zero here, so the division is defined.
                EchoString(ActEdt, myStr & ", " & Format((TilWin.TotCnt - myWeb) / TilWin.TotCnt, "0%") & " Cached.", True)

                ' The temp name is fixed, so each generation overwrites the previous mosaic.
                TmpFil = Path.GetTempPath & "tempfile." & FilExt.Text.ToLower

                ' The encoding follows the chosen extension.
                myImg.Save(TmpFil, GenImage.FormatByExt(TmpFil))
                myImg.Dispose()

                ' Opened with ReadWrite sharing and copied into a new Bitmap, so the preview does
                ' not hold the temp file that ImgIns copies and closing deletes.
                Using myStm As New FileStream(TmpFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Using myVue As Image = Image.FromStream(myStm)
                        VuePic.Image = New Bitmap(myVue)
                    End Using

                    myStm.Close()
                End Using

                ' Draws the grid over the finished preview and updates the tile count label.
                TileDrawGrid()

            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End If
    End Sub

#End Region

End Class
