Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Xml

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class ImgWmsBuild

#Region "Parameters..."

    '=================================================================================
    ' Parameters...
    '=================================================================================
    Private TmsRec As DataRow '            =   Configuration record of selected map
    Private UsrNam As String =            ""
    Private PasWrd As String =            ""
    Private TmpFil As String =            ""
    Private DwgCod As String =            ""
    Private BufFol As String =            ""
    Private DatSet As New DataSet '       =   Dataset for web image data in XML file
    Private IsInit As Boolean =           True '      =   True only during form initialization
    Private LlcPnt As Point3d '           =   Lower left corner of the AutoCAD window
    Private UrcPnt As Point3d '           =   Upper right corner of the AutoCAD window
    Private ObjKey As String =            "ImgWmsGet" ' =   Prefix to registry values
    'TILING...
    Private RowCnt As Integer '           =   Count of map rows
    Private ColCnt As Integer '           =   Count of map columns
    Private TotCnt As Integer '           =   Total number of tiles
    Private RowMin As Long '              =   Min. tile row
    Private RowMax As Long '              =   Max. tile row
    Private ColMin As Long '              =   Min. tile column
    Private ColMax As Long '              =   Max. tile column

#End Region

#Region "General Routines..."

    '=================================================================================
    ' General Routines...
    '=================================================================================
    Private Sub ImgIns_Click(sender As Object, e As EventArgs) Handles ImgIns.Click

        ' Nothing to insert until an image has been fetched...
        If Not File.Exists(TmpFil) Then Exit Sub

        ' Copy downloaded file to project folder...
        Dim TmpNam As String = SupExtEditor.Prefix(SupExtEditor.ActEdt) & _
            "WMS" & DotNetSupp.GenDateTime.DateTimeKey(Nothing) & Path.GetExtension(TmpFil)

        ' Coordinates for the raster image should be converted to the active
        ' drawing coordinate system since they are currently in latitude and
        ' longitude...
        Dim DwgLlc As Point3d = LlcPnt '     =   Lower left coordinate of image in drawing code
        Dim DwgUrc As Point3d = UrcPnt '     =   Upper right coordinate of image in drawing code

        ' Copy the temporary file to the permanent project name...
        File.Copy(TmpFil, TmpNam, True)

        ' Convert the coordinates if required...
        If Not DwgCod = "LL84" Then
            ' The stored corners are in LL84 at this point, so they are converted back into the
            ' drawing's system before placing the image. Both corners are converted separately, so
            ' the width and height below are measured in drawing units.
            DwgLlc = Project.TransformPoint("LL84", DwgCod, DwgLlc)
            DwgUrc = Project.TransformPoint("LL84", DwgCod, DwgUrc)
        End If

        ' Insert the raster image into the active drawing and establish the maintain aspect...
        Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim BlkDef As RasterImageDef = SupExtDatabase.ImageLoad(SupExtDatabase.ActDbs, TmpNam)
            ' Add raster to modelspace and apply maintain aspect...
            Dim RstRef As RasterImage = SupExtBlockRec.AddImage(SupExtEditor.ActSpc, _
                BlkDef, DwgLlc, DwgUrc.X - DwgLlc.X, DwgUrc.Y - DwgLlc.Y)

            ' Move the Image to the bottom of the drawing order...
            SupExtBlockRec.MoveToBottom(ModSpc, RstRef.ObjectId)
            ' End the transaction...
            ActTrn.Commit()
        End Using

        ' Send a disclaimer...
        SupExtEditor.EchoString(SupExtEditor.ActEdt, _
            "The imported image(s) should be used for general reference", True)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, _
            "only.  Use extreme caution when tracing geometry onto images", True)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, _
            "especially if the image represents a large scale area!", True)
        SupExtEditor.ActEdt.Regen()

        ' End the form...
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closing deletes the temporary image, so Insert copies it before the form closes.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) _
        Handles Me.FormClosing

        ' Remember the controls...
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "WmsSrv", WmsSrv.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "WmsMax", WmsMax.Text)

        ' Remove the temporary file...
        If File.Exists(TmpFil) _
            Then File.Delete(TmpFil)

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim PassRec As DataRow '=   For iterating through the password list
        Dim WmsRec As DataRow '=   For iterating through available servers...
        Dim XmlFil As String = ""

        ' Set the visual theme...
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) _
            Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)

        ' Set form text if not debugging...
        If Not Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        ' Get the configuration information including passwords...
        XmlFil = MapDefault.GenDatFol & "\WebImgDat"
        DatSet.ReadXmlSchema(XmlFil & ".xsd")
        DatSet.ReadXml(XmlFil & ".xml")

        ' Walk the password list when debugging...
        If Diagnostics.Debugger.IsAttached Then
            For Each PassRec In DatSet.Tables("Passwords").Rows
            Next
        End If

        ' Load the server combobox with all the configured web services...
        For Each WmsRec In DatSet.Tables("WmsServers").Rows
            ' Only enabled servers are listed, and the combobox sorts them.
            If WmsRec("Enabled") = True _
                Then WmsSrv.Items.Add(WmsRec("Key"))
        Next

        ' Restore the last state of the user controls from the registry...
        WmsSrv.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "WmsSrv", "")
        ' The default of 1200 applies only when no registry value exists; it overrides the
        ' designer's 1600.
        WmsMax.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "WmsMax", "1200")

        ' Check that the current drawing data coordinates are set appropriately...
        BufFol = MapDefault.GenWebFol
        DwgCod = Project.DwgCodeGet
        Me.KeyPreview = True
        ' Handlers check IsInit, so it is cleared only after the controls are restored.
        IsInit = False
        DotNetSupp.GenSystem.DoEvents()

    End Sub

    Private Sub MainForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The other bar items take 66+230+6+23+42+23 = 390 pixels, so the URL box gets what
        ' remains after a 400 pixel allowance.
        WmsUrl.Width = WmsBar.Width - 400
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        DotNetSupp.GenSystem.DoEvents()

        ' Check that the drawing coordinate system is set...
        If DwgCod = "" Then
            MsgBox(
                "Drawing System Not Set!",
                MsgBoxStyle.Information,
                "MapWorks"
            )
            TopBar.Enabled = False
        Else
            ' The first thing to do is get the current AutoCAD window and going from there...
            Dim ActExt As List(Of Point3d) = SupExtEditor.CurrWindow(SupExtEditor.ActEdt)

            ' Set the extents to the visible window in AutoCAD...
            SupExtMath.PntExtents(ActExt, LlcPnt, UrcPnt)

            ' Set up the additional view controls properly...
            PrcMth_SelectedIndexChanged(Nothing, Nothing)

            ' Set the current window in latitute and longitude...
            WindowCalcLatLong()

        End If

    End Sub

    Private Sub PrcMth_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' Do not do anything if initializing the form...
        If IsInit = False Then
            WmsBar.Visible = True
            SplCon.Panel1Collapsed = False
            StaNot.Text = ""
            StaNot.Tag = ""
            ' Reset the viewport to blank...
            WindowViewReset()
        End If

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub StaLbl_Click(sender As Object, e As EventArgs) Handles StaNot.Click
        ' Tag holds a link to open, and an empty Tag means there is nothing to open.
        If Not StaNot.Tag.ToString.Length = 0 _
            Then System.Diagnostics.Process.Start(StaNot.Tag)
    End Sub

    Private Sub StaLbl_MouseEnter(sender As Object, e As EventArgs) Handles StaNot.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub StaLbl_MouseLeave(sender As Object, e As EventArgs) Handles StaNot.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub WinPik_Click(sender As Object, e As EventArgs) Handles WinPik.Click

        ' Get an array of three dimensional points including the first corner,
        ' second corner and a third corner to show which corners are which...
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        ' Streamline application usage...
        Dim CrnOnePnt As New PromptPointOptions( _
            vbCrLf & "DS> First Corner")
        Dim CrnOneRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(CrnOnePnt)

        ' Check the result...
        If CrnOneRes.Status = PromptStatus.OK Then

            ' Get corner two...
            Dim CrnTwoPnt As New PromptCornerOptions(vbCrLf & _
                "DS> Other Corner", CrnOneRes.Value)
            Dim CrnTwoRes As PromptPointResult = SupExtEditor.ActEdt.GetCorner(CrnTwoPnt)

            ' Re-work...
            If CrnTwoRes.Status = PromptStatus.OK Then
                ' Extents3d orders the coordinates itself, so the corners may be picked in any
                ' order.
                Dim NewExt As New Extents3d
                NewExt.AddPoint(CrnOneRes.Value)
                NewExt.AddPoint(CrnTwoRes.Value)
                LlcPnt = NewExt.MinPoint
                UrcPnt = NewExt.MaxPoint
                WindowCalcLatLong()
                WindowViewReset()
            End If

        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    Private Sub WindowCalcLatLong()

        ' Transform the window corners to Lat/Long if needed...
        If Not DwgCod = "LL84" Then
            ' This converts the fields in place, so the corners must hold drawing coordinates when
            ' this is called. Both callers set them fresh from the drawing just before, and a
            ' second call without that would convert them twice.
            LlcPnt = Project.TransformPoint(DwgCod, "LL84", LlcPnt)
            UrcPnt = Project.TransformPoint(DwgCod, "LL84", UrcPnt)
        End If

        ' Print the current AutoCAD window in latitude and longitude...
        SupExtEditor.EchoString(SupExtEditor.ActEdt, _
            "DS> Lat/Long Window (" & _
            LlcPnt.X.ToString("N4") & "," & _
            LlcPnt.Y.ToString("N4") & ")-(" & _
            UrcPnt.X.ToString("N4") & "," & _
            UrcPnt.Y.ToString("N4") & ")", True)

    End Sub

    Private Sub WindowViewReset()
        ' The blank bitmap is sized to the panel so the preview is cleared to the full visible
        ' area.
        VuePic.Image = New Bitmap(VuePan.Width, VuePan.Height)
    End Sub

    Private Sub WmsCap_Click(sender As Object, e As EventArgs) Handles WmsCap.Click

        ' The filter needs a row whose KEY equals the selected text; Select returns no rows
        ' otherwise and the handler returns. Doubling single quotes keeps an apostrophe in a key
        ' from ending the filter literal.
        Dim WmsRws As DataRow() = DatSet.Tables("WmsServers").Select("KEY = '" & WmsSrv.Text.Replace("'", "''") & "'")
        If WmsRws.Length = 0 Then Exit Sub
        Dim WmsRec As DataRow = WmsRws(0)
        WmsUrl.Text = WmsRec("GetCap")
        Dim PassRec As DataRow '=   For iterating through the password list

        '... Try to find the matching Username and Password for the specified URL.   The URL
        '... must contain the server cited in the password list...
        UsrNam = ""
        PasWrd = ""
        For Each PassRec In DatSet.Tables("Passwords").Rows
            ' This is a substring test against the GetCap URL. Every matching row overwrites the
            ' previous one, so the last matching password row wins.
            If WmsUrl.Text.Contains(PassRec("Server")) Then
                ' Set the Username and Password...
                UsrNam = PassRec("Username")
                PasWrd = PassRec("Password")
            End If
        Next

        ' Changed to support initial TLS security in 2014.
        Me.Cursor = Cursors.WaitCursor
        DotNetSupp.GenSystem.DoEvents()

        Dim WmsXmlDoc As XmlDocument = WmsGetCap(WmsUrl.Text)

        ' WmsGetCap returns an empty document when the request fails. In that case the grid and
        ' the enabled state of WmsMax and WmsImg are left as they were.
        If WmsXmlDoc.HasChildNodes Then

            Dim WmsRtn As XmlElement = WmsXmlDoc.DocumentElement
            Dim WmsNdl As XmlNodeList '= List of layer nodes from capabilities
            Dim WmsNde As XmlNode '=    Individual node from capabilities

            ' Suspend the control...
            WmsGrd.Rows.Clear()
            ' Autosizing is off during the bulk load so the columns are not measured again for
            ' each added row.
            WmsGrd.SuspendLayout()
            For Each GrdClm As DataGridViewColumn In WmsGrd.Columns
                GrdClm.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            Next

            ' Now go through the capabilities looking for data layers...
            WmsNdl = WmsRtn.GetElementsByTagName("Layer")

            ' Initialize the progress bar...
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating:", WmsNdl.Count)

            For Each WmsNde In WmsNdl

                ' Variables used in ingesting a layer node...
                Dim LayNam As String = "" '               =   Layer id for RUN REQUEST
                Dim LayTtl As String = "" '               =   Layer Title for display
                Dim West As Double, East As Double, _
                    Nrth As Double, Soth As Double '      =   Geographic bounds for layer
                Dim Idx As Integer '                      =   Row index variables 

                ' Get the level name, title and boundary...
                For Each LayElm As XmlNode In WmsNde
                    Select Case LayElm.Name
                        Case "Name"
                            LayNam = LayElm.InnerText
                        Case "Title"
                            LayTtl = LayElm.InnerText
                        ' Val reads digits with a dot decimal regardless of culture and gives 0
                        ' for text it cannot parse. A layer with no bounding box keeps 0 for all
                        ' four bounds.
                        Case "EX_GeographicBoundingBox" ' WMS 1.3
                            ' More complex bounds specified by WMS 1.3...
                            For Each LayBnd As XmlNode In LayElm
                                Select Case LayBnd.Name
                                    Case "westBoundLongitude"
                                        West = Val(LayBnd.InnerText)
                                    Case "southBoundLatitude"
                                        Soth = Val(LayBnd.InnerText)
                                    Case "eastBoundLongitude"
                                        East = Val(LayBnd.InnerText)
                                    Case "northBoundLatitude"
                                        Nrth = Val(LayBnd.InnerText)
                                End Select
                            Next
                        Case "LatLonBoundingBox"
                            ' Specified by WMS 1.1.1...
                            West = Val(LayElm.Attributes("minx").InnerText)
                            Soth = Val(LayElm.Attributes("miny").InnerText)
                            East = Val(LayElm.Attributes("maxx").InnerText)
                            Nrth = Val(LayElm.Attributes("maxy").InnerText)
                    End Select
                Next

                ' If the layer name is not blank then add the layer to the grid view...
                If LayNam.Length > 0 AndAlso LayTtl.Length > 0 Then
                    Idx = WmsGrd.Rows.Add()
                    WmsGrd("LayTog", Idx).Value = False
                    WmsGrd("LayDes", Idx).Value = LayTtl
                    WmsGrd("LatBot", Idx).Value = Soth
                    WmsGrd("LonLft", Idx).Value = West
                    WmsGrd("LatTop", Idx).Value = Nrth
                    WmsGrd("LonRgt", Idx).Value = East
                    ' The request id travels in the row Tag, while the grid shows only the title.
                    WmsGrd.Rows(Idx).Tag = LayNam
                End If

                ' Next layer with progress bump...
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

            Next

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            For Each GrdClm As DataGridViewColumn In WmsGrd.Columns
                GrdClm.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Next
            WmsGrd.Columns("LayDes").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ' End the layer extraction and restore the control...
            WmsGrd.ResumeLayout()
            ' Sorting happens after all rows are added, so row order does not follow the
            ' capabilities document.
            WmsGrd.Sort(WmsGrd.Columns("LayDes"), System.ComponentModel.ListSortDirection.Ascending)
            WmsMax.Enabled = True
            WmsImg.Enabled = True
        End If
        Me.Cursor = Cursors.Default
        DotNetSupp.GenSystem.DoEvents()

    End Sub

    Private Sub WmsImg_Click(sender As Object, e As EventArgs) Handles WmsImg.Click

        Dim Lyrs As String = "" '                 =   Comma separated list of layers

        ' Define a layer string by going through the grid and selecting each tagged as yes...
        For Idx As Integer = 0 To WmsGrd.RowCount - 1
            If WmsGrd("LayTog", Idx).Value = True Then
                ' Add the layer name...
                Lyrs &= IIf(Lyrs.Length > 0, ",", "")
                Lyrs &= WmsGrd.Rows(Idx).Tag
            End If
        Next

        ' Return if nothing selected...
        If Lyrs.Length = 0 Then
            MsgBox( _
                "No Layers Selected", _
                MsgBoxStyle.Exclamation, _
                Me.Text)

        Else

            ' Get the extents...
            Dim WndExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d( _
                LlcPnt, UrcPnt)
            Dim ImgHgt As Integer '=    The height, in pixels
            Dim ImgWid As Integer '=    The width, in pixels
            ' Calculate the height and width of the image...
            If SupExtExtents3d.Aspect(WndExt) > 1.0 Then
                ImgWid = WmsMax.Text
                ImgHgt = WmsMax.Text * (SupExtExtents3d.Height(WndExt) / _
                    SupExtExtents3d.Width(WndExt))
            Else
                ImgWid = WmsMax.Text * (SupExtExtents3d.Width(WndExt) / _
                    SupExtExtents3d.Height(WndExt))
                ImgHgt = WmsMax.Text
            End If

            ' Form get string from service information...
            Dim WmsRec As DataRow = _
                DatSet.Tables("WmsServers").Select("KEY = '" & _
                WmsSrv.Text.Replace("'", "''") & "'")(0)
            Dim GetMap As String = WmsRec("GetMap")

            ' Replace parameters...
            GetMap = GetMap.Replace("[x1]", LlcPnt.X.ToString("R", System.Globalization.CultureInfo.InvariantCulture))
            GetMap = GetMap.Replace("[y1]", LlcPnt.Y.ToString("R", System.Globalization.CultureInfo.InvariantCulture))
            GetMap = GetMap.Replace("[x2]", UrcPnt.X.ToString("R", System.Globalization.CultureInfo.InvariantCulture))
            GetMap = GetMap.Replace("[y2]", UrcPnt.Y.ToString("R", System.Globalization.CultureInfo.InvariantCulture))
            GetMap = GetMap.Replace("[LayStr]", Lyrs)
            GetMap = GetMap.Replace("[ImgWid]", ImgWid)
            GetMap = GetMap.Replace("[ImgHgt]", ImgHgt)

            ' Publish the String for debugging or for cut and paste...
            WmsUrl.Text = GetMap

            ' Retrieve the map image, convert it to a bitmap and save the bitmap
            ' as a temporary file...
            Me.Cursor = Cursors.WaitCursor
            DotNetSupp.GenSystem.DoEvents()
            ' The extension follows the format named in the request. WmsGetMap encodes the saved
            ' file by that extension, so the file's content matches its name.
            TmpFil = System.IO.Path.GetTempPath & "tempfile." & _
                IIf(GetMap.ToLower.Contains("image/png"), "png", "jpg")

            ' If the image is successfully received then display it...
            If WmsGetMap(GetMap, TmpFil) Then
                Using ImgStr As New FileStream( _
                    TmpFil, _
                    FileMode.Open, _
                    FileAccess.Read, _
                    FileShare.ReadWrite)
                    Using StrImg As Image = Image.FromStream(ImgStr)
                        VuePic.Image = New Bitmap(StrImg)
                    End Using
                    ImgStr.Close()
                End Using
            End If
            Me.Cursor = Cursors.Default
            DotNetSupp.GenSystem.DoEvents()

        End If

    End Sub

    Private Sub WmsGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WmsGrd.CurrentCellDirtyStateChanged
        '... A handler which commits the value of checkbox cells as soon as the
        '... mouse is clicked, rather than waiting to the cell to "update" -- 
        '... validate -- which happens when some other cell is selected.  It doesn't
        '... work for cell levle validation code ... not sure why.
        If WmsGrd.IsCurrentCellDirty _
            Then WmsGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub WmsSrv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles WmsSrv.SelectedIndexChanged

        ' Add the parameter to the GetCapabilities string...
        If Not WmsSrv.SelectedIndex = -1 Then
            Dim WmsRec As DataRow = DatSet.Tables("WmsServers").Select("KEY = '" & WmsSrv.Text.Replace("'", "''") & "'")(0)
            WmsDes.Text = WmsRec("Desc")
        End If

        ' Changing the server disables the image fetch until capabilities are reloaded, because
        ' the grid still lists the previous server's layers.
        WmsMax.Enabled = False
        WmsImg.Enabled = False
        WmsUrl.Text = ""

    End Sub

    Private Sub WmsAll_Click(sender As Object, e As EventArgs) Handles WmsAll.Click
        WmsGrdToggle(True)
    End Sub

    Private Sub WmsExl_Click(sender As Object, e As EventArgs) Handles WmsExl.Click
        DotNetSupp.GenDataGrid.SendToExcel(WmsGrd, False)
    End Sub

    Private Sub WmsNon_Click(sender As Object, e As EventArgs) Handles WmsNon.Click
        WmsGrdToggle(False)
    End Sub

    Private Sub WmsWrd_Click(sender As Object, e As EventArgs) Handles WmsWrd.Click
        DotNetSupp.GenDataGrid.SendToWord(WmsGrd, False)
    End Sub

    Private Sub WmsGrdToggle(SetTog As Boolean)
        ' Toggle all or nothing...
        WmsGrd.SuspendLayout()
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, _
            "Setting:", WmsGrd.RowCount)
        For Ptr As Integer = 0 To WmsGrd.RowCount - 1
            WmsGrd("LayTog", Ptr).Value = SetTog
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        WmsGrd.ResumeLayout()
    End Sub

