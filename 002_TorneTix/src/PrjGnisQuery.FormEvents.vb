Imports System.Xml
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp
Partial Public Class PrjGnisQuery
    ''' <summary>
    ''' Help topic key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PrjGnsQue"
    ''' <summary>
    ''' Base address for every query and, through its host, the target of the reachability ping. It
    ''' is read once per form from the registry, with the built-in default, and is never written
    ''' back in this class. Process_Click appends "x?" straight after it, so a stored value must end
    ''' with a slash, as the default does.
    ''' </summary>
    Private SrvUrl As String = CStr(GenRegistry.RegGetValue("MapWorks", "PrjGnsQue", "SrvUrl", "http://geonames.usgs.gov/pls/gnis/"))
#Region "Form Arc"
    ''' <summary>
    ''' Activated fires whenever the form regains focus, not only when it is first shown, so the
    ''' ping runs again each time the user comes back to the dialog.
    ''' </summary>
    Private Sub MainForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Receives the exception through Catch FirAlt. Only the fact that one arrived matters
        ' here, not its content.
        Dim FirAlt As Exception
        Try
            ' Runs on every activation with a 500 ms timeout. Process is disabled only when Ping
            ' throws, because its True or False result is not checked. Nothing re-enables the
            ' button later.
            My.Computer.Network.Ping(New Uri(SrvUrl).Host, 500)
        Catch FirAlt
            ' The form stays open after this message, so rows already in the grid can still be
            ' exported or plotted even though a new query cannot be run.
            MsgBox("USGS Geographic Names site is not responding", MsgBoxStyle.Exclamation, Me.Text)
            Process.Enabled = False
        End Try
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saved on close and read back in Load, so the last state and county come back next time.
        GenRegistry.RegPutValue("MapWorks", "PrjGnsQue", "StaNam", StaNam.Text)
        GenRegistry.RegPutValue("MapWorks", "PrjGnsQue", "CtyNam", CtyNam.Text)
    End Sub
    ''' <summary>
    ''' Close raises FormClosing, so leaving with Escape still saves the state and county, just like
    ''' any other way of closing.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    ''' <summary>
    ''' Order matters: the dictionary is loaded before the state list is filled from its keys, and
    ''' the state is restored before the county.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim IntCol As Integer
        Dim KvpEnt As KeyValuePair(Of String, List(Of String))
        Dim DatRec As Project.PrjDatRec
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        ' The prefix is added only outside a debugger, so the caption, which is also used as the
        ' title of this form's message boxes, differs between the two.
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        ' Must come before the state loop, which reads the dictionary's keys. Without it the state
        ' list would hold only the blank item.
        LoadDictionary()
        ' The blank first item lets the user drop the state filter. An empty state sends "&state="
        ' with no value.
        StaNam.Items.Add("")
        ' Sizing is set here for the empty grid and applied again after each query has filled it.
        For IntCol = 0 To ResGrd.Columns.Count - 1
            ResGrd.Columns(IntCol).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Next
        ' One item per dictionary key, after the blank, so every state the user can pick has a
        ' county list to look up.
        For Each KvpEnt In CtyDic
            StaNam.Items.Add(KvpEnt.Key)
        Next
        ' Setting the state raises SelectedIndexChanged, which refills the county list and blanks
        ' the county. The county must therefore be restored after the state, not before.
        StaNam.Text = CStr(GenRegistry.RegGetValue("MapWorks", "PrjGnsQue", "StaNam", ""))
        ' When the saved state is empty, the change handler stops at its blank check if it runs at
        ' all, so no counties are listed and only the saved county text is put back.
        CtyNam.Text = CStr(GenRegistry.RegGetValue("MapWorks", "PrjGnsQue", "CtyNam", ""))
        ' Process stays disabled while the drawing has no valid target system code, since results
        ' are converted into that system.
        TarCod.Text = Project.DwgCodeGet
        ' The description is filled only for a valid code; otherwise it is left as it was.
        If IsValid(TarCod.Text) Then
            DatRec = Project.SystemDetails(TarCod.Text)
            TarDes.Text = Project.DisplayDescription(DatRec)
        End If
        Process.Enabled = IsValid(TarCod.Text)
        ' Lets the form see Escape even when a child control has focus.
        Me.KeyPreview = True
    End Sub
    ''' <summary>
    ''' Works in fixed stages: check the target system, build the URL, fetch the body synchronously,
    ''' parse the XML into grid rows and a matching list of points, convert that list in one call,
    ''' then fill and tick the rows whose latitude and longitude are both non-zero. A failed request
    ''' leaves the previous rows in place. Invalid XML, however, arrives after the rows have been
    ''' cleared, so the grid is left empty. The title is reset in either case.
    ''' </summary>
    Private Sub Process_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Process.Click
        Dim StrUrl As String
        Dim StrBld As Text.StringBuilder
        Dim StrTyp As String
        Dim StrStr As System.IO.StreamReader
        Dim WebReq As Net.HttpWebRequest
        Dim WebRes As Net.WebResponse
        Dim ExcAny As Exception
        Dim DblElv As Double
        Dim DblLon As Double
        Dim DblLat As Double
        Dim IntExt As Integer
        Dim PntFts As List(Of Point3d)
        Dim PntTrn As List(Of Point3d)
        Dim FtrNod As XmlNodeList
        Dim XmlDoc As XmlDocument
        Dim ChdNod As XmlNode
        Dim AttNod As XmlNode
        Dim ColIdx As Integer
        Dim RowIdx As Integer
        Dim ResGrp As GroupBox
        ' Checked again here because coordinates cannot be converted without a target system.
        If Not IsValid(TarCod.Text) Then
            ' Nothing on the form has been changed yet, so the grid and its title keep the
            ' previous query's results.
            MsgBox("No Target System Specified", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        ' Reset before every query because the record count is appended to this title further
        ' down. Without the reset, a second query would show "Results (12) Records (30) Records".
        ResFrm.Text = "Results"
        '--------------------------------------------------------------------------------------
        'Build Query String
        '--------------------------------------------------------------------------------------
        StrBld = New Text.StringBuilder(100)
        ' Every parameter is always sent, left empty when its control is blank, and filled values
        ' are wrapped in single quotes, with a quote inside doubled (county O'Brien as 'O''Brien')
        ' and the text URL-encoded. Feature "Bear" and state "Utah" alone give
        ' x?fname='Bear'&state='Utah'&cnty=&cell=&ftype=
        StrBld.Append(SrvUrl & "x?")
        StrBld.Append("fname=")
        ' The quote is doubled before escaping, so the doubled quotes are escaped with the rest of
        ' the text while the wrapping quotes stay literal. "Bear Lake" goes out as 'Bear%20Lake'.
        If FeaNam.Text.Length > 0 Then StrBld.Append("'" & Uri.EscapeDataString(FeaNam.Text.Replace("'", "''")) & "'")
        StrBld.Append("&state=")
        ' State names come from the dictionary keys, so a two-word state such as New Mexico is
        ' sent as 'New%20Mexico'.
        If StaNam.Text.Length > 0 Then StrBld.Append("'" & Uri.EscapeDataString(StaNam.Text.Replace("'", "''")) & "'")
        StrBld.Append("&cnty=")
        ' Uri.EscapeDataString leaves the period as it is, so St. Clair goes out as 'St.%20Clair'.
        ' County text comes from the list or is typed by the user, and either way it passes
        ' through the same quoting.
        If CtyNam.Text.Length > 0 Then StrBld.Append("'" & Uri.EscapeDataString(CtyNam.Text.Replace("'", "''")) & "'")
        StrBld.Append("&cell=")
        If CelNam.Text.Length > 0 Then StrBld.Append("'" & Uri.EscapeDataString(CelNam.Text.Replace("'", "''")) & "'")
        StrBld.Append("&ftype=")
        ' ListBoxSelected already returns an empty string when nothing is selected, so this count
        ' test only saves the call.
        If FeaCls.SelectedItems.Count > 0 Then
            ' Selected classes come back in list order, not click order, joined by commas into one
            ' quoted value.
            StrTyp = ListBoxSelected(FeaCls)
            ' The joining commas are escaped along with the names: selecting Summit and Valley
            ' sends 'Summit%2CValley'.
            If StrTyp.Length > 0 Then StrBld.Append("'" & Uri.EscapeDataString(StrTyp) & "'")
        End If
        ' Holds the response body, not a URL. It stays empty when the request fails, which skips
        ' parsing and leaves the previous rows in the grid.
        StrUrl = ""
        ' The wait cursor covers only the network request, and it is put back as soon as the
        ' request ends, whatever the result.
        Me.Cursor = Cursors.WaitCursor
        ' Lets the wait cursor paint before the request blocks the UI thread.
        Call GenSystem.DoEvents()
        ' The request runs synchronously on the UI thread, so the form does not respond until the
        ' service answers or the request times out. Any failure, including an HTTP error status,
        ' goes to the command line rather than a message box.
        Try
            ' Create parses the address itself, so a malformed stored base URL fails here and is
            ' caught and echoed like any network error.
            WebReq = Net.HttpWebRequest.Create(StrBld.ToString)
            ' The library's default request timeout of 100 seconds applies, so a service that
            ' never answers can hold the form for that long before the catch runs.
            WebRes = WebReq.GetResponse()
            StrStr = New System.IO.StreamReader(WebRes.GetResponseStream())
            ' The whole body is read into one string before any parsing starts. Parsing then works
            ' only from this string, not from the stream.
            StrUrl = StrStr.ReadToEnd()
            ' Closing the reader also closes the response stream beneath it.
            StrStr.Close()
        Catch ExcAny
            ' ToString includes the exception type and stack trace, so the command line gets the
            ' full detail, not only the message.
            EchoString(ActEdt, ExcAny.ToString, True)
        End Try
        ' Restored before parsing. The parsing stage sets the wait cursor again, but only when a
        ' body arrived.
        Me.Cursor = Cursors.Default
        Call GenSystem.DoEvents()
        ' Parsing starts only when IsValid accepts the body. Otherwise the reset title is the only
        ' change the user sees.
        If IsValid(StrUrl) Then
            ' Layout is held while rows are added one by one and is resumed on both ways out
            ' below: the parse failure and the normal end.
            ResGrd.SuspendLayout()
            ' Old rows are cleared only once a non-empty response has arrived.
            ResGrd.Rows.Clear()
            Me.Cursor = Cursors.WaitCursor
            Call GenSystem.DoEvents()
            XmlDoc = New XmlDocument
            ' Without a resolver, LoadXml does not fetch external DTDs or entities named in the
            ' response.
            XmlDoc.XmlResolver = Nothing
            ' Text that is not XML, such as an error page, goes to the command line like a failed
            ' request, and the grid and cursor are given back.
            Try
                ' The whole body must be well-formed. A single malformed part rejects the entire
                ' response, and since the rows were already cleared, the grid stays empty.
                XmlDoc.LoadXml(StrUrl)
            Catch ExcAny
                EchoString(ActEdt, ExcAny.ToString, True)
                ' Both undo what was set before LoadXml, because this exit skips the closing steps
                ' at the end of the successful path.
                ResGrd.ResumeLayout()
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
            ' Each child of the root element is one feature. Its child elements are the fields,
            ' matched by name below, and elements with other names are ignored.
            FtrNod = XmlDoc.DocumentElement.ChildNodes
            ' Latitude and longitude are reset only once, not per feature. A feature missing them
            ' reuses the previous feature's values in its point, but its row stays unticked below.
            ' The elevation is reset again for each feature.
            DblLon = 0
            DblLat = 0
            DblElv = 0
            ' Filled in step with the rows, so the point at position n belongs to grid row n. The
            ' conversion and the tick loop both rely on this pairing.
            PntFts = New List(Of Point3d)
            ' The bar's maximum is the number of feature nodes, with one bump per node.
            Call ProgressInit(ActEdt, "Parsing Results", FtrNod.Count)
            ' ResGrp refers to the same group box as ResFrm, so the appended count appears in the
            ' results frame's title.
            ResGrp = ResFrm
            ResGrp.Text &= " (" & FtrNod.Count.ToString & ") Records"
            ' Every child of the root counts as a feature, whatever its name, and gets a row and a
            ' point.
            For Each ChdNod In FtrNod
                ' Rows.Add returns the new row's index, used for every cell of this feature.
                IntExt = ResGrd.Rows.Add 'Create a row
                DblElv = 0
                ' Enumerating a node yields its direct children, so a feature's fields must sit
                ' one level below it. Deeper nesting is not read.
                For Each AttNod In ChdNod
                    Select Case AttNod.Name
                        ' Names are compared exactly, case included. A field repeated within one
                        ' feature overwrites the cell and value set by its earlier copy.
                        Case "FEATURE_ID_NMBR"
                            ' Cell layout used by the whole form: 0 tick, 1 feature id, 2
                            ' northing, 3 easting, 4 elevation, 5 name, 6 state, 7 county, 8 cell,
                            ' 9 feature type, 10 latitude, 11 longitude.
                            ResGrd.Rows.Item(IntExt).Cells(1).Value = AttNod.InnerText
                        Case "ELEVATION"
                            ResGrd.Rows.Item(IntExt).Cells(4).Value = AttNod.InnerText
                            ' An empty ELEVATION still puts the empty text in the grid and leaves
                            ' the feature's elevation at 0.
                            If AttNod.InnerText.Length > 0 Then
                                ' Val reads only the leading number and stops at the first
                                ' character it cannot use, so text beginning with a letter gives
                                ' 0.
                                DblElv = Val(AttNod.InnerText)
                            End If
                        Case "FEATURE_NAME"
                            ResGrd.Rows.Item(IntExt).Cells(5).Value = AttNod.InnerText
                        Case "STATE_EQUIVALENT_NAME"
                            ResGrd.Rows.Item(IntExt).Cells(6).Value = AttNod.InnerText
                        Case "CNTY_NAME"
                            ResGrd.Rows.Item(IntExt).Cells(7).Value = AttNod.InnerText
                        Case "CELL_NAME"
                            ResGrd.Rows.Item(IntExt).Cells(8).Value = AttNod.InnerText
                        Case "FEATURE_TYPE"
                            ' The same text later chooses the block inserted for this row when the
                            ' results are plotted.
                            ResGrd.Rows.Item(IntExt).Cells(9).Value = AttNod.InnerText
                        Case "FEAT_LATITUDE_NMBR"
                            ResGrd.Rows.Item(IntExt).Cells(10).Value = AttNod.InnerText
                            ' The service writes numbers with a point whatever the user's culture,
                            ' and Val reads them so; empty text gives 0, which leaves the row unticked.
                            DblLat = Val(AttNod.InnerText)
                        Case "FEAT_LONGITUDE_NMBR"
                            ResGrd.Rows.Item(IntExt).Cells(11).Value = AttNod.InnerText
                            DblLon = Val(AttNod.InnerText)
                    End Select
                Next
                ' One bump per feature node, which matches the maximum given to ProgressInit.
                Call ProgressBump(ActEdt)
                ' One point per feature node, in grid row order, with X longitude, Y latitude and
                ' Z elevation. The converted list is indexed by row number, so no feature may be
                ' skipped here.
                PntFts.Add(New Point3d(DblLon, DblLat, DblElv))
            Next
            ' Stopped before the conversion, which is a single call with no progress of its own.
            Call ProgressStop(ActEdt)
            ' Converts the whole list in one call into the drawing's target system. The result
            ' must keep the same count and order as the grid rows.
            PntTrn = Project.FromLatLon(PntFts, -1)
            ' Rows are walked by index so that row n reads converted point n, the pairing set up
            ' while parsing.
            For RowIdx = 0 To ResGrd.Rows.Count - 1
                ' Latitude and longitude cells still hold the service's text, and Val reads it as a
                ' number. Rows with zero, empty or missing latitude or longitude stay unticked and
                ' get no converted coordinates. The plot skips them by the same test.
                If Val(ResGrd.Rows.Item(RowIdx).Cells(10).Value) <> 0 And Val(ResGrd.Rows.Item(RowIdx).Cells(11).Value) <> 0 Then
                    ResGrd.Rows.Item(RowIdx).Cells(0).Value = True
                    ' Y goes to cell 2 (Northing) and X to cell 3 (Easting), and the plot reads
                    ' cell 2 back as Y and cell 3 as X. Both places must change together.
                    ResGrd.Rows.Item(RowIdx).Cells(2).Value = PntTrn(RowIdx).Y
                    ResGrd.Rows.Item(RowIdx).Cells(3).Value = PntTrn(RowIdx).X
                    ' Overwrites the service's elevation text with the converted Z, which the plot
                    ' then uses as insertion height.
                    ResGrd.Rows.Item(RowIdx).Cells(4).Value = PntTrn(RowIdx).Z
                End If
            Next
            ' Reapplied after filling so column widths fit the new content.
            For ColIdx = 0 To ResGrd.Columns.Count - 1
                ResGrd.Columns(ColIdx).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Next
            ' Pairs with the SuspendLayout taken before the rows were cleared.
            ResGrd.ResumeLayout()
            ' Restored only on this successful path. The parse failure path restores the cursor
            ' itself before leaving.
            Me.Cursor = Cursors.Default
            Call GenSystem.DoEvents()
        End If
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' The key is the same "PrjGnsQue" string that this class uses as its registry subkey.
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Refills the counties for the chosen state. A blank state exits early, leaving the previous
    ''' state's counties listed.
    ''' </summary>
    Private Sub StaNam_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaNam.SelectedIndexChanged
        Dim ListCty As List(Of String)
        If IsValid(StaNam.Text) = False Then Exit Sub
        CtyNam.Items.Clear()
        ' Every non-blank state item was added from CtyDic keys in Load, so this lookup cannot
        ' miss.
        ListCty = CtyDic.Item(StaNam.Text)
        ' Counties appear in the order they are written in LoadDictionary.
        CtyNam.Items.AddRange(ListCty.ToArray)
        ' Clears the county so one from the previous state is not sent with the new state.
        CtyNam.Text = ""
    End Sub
    ''' <summary>
    ''' The output buttons act on whatever rows the grid holds at the moment. Process replaces those
    ''' rows only after a non-empty response.
    ''' </summary>
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        GenDataGrid.SendToClipboard(ResGrd)
    End Sub
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(ResGrd, False)
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SendToBrowser(ResGrd)
    End Sub
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        GenDataGrid.SendToFile(ResGrd)
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SendToTable(ResGrd)
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(ResGrd, False)
    End Sub
    ''' <summary>
    ''' Inserts one block or point in model space for each ticked row that has coordinates, all
    ''' inside one transaction.
    ''' </summary>
    Private Sub TbrPlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPlt.Click
        ' The scale applies only to block references; points drawn as a fallback ignore it.
        Dim SngSca As Single
        Dim StrReq As String
        Dim ObjIds As List(Of String)
        Dim BlkTbl As BlockTable
        Dim MdlSpc As BlockTableRecord
        Dim BlkExs As Boolean
        Dim StrBlk As String
        Dim DlbVal As Double
        Dim DlbNor As Double
        Dim DlbEas As Double
        Dim PntLoc As Point3d
        Dim DbrBlk As BlockTableRecord
        Dim ObjId As ObjectId
        Dim DbeBlk As Entity
        Dim ColNum As Integer
        Dim AttTag As String
        Dim DbpPln As DBPoint
        Dim RowIdx As Integer
        ' The last scale used, or 5000 the first time.
        SngSca = CSng(GenRegistry.RegGetValue("MapWorks", "PrjGnsQue", "PltScl", 5000))
        ' The prompt is prefilled with the remembered scale, so pressing Enter reuses it.
        StrReq = InputBox("Scale:", Me.Text, SngSca.ToString)
        ' InputBox returns an empty string on Cancel, which ends the command with nothing drawn.
        If StrReq.Length = 0 Then Exit Sub
        ' The parsed text becomes the scale for every block inserted in this run.
        SngSca = GenStrings.ToSingle(StrReq)
        ' Saved before drawing, so the value is remembered even if plotting fails.
        GenRegistry.RegPutValue("MapWorks", "PrjGnsQue", "PltScl", SngSca)
        ' Nothing is committed until every row is done. An exception before Commit discards every
        ' entity inserted so far.
        Using DbxTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            ' Opened only for reading, since it is used just to look up block records by name.
            BlkTbl = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
            ' Always model space, whatever layout is current.
            MdlSpc = ModelSpace(ActDbs, OpenMode.ForWrite)
            ' Names of the drawing's blocks, read once before the loop. Each row's feature type is
            ' then searched in this list instead of in the table.
            ObjIds = BlockList(ActDbs, False, False)
            ' Counted over all rows, and the bump runs for skipped rows too so the bar reaches its
            ' end.
            ProgressInit(ActEdt, "Plotting:", ResGrd.Rows.Count)
            For RowIdx = 0 To ResGrd.Rows.Count - 1
                BlkExs = False
                ' Rows are chosen by the tick in cell 0, so unticking a row in the grid keeps it
                ' out of the drawing.
                If ResGrd.Rows.Item(RowIdx).Cells(0).Value = True Then
                    ' Tested again because a user can tick a row that never received converted
                    ' coordinates.
                    If Val(ResGrd.Rows.Item(RowIdx).Cells(10).Value) <> 0 And Val(ResGrd.Rows.Item(RowIdx).Cells(11).Value) <> 0 Then
                        ' The feature type names the block. A "summit" row is inserted as block
                        ' "summit" when the drawing defines it, otherwise it is drawn as a point.
                        StrBlk = ResGrd.Rows.Item(RowIdx).Cells(9).Value
                        DlbNor = ResGrd.Rows.Item(RowIdx).Cells(2).Value
                        DlbEas = ResGrd.Rows.Item(RowIdx).Cells(3).Value
                        ' For rows passing the test above this is the converted Z, not the
                        ' service's elevation text.
                        DlbVal = ResGrd.Rows.Item(RowIdx).Cells(4).Value
                        ' For example, easting 500000, northing 4100000 and converted Z 1200 put
                        ' the insertion point at (500000, 4100000, 1200).
                        PntLoc = New Point3d(DlbEas, DlbNor, DlbVal)
                        ' This test alone decides between inserting a block and drawing a point
                        ' for the row.
                        If GenStrings.Contains(ObjIds, StrBlk, True) Then
                            ' Opened for reading so that its attribute definitions can be walked
                            ' once the reference is in the drawing.
                            DbrBlk = CType(BlkTbl.Item(StrBlk).GetObject(OpenMode.ForRead, False), BlockTableRecord)
                            ' The reference is created at the row's point, using the block's id
                            ' from the table. Its defaults and scale are applied next.
                            Using BlkRef As New BlockReference(PntLoc, BlkTbl.Item(StrBlk))
                                With BlkRef
                                    ' Takes layer, color and other properties from the drawing's
                                    ' current settings.
                                    .SetDatabaseDefaults()
                                    ' The same factor on all three axes; attributes placed below
                                    ' inherit it through the block transform.
                                    .ScaleFactors = New Scale3d(SngSca, SngSca, SngSca)
                                    ' Appended and registered before any attribute, because an
                                    ' attribute reference can only be added to a block reference
                                    ' that is already in the database.
                                    MdlSpc.AppendEntity(BlkRef)
                                    DbxTrn.AddNewlyCreatedDBObject(BlkRef, True)
                                    ' A block without attribute definitions gets the bare
                                    ' reference and nothing more.
                                    If DbrBlk.HasAttributeDefinitions = True Then
                                        ' Walking the block record yields the id of every entity
                                        ' in the definition, so the attribute definitions have to
                                        ' be picked out by type.
                                        For Each ObjId In DbrBlk
                                            DbeBlk = CType(DbxTrn.GetObject(ObjId, OpenMode.ForWrite), Entity)
                                            ' Lines, circles and other geometry in the definition
                                            ' are passed over.
                                            If TypeOf DbeBlk Is AttributeDefinition Then
                                                Using AttDef As AttributeDefinition = CType(DbeBlk, AttributeDefinition)
                                                    Using AttRef As New AttributeReference()
                                                        With AttRef
                                                            ' Defaults come first; SetAttributeFromBlock then
                                                            ' copies the definition's values on top of them.
                                                            .SetDatabaseDefaults()
                                                            ' Uses the reference's transform, so scale and
                                                            ' position must already be set for the attribute to
                                                            ' land in the right place.
                                                            .SetAttributeFromBlock(AttDef, BlkRef.BlockTransform)
                                                            ' Each tag is matched to column header text in upper
                                                            ' case: tag NAME gets the Name column, ST the state.
                                                            ' The first match wins, and a tag with no matching
                                                            ' header keeps the definition's default text.
                                                            For ColNum = 0 To ResGrd.ColumnCount - 1
                                                                AttTag = ResGrd.Columns.Item(ColNum).HeaderText.ToUpper
                                                                If .Tag.ToUpper = AttTag Then
                                                                    ' The cell's value is used as it stands, so a tag
                                                                    ' matching the elevation column's header gets the
                                                                    ' converted Z that Process wrote there.
                                                                    .TextString = ResGrd.Rows.Item(RowIdx).Cells(ColNum).Value
                                                                    Exit For
                                                                End If
                                                            Next
                                                            ' The attribute is appended to the reference before
                                                            ' it is registered with the transaction.
                                                            BlkRef.AttributeCollection.AppendAttribute(AttRef)
                                                            DbxTrn.AddNewlyCreatedDBObject(AttRef, True)
                                                            ' Refreshes fields inside the attribute against the
                                                            ' new reference.
                                                            If AttRef.HasFields Then SupExtAttributeRef.FieldUpdate(AttRef, BlkRef.ObjectId)
                                                        End With
                                                    End Using
                                                End Using
                                            End If
                                        Next
                                    End If
                                End With
                            End Using
                        Else
                            ' Fallback when the drawing has no block named after the feature type.
                            DbpPln = New DBPoint(PntLoc)
                            Using DbpPln
                                ' The point takes the drawing's current layer and other defaults.
                                ' Its look follows the drawing's point display settings, not the
                                ' scale from the prompt.
                                DbpPln.SetDatabaseDefaults()
                                MdlSpc.AppendEntity(DbpPln)
                                DbxTrn.AddNewlyCreatedDBObject(DbpPln, True)
                            End Using
                        End If
                    End If
                End If
                Call ProgressBump(ActEdt)
            Next
            Call ProgressStop(ActEdt)
            ' A single commit after every row is done, so the whole plot appears at once or not at
            ' all.
            DbxTrn.Commit()
        End Using
    End Sub
#End Region
#Region "Supporting Subs"
    ''' <summary>
    ''' Returns the selected items' text in list order, separated by commas, and empty when nothing
    ''' is selected.
    ''' </summary>
    Private Function ListBoxSelected(ByVal LstBox As ListBox) As String
        Dim IntSel As Integer
        ListBoxSelected = ""
        For IntSel = 0 To LstBox.Items.Count - 1
            If LstBox.GetSelected(IntSel) = True Then
                ' A comma is added only after some text has been gathered: with items 0 and 2
                ' selected, "A" and "C" give "A,C".
                If IsValid(ListBoxSelected) Then ListBoxSelected &= ","
                ListBoxSelected &= LstBox.Items(IntSel)
            End If
        Next
    End Function
    ''' <summary>
    ''' Keys are the state names shown in StaNam and sent as the state parameter. Values are that
    ''' state's counties, sent as cnty, so their spelling must match the service.
    ''' </summary>
    Private CtyDic As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Filled with Add, which throws on a repeated key, so this must run only once per form
    ''' instance. Load calls it once.
    ''' </summary>
    Private Sub LoadDictionary()
        'Create a dictionary of states and counties
        'Source: http://geonames.usgs.gov/pls/gnis/x
        CtyDic.Add("Alabama", New List(Of String)(New String() {"Autauga", "Baldwin", "Barbour", "Bibb", "Blount", "Bullock", "Butler", "Calhoun", "Chambers", "Cherokee", "Chilton", "Choctaw", "Clarke", "Clay", "Cleburne", "Coffee", "Colbert", "Conecuh", "Coosa", "Covington", "Crenshaw", "Cullman", "Dale", "Dallas", "DeKalb", "Elmore", "Escambia", "Etowah", "Fayette", "Franklin", "Geneva", "Greene", "Hale", "Henry", "Houston", "Jackson", "Jefferson", "Lamar", "Lauderdale", "Lawrence", "Lee", "Limestone", "Lowndes", "Macon", "Madison", "Marengo", "Marion", "Marshall", "Mobile", "Monroe", "Montgomery", "Morgan", "Perry", "Pickens", "Pike", "Randolph", "Russell", "Shelby", "St. Clair", "Sumter", "Talladega", "Tallapoosa", "Tuscaloosa", "Walker", "Washington", "Wilcox", "Winston"}))
        ' Each state is one Add of a new list built from a fixed array. The array's order is the
        ' order in which CtyNam shows the counties.
        CtyDic.Add("Alaska", New List(Of String)(New String() {"Aleutians East", "Aleutians West", "Anchorage", "Bethel", "Bristol Bay", "Dinali", "Dillingham", "Fairbanks North Star", "Haines", "Hoonah-Angoon", "Juneau", "Kenai Peninsula", "Ketchikan Gateway", "Kodiak Island", "Matanuska-Susitna", "Nome", "North Slope", "Northwest Artic", "P. of Wales-O. Ketchikan", "Sitka", "Skagway", "Southeast Fairbanks", "Valdez-Cordova", "Wade Hampton", "Wrangell-Petersburg", "Yakutat", "Yukon-Koyukuk"}))
        CtyDic.Add("Arizona", New List(Of String)(New String() {"Apache", "Cochise", "Coconino", "Gila", "Graham", "Greenlee", "La Paz", "Maricopa", "Mohave", "Navajo", "Pima", "Pinal", "Santa Cruz", "Yavapai", "Yuma"}))
        ' Arkansas has a county of the same name. The state key and its county list are kept
        ' apart, so the repeat causes no clash.
        CtyDic.Add("Arkansas", New List(Of String)(New String() {"Arkansas", "Ashley", "Baxter", "Benton", "Boone", "Bradley", "Calhoun", "Carroll", "Chicot", "Clark", "Clay", "Cleburne", "Cleveland", "Columbia", "Conway", "Craighead", "Crawford", "Crittenden", "Cross", "Dallas", "Desha", "Drew", "Faulkner", "Franklin", "Fulton", "Garland", "Grant", "Greene", "Hempstead", "Hot Spring", "Howard", "Independence", "Izard", "Jackson", "Jefferson", "Johnson", "Lafayette", "Lawrence", "Lee", "Lincoln", "Little River", "Logan", "Lonoke", "Madison", "Marion", "Miller", "Mississippi", "Monroe", "Montgomery", "Nevada", "Newton", "Ouachita", "Perry", "Phillips", "Pike", "Poinsett", "Polk", "Pope", "Prairie", "Pulaski", "Randolph", "Saline", "Scott", "Searcy", "Sebastian", "Sevier", "Sharp", "St. Francis", "Stone", "Union", "Van Buren", "Washington", "White", "Woodruff", "Yell"}))
        CtyDic.Add("California", New List(Of String)(New String() {"Alameda", "Alpine", "Amador", "Butte", "Calaveras", "Colusa", "Contra Costa", "Del Norte", "El Dorado", "Fresno", "Glenn", "Humboldt", "Imperial", "Inyo", "Kern", "Kings", "Lake", "Lassen", "Los Angeles", "Madera", "Marin", "Mariposa", "Mendocino", "Merced", "Modoc", "Mono", "Monterey", "Napa", "Nevada", "Orange", "Placer", "Plumas", "Riverside", "Sacramento", "San Benito", "San Bernardino", "San Diego", "San Francisco", "San Joaquin", "San Luis Obispo", "San Mateo", "Santa Barbara", "Santa Clara", "Santa Cruz", "Shasta", "Sierra", "Siskiyou", "Solano", "Sonoma", "Stanislaus", "Sutter", "Tehama", "Trinity", "Tulare", "Tuolumne", "Ventura", "Yolo", "Yuba"}))
        CtyDic.Add("Colorado", New List(Of String)(New String() {"Adams", "Alamosa", "Arapahoe", "Archuleta", "Baca", "Bent", "Boulder", "Broomfield", "Chaffee", "Cheyenne", "Clear Creek", "Conejos", "Costilla", "Crowley", "Custer", "Delta", "Denver", "Dolores", "Douglas", "Eagle", "El Paso", "Elbert", "Fremont", "Garfield", "Gilpin", "Grand", "Gunnison", "Hinsdale", "Huerfano", "Jackson", "Jefferson", "Kiowa", "Kit Carson", "La Plata", "Lake", "Larimer", "Las Animas", "Lincoln", "Logan", "Mesa", "Mineral", "Moffat", "Montezuma", "Montrose", "Morgan", "Otero", "Ouray", "Park", "Phillips", "Pitkin", "Prowers", "Pueblo", "Rio Blanco", "Rio Grande", "Routt", "Saguache", "San Juan", "San Miguel", "Sedgwick", "Summit", "Teller", "Washington", "Weld", "Yuma"}))
        CtyDic.Add("Connecticut", New List(Of String)(New String() {"Fairfield", "Hartford", "Litchfield", "Middlesex", "New Haven", "New London", "Tolland", "Windham"}))
        CtyDic.Add("Delaware", New List(Of String)(New String() {"Kent", "New Castle", "Sussex"}))
        CtyDic.Add("Florida", New List(Of String)(New String() {"Alachua", "Baker", "Bay", "Bradford", "Brevard", "Broward", "Calhoun", "Charlotte", "Citrus", "Clay", "Collier", "Columbia", "DeSoto", "Dixie", "Duval", "Escambia", "Flagler", "Franklin", "Gadsden", "Gilchrist", "Glades", "Gulf", "Hamilton", "Hardee", "Hendry", "Hernando", "Highlands", "Hillsborough", "Holmes", "Indian River", "Jackson", "Jefferson", "Lafayette", "Lake", "Lee", "Leon", "Levy", "Liberty", "Madison", "Manatee", "Marion", "Martin", "Miami-Dade", "Monroe", "Nassau", "Okaloosa", "Okeechobee", "Orange", "Osceola", "Palm Beach", "Pasco", "Pinellas", "Polk", "Putnam", "Santa Rosa", "Sarasota", "Seminole", "St. Johns", "St. Lucie", "Sumter", "Suwannee", "Taylor", "Union", "Volusia", "Wakulla", "Walton", "Washington"}))
        CtyDic.Add("Georgia", New List(Of String)(New String() {"Appling", "Atkinson", "Bacon", "Baker", "Baldwin", "Banks", "Barrow", "Bartow", "Ben Hill", "Berrien", "Bibb", "Bleckley", "Brantley", "Brooks", "Bryan", "Bulloch", "Burke", "Butts", "Calhoun", "Camden", "Candler", "Carroll", "Catoosa", "Charlton", "Chatham", "Chattahoochee", "Chattooga", "Cherokee", "Clarke", "Clay", "Clayton", "Clinch", "Cobb", "Coffee", "Colquitt", "Columbia", "Cook", "Coweta", "Crawford", "Crisp", "Dade", "Dawson", "Decatur", "DeKalb", "Dodge", "Dooly", "Dougherty", "Douglas", "Early", "Echols", "Effingham", "Elbert", "Emanuel", "Evans", "Fannin", "Fayette", "Floyd", "Forsyth", "Franklin", "Fulton", "Gilmer", "Glascock", "Glynn", "Gordon", "Grady", "Greene", "Gwinnett", "Habersham", "Hall", "Hancock", "Haralson", "Harris", "Hart", "Heard", "Henry", "Houston", "Irwin", "Jackson", "Jasper", "Jeff Davis", "Jefferson", "Jenkins", "Johnson", "Jones", "Lamar", "Lanier", "Laurens", "Lee", "Liberty", "Lincoln", "Long", "Lowndes", "Lumpkin", "Macon", "Madison", "Marion", "McDuffie", "McIntosh", "Meriwether", "Miller", "Mitchell", "Monroe", "Montgomery", "Morgan", "Murray", "Muscogee", "Newton", "Oconee", "Oglethorpe", "Paulding", "Peach", "Pickens", "Pierce", "Pike", "Polk", "Pulaski", "Putnam", "Quitman", "Rabun", "Randolph", "Richmond", "Rockdale", "Schley", "Screven", "Seminole", "Spalding", "Stephens", "Stewart", "Sumter", "Talbot", "Taliaferro", "Tattnall", "Taylor", "Telfair", "Terrell", "Thomas", "Tift", "Toombs", "Towns", "Treutlen", "Troup", "Turner", "Twiggs", "Union", "Upson", "Walker", "Walton", "Ware", "Warren", "Washington", "Wayne", "Webster", "Wheeler", "White", "Whitfield", "Wilcox", "Wilkes", "Wilkinson", "Worth"}))
        ' As with Arkansas, the state name also appears as a county. The query sends it once as
        ' state and once as cnty.
        CtyDic.Add("Hawaii", New List(Of String)(New String() {"Hawaii", "Honolulu", "Kalawao", "Kauai", "Maui"}))
        CtyDic.Add("Idaho", New List(Of String)(New String() {"Ada", "Adams", "Bannock", "Bear Lake", "Benewah", "Bingham", "Blaine", "Boise", "Bonner", "Bonneville", "Boundary", "Butte", "Camas", "Canyon", "Caribou", "Cassia", "Clark", "Clearwater", "Custer", "Elmore", "Franklin", "Fremont", "Gem", "Gooding", "Idaho", "Jefferson", "Jerome", "Kootenai", "Latah", "Lemhi", "Lewis", "Lincoln", "Madison", "Minidoka", "Nez Perce", "Oneida", "Owyhee", "Payette", "Power", "Shoshone", "Teton", "Twin Falls", "Valley", "Washington"}))
        CtyDic.Add("Illinois", New List(Of String)(New String() {"Adams", "Alexander", "Bond", "Boone", "Brown", "Bureau", "Calhoun", "Carroll", "Cass", "Champaign", "Christian", "Clark", "Clay", "Clinton", "Coles", "Cook", "Crawford", "Cumberland", "De Witt", "DeKalb", "Douglas", "DuPage", "Edgar", "Edwards", "Effingham", "Fayette", "Ford", "Franklin", "Fulton", "Gallatin", "Greene", "Grundy", "Hamilton", "Hancock", "Hardin", "Henderson", "Henry", "Iroquois", "Jackson", "Jasper", "Jefferson", "Jersey", "Jo Daviess", "Johnson", "Kane", "Kankakee", "Kendall", "Knox", "La Salle", "Lake", "Lawrence", "Lee", "Livingston", "Logan", "Macon", "Macoupin", "Madison", "Marion", "Marshall", "Mason", "Massac", "McDonough", "McHenry", "McLean", "Menard", "Mercer", "Monroe", "Montgomery", "Morgan", "Moultrie", "Ogle", "Peoria", "Perry", "Piatt", "Pike", "Pope", "Pulaski", "Putnam", "Randolph", "Richland", "Rock Island", "Saline", "Sangamon", "Schuyler", "Scott", "Shelby", "St. Clair", "Stark", "Stephenson", "Tazewell", "Union", "Vermilion", "Wabash", "Warren", "Washington", "Wayne", "White", "Whiteside", "Will", "Williamson", "Winnebago", "Woodford"}))
        CtyDic.Add("Indiana", New List(Of String)(New String() {"Adams", "Allen", "Bartholomew", "Benton", "Blackford", "Boone", "Brown", "Carroll", "Cass", "Clark", "Clay", "Clinton", "Crawford", "Daviess", "De Kalb", "Dearborn", "Decatur", "Delaware", "Dubois", "Elkhart", "Fayette", "Floyd", "Fountain", "Franklin", "Fulton", "Gibson", "Grant", "Greene", "Hamilton", "Hancock", "Harrison", "Hendricks", "Henry", "Howard", "Huntington", "Jackson", "Jasper", "Jay", "Jefferson", "Jennings", "Johnson", "Knox", "Kosciusko", "La Porte", "Lagrange", "Lake", "Lawrence", "Madison", "Marion", "Marshall", "Martin", "Miami", "Monroe", "Montgomery", "Morgan", "Newton", "Noble", "Ohio", "Orange", "Owen", "Parke", "Perry", "Pike", "Porter", "Posey", "Pulaski", "Putnam", "Randolph", "Ripley", "Rush", "Scott", "Shelby", "Spencer", "St. Joseph", "Starke", "Steuben", "Sullivan", "Switzerland", "Tippecanoe", "Tipton", "Union", "Vanderburgh", "Vermillion", "Vigo", "Wabash", "Warren", "Warrick", "Washington", "Wayne", "Wells", "White", "Whitley"}))
        CtyDic.Add("Iowa", New List(Of String)(New String() {"Adair", "Adams", "Allamakee", "Appanoose", "Audubon", "Benton", "Black Hawk", "Boone", "Bremer", "Buchanan", "Buena Vista", "Butler", "Calhoun", "Carroll", "Cass", "Cedar", "Cerro Gordo", "Cherokee", "Chickasaw", "Clarke", "Clay", "Clayton", "Clinton", "Crawford", "Dallas", "Davis", "Decatur", "Delaware", "Des Moines", "Dickinson", "Dubuque", "Emmet", "Fayette", "Floyd", "Franklin", "Fremont", "Greene", "Grundy", "Guthrie", "Hamilton", "Hancock", "Hardin", "Harrison", "Henry", "Howard", "Humboldt", "Ida", "Iowa", "Jackson", "Jasper", "Jefferson", "Johnson", "Jones", "Keokuk", "Kossuth", "Lee", "Linn", "Louisa", "Lucas", "Lyon", "Madison", "Mahaska", "Marion", "Marshall", "Mills", "Mitchell", "Monona", "Monroe", "Montgomery", "Muscatine", "O'Brien", "Osceola", "Page", "Palo Alto", "Plymouth", "Pocahontas", "Polk", "Pottawattamie", "Poweshiek", "Ringgold", "Sac", "Scott", "Shelby", "Sioux", "Story", "Tama", "Taylor", "Union", "Van Buren", "Wapello", "Warren", "Washington", "Wayne", "Webster", "Winnebago", "Winneshiek", "Woodbury", "Worth", "Wright"}))
        CtyDic.Add("Kansas", New List(Of String)(New String() {"Allen", "Anderson", "Atchison", "Barber", "Barton", "Bourbon", "Brown", "Butler", "Chase", "Chautauqua", "Cherokee", "Cheyenne", "Clark", "Clay", "Cloud", "Coffey", "Comanche", "Cowley", "Crawford", "Decatur", "Dickinson", "Doniphan", "Douglas", "Edwards", "Elk", "Ellis", "Ellsworth", "Finney", "Ford", "Franklin", "Geary", "Gove", "Graham", "Grant", "Gray", "Greeley", "Greenwood", "Hamilton", "Harper", "Harvey", "Haskell", "Hodgeman", "Jackson", "Jefferson", "Jewell", "Johnson", "Kearny", "Kingman", "Kiowa", "Labette", "Lane", "Leavenworth", "Lincoln", "Linn", "Logan", "Lyon", "Marion", "Marshall", "McPherson", "Meade", "Miami", "Mitchell", "Montgomery", "Morris", "Morton", "Nemaha", "Neosho", "Ness", "Norton", "Osage", "Osborne", "Ottawa", "Pawnee", "Phillips", "Pottawatomie", "Pratt", "Rawlins", "Reno", "Republic", "Rice", "Riley", "Rooks", "Rush", "Russell", "Saline", "Scott", "Sedgwick", "Seward", "Shawnee", "Sheridan", "Sherman", "Smith", "Stafford", "Stanton", "Stevens", "Sumner", "Thomas", "Trego", "Wabaunsee", "Wallace", "Washington", "Wichita", "Wilson", "Woodson", "Wyandotte"}))
        CtyDic.Add("Kentucky", New List(Of String)(New String() {"Adair", "Allen", "Anderson", "Ballard", "Barren", "Bath", "Bell", "Boone", "Bourbon", "Boyd", "Boyle", "Bracken", "Breathitt", "Breckenridge", "Bullitt", "Butler", "Caldwell", "Calloway", "Campbell", "Carlisle", "Carroll", "Carter", "Casey", "Christian", "Clark", "Clay", "Clinton", "Crittenden", "Cumberland", "Daviess", "Edmonson", "Elliott", "Estill", "Fayette", "Fleming", "Floyd", "Franklin", "Fulton", "Gallatin", "Garrard", "Grant", "Graves", "Grayson", "Green", "Greenup", "Hancock", "Hardin", "Harlan", "Harrison", "Hart", "Henderson", "Henry", "Hickman", "Hopkins", "Jackson", "Jefferson", "Jessamine", "Johnson", "Kenton", "Knott", "Knox", "Larue", "Laurel", "Lawrence", "Lee", "Leslie", "Letcher", "Lewis", "Lincoln", "Livingston", "Logan", "Lyon", "Madison", "Magoffin", "Marion", "Marshall", "Martin", "Mason", "McCracken", "McCreary", "McLean", "Meade", "Menifee", "Mercer", "Metcalfe", "Monroe", "Montgomery", "Morgan", "Muhlenberg", "Nelson", "Nicholas", "Ohio", "Oldham", "Owen", "Owsley", "Pendleton", "Perry", "Pike", "Powell", "Pulaski", "Robertson", "Rockcastle", "Rowan", "Russell", "Scott", "Shelby", "Simpson", "Spencer", "Taylor", "Todd", "Trigg", "Trimble", "Union", "Warren", "Washington", "Wayne", "Webster", "Whitley", "Wolfe", "Woodford"}))
        CtyDic.Add("Louisiana", New List(Of String)(New String() {"Acadia", "Allen", "Ascension", "Assumption", "Avoyelles", "Beauregard", "Bienville", "Bossier", "Caddo", "Calcasieu", "Caldwell", "Cameron", "Catahoula", "Claiborne", "Concordia", "De Soto", "East Baton Rouge", "East Carroll", "East Feliciana", "Evangeline", "Franklin", "Grant", "Iberia", "Iberville", "Jackson", "Jefferson Davis", "Jefferson", "La Salle", "Lafayette", "Lafourche", "Lincoln", "Livingston", "Madison", "Morehouse", "Natchitoches", "Orleans", "Ouachita", "Plaquemines", "Pointe Coupee", "Rapides", "Red River", "Richland", "Sabine", "St. Bernard", "St. Charles", "St. Helena", "St. James", "St. John the Baptist", "St. Landry", "St. Martin", "St. Mary", "St. Tammany", "Tangipahoa", "Tensas", "Terrebonne", "Union", "Vermilion", "Vernon", "Washington", "Webster", "West Baton Rouge", "West Carroll", "West Feliciana", "Winn"}))
        CtyDic.Add("Maine", New List(Of String)(New String() {"Androscoggin", "Aroostook", "Cumberland", "Franklin", "Hancock", "Kennebec", "Knox", "Lincoln", "Oxford", "Penobscot", "Piscataquis", "Sagadahoc", "Somerset", "Waldo", "Washington", "York"}))
        ' Names with apostrophes, such as Prince George's, go through the same quote doubling as
        ' typed text and become Prince George''s before escaping.
        CtyDic.Add("Maryland", New List(Of String)(New String() {"Allegany", "Anne Arundel", "Baltimore City ", "Baltimore", "Calvert", "Caroline", "Carroll", "Cecil", "Charles", "Dorchester", "Frederick", "Garrett", "Harford", "Howard", "Kent", "Montgomery", "Prince George's", "Queen Anne's", "Somerset", "St. Mary's", "Talbot", "Washington", "Wicomico", "Worcester"}))
        CtyDic.Add("Massachusetts", New List(Of String)(New String() {"Barnstable", "Berkshire", "Bristol", "Dukes", "Essex", "Franklin", "Hampden", "Hampshire", "Middlesex", "Nantucket", "Norfolk", "Plymouth", "Suffolk", "Worcester"}))
        CtyDic.Add("Michigan", New List(Of String)(New String() {"Alcona", "Alger", "Allegan", "Alpena", "Antrim", "Arenac", "Baraga", "Barry", "Bay", "Benzie", "Berrien", "Branch", "Calhoun", "Cass", "Charlevoix", "Cheboygan", "Chippewa", "Clare", "Clinton", "Crawford", "Delta", "Dickinson", "Eaton", "Emmet", "Genesee", "Gladwin", "Gogebic", "Grand Traverse", "Gratiot", "Hillsdale", "Houghton", "Huron", "Ingham", "Ionia", "Iosco", "Iron", "Isabella", "Jackson", "Kalamazoo", "Kalkaska", "Kent", "Keweenaw", "Lake", "Lapeer", "Leelanau", "Lenawee", "Livingston", "Luce", "Mackinac", "Macomb", "Manistee", "Marquette", "Mason", "Mecosta", "Menominee", "Midland", "Missaukee", "Monroe", "Montcalm", "Montmorency", "Muskegon", "Newaygo", "Oakland", "Oceana", "Ogemaw", "Ontonagon", "Osceola", "Oscoda", "Otsego", "Ottawa", "Presque Isle", "Roscommon", "Saginaw", "Sanilac", "Schoolcraft", "Shiawassee", "St. Clair", "St. Joseph", "Tuscola", "Van Buren", "Washtenaw", "Wayne", "Wexford"}))
        CtyDic.Add("Minnesota", New List(Of String)(New String() {"Aitkin", "Anoka", "Becker", "Beltrami", "Benton", "Big Stone", "Blue Earth", "Brown", "Carlton", "Carver", "Cass", "Chippewa", "Chisago", "Clay", "Clearwater", "Cook", "Cottonwood", "Crow Wing", "Dakota", "Dodge", "Douglas", "Faribault", "Fillmore", "Freeborn", "Goodhue", "Grant", "Hennepin", "Houston", "Hubbard", "Isanti", "Itasca", "Jackson", "Kanabec", "Kandiyohi", "Kittson", "Koochiching", "Lac qui Parle", "Lake of the Woods", "Lake", "Le Sueur", "Lincoln", "Lyon", "Mahnomen", "Marshall", "Martin", "McLeod", "Meeker", "Mille Lacs", "Morrison", "Mower", "Murray", "Nicollet", "Nobles", "Norman", "Olmsted", "Otter Tail", "Pennington", "Pine", "Pipestone", "Polk", "Pope", "Ramsey", "Red Lake", "Redwood", "Renville", "Rice", "Rock", "Roseau", "Scott", "Sherburne", "Sibley", "St. Louis", "Stearns", "Steele", "Stevens", "Swift", "Todd", "Traverse", "Wabasha", "Wadena", "Waseca", "Washington", "Watonwan", "Wilkin", "Winona", "Wright", "Yellow Medicine"}))
        CtyDic.Add("Mississippi", New List(Of String)(New String() {"Adams", "Alcorn", "Amite", "Attala", "Benton", "Bolivar", "Calhoun", "Carroll", "Chickasaw", "Choctaw", "Claiborne", "Clarke", "Clay", "Coahoma", "Copiah", "Covington", "DeSoto", "Forrest", "Franklin", "George", "Greene", "Grenada", "Hancock", "Harrison", "Hinds", "Holmes", "Humphreys", "Issaquena", "Itawamba", "Jackson", "Jasper", "Jefferson", "Jefferson Davis", "Jones", "Kemper", "Lafayette", "Lamar", "Lauderdale", "Lawrence", "Leake", "Lee", "Leflore", "Lincoln", "Lowndes", "Madison", "Marion", "Marshall", "Monroe", "Montgomery", "Neshoba", "Newton", "Noxubee", "Oktibbeha", "Panola", "Pearl River", "Perry", "Pike", "Pontotoc", "Prentiss", "Quitman", "Rankin", "Scott", "Sharkey", "Simpson", "Smith", "Stone", "Sunflower", "Tallahatchie", "Tate", "Tippah", "Tishomingo", "Tunica", "Union", "Walthall", "Warren", "Washington", "Wayne", "Webster", "Wilkinson", "Winston", "Yalobusha", "Yazoo"}))
        CtyDic.Add("Missouri", New List(Of String)(New String() {"Adair", "Andrew", "Atchison", "Audrain", "Barry", "Barton", "Bates", "Benton", "Bollinger", "Boone", "Buchanan", "Butler", "Caldwell", "Callaway", "Camden", "Cape Girardeau", "Carroll", "Carter", "Cass", "Cedar", "Chariton", "Christian", "Clark", "Clay", "Clinton", "Cole", "Cooper", "Crawford", "Dade", "Dallas", "Daviess", "Dent", "DeKalb", "Douglas", "Dunklin", "Franklin", "Gasconade", "Gentry", "Greene", "Grundy", "Harrison", "Henry", "Hickory", "Holt", "Howard", "Howell", "Iron", "Jackson", "Jasper", "Jefferson", "Johnson", "Knox", "Laclede", "Lafayette", "Lawrence", "Lewis", "Lincoln", "Linn", "Livingston", "Macon", "Madison", "Maries", "Marion", "McDonald", "Mercer", "Miller", "Mississippi", "Moniteau", "Monroe", "Montgomery", "Morgan", "New Madrid", "Newton", "Nodaway", "Oregon", "Osage", "Ozark", "Pemiscot", "Perry", "Pettis", "Phelps", "Pike", "Platte", "Polk", "Pulaski", "Putnam", "Ralls", "Randolph", "Ray", "Reynolds", "Ripley", "Saline", "Schuyler", "Scotland", "Scott", "Shannon", "Shelby", "St. Charles", "St. Clair", "St. Francois", "St. Louis city ", "St. Louis", "Ste. Genevieve", "Stoddard", "Stone", "Sullivan", "Taney", "Texas", "Vernon", "Warren", "Washington", "Wayne", "Webster", "Worth", "Wright"}))
        CtyDic.Add("Montana", New List(Of String)(New String() {"Beaverhead", "Big Horn", "Blaine", "Broadwater", "Carbon", "Carter", "Cascade", "Chouteau", "Custer", "Daniels", "Dawson", "Deer Lodge", "Fallon", "Fergus", "Flathead", "Gallatin", "Garfield", "Glacier", "Golden Valley", "Granite", "Hill", "Jefferson", "Judith Basin", "Lake", "Lewis and Clark", "Liberty", "Lincoln", "Madison", "McCone", "Meagher", "Mineral", "Missoula", "Musselshell", "Park", "Petroleum", "Phillips", "Pondera", "Powder River", "Powell", "Prairie", "Ravalli", "Richland", "Roosevelt", "Rosebud", "Sanders", "Sheridan", "Silver Bow", "Stillwater", "Sweet Grass", "Teton", "Toole", "Treasure", "Valley", "Wheatland", "Wibaux", "Yellowstone"}))
        CtyDic.Add("Nebraska", New List(Of String)(New String() {"Adams", "Antelope", "Arthur", "Banner", "Blaine", "Boone", "Box Butte", "Boyd", "Brown", "Buffalo", "Burt", "Butler", "Cass", "Cedar", "Chase", "Cherry", "Cheyenne", "Clay", "Colfax", "Cuming", "Custer", "Dakota", "Dawes", "Dawson", "Deuel", "Dixon", "Dodge", "Douglas", "Dundy", "Fillmore", "Franklin", "Frontier", "Furnas", "Gage", "Garden", "Garfield", "Gosper", "Grant", "Greeley", "Hall", "Hamilton", "Harlan", "Hayes", "Hitchcock", "Holt", "Hooker", "Howard", "Jefferson", "Johnson", "Kearney", "Keith", "Keya Paha", "Kimball", "Knox", "Lancaster", "Lincoln", "Logan", "Loup", "Madison", "McPherson", "Merrick", "Morrill", "Nance", "Nemaha", "Nuckolls", "Otoe", "Pawnee", "Perkins", "Phelps", "Pierce", "Platte", "Polk", "Red Willow", "Richardson", "Rock", "Saline", "Sarpy", "Saunders", "Scotts Bluff", "Seward", "Sheridan", "Sherman", "Sioux", "Stanton", "Thayer", "Thomas", "Thurston", "Valley", "Washington", "Wayne", "Webster", "Wheeler", "York"}))
        CtyDic.Add("Nevada", New List(Of String)(New String() {"Churchill", "Clark", "Douglas", "Elko", "Esmeralda", "Eureka", "Humboldt", "Lander", "Lincoln", "Lyon", "Mineral", "Nye", "Pershing", "Storey", "Washoe", "White Pine"}))
        CtyDic.Add("New Hampshire", New List(Of String)(New String() {"Belknap", "Carroll", "Cheshire", "Coos", "Grafton", "Hillsboro", "Merrimack", "Rockingham", "Strafford", "Sullivan"}))
        CtyDic.Add("New Jersey", New List(Of String)(New String() {"Atlantic", "Bergen", "Burlington", "Camden", "Cape May", "Cumberland", "Essex", "Gloucester", "Hudson", "Hunterdon", "Mercer", "Middlesex", "Monmouth", "Morris", "Ocean", "Passaic", "Salem", "Somerset", "Sussex", "Union", "Warren"}))
        CtyDic.Add("New Mexico", New List(Of String)(New String() {"Bernalillo", "Catron", "Chaves", "Cibola", "Colfax", "Curry", "DeBaca", "Dona Ana", "Eddy", "Grant", "Guadalupe", "Harding", "Hidalgo", "Lea", "Lincoln", "Los Alamos", "Luna", "McKinley", "Mora", "Otero", "Quay", "Rio Arriba", "Roosevelt", "San Juan", "San Miguel", "Sandoval", "Santa Fe", "Sierra", "Socorro", "Taos", "Torrance", "Union", "Valencia"}))
        ' The county named New York, when chosen, is sent as the cnty value alongside the state of
        ' the same name.
        CtyDic.Add("New York", New List(Of String)(New String() {"Albany", "Allegany", "Bronx", "Broome", "Cattaraugus", "Cayuga", "Chautauqua", "Chemung", "Chenango", "Clinton", "Columbia", "Cortland", "Delaware", "Dutchess", "Erie", "Essex", "Franklin", "Fulton", "Genesee", "Greene", "Hamilton", "Herkimer", "Jefferson", "Kings", "Lewis", "Livingston", "Madison", "Monroe", "Montgomery", "Nassau", "New York", "Niagara", "Oneida", "Onondaga", "Ontario", "Orange", "Orleans", "Oswego", "Otsego", "Putnam", "Queens", "Rensselaer", "Richmond", "Rockland", "Saratoga", "Schenectady", "Schoharie", "Schuyler", "Seneca", "St. Lawrence", "Steuben", "Suffolk", "Sullivan", "Tioga", "Tompkins", "Ulster", "Warren", "Washington", "Wayne", "Westchester", "Wyoming", "Yates"}))
        CtyDic.Add("North Carolina", New List(Of String)(New String() {"Alamance", "Alexander", "Alleghany", "Anson", "Ashe", "Avery", "Beaufort", "Bertie", "Bladen", "Brunswick", "Buncombe", "Burke", "Cabarrus", "Caldwell", "Camden", "Carteret", "Caswell", "Catawba", "Chatham", "Cherokee", "Chowan", "Clay", "Cleveland", "Columbus", "Craven", "Cumberland", "Currituck", "Dare", "Davidson", "Davie", "Duplin", "Durham", "Edgecombe", "Forsyth", "Franklin", "Gaston", "Gates", "Graham", "Granville", "Greene", "Guilford", "Halifax", "Harnett", "Haywood", "Henderson", "Hertford", "Hoke", "Hyde", "Iredell", "Jackson", "Johnston", "Jones", "Lee", "Lenoir", "Lincoln", "Macon", "Madison", "Martin", "McDowell", "Mecklenburg", "Mitchell", "Montgomery", "Moore", "Nash", "New Hanover", "Northampton", "Onslow", "Orange", "Pamlico", "Pasquotank", "Pender", "Perquimans", "Person", "Pitt", "Polk", "Randolph", "Richmond", "Robeson", "Rockingham", "Rowan", "Rutherford", "Sampson", "Scotland", "Stanly", "Stokes", "Surry", "Swain", "Transylvania", "Tyrrell", "Union", "Vance", "Wake", "Warren", "Washington", "Watauga", "Wayne", "Wilkes", "Wilson", "Yadkin", "Yancey"}))
        CtyDic.Add("North Dakota", New List(Of String)(New String() {"Adams", "Barnes", "Benson", "Billings", "Bottineau", "Bowman", "Burke", "Burleigh", "Cass", "Cavalier", "Dickey", "Divide", "Dunn", "Eddy", "Emmons", "Foster", "Golden Valley", "Grand Forks", "Grant", "Griggs", "Hettinger", "Kidder", "LaMoure", "Logan", "McHenry", "McIntosh", "McKenzie", "McLean", "Mercer", "Morton", "Mountrail", "Nelson", "Oliver", "Pembina", "Pierce", "Ramsey", "Ransom", "Renville", "Richland", "Rolette", "Sargent", "Sheridan", "Sioux", "Slope", "Stark", "Steele", "Stutsman", "Towner", "Traill", "Walsh", "Ward", "Wells", "Williams"}))
        CtyDic.Add("Ohio", New List(Of String)(New String() {"Adams", "Allen", "Ashland", "Ashtabula", "Athens", "Auglaize", "Belmont", "Brown", "Butler", "Carroll", "Champaign", "Clark", "Clermont", "Clinton", "Columbiana", "Coshocton", "Crawford", "Cuyahoga", "Darke", "Defiance", "Delaware", "Erie", "Fairfield", "Fayette", "Franklin", "Fulton", "Gallia", "Geauga", "Greene", "Guernsey", "Hamilton", "Hancock", "Hardin", "Harrison", "Henry", "Highland", "Hocking", "Holmes", "Huron", "Jackson", "Jefferson", "Knox", "Lake", "Lawrence", "Licking", "Logan", "Lorain", "Lucas", "Madison", "Mahoning", "Marion", "Medina", "Meigs", "Mercer", "Miami", "Monroe", "Montgomery", "Morgan", "Morrow", "Muskingum", "Noble", "Ottawa", "Paulding", "Perry", "Pickaway", "Pike", "Portage", "Preble", "Putnam", "Richland", "Ross", "Sandusky", "Scioto", "Seneca", "Shelby", "Stark", "Summit", "Trumbull", "Tuscarawas", "Union", "Van Wert", "Vinton", "Warren", "Washington", "Wayne", "Williams", "Wood", "Wyandot"}))
        CtyDic.Add("Oklahoma", New List(Of String)(New String() {"Adair", "Alfalfa", "Atoka", "Beaver", "Beckham", "Blaine", "Bryan", "Caddo", "Canadian", "Carter", "Cherokee", "Choctaw", "Cimarron", "Cleveland", "Coal", "Comanche", "Cotton", "Craig", "Creek", "Custer", "Delaware", "Dewey", "Ellis", "Garfield", "Garvin", "Grady", "Grant", "Greer", "Harmon", "Harper", "Haskell", "Hughes", "Jackson", "Jefferson", "Johnston", "Kay", "Kingfisher", "Kiowa", "Latimer", "Le Flore", "Lincoln", "Logan", "Love", "Major", "Marshall", "Mayes", "McClain", "McCurtain", "McIntosh", "Murray", "Muskogee", "Noble", "Nowata", "Okfuskee", "Oklahoma", "Okmulgee", "Osage", "Ottawa", "Pawnee", "Payne", "Pittsburg", "Pontotoc", "Pottawatomie", "Pushmataha", "Roger Mills", "Rogers", "Seminole", "Sequoyah", "Stephens", "Texas", "Tillman", "Tulsa", "Wagoner", "Washington", "Washita", "Woods", "Woodward"}))
        CtyDic.Add("Oregon", New List(Of String)(New String() {"Baker", "Benton", "Clackamas", "Clatsop", "Columbia", "Coos", "Crook", "Curry", "Deschutes", "Douglas", "Gilliam", "Grant", "Harney", "Hood River", "Jackson", "Jefferson", "Josephine", "Klamath", "Lake", "Lane", "Lincoln", "Linn", "Malheur", "Marion", "Morrow", "Multnomah", "Polk", "Sherman", "Tillamook", "Umatilla", "Union", "Wallowa", "Wasco", "Washington", "Wheeler", "Yamhill"}))
        CtyDic.Add("Pennsylvania", New List(Of String)(New String() {"Adams", "Allegheny", "Armstrong", "Beaver", "Bedford", "Berks", "Blair", "Bradford", "Bucks", "Butler", "Cambria", "Cameron", "Carbon", "Centre", "Chester", "Clarion", "Clearfield", "Clinton", "Columbia", "Crawford", "Cumberland", "Dauphin", "Delaware", "Elk", "Erie", "Fayette", "Forest", "Franklin", "Fulton", "Greene", "Huntingdon", "Indiana", "Jefferson", "Juniata", "Lackawanna", "Lancaster", "Lawrence", "Lebanon", "Lehigh", "Luzerne", "Lycoming", "McKean", "Mercer", "Mifflin", "Monroe", "Montgomery", "Montour", "Northampton", "Northumberland", "Perry", "Philadelphia", "Pike", "Potter", "Schuylkill", "Snyder", "Somerset", "Sullivan", "Susquehanna", "Tioga", "Union", "Venango", "Warren", "Washington", "Wayne", "Westmoreland", "Wyoming", "York"}))
        CtyDic.Add("Rhode Island", New List(Of String)(New String() {"Bristol", "Kent", "Newport", "Providence", "Washington"}))
        CtyDic.Add("South Carolina", New List(Of String)(New String() {"Abbeville", "Aiken", "Allendale", "Anderson", "Bamberg", "Barnwell", "Beaufort", "Berkeley", "Calhoun", "Charleston", "Cherokee", "Chester", "Chesterfield", "Clarendon", "Colleton", "Darlington", "Dillon", "Dorchester", "Edgefield", "Fairfield", "Florence", "Georgetown", "Greenville", "Greenwood", "Hampton", "Horry", "Jasper", "Kershaw", "Lancaster", "Laurens", "Lee", "Lexington", "Marion", "Marlboro", "McCormick", "Newberry", "Oconee", "Orangeburg", "Pickens", "Richland", "Saluda", "Spartanburg", "Sumter", "Union", "Williamsburg", "York"}))
        CtyDic.Add("South Dakota", New List(Of String)(New String() {"Aurora", "Beadle", "Bennett", "Bon Homme", "Brookings", "Brown", "Brule", "Buffalo", "Butte", "Campbell", "Charles Mix", "Clark", "Clay", "Codington", "Corson", "Custer", "Davison", "Day", "Deuel", "Dewey", "Douglas", "Edmunds", "Fall River", "Faulk", "Grant", "Gregory", "Haakon", "Hamlin", "Hand", "Hanson", "Harding", "Hughes", "Hutchinson", "Hyde", "Jackson", "Jerauld", "Jones", "Kingsbury", "Lake", "Lawrence", "Lincoln", "Lyman", "Marshall", "McCook", "McPherson", "Meade", "Mellette", "Miner", "Minnehaha", "Moody", "Pennington", "Perkins", "Potter", "Roberts", "Sanborn", "Shannon", "Spink", "Stanley", "Sully", "Todd", "Tripp", "Turner", "Union", "Walworth", "Yankton", "Ziebach"}))
        CtyDic.Add("Tennessee", New List(Of String)(New String() {"Anderson", "Bedford", "Benton", "Bledsoe", "Blount", "Bradley", "Campbell", "Cannon", "Carroll", "Carter", "Cheatham", "Chester", "Claiborne", "Clay", "Cocke", "Coffee", "Crockett", "Cumberland", "Davidson", "Decatur", "DeKalb", "Dickson", "Dyer", "Fayette", "Fentress", "Franklin", "Gibson", "Giles", "Grainger", "Greene", "Grundy", "Hamblen", "Hamilton", "Hancock", "Hardeman", "Hardin", "Hawkins", "Haywood", "Henderson", "Henry", "Hickman", "Houston", "Humphreys", "Jackson", "Jefferson", "Johnson", "Knox", "Lake", "Lauderdale", "Lawrence", "Lewis", "Lincoln", "Loudon", "Macon", "Madison", "Marion", "Marshall", "Maury", "McMinn", "McNairy", "Meigs", "Monroe", "Montgomery", "Moore", "Morgan", "Obion", "Overton", "Perry", "Pickett", "Polk", "Putnam", "Rhea", "Roane", "Robertson", "Rutherford", "Scott", "Sequatchie", "Sevier", "Shelby", "Smith", "Stewart", "Sullivan", "Sumner", "Tipton", "Trousdale", "Unicoi", "Union", "Van Buren", "Warren", "Washington", "Wayne", "Weakley", "White", "Williamson", "Wilson"}))
        ' However long a state's list is, selecting the state loads all of its counties into
        ' CtyNam in one AddRange.
        CtyDic.Add("Texas", New List(Of String)(New String() {"Anderson", "Andrews", "Angelina", "Aransas", "Archer", "Armstrong", "Atascosa", "Austin", "Bailey", "Bandera", "Bastrop", "Baylor", "Bee", "Bell", "Bexar", "Blanco", "Borden", "Bosque", "Bowie", "Brazoria", "Brazos", "Brewster", "Briscoe", "Brooks", "Brown", "Burleson", "Burnet", "Caldwell", "Calhoun", "Callahan", "Cameron", "Camp", "Carson", "Cass", "Castro", "Chambers", "Cherokee", "Childress", "Clay", "Cochran", "Coke", "Coleman", "Collin", "Collingsworth", "Colorado", "Comal", "Comanche", "Concho", "Cooke", "Coryell", "Cottle", "Crane", "Crockett", "Crosby", "Culberson", "Dallam", "Dallas", "Dawson", "Deaf Smith", "Delta", "Denton", "DeWitt", "Dickens", "Dimmit", "Donley", "Duval", "Eastland", "Ector", "Edwards", "El Paso", "Ellis", "Erath", "Falls", "Fannin", "Fayette", "Fisher", "Floyd", "Foard", "Fort Bend", "Franklin", "Freestone", "Frio", "Gaines", "Galveston", "Garza", "Gillespie", "Glasscock", "Goliad", "Gonzales", "Gray", "Grayson", "Gregg", "Grimes", "Guadalupe", "Hale", "Hall", "Hamilton", "Hansford", "Hardeman", "Hardin", "Harris", "Harrison", "Hartley", "Haskell", "Hays", "Hemphill", "Henderson", "Hidalgo", "Hill", "Hockley", "Hood", "Hopkins", "Houston", "Howard", "Hudspeth", "Hunt", "Hutchinson", "Irion", "Jack", "Jackson", "Jasper", "Jeff Davis", "Jefferson", "Jim Hogg", "Jim Wells", "Johnson", "Jones", "Karnes", "Kaufman", "Kendall", "Kenedy", "Kent", "Kerr", "Kimble", "King", "Kinney", "Kleberg", "Knox", "La Salle", "Lamar", "Lamb", "Lampasas", "Lavaca", "Lee", "Leon", "Liberty", "Limestone", "Lipscomb", "Live Oak", "Llano", "Loving", "Lubbock", "Lynn", "Madison", "Marion", "Martin", "Mason", "Matagorda", "Maverick", "McCulloch", "McLennan", "McMullen", "Medina", "Menard", "Midland", "Milam", "Mills", "Mitchell", "Montague", "Montgomery", "Moore", "Morris", "Motley", "Nacogdoches", "Navarro", "Newton", "Nolan", "Nueces", "Ochiltree", "Oldham", "Orange", "Palo Pinto", "Panola", "Parker", "Parmer", "Pecos", "Polk", "Potter", "Presidio", "Rains", "Randall", "Reagan", "Real", "Red River", "Reeves", "Refugio", "Roberts", "Robertson", "Rockwall", "Runnels", "Rusk", "Sabine", "San Augustine", "San Jacinto", "San Patricio", "San Saba", "Schleicher", "Scurry", "Shackelford", "Shelby", "Sherman", "Smith", "Somervell", "Starr", "Stephens", "Sterling", "Stonewall", "Sutton", "Swisher", "Tarrant", "Taylor", "Terrell", "Terry", "Throckmorton", "Titus", "Tom Green", "Travis", "Trinity", "Tyler", "Upshur", "Upton", "Uvalde", "Val Verde", "Van Zandt", "Victoria", "Walker", "Waller", "Ward", "Washington", "Webb", "Wharton", "Wheeler", "Wichita", "Wilbarger", "Willacy", "Williamson", "Wilson", "Winkler", "Wise", "Wood", "Yoakum", "Young", "Zapata", "Zavala"}))
        CtyDic.Add("Utah", New List(Of String)(New String() {"Beaver", "Box Elder", "Cache", "Carbon", "Daggett", "Davis", "Duchesne", "Emery", "Garfield", "Grand", "Iron", "Juab", "Kane", "Millard", "Morgan", "Piute", "Rich", "Salt Lake", "San Juan", "Sanpete", "Sevier", "Summit", "Tooele", "Uintah", "Utah", "Wasatch", "Washington", "Wayne", "Weber"}))
        CtyDic.Add("Vermont", New List(Of String)(New String() {"Addison", "Bennington", "Caledonia", "Chittenden", "Essex", "Franklin", "Grand Isle", "Lamoille", "Orange", "Orleans", "Rutland", "Washington", "Windham", "Windsor"}))
        CtyDic.Add("Virginia", New List(Of String)(New String() {"Accomack", "Albemarle", "Alleghany", "Amelia", "Amherst", "Appomattox", "Arlington", "Augusta", "Bath", "Bedford", "Bland", "Botetourt", "Brunswick", "Buchanan", "Buckingham", "Campbell", "Caroline", "Carroll", "Charles City", "Charlotte", "Chesterfield", "Clarke", "Craig", "Culpeper", "Cumberland", "Dickenson", "Dinwiddie", "Essex", "Fairfax", "Fauquier", "Floyd", "Fluvanna", "Franklin", "Frederick", "Giles", "Gloucester", "Goochland", "Grayson", "Greene", "Greensville", "Halifax", "Hanover", "Henrico", "Henry", "Highland", "Isle of Wight", "James City", "King and Queen", "King George", "King William", "Lancaster", "Lee", "Loudoun", "Louisa", "Lunenburg", "Madison", "Mathews", "Mecklenburg", "Middlesex", "Montgomery", "Nelson", "New Kent", "Northampton", "Northumberland", "Nottoway", "Orange", "Page", "Patrick", "Pittsylvania", "Powhatan", "Prince Edward", "Prince George", "Prince William", "Pulaski", "Rappahannock", "Richmond", "Roanoke", "Rockbridge", "Rockingham", "Russell", "Scott", "Shenandoah", "Smyth", "Southampton", "Spotsylvania", "Stafford", "Surry", "Sussex", "Tazewell", "Warren", "Washington", "Westmoreland", "Wise", "Wythe", "York"}))
        ' Washington is a key here and also a county in many other states. Lookups use only the
        ' state key, so those counties are not affected.
        CtyDic.Add("Washington", New List(Of String)(New String() {"Adams", "Asotin", "Benton", "Chelan", "Clallam", "Clark", "Columbia", "Cowlitz", "Douglas", "Ferry", "Franklin", "Garfield", "Grant", "Grays Harbor", "Island", "Jefferson", "King", "Kitsap", "Kittitas", "Klickitat", "Lewis", "Lincoln", "Mason", "Okanogan", "Pacific", "Pend Oreille", "Pierce", "San Juan", "Skagit", "Skamania", "Snohomish", "Spokane", "Stevens", "Thurston", "Wahkiakum", "Walla Walla", "Whatcom", "Whitman", "Yakima"}))
        CtyDic.Add("West Virginia", New List(Of String)(New String() {"Barbour", "Berkeley", "Boone", "Braxton", "Brooke", "Cabell", "Calhoun", "Clay", "Doddridge", "Fayette", "Gilmer", "Grant", "Greenbrier", "Hampshire", "Hancock", "Hardy", "Harrison", "Jackson", "Jefferson", "Kanawha", "Lewis", "Lincoln", "Logan", "Marion", "Marshall", "Mason", "McDowell", "Mercer", "Mineral", "Mingo", "Monongalia", "Monroe", "Morgan", "Nicholas", "Ohio", "Pendleton", "Pleasants", "Pocahontas", "Preston", "Putnam", "Raleigh", "Randolph", "Ritchie", "Roane", "Summers", "Taylor", "Tucker", "Tyler", "Upshur", "Wayne", "Webster", "Wetzel", "Wirt", "Wood", "Wyoming"}))
        CtyDic.Add("Wisconsin", New List(Of String)(New String() {"Adams", "Ashland", "Barron", "Bayfield", "Brown", "Buffalo", "Burnett", "Calumet", "Chippewa", "Clark", "Columbia", "Crawford", "Dane", "Dodge", "Door", "Douglas", "Dunn", "Eau Claire", "Florence", "Fond du Lac", "Forest", "Grant", "Green", "Green Lake", "Iowa", "Iron", "Jackson", "Jefferson", "Juneau", "Kenosha", "Kewaunee", "La Crosse", "Lafayette", "Langlade", "Lincoln", "Manitowoc", "Marathon", "Marinette", "Marquette", "Menominee", "Milwaukee", "Monroe", "Oconto", "Oneida", "Outagamie", "Ozaukee", "Pepin", "Pierce", "Polk", "Portage", "Price", "Racine", "Richland", "Rock", "Rusk", "Sauk", "Sawyer", "Shawano", "Sheboygan", "St. Croix", "Taylor", "Trempealeau", "Vernon", "Vilas", "Walworth", "Washburn", "Washington", "Waukesha", "Waupaca", "Waushara", "Winnebago", "Wood"}))
        ' The last state added. Load then fills the state list from the dictionary's keys.
        CtyDic.Add("Wyoming", New List(Of String)(New String() {"Albany", "Big Horn", "Campbell", "Carbon", "Converse", "Crook", "Fremont", "Goshen", "Hot Springs", "Johnson", "Laramie", "Lincoln", "Natrona", "Niobrara", "Park", "Platte", "Sheridan", "Sublette", "Sweetwater", "Teton", "Uinta", "Washakie", "Weston"}))
    End Sub
#End Region
End Class