#End Region

#Region "Web Services Routines..."

    '=================================================================================
    ' Web Service Routines...
    '=================================================================================
    Private Function WmsGetCap( _
        ByVal CapPrm As String) As XmlDocument

        Dim CacPat As String = "" '     =   Path to cached capabilities
        Dim WmsXml As New XmlDocument ' =   XML document returned
        ' External DTDs and entities are not fetched while the document loads.
        WmsXml.XmlResolver = Nothing

        ' Establish logic as to whether the Capabilities docement should be pulled from
        ' cache or from the internet...
        For Each WmsRec As DataRow In DatSet.Tables("WmsServers").Rows
            ' Keys match case-insensitively, and only servers marked Cache get a path. When no
            ' path is set, the file test fails and the capabilities are requested from the web.
            If WmsRec("Key").ToString.ToUpper = WmsSrv.Text.ToUpper AndAlso _
                WmsRec("Cache") = True _
                    Then CacPat = BufFol & "\" & WmsRec("Key") & " Capabilities.xml"
        Next

        ' If the capabilities document is ready on disk then load it...
        If File.Exists(CacPat) Then
            ' Load the capabilities data...
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Retrieving Cached Capabilities ... ", False)
            WmsXml.Load(CacPat)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Retrieving Cached Capabilities ... Done.", True)

        Else ' Pull the capabilities from the internet and put it in the cache...

            Try
                ' Get the Web Map Service Object...
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Requesting Capabilities File ... ", False)

                ' Changed in 2013 to support TLS 1.2 transmission requirements starting 2014
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                Dim WmsReq As WebRequest = WebRequest.Create(CapPrm)
                If UsrNam.Length > 0 AndAlso PasWrd.Length > 0 _
                    Then WmsReq.Credentials = New NetworkCredential(UsrNam, PasWrd)
                Dim WmsRes As WebResponse = WmsReq.GetResponse()

                ' Get the Map Result object and start it to the XmlDocument object...
                Using WmsStr As StreamReader = New StreamReader(WmsRes.GetResponseStream())
                    WmsXml.LoadXml(WmsStr.ReadToEnd())
                    WmsStr.Close()
                End Using

                ' If the path is entered and the Xml is not already stored...
                If CacPat.Length > 0 AndAlso _
                    Not File.Exists(CacPat) _
                        Then WmsXml.Save(CacPat)

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Requesting Capabilities File ... Done.", True)

            Catch ex As Exception
                ' On any failure the message is shown and the still-empty document is returned to
                ' the caller.
                MsgBox(ex.ToString)
            End Try

        End If

        ' Finish...
        Return WmsXml

    End Function

    Private Function WmsGetMap( _
        ByVal MapPrm As String, _
        ByVal FilNam As String) As Boolean

        ' Initialize...
        Dim RtnCod As Boolean =     False

        ' Get the image if it exists...
        Try
            ' Create the request and submit it to the host...
            Dim WmsReq As WebRequest = WebRequest.Create(MapPrm)
            ' Add the user name and password if specified...
            If UsrNam.Length > 0 AndAlso PasWrd.Length > 0 _
                Then WmsReq.Credentials = New NetworkCredential(UsrNam, PasWrd)

            ' Save the result to a disk file...
            Using WmsRes As WebResponse = WmsReq.GetResponse()

                ' Assume that the MIME type is correct and save the image based on the
                ' return value from the host and the file extension...
                Using ImgRes As Bitmap = New Bitmap(WmsRes.GetResponseStream)
                    ' The response is decoded and re-encoded in the format chosen by the file extension,
                    ' not saved as the raw bytes the server sent.
                    ImgRes.Save(FilNam, DotNetSupp.GenImage.FormatByExt(Path.GetExtension(FilNam)))
                End Using
            End Using
            RtnCod = True

            ' Catch errors generally...
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        ' Finish...
        Return RtnCod

    End Function

    Private Shared Sub WmsStreamToFile( _
        ByVal SrcStr As Stream, _
        ByVal TarFil As String)

        Using InpStr As BufferedStream = New BufferedStream(SrcStr)
            Using OutStr As FileStream = File.OpenWrite(TarFil)
                ' An upper bound of 4096 gives 4097 elements.
                Dim BytBuf(4096) As Byte
                Dim BytCnt As Integer
                Do
                    BytCnt = InpStr.Read(BytBuf, 0, BytBuf.Length)
                    If BytCnt > 0 Then OutStr.Write(BytBuf, 0, BytCnt)
                Loop While BytCnt > 0
            End Using
        End Using

    End Sub

#End Region

End Class
