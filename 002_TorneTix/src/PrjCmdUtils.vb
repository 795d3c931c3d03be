' Command handlers for a CAD plug-in. They convert points between the drawing's assigned
' coordinate system and other systems, and they place, convert and list position markers. They
' also query the OpenStreetMap, Nominatim and Google Maps services, draw map tile outlines, and
' import or export GTFS stops and shapes. Each public Sub is a separate command: it prompts
' through the active editor, keeps its last answers as settings under "MapWorks", and makes
' drawing changes inside a transaction that it commits at the end. Many commands need the
' drawing's system code (from DwgCodeGet or SystemAssigned) and route points through ToLatLon,
' FromLatLon, TransformPoint or ProjectX. Markers come from GeoMarker.Add and carry extended data
' under the registered names DSMW_UPDATE or DSMW_XDATA; GtfsExport reads back the upper-cased
' DSMW_XDATA keys that GtfsImport writes.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.IO
Imports System.Xml
Imports System.Net

''' <summary>
''' Every command uses the editor ActEdt and database ActDbs of the active document. Settings are
''' read with RegGetValue and a fallback value, and written back with RegPutValue, under sections
''' such as PrjAltCrd, PrjGeoCod and PrjOsmImp, so the next run starts from the previous answer.
''' </summary>
Public Module PrjCmdUtils

    '=====================================================================================================
    ' Constants
    '=====================================================================================================
    Private Const AltBlk As String = "GeoPosMrk"

    '=====================================================================================================
    ' Commands
    '=====================================================================================================

    ' This command takes a point from one system and transforms it into the current drawing coordinate system
    Public Sub AltCrdEntry()
        '
        SetCommandHelp(ActEdt, "")
        '
        ' Default Values
        Dim CrdSys As String = RegGetValue("MapWorks", "PrjAltCrd", "AltSys", AppAltSys)
        ' An empty code means the drawing has no assigned system; the command then prints only the
        ' warning in the Else branch, because TransformPoint needs a target code.
        Dim CodStr As String = DwgCodeGet()
        '
        ' Operation
        If CodStr.Length > 0 Then
            ' The echo names the source system CrdSys (the stored AltSys, or AppAltSys when
            ' nothing is stored) and the drawing code, so the user sees which way the conversion
            ' runs.
            EchoString(ActEdt, "DS> Alternate Coordinates (" & CrdSys & ") to (" & CodStr & ") ...", True)
            '
            ' Get North (Y/Latitude)
            Dim DblOpt1 As New PromptDoubleOptions(vbCrLf & "DS> North (Y/Latitude): ")
            ' Zero and negative values must be accepted: southern latitudes, western longitudes
            ' and grid values near an origin are all valid entries.
            DblOpt1.AllowZero = True
            DblOpt1.AllowNegative = True
            Dim DblRes1 As PromptDoubleResult = ActEdt.GetDouble(DblOpt1)
            ' Any status other than OK, including cancel, ends the command before anything is sent
            ' to the command line.
            If DblRes1.Status <> PromptStatus.OK Then Exit Sub
            '
            ' Get East (X/Longitude)
            Dim DblOpt2 As New PromptDoubleOptions(vbCrLf & "DS> East (X/Longitude): ")
            DblOpt2.AllowZero = True
            DblOpt2.AllowNegative = True
            Dim DblRes2 As PromptDoubleResult = ActEdt.GetDouble(DblOpt2)
            ' Both values must be present before the transform, so a cancel here also ends the
            ' command.
            If DblRes2.Status <> PromptStatus.OK Then Exit Sub
            '
            ' Tansform from given datum to drawing DWG coord sys
            Dim CrdPnt1 As New Point3d(DblRes2.Value, DblRes1.Value, 0)
            ' TransformPoint maps the point from the stored alternate system into the drawing
            ' system given by CodStr; the Z of 0 travels with it.
            Dim CrdPnt2 As Point3d = TransformPoint(CrdSys, CodStr, CrdPnt1)
            ' InvariantCulture keeps a period as decimal separator, so the comma between X and Y
            ' is not confused with a decimal comma under other locales. For example, a transformed
            ' point (1234.5, 678.25) becomes "1234.5,678.25" plus a carriage return that submits
            ' it.
            Dim CmdStr As String = CrdPnt2.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & CrdPnt2.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & vbCr
            '
            ' Send command
            SendCommand(ActEdt, CmdStr, False, True, True)
            '
        Else
            EchoString(ActEdt(), "DS> Current Drawing System Not Assigned!", True)
        End If
    End Sub

    ' This command takes a point from one system and transforms it into the aligned drawing coordinate system
    Public Sub AltLabels()
        '
        ' GeoMarker
        SetCommandHelp(ActEdt, "")
        '
        ' Default Values
        Dim Done As Boolean = False
        ' Marker placement and relabelling both need an assigned drawing system; with an empty
        ' code only the warning at the end is printed.
        Dim CodStr As String = DwgCodeGet()
        Dim AltStr As String
        Dim SphStr As String
        Dim PlnStr As String
        Dim DefStr As String
        '
        ' Operation
        If CodStr.Length > 0 Then
            ' AltStr is read from the same PrjAltCrd section AltCrdEntry uses. Here it is only
            ' written into each marker's XData; no point is transformed by this command.
            AltStr = RegGetValue("MapWorks", "PrjAltCrd", "AltSys", AppAltSys)

            ' Two label templates are kept, one for geographic and one for projected alternate
            ' systems; only one is stored on the markers.
            SphStr = RegGetValue("MapWorks", "PrjAltCrd", "SphTpl", AppAltSph)
            PlnStr = RegGetValue("MapWorks", "PrjAltCrd", "PlnTpl", AppAltPln)
            ' IsProjected picks the planar template for a projected alternate system and the
            ' spherical one otherwise. IIf evaluates both branches, but both are strings already
            ' read, so nothing else runs.
            DefStr = IIf(IsProjected(AltStr), PlnStr, SphStr)
            '
            ' Ask for points
            EchoString(ActEdt, "DS> Alternate Coordinates (" & AltStr & ") to (" & CodStr & ") ...", True)
            ' Done turns True only after an Update pass with a selection, or on any status other
            ' than a point or keyword, so several markers can be placed in one session.
            Do Until Done
                Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Pick Point or: ")
                ' The Update keyword lets the same prompt either take a point or switch to
                ' relabelling, and AllowNone lets Enter end the loop.
                PntOpt.AllowArbitraryInput = True
                PntOpt.AllowNone = True
                PntOpt.Keywords.Add("Update")
                Dim PntRes As PromptPointResult = ActEdt.GetPoint(PntOpt)
                '
                ' Process
                If PntRes.Status = PromptStatus.OK Then
                    '
                    ' Ordinary point selected, create GeoMark
                    Dim ResVal As ObjectId = ObjectId.Null
                    ' One transaction per picked point commits each marker before the next prompt
                    ' appears.
                    Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
                        '
                        ' Add geomarker
                        ResVal = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = PntRes.Value, .TxtStr = "???", .NotStr = ""})
                        '
                        ' Add XDtaa
                        If ResVal.IsValid Then
                            ' The application name must be registered in the database before XData
                            ' naming it can be attached.
                            RegAppAdd(ActDbs, "DSMW_UPDATE")
                            Using Xbuff As New ResultBuffer
                                ' ResVal.GetObject relies on the transaction above being the top
                                ' transaction of the database.
                                Dim CmsEnt As Entity = ResVal.GetObject(OpenMode.ForWrite)
                                ' Code 1001 names the application, and the 1000 strings that
                                ' follow are the tag "AC1", the alternate system and the template.
                                ' The Update branch writes the same order, so both paths produce
                                ' identical XData.
                                Xbuff.Add(New TypedValue(1001, "DSMW_UPDATE"))
                                Xbuff.Add(New TypedValue(1000, "AC1"))
                                Xbuff.Add(New TypedValue(1000, AltStr))
                                Xbuff.Add(New TypedValue(1000, DefStr))
                                ' Assigning XData replaces whatever the entity already held for
                                ' DSMW_UPDATE.
                                CmsEnt.XData = Xbuff
                            End Using
                            ' ObjectUpdate is called only after the XData is set, so it sees the
                            ' system and template just written.
                            AppCommand.ObjectUpdate(ResVal)
                        End If
                        '
                        ' Complete Transaction
                        TrXact.Commit()
                    End Using
                ElseIf PntRes.Status = PromptStatus.Keyword Then
                    '
                    ' Update Labels
                    Dim FilLst As New List(Of TypedValue)
                    ' The filter keeps only inserts of block POSITIONMARKER that carry DSMW_UPDATE
                    ' XData, so markers placed by other commands without that data are left out.
                    FilLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
                    FilLst.Add(New TypedValue(DxfCode.BlockName, "POSITIONMARKER"))
                    ' A 1001 entry in a selection filter matches entities having XData for that
                    ' application, whatever the values inside it.
                    FilLst.Add(New TypedValue(1001, "DSMW_UPDATE"))
                    Dim SSetFil As New SelectionFilter(FilLst.ToArray)
                    ' A cancelled or empty selection leaves SSetRes.Value as Nothing; Done then
                    ' stays False and the point prompt repeats.
                    Dim SSetRes As PromptSelectionResult = ActEdt.GetSelection(SSetFil)
                    '
                    ' Process
                    If SSetRes.Value IsNot Nothing Then
                        Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
                            For Each ObjId As ObjectId In SSetRes.Value.GetObjectIds
                                ' Existing markers receive the current AltStr and DefStr. Changing
                                ' the stored settings and running Update therefore relabels
                                ' markers placed earlier.
                                Dim CmsEnt As Entity = TrXact.GetObject(ObjId, OpenMode.ForWrite)
                                Using Xbuff As New ResultBuffer
                                    Xbuff.Add(New TypedValue(1001, "DSMW_UPDATE"))
                                    Xbuff.Add(New TypedValue(1000, "AC1"))
                                    Xbuff.Add(New TypedValue(1000, AltStr))
                                    Xbuff.Add(New TypedValue(1000, DefStr))
                                    CmsEnt.XData = Xbuff
                                End Using
                                ' Each marker is refreshed right after its XData is replaced,
                                ' inside the same transaction.
                                AppCommand.ObjectUpdate(ObjId)
                            Next
                            TrXact.Commit()
                        End Using
                        ' One Update batch finishes the command.
                        Done = True
                    End If
                Else
                    '
                    ' Exit without update
                    Done = True
                End If
            Loop
        Else
            EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
        End If
        '
        ' End
    End Sub

    ' This command updates existing point coordinate values to the alternate coordinate system
    Public Sub AltPointUdp()
        '
        ' Default Values
        SetCommandHelp(ActEdt, "")
        ' This command keeps its settings in its own section, PrjAltUdp. Its AltSys value is a
        ' comma-separated list and is independent of the single system stored under PrjAltCrd.
        Dim MbrNam As String = "PrjAltUdp"
        '
        ' Operation
        Dim SysOpt As New PromptStringOptions(vbCrLf & "DS> Alternate Systems:")
        ' The default shows the last list entered; with nothing stored, the fallback is an empty
        ' string.
        SysOpt.DefaultValue = RegGetValue("MapWorks", MbrNam, "AltSys", "")
        Dim SysRes As PromptResult = ActEdt.GetString(SysOpt)
        If SysRes.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim KwdOpt As New PromptKeywordOptions(vbCrLf & "DS> Include Elevations: ")
        KwdOpt.Keywords.Add("Yes")
        KwdOpt.Keywords.Add("No")
        ' The stored Yes or No answer preselects the keyword.
        KwdOpt.Keywords.Default = RegGetValue("MapWorks", MbrNam, "IncElv", "No")
        Dim KwdRes As PromptResult = ActEdt.GetKeywords(KwdOpt)
        ' Both OK and Keyword statuses are accepted as a choice; anything else ends the command.
        If Not (KwdRes.Status = PromptStatus.OK OrElse KwdRes.Status = PromptStatus.Keyword) Then Exit Sub
        '
        ' Registry Update
        Dim OutLst As New List(Of Boolean)
        ' The answers are saved before validation, so even a list that fails validation is offered
        ' again next time.
        RegPutValue("MapWorks", MbrNam, "AltSys", SysRes.StringResult)
        RegPutValue("MapWorks", MbrNam, "IncElv", KwdRes.StringResult)
        '
        ' Create dictionary of valid alternate coordinate systems for processing
        Dim SysDic As New Dictionary(Of String, PrjDatRec)
        ' The list is upper-cased before splitting, so the extended keys use upper-case codes:
        ' "abc,def" yields ABC and DEF. Entries are not trimmed, so a code must follow the comma
        ' directly to be looked up as intended.
        Dim SysTxt As String = SysRes.StringResult.ToUpper
        Dim SysLst As New List(Of String)(SysTxt.Split(","c))
        Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each Sys As String In SysLst
                ' SystemDetails reports validity in ValRes, and each result goes into OutLst for
                ' the AllTrue check below.
                Dim Dat As PrjDatRec = SystemDetails(Sys)
                ' Dictionary.Add rejects a repeated key, so each system code may appear only once
                ' in the list.
                SysDic.Add(Sys, Dat)
                OutLst.Add(Dat.ValRes)
            Next
            ' Sorting after the lookups affects only the order in which the extended keys are
            ' added to each point below.
            SysLst.Sort()
            '
            ' Validate systems
            If GenBoolean.AllTrue(OutLst) Then
                '
                ' Prmopt to choose set of points
                EchoString(ActEdt, "DS> Select Cogo Points ...", True)
                ' Points.SelectPoints does the prompting; an empty result skips all updates, but
                ' the transaction still commits.
                Dim PntLst As List(Of SurveyPoint) = Points.SelectPoints("")
                '
                If PntLst.Count > 0 Then
                    Dim EntIds As New List(Of ObjectId)
                    For Each Pnt As SurveyPoint In PntLst
                        '
                        ' Place extended alternate keys into cogo points
                        Dim PntDic As Dictionary(Of String, String) = Pnt.Extended
                        For Each Sys As String In SysLst
                            Call TrySetValue(PntDic, Sys & "_Northing", "0.00")
                            Call TrySetValue(PntDic, Sys & "_Easting", "0.00")
                            ' Elevation keys are added only when the answer was exactly "Yes".
                            If KwdRes.StringResult = "Yes" Then
                                Call TrySetValue(PntDic, Sys & "_Elevation", "0.00")
                            End If
                        Next
                        ' The modified dictionary is assigned back to the point and saved with
                        ' Points.Update before the point's id is collected for the XData pass.
                        Pnt.Extended = PntDic
                        Points.Update(Pnt)
                        EntIds.Add(Pnt.ObjectId)
                    Next
                    '
                    ' Set XDdata (Reg Ed)
                    RegAppAdd(ActDbs, "DSMW_UPDATE")
                    ' One buffer holding the application name and the tag "AC2" is assigned to
                    ' every collected point.
                    Using Xbuff As New ResultBuffer
                        Xbuff.Add(New TypedValue(1001, "DSMW_UPDATE"))
                        Xbuff.Add(New TypedValue(1000, "AC2"))
                        For Each CrmId As ObjectId In EntIds
                            ' CrmId.GetObject opens each point through the transaction started at
                            ' the top of the command.
                            Dim PntEnt As Entity = CrmId.GetObject(OpenMode.ForWrite)
                            PntEnt.XData = Xbuff
                        Next
                    End Using
                    '
                    ' Odd thing, but update has to be done after the XData is attached for some reason
                    Call AppCommand.ObjectUpdate(EntIds)
                End If
                '
            Else
                ' When any code fails validation, no point is changed; only the settings saved
                ' earlier persist.
                EchoString(ActEdt, "DS> One or mpre designated systems invalid !!!", True)
            End If
            '
            ' Close transaction
            TrXact.Commit()
        End Using
    End Sub

    ' This process compares two coodinate systems checking the proj4 string and EPSG numbers
    Public Sub CompareTwo()
        '
        ' Command Loop
        SetCommandHelp(ActEdt, "")
        '
        ' Coordinate systems
        Dim Sys1 As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> First System:")
        ' Cancelling either prompt jumps to NoGo, so no grid is built and no report is shown.
        Dim Red1 As PromptResult = ActEdt.GetString(Sys1)
        If Not Red1.Status = PromptStatus.OK Then GoTo NoGo
        '
        Dim Sys2 As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Second System:")
        Dim Red2 As PromptResult = ActEdt.GetString(Sys2)
        If Not Red2.Status = PromptStatus.OK Then GoTo NoGo
        '
        Using Dtg As New Windows.Forms.DataGridView
            Dtg.AllowUserToAddRows = False
            Dtg.RowHeadersVisible = False
            Dtg.Columns.Add("COL000", "Field")
            Dtg.Columns.Add("COL001", Red1.StringResult)
            Dtg.Columns.Add("COL002", Red2.StringResult)
            Dtg.Columns.Add("COL003", "Difference")
            ' Tag carries the report title.
            Dtg.Tag = "System Compare Report"
            '
            Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
                '
                ' Get Project Data
                Dim Rec1 As PrjDatRec = SystemDetails(Red1.StringResult)
                ' Both SystemDetails lookups run inside the transaction, which is committed after
                ' the rows are filled.
                Dim Rec2 As PrjDatRec = SystemDetails(Red2.StringResult)
                '
                Using PrjX As New ProjectX(Red1.StringResult, Red2.StringResult)
                    ' Put In Data
                    Dtg.Rows.Add("Description:", Rec1.DesStr, Rec2.DesStr, "")
                    ' Descriptions, EPSG codes, references and units are shown side by side with
                    ' an empty difference cell.
                    Dtg.Rows.Add("EPSG:", Rec1.EpsCod, Rec2.EpsCod, "")
                    ' The difference is the absolute gap between the two systems' bounds, with
                    ' four decimals; minimum eastings 500000 and 500000.25 give "0.2500". The raw
                    ' values keep the default ToString format.
                    Dtg.Rows.Add("CrdMinEas:", Rec1.CrdMin.X.ToString, Rec2.CrdMin.X.ToString, Math.Abs(GenDouble.Subtract(Rec2.CrdMin.X, Rec1.CrdMin.X)).ToString("0.0000"))
                    Dtg.Rows.Add("CrdMinNor:", Rec1.CrdMin.Y.ToString, Rec2.CrdMin.Y.ToString, Math.Abs(GenDouble.Subtract(Rec2.CrdMin.Y, Rec1.CrdMin.Y)).ToString("0.0000"))
                    Dtg.Rows.Add("CrdMaxEas:", Rec1.CrdMax.X.ToString, Rec2.CrdMax.X.ToString, Math.Abs(GenDouble.Subtract(Rec2.CrdMax.X, Rec1.CrdMax.X)).ToString("0.0000"))
                    Dtg.Rows.Add("CrdMaxNor:", Rec1.CrdMax.Y.ToString, Rec2.CrdMax.Y.ToString, Math.Abs(GenDouble.Subtract(Rec2.CrdMax.Y, Rec1.CrdMax.Y)).ToString("0.0000"))
                    ' The geographic bounds GeoMin and GeoMax are compared the same way as the
                    ' coordinate bounds above.
                    Dtg.Rows.Add("GeoMinEas:", Rec1.GeoMin.X.ToString, Rec2.GeoMin.X.ToString, Math.Abs(GenDouble.Subtract(Rec2.GeoMin.X, Rec1.GeoMin.X)).ToString("0.0000"))
                    Dtg.Rows.Add("GeoMinNor:", Rec1.GeoMin.Y.ToString, Rec2.GeoMin.Y.ToString, Math.Abs(GenDouble.Subtract(Rec2.GeoMin.Y, Rec1.GeoMin.Y)).ToString("0.0000"))
                    Dtg.Rows.Add("GeoMaxEas:", Rec1.GeoMax.X.ToString, Rec2.GeoMax.X.ToString, Math.Abs(GenDouble.Subtract(Rec2.GeoMax.X, Rec1.GeoMax.X)).ToString("0.0000"))
                    Dtg.Rows.Add("GeoMaxNor:", Rec1.GeoMax.Y.ToString, Rec2.GeoMax.Y.ToString, Math.Abs(GenDouble.Subtract(Rec2.GeoMax.Y, Rec1.GeoMax.Y)).ToString("0.0000"))
                    Dtg.Rows.Add("Reference:", Rec1.SysRef, Rec2.SysRef, "")
                    ' UnitName turns each numeric unit value into a readable name.
                    Dtg.Rows.Add("Units:", UnitName(Rec1.UniVal), UnitName(Rec2.UniVal), "")
                End Using
                TrXact.Commit()
            End Using
            ' PromptOutput receives the filled grid, which is disposed when the Using block ends.
            Call PromptOutput(Dtg)
        End Using
        '
NoGo:
        '
        ' End Command
    End Sub

    ' This takes an address and produces the geo coordinates on the current point
    ' http://wiki.openstreetmap.org/wiki/Nominatim
    Public Sub GeoCoding()
        '
        ' GeoMarker
        SetCommandHelp(ActEdt, "")
        '
        ' Command Loop
        Dim MbrNam As String = "PrjGeoCod"
        ' The Draw and Zoom toggles and the reverse-geocode template persist between runs. In the
        ' template, [House], [Road], [City], [State], [Zip] and [Bldg] are filled from the reply,
        ' and \P is the MText line break.
        Dim DwgStr As String = RegGetValue("MapWorks", MbrNam, "DrwPnt", "Yes")
        Dim ZomStr As String = RegGetValue("MapWorks", MbrNam, "ZomPnt", "Yes")
        Dim AdrTpl As String = RegGetValue("MapWorks", MbrNam, "TplStr", "[House] [Road]\P[City], [State] [Zip]")
        ' Repeat is the exit flag and turns True only on eXit or cancel, so one run can do many
        ' lookups and toggles.
        Dim Repeat As Boolean = False
        Do Until Repeat
            ' Provide current settings
            EchoString(ActEdt, $"DS> Toggles: Draw [{DwgStr}], Zoom [{ZomStr}] ...", True)
            '
            ' Ask for option
            Dim KwdOpt As New PromptKeywordOptions(vbCrLf & "DS> Option: ")
            KwdOpt.Keywords.Add("Draw")
            KwdOpt.Keywords.Add("Forward")
            KwdOpt.Keywords.Add("Reverse")
            KwdOpt.Keywords.Add("Template")
            KwdOpt.Keywords.Add("Zoom")
            KwdOpt.Keywords.Add("eXit")
            ' The default is the last Forward or Reverse choice, since only those two options save
            ' PriOpt.
            KwdOpt.Keywords.Default = RegGetValue("MapWorks", MbrNam, "PriOpt", "Forward")
            Dim KwdRes As PromptResult = ActEdt.GetKeywords(KwdOpt)
            ' Other statuses, such as None, fall through without action and the option prompt
            ' repeats.
            If KwdRes.Status = PromptStatus.OK OrElse KwdRes.Status = PromptStatus.Keyword Then
                '
                ' Process selection
                Select Case KwdRes.StringResult
                    Case "Draw"
                        '
                        ' Toggle Draw Pin
                        DwgStr = IIf(DwgStr = "Yes", "No", "Yes")
                        ' The toggled state is saved at once, so it applies to later lookups and
                        ' later runs.
                        RegPutValue("MapWorks", MbrNam, "DrwPnt", DwgStr)
                    Case "Forward"
                        RegPutValue("MapWorks", MbrNam, "PriOpt", KwdRes.StringResult)
                        '
                        ' Forward GeoCode
                        Dim StrOpt As New PromptStringOptions(vbCrLf & "DS> Address:") With {.AllowSpaces = True}
                        ' The address may contain spaces because the options set AllowSpaces.
                        Dim StrRes As PromptResult = ActEdt.GetString(StrOpt)
                        If StrRes.Status = PromptStatus.OK Then
                            '
                            Dim DatTim As Date = DateTime.Now
                            ' The base URL comes from the SrvUrl setting, with the public
                            ' Nominatim server as fallback; forward lookups append "search?q=".
                            Dim AdrStr As String = RegGetValue("MapWorks", MbrNam, "SrvUrl", "https://nominatim.openstreetmap.org/") & "search?q="
                            ' StripSpecial cleans the text and spaces become "+". If StripSpecial
                            ' leaves "12 Main St" unchanged, the query ends
                            ' "search?q=12+Main+St&format=xml".
                            AdrStr = AdrStr & StripSpecial(StrRes.StringResult, " ").Replace(" ", "+") & "&format=xml"
                            EchoString(ActEdt, "DS> Obtaining Location Data ... ", False)
                            ' DoEvents lets the echoed message appear before the blocking download
                            ' starts.
                            GenSystem.DoEvents()
                            ' SecurityProtocol is a process-wide setting; it is set to TLS 1.2
                            ' before each request.
                            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                            Dim Client As New WebClient
                            Client.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")
                            Client.Headers.Add("Referer", "http://www.microsoft.com")
                            ' DownloadData blocks until the reply arrives; a network error is not
                            ' caught here and ends the command.
                            Dim Ary() As Byte = Client.DownloadData(AdrStr)
                            ' Encoding.Default decodes the reply bytes with the system's default
                            ' code page.
                            Dim Result As String = System.Text.Encoding.Default.GetString(Ary)
                            Dim XmlDoc As New XmlDocument
                            ' Clearing the resolver keeps the parser from fetching external DTDs
                            ' or entities.
                            XmlDoc.XmlResolver = Nothing
                            XmlDoc.LoadXml(Result)
                            Dim XmlElm As XmlElement = XmlDoc.DocumentElement
                            Dim XmlNap As New XmlNamespaceManager(XmlDoc.NameTable)
                            ' The "osm" prefix is bound to the root's namespace for XPath queries;
                            ' this branch only walks child nodes directly.
                            XmlNap.AddNamespace("osm", XmlDoc.DocumentElement.NamespaceURI)
                            '
                            ' Process Results
                            If XmlElm.HasChildNodes Then
                                ' Only the first child of the root is used, so when several places
                                ' match, the first one returned wins. Its lat and lon attribute
                                ' strings are converted implicitly to Double.
                                Dim XmlNod As XmlNode = XmlElm.FirstChild
                                Dim Lon As Double = XmlNod.Attributes.GetNamedItem("lon").Value
                                Dim Lat As Double = XmlNod.Attributes.GetNamedItem("lat").Value
                                ' Longitude goes in X and latitude in Y, the order FromLatLon
                                ' expects, before mapping into the drawing system.
                                Dim GeoPnt As Point3d = New Point3d(Lon, Lat, 0)
                                Dim TfmPnt As Point3d = FromLatLon(GeoPnt, -1)
                                '
                                ' Zoom
                                If ZomStr = "Yes" Then ZoomCenter(ActEdt, TfmPnt, 0)
                                '
                                ' Create GeoMarker
                                If DwgStr = "Yes" Then
                                    ' Add GeoMarker
                                    Dim EntId As ObjectId
                                    Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
                                        ' The marker's text is the address as typed, and its note
                                        ' is the service's geographic position written by
                                        ' ToStringYX.
                                        EntId = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = TfmPnt, .TxtStr = StrRes.StringResult, .NotStr = ToStringYX(GeoPnt)})
                                        TrXact.Commit()
                                    End Using
                                End If
                                '
                                ' Complete
                                EchoString(ActEdt, "DS> Address Location Found ... " & DateTime.Now.Subtract(DatTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                                ' The elapsed time counts from DatTim, so it covers request,
                                ' parsing, zooming and drawing.
                                GenSystem.DoEvents()
                                '
                            Else
                                ' Not found
                                EchoString(ActEdt, "DS> Address Not Found ... " & DateTime.Now.Subtract(DatTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                                ' An empty root element means the service found no match; nothing
                                ' is drawn or zoomed.
                                GenSystem.DoEvents()
                            End If
                        End If
                    Case "Reverse"
                        '
                        ' Reverse Address
                        RegPutValue("MapWorks", MbrNam, "PriOpt", KwdRes.StringResult)
                        ' Reverse lookup: a picked drawing point is converted to latitude and
                        ' longitude and sent to the reverse endpoint.
                        Dim DocOpt As New PromptPointOptions(vbCrLf & "DS> Pick Point: ")
                        Dim DocRes As PromptPointResult = ActEdt.GetPoint(DocOpt)
                        If DocRes.Status = PromptStatus.OK Then
                            Dim DatTim As Date = DateTime.Now
                            Dim GeoPnt As Point3d = ToLatLon(DocRes.Value, False)
                            ' [x] and [y] are placeholders replaced below with the longitude and
                            ' latitude of the pick.
                            Dim RevStr As String = RegGetValue("MapWorks", MbrNam, "SrvUrl", "https://nominatim.openstreetmap.org/") & "reverse?" &
                                                   "lat=[y]&" &
                                                   "lon=[x]&" &
                                                   "format=xml"
                            ' The coordinates are inserted with the default ToString of each
                            ' Double.
                            RevStr = RevStr.Replace("[x]", GeoPnt.X.ToString)
                            RevStr = RevStr.Replace("[y]", GeoPnt.Y.ToString)
                            EchoString(ActEdt, "DS> Obtaining Address Data ... ", False)
                            GenSystem.DoEvents()
                            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                            Dim Client As New WebClient
                            Client.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")
                            Client.Headers.Add("Referer", "http://www.microsoft.com")
                            Dim Ary() As Byte = Client.DownloadData(RevStr)
                            Dim Result As String = System.Text.Encoding.Default.GetString(Ary)
                            Dim XmlDoc As New XmlDocument
                            XmlDoc.XmlResolver = Nothing
                            XmlDoc.LoadXml(Result)
                            Dim XmlElm As XmlElement = XmlDoc.DocumentElement
                            Dim XmlNap As New XmlNamespaceManager(XmlDoc.NameTable)
                            XmlNap.AddNamespace("osm", XmlDoc.DocumentElement.NamespaceURI)
                            '
                            If XmlElm.HasChildNodes Then
                                ' NamStr starts as the template; strings are immutable, so the
                                ' Replace calls below leave AdrTpl intact for the next lookup.
                                Dim NamStr As String = AdrTpl.Clone
                                Dim XmlNod As XmlNode = XmlElm.FirstChild
                                ' The reply's own lat and lon mark the matched location, which can
                                ' differ from the picked point.
                                Dim Lon As Double = XmlNod.Attributes.GetNamedItem("lon").Value
                                Dim Lat As Double = XmlNod.Attributes.GetNamedItem("lat").Value
                                Dim LocPnt As Point3d = New Point3d(Lon, Lat, 0)
                                Dim TfmPnt As Point3d = FromLatLon(LocPnt, -1)
                                '
                                ' Zoom
                                If ZomStr = "Yes" Then ZoomCenter(ActEdt, TfmPnt, 0)
                                '
                                ' Add Description
                                If DwgStr = "Yes" Then
                                    Dim NodPar As XmlNode = XmlNod.FirstChild
                                    ' The address parts come from the first addressparts element;
                                    ' each recognised child element name fills its token.
                                    Dim AttLst As XmlNodeList = XmlElm.SelectNodes(".//osm:addressparts", XmlNap)
                                    For Each AttNod As XmlNode In AttLst(0)
                                        ' A token with no matching part in the reply stays in the
                                        ' text as written; a reply without a postcode leaves
                                        ' "[Zip]" in the label.
                                        Select Case AttNod.Name
                                            Case "building"
                                                NamStr = NamStr.Replace("[Bldg]", AttNod.InnerText)
                                            Case "city"
                                                NamStr = NamStr.Replace("[City]", AttNod.InnerText)
                                            Case "house_number"
                                                NamStr = NamStr.Replace("[House]", AttNod.InnerText)
                                            Case "road"
                                                NamStr = NamStr.Replace("[Road]", AttNod.InnerText)
                                            Case "state"
                                                NamStr = NamStr.Replace("[State]", AttNod.InnerText)
                                            Case "postcode"
                                                NamStr = NamStr.Replace("[Zip]", AttNod.InnerText)
                                        End Select
                                    Next
                                    '
                                    ' draw line for reference
                                    DrawPlus(ActEdt, DocRes.Value, 5)
                                    ' A plus at the pick and a line to the matched location show
                                    ' how far the service's answer lies from the point picked.
                                    DrawLine(ActEdt, DocRes.Value, TfmPnt, 4)
                                    '
                                    ' Add GeoMarker
                                    Dim EntId As ObjectId
                                    Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
                                        ' The marker text is the filled template, and its note
                                        ' holds the service coordinates in the form ToStringYX
                                        ' produces.
                                        EntId = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = TfmPnt, .TxtStr = NamStr, .NotStr = ToStringYX(LocPnt)})
                                        TrXact.Commit()
                                    End Using
                                End If
                                EchoString(ActEdt, "DS> Address Location Found ... " & DateTime.Now.Subtract(DatTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                                GenSystem.DoEvents()
                            Else
                                ' Not found
                                EchoString(ActEdt, "DS> Address Not Found ... " & DateTime.Now.Subtract(DatTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                                GenSystem.DoEvents()
                            End If
                        End If
                    Case "Template"
                        '
                        ' Assign template string code
                        Const Chr1 As String = ControlChars.CrLf
                        ' The prompt text is built line by line with CR/LF so the dialog shows a
                        ' short help block above the input.
                        Dim TxtBox As String = ""
                        TxtBox &= "Template String:" & Chr1
                        TxtBox &= Chr1
                        TxtBox &= "Enter the desired template string code." & Chr1
                        TxtBox &= "You may use \P to create a carriage return." & Chr1
                        ' InputBox returns an empty string on cancel. The template changes only
                        ' when GenStrings.IsValid accepts the trimmed input.
                        Dim StrTmp As String = InputBox(TxtBox, "Reverse GeoCode", AdrTpl, -1, -1).Trim
                        If GenStrings.IsValid(StrTmp) Then
                            AdrTpl = StrTmp
                            ' A new template is saved at once and used by every later reverse
                            ' lookup.
                            RegPutValue("MapWorks", MbrNam, "TplStr", AdrTpl)
                        End If
                    Case "Zoom"
                        '
                        ' Toggle Zomm
                        ZomStr = IIf(ZomStr = "Yes", "No", "Yes")
                        RegPutValue("MapWorks", MbrNam, "ZomPnt", ZomStr)
                    Case "eXit"
                        ' eXit and cancel are the only ways out of the option loop.
                        Repeat = True
                End Select
            ElseIf KwdRes.Status = PromptStatus.Cancel Then
                Repeat = True
            End If
        Loop
        '
        ' End
    End Sub

    ' This calculates and displays inverse between two pints
    ' Earth Radius = 6371.0084 Kilometers (Avg)
    ' Earth Diameter = 12742 Kilometers
    Public Sub GeoInverse()
        '
        ' GeoMarker
        SetCommandHelp(ActEdt, "")
        '
        ' Get 1st Point
        Dim Pnt1Opt As New PromptPointOptions(vbCrLf & "DS> 1st Point: ")
        ' Any status other than OK ends the command before the second prompt.
        Dim Pnt1Res As PromptPointResult = ActEdt.GetPoint(Pnt1Opt)
        If Not Pnt1Res.Status = PromptStatus.OK Then Exit Sub
        '
        ' Get 2nd Point
        Dim Pnt2Opt As New PromptPointOptions(vbCrLf & "DS> 2nd Point: ")
        ' The second prompt rubber-bands from the first pick.
        Pnt2Opt.UseBasePoint = True
        Pnt2Opt.BasePoint = Pnt1Res.Value
        Dim Pnt2Res As PromptPointResult = ActEdt.GetPoint(Pnt2Opt)
        If Not Pnt2Res.Status = PromptStatus.OK Then Exit Sub
        '
        ' Collect data
        Dim PrjDat As PrjDatRec = SystemDetails("")
        ' SystemDetails("") supplies the unit value UniVal, which labels both the spherical and
        ' planar results.
        Dim UniVal As Integer = PrjDat.UniVal
        ' Both picks become geographic points with X as longitude and Y as latitude in degrees,
        ' which the formulas below expect.
        Dim GeoPt1 As Point3d = ToLatLon(Pnt1Res.Value, False)
        Dim GeoPt2 As Point3d = ToLatLon(Pnt2Res.Value, False)
        '
        ' Haversine distance in meters
        Const R As Double = 6371
        ' Haversine method: A is the squared half-chord, and the central angle is 2·atan2(√A,
        ' √(1−A)). Multiplying by R in kilometres and then by 1000 gives metres. Two points one
        ' degree of latitude apart on one meridian give DLat ≈ 0.0174533, A ≈ 7.615e-5 and Dis ≈
        ' 111,195 m.
        Dim La1 As Double = ToRadians(GeoPt1.Y)
        Dim La2 As Double = ToRadians(GeoPt2.Y)
        Dim DLat As Double = ToRadians(GeoPt2.Y - GeoPt1.Y)
        Dim DLon As Double = ToRadians(GeoPt2.X - GeoPt1.X)
        Dim A As Double = Math.Sin(DLat / 2) * Math.Sin(DLat / 2) + Math.Cos(La1) * Math.Cos(La2) * Math.Sin(DLon / 2) * Math.Sin(DLon / 2)
        Dim Dis As Double = 2 * R * 1000 * Math.Atan2(Math.Sqrt(A), Math.Sqrt(1 - A))
        '
        ' Great Circle Bearing
        Dim Lo1 As Double = ToRadians(GeoPt1.X)
        Dim Lo2 As Double = ToRadians(GeoPt2.X)
        ' This is the initial great-circle direction from point 1 toward point 2, in degrees from
        ' −180 to 180 clockwise from north. Due north gives Y = 0 and so 0; due east along the
        ' equator gives X = 0 and Y = sin(ΔLon), so 90.
        Dim Y As Double = Math.Sin(Lo2 - Lo1) * Math.Cos(La2)
        Dim X As Double = Math.Cos(La1) * Math.Sin(La2) - Math.Sin(La1) * Math.Cos(La2) * Math.Cos(Lo2 - Lo1)
        Dim B2 As Double = ToDegrees(Math.Atan2(Y, X))
        ' GenUseAzi chooses azimuth or quadrant-bearing wording and formatting for both output
        ' lines.
        Dim Unx As String = IIf(GenUseAzi, "Azimuth", "Bearing")
        Dim Ang As String = IIf(GenUseAzi, FmtDmsAng(B2, 0), FmtBearing(B2, 0, 0))
        ' Dis is in metres, so it is scaled from metres into the drawing's unit and printed with
        ' one decimal.
        Dim UniDis As Double = GenDouble.MultiplyBy(Dis, UnitScale(UnitEnum.Meter, UniVal))
        Dim Dat As String = UniDis.ToString("0.0") & " " & UnitName(UniVal)
        EchoString(ActEdt, "DS> Spherical Approximation: " & Unx & " " & Ang & " distance of " & Dat, True)
        '
        ' Planar Calculations
        Dim Ang2 As Double = Azimuth(Pnt1Res.Value, Pnt2Res.Value)
        Dim Dis2 As Double = Distance(Pnt1Res.Value, Pnt2Res.Value, False)
        Ang = IIf(GenUseAzi, FmtDmsAng(Ang2, 0), FmtBearing(Ang2, 0, 0))
        Dat = Dis2.ToString("0.000") & " " & UnitName(UniVal)
        EchoString(ActEdt, "DS> Planar Coordinate Data: " & Unx & " " & Ang & " distance of " & Dat, True)
        '
        ' Completes
    End Sub

    ' GeoMarker Update Commands
    Public Sub GeoMrkCmds()
        '
        ' Get Option
        SetCommandHelp(ActEdt, "")
        Dim MtdOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        MtdOpt.Keywords.Add("Add")
        MtdOpt.Keywords.Add("Convert")
        MtdOpt.Keywords.Add("List")
        ' The default comes from PriMth under PrjGeoLoc; this command never writes the choice
        ' back, so the default only changes if another command stores it.
        MtdOpt.Keywords.Default = RegGetValue("MapWorks", "PrjGeoLoc", "PriMth", "Add")
        Dim MtdRes As PromptResult = ActEdt.GetKeywords(MtdOpt)
        ' Only OK proceeds; a cancelled or empty answer ends the command without a selection.
        If MtdRes.Status = PromptStatus.OK Then
            Dim Func As String = MtdRes.StringResult
            Select Case Func
                Case "Add"
                    ' Points
                    ActEdt.WriteMessage(vbLf & "DS> Select Linear Objects ...")
                    Dim FilLst As New List(Of TypedValue)
                    ' The filter admits both linear and point-like types, because
                    ' SupExtEntity.Points supplies the positions for any of them.
                    FilLst.Add(New TypedValue(DxfCode.Start, "ARC,INSERT,LINE,LWPOLYLINE,MLINE,POINT,POLYLINE,SPLINE"))
                    Dim SSetFil As New SelectionFilter(FilLst.ToArray)
                    Dim SSetRes As PromptSelectionResult = ActEdt.GetSelection(SSetFil)
                    ' On a cancelled selection, Exit Select leaves without placing markers.
                    If SSetRes.Status <> PromptStatus.OK Then Exit Select
                    '
                    Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
                        For Each CrmId As ObjectId In SSetRes.Value.GetObjectIds
                            '
                            ' Add geomarker
                            Dim CmsEnt As Entity = CrmId.GetObject(OpenMode.ForRead)
                            ' One marker with empty text and note is placed at every point the
                            ' helper returns, so a single polyline can produce several markers.
                            Dim PntLst As List(Of Point3d) = SupExtEntity.Points(CmsEnt, 0)
                            For Each CrrPnt As Point3d In PntLst
                                Dim GeoMrk As ObjectId = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = CrrPnt, .TxtStr = "", .NotStr = ""})
                            Next
                        Next
                        TrXact.Commit()
                    End Using
                Case "Convert"
                    ' Convert to geomarkers
                    ActEdt.WriteMessage(vbLf & "DS> Select Convertable Objects ...")
                    ' Only these types have a case below that yields a position; LINE is left out
                    ' because it would need a marker at each end.
                    Const ConStr As String = "CIRCLE,INSERT,POINT,MTEXT,MULTILEADER,TEXT" ' LINE requires two marker (start, end)
                    Dim FilLst As New List(Of TypedValue)
                    FilLst.Add(New TypedValue(DxfCode.Start, ConStr))
                    Dim SSetFil As New SelectionFilter(FilLst.ToArray)
                    Dim SSetRes As PromptSelectionResult = ActEdt.GetSelection(SSetFil)
                    '
                    ' Process selection
                    If Not SSetRes.Status = PromptStatus.OK Then Exit Select
                    '
                    Dim CmsLst As New List(Of ObjectId)
                    Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
                        For Each CrrId As ObjectId In SSetRes.Value.GetObjectIds
                            '
                            ' Convert to GeoMarker
                            Dim InsPnt As New Point3d
                            ' TxtStr stays empty for types without text, and NotStr is never
                            ' filled in this branch.
                            Dim TxtStr As String = ""
                            Dim NotStr As String = ""
                            ' Each entity is opened for write because it may be erased once all
                            ' markers exist.
                            Dim CrrEnt As Entity = CrrId.GetObject(OpenMode.ForWrite)
                            ' Matching on the runtime type name maps each entity to its anchor
                            ' point. A type with no case keeps InsPnt at its default value.
                            Select Case CrrEnt.GetType.Name
                                Case "BlockReference"
                                    Dim Tme As BlockReference = CrrEnt
                                    InsPnt = Tme.Position
                                Case "Circle"
                                    Dim Tme As Circle = CrrEnt
                                    InsPnt = Tme.Center
                                Case "DBPoint"
                                    Dim Tme As DBPoint = CrrEnt
                                    InsPnt = Tme.Position
                                Case "DBText"
                                    Dim Tme As DBText = CrrEnt
                                    InsPnt = Tme.Position
                                    TxtStr = Tme.TextString
                                Case "MLeader"
                                    Dim Tme As MLeader = CrrEnt
                                    ' A multileader is placed at the first vertex of its leader
                                    ' line with index 0, and its label text comes from
                                    ' SupExtEntity.GetText.
                                    InsPnt = Tme.GetFirstVertex(0)
                                    TxtStr = SupExtEntity.GetText(Tme, False)
                                Case "MText"
                                    Dim Tme As MText = CrrEnt
                                    InsPnt = Tme.Location
                                    TxtStr = Tme.Text
                            End Select
                            ' Only entities whose point passes SupExtPoint3d.IsValid get a marker
                            ' and are queued for erasure.
                            If SupExtPoint3d.IsValid(InsPnt) Then
                                Dim MrkId As ObjectId = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = InsPnt, .TxtStr = TxtStr, .NotStr = NotStr})
                                Dim MrkEnt As Entity = MrkId.GetObject(OpenMode.ForWrite)
                                ' The new marker takes the source entity's layer, so layer-based
                                ' visibility and styling carry over.
                                MrkEnt.LayerId = CrrEnt.LayerId
                                CmsLst.Add(CrrId)
                            End If
                        Next
                        ' The originals are erased only when the DELOBJ system variable is above
                        ' zero, so that setting decides whether converted objects are kept.
                        If Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("DELOBJ") > 0 Then
                            ObjectErase(ActDbs, CmsLst)
                        End If
                        TrXact.Commit()
                    End Using
                Case "List"
                    ' List Markers
                    ActEdt.WriteMessage(vbLf & "DS> Select GeoMarkers ...")
                    Dim FilLst As New List(Of TypedValue)
                    FilLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
                    FilLst.Add(New TypedValue(DxfCode.BlockName, "POSITIONMARKER"))
                    Dim SSetFil As New SelectionFilter(FilLst.ToArray)
                    Dim SSetRes As PromptSelectionResult = ActEdt.GetSelection(SSetFil)
                    ' A cancelled selection leaves without building the report.
                    If Not SSetRes.Status = PromptStatus.OK Then Exit Select
                    '
                    ' Get Project data
                    Dim PrjCod As String = DwgCodeGet()
                    ' ProjectX converts from the drawing code to the "LL84" system and is used
                    ' only to transform each marker's position.
                    Using PrjX As New ProjectX(PrjCod, "LL84")
                        '
                        ' Create report grid
                        Using RptGrd As New Windows.Forms.DataGridView
                            RptGrd.AllowUserToAddRows = False
                            RptGrd.RowHeadersVisible = False
                            RptGrd.Columns.Add("COL000", "Text")
                            RptGrd.Columns.Add("COL001", "Northing")
                            RptGrd.Columns.Add("COL002", "Easting")
                            RptGrd.Columns.Add("COL003", "Latitude")
                            RptGrd.Columns.Add("COL004", "Longitude")
                            RptGrd.Columns.Add("COL005", "Notes")
                            RptGrd.Tag = "GeoMarker Report"
                            '
                            Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
                                For Each EntId As ObjectId In SSetRes.Value.GetObjectIds
                                    Dim GetDat As GeoMarker.MarkerData = GeoMarker.GetData(EntId)
                                    Dim PrjNor As Double = GetDat.InsPnt.Y
                                    Dim PrjEas As Double = GetDat.InsPnt.X
                                    ' TransformXYZ is relied on to overwrite PrjEas and PrjNor in
                                    ' place. Afterwards those variables fill the Latitude and
                                    ' Longitude columns, while the untransformed insertion point
                                    ' fills Northing and Easting.
                                    PrjX.TransformXYZ(PrjEas, PrjNor, 0)
                                    ' Rows.Add with no values returns the index of the new empty
                                    ' row, which the cell assignments below address.
                                    Dim RowIdx As Integer = RptGrd.Rows.Add
                                    RptGrd(0, RowIdx).Value = GetDat.TxtStr
                                    RptGrd(1, RowIdx).Value = GetDat.InsPnt.Y
                                    RptGrd(2, RowIdx).Value = GetDat.InsPnt.X
                                    RptGrd(3, RowIdx).Value = PrjNor
                                    RptGrd(4, RowIdx).Value = PrjEas
                                    RptGrd(5, RowIdx).Value = GetDat.NotStr
                                Next
                                TrXact.Commit()
                            End Using
                            Call PromptOutput(RptGrd)
                        End Using
                    End Using
            End Select
        End If
        '
        ' Completes
    End Sub

    ' Processes a google maps query from the parameters entered
    ' Pin Example: http://maps.google.com/maps?q=loc:41.829219,-71.415674
    ' Direction Example: http://maps.google.com?saddr=Boston+MA&daddr=Portland+ME
    Public Sub GooMapCmds()
        '
        SetCommandHelp(ActEdt, "")
        '
        ' Default Values
        Dim PrjCod As String = DwgCodeGet()
        '
        ' Get Option
        Dim MtdOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        MtdOpt.Keywords.Add("Center")
        MtdOpt.Keywords.Add("Directions")
        MtdOpt.Keywords.Add("Point")
        MtdOpt.Keywords.Add("Streetview")
        ' The last option is the default and is saved right after it is chosen.
        MtdOpt.Keywords.Default = RegGetValue("MapWorks", "PrjGooMap", "PriMth", "Center")
        Dim MtdRes As PromptResult = ActEdt.GetKeywords(MtdOpt)
        If MtdRes.Status = PromptStatus.OK Then
            RegPutValue("MapWorks", "PrjGooMap", "PriMth", MtdRes.StringResult)
            '
            ' Initialize
            Dim GeoPnt As Point3d
            Dim DocPnt As Point3d
            Dim GooPnt As List(Of Point3d)
            Dim MapStr As String
            '
            ' Operation
            Select Case MtdRes.StringResult
                Case "Center"
                    '
                    ' Visible Area
                    GooPnt = CurrWindow(ActEdt)
                    ' Center: the map centres on the middle of the extents of the current view's
                    ' corner points.
                    DocPnt = SupExtExtents3d.Center(SupExtPoint3d.Extents(GooPnt))
                    GeoPnt = ToLatLon(DocPnt, False)
                    MapStr = "http://maps.google.com/maps?q=loc:[y],[x]"
                    ' The query takes latitude then longitude ("loc:lat,lon"); Replace converts
                    ' each Double to text implicitly.
                    MapStr = MapStr.Replace("[x]", GeoPnt.X).Replace("[y]", GeoPnt.Y)
                    EchoString(ActEdt, MapStr, True)
                    ' Process.Start hands the URL to the system's default handler, normally a web
                    ' browser.
                    Process.Start(MapStr)
                Case "Directions"
                    ' Get 1st Point
                    Dim Pnt1Opt As New PromptPointOptions(vbCrLf & "DS> 1st Point: ")
                    Dim Pnt1Res As PromptPointResult = ActEdt.GetPoint(Pnt1Opt)
                    ' Cancelling either point prompt skips the query.
                    If Pnt1Res.Status = PromptStatus.OK Then
                        '
                        ' Get 2nd Point
                        Dim Pnt2Opt As New PromptPointOptions(vbCrLf & "DS> 2nd Point: ")
                        Pnt2Opt.UseBasePoint = True
                        Pnt2Opt.BasePoint = Pnt1Res.Value
                        Dim Pnt2Res As PromptPointResult = ActEdt.GetPoint(Pnt2Opt)
                        If Pnt2Res.Status = PromptStatus.OK Then
                            Dim Pnt1Lat As Point3d = ToLatLon(Pnt1Res.Value, False)
                            Dim Pnt2Lat As Point3d = ToLatLon(Pnt2Res.Value, False)
                            MapStr = "http://maps.google.com?saddr=[y1],[x1]&daddr=[y2],[x2]"
                            ' Start and destination are each sent as "lat,lon" in saddr and daddr.
                            MapStr = MapStr.Replace("[x1]", Pnt1Lat.X).Replace("[y1]", Pnt1Lat.Y)
                            MapStr = MapStr.Replace("[x2]", Pnt2Lat.X).Replace("[y2]", Pnt2Lat.Y)
                            EchoString(ActEdt, MapStr, True)
                            Process.Start(MapStr)
                        End If
                    End If
                Case "Point"
                    ' Picked point
                    Dim DocOpt As New PromptPointOptions(vbCrLf & "DS> Pick Point: ")
                    Dim DocRes As PromptPointResult = ActEdt.GetPoint(DocOpt)
                    If DocRes.Status = PromptStatus.OK Then
                        GeoPnt = ToLatLon(DocRes.Value, False)
                        MapStr = "http://maps.google.com/maps?q=loc:[y],[x]"
                        MapStr = MapStr.Replace("[x]", GeoPnt.X).Replace("[y]", GeoPnt.Y)
                        EchoString(ActEdt, MapStr, True)
                        Process.Start(MapStr)
                    End If
                Case "Streetview"
                    Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Pick Point: ")
                    Dim PntRes As PromptPointResult = ActEdt.GetPoint(PntOpt)
                    If PntRes.Status = PromptStatus.OK Then
                        '
                        ' View Direction
                        Dim AngOpt As New PromptAngleOptions(vbCrLf & "DS> View Direction:")
                        AngOpt.BasePoint = PntRes.Value
                        AngOpt.UseBasePoint = True
                        AngOpt.UseAngleBase = False
                        Dim AngRes As PromptDoubleResult = ActEdt.GetAngle(AngOpt)
                        If AngRes.Status = PromptStatus.OK Then
                            ' The drawing angle is converted with Math2Azimuth so that the heading
                            ' parameter is measured the way the map service expects.
                            Dim AziRad As Double = Math2Azimuth(AngRes.Value)
                            GeoPnt = ToLatLon(PntRes.Value, False)
                            ' Street View parameters: the viewpoint as lat,lon, the heading, a
                            ' level pitch of 0 and a 90-degree field of view.
                            MapStr = "https://www.google.com/maps/@?api=1&map_action=pano" &
                                     "&viewpoint=[y],[x]" &
                                     "&heading=[h]" &
                                     "&pitch=0" &
                                     "&fov=90"
                            ' The heading is written with two decimals.
                            MapStr = MapStr.Replace("[h]", Math2Azimuth(AngRes.Value).ToString("F2"))
                            MapStr = MapStr.Replace("[x]", GeoPnt.X).Replace("[y]", GeoPnt.Y)
                            EchoString(ActEdt, MapStr, True)
                            Process.Start(MapStr)
                        End If
                    End If
            End Select
            ' AppActivate brings the CAD window, found by its caption, back to the front after the
            ' browser opens.
            AppActivate(Caption(ActEdt))
        End If
        '
        ' Complete
    End Sub

    ' This command provides an easy way to export stops and convert to GTFS stops.txt format
    ' https://developers.google.com/transit/gtfs/reference/
    Public Sub GtfsExport()
        '
        ' Select geomarkers and paths to edit and their extended XDATA
        SetCommandHelp(ActEdt, "")
        '
        ' Create selection filter
        Dim FilLst As New List(Of TypedValue)
        ' The filter is an OR of two cases: inserts of block POSITIONMARKER, which become stops,
        ' and any LWPOLYLINE, which becomes a shape.
        FilLst.Add(New TypedValue(DxfCode.Operator, "<OR"))
        FilLst.Add(New TypedValue(DxfCode.Operator, "<AND"))
        FilLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
        FilLst.Add(New TypedValue(DxfCode.BlockName, "POSITIONMARKER"))
        FilLst.Add(New TypedValue(DxfCode.Operator, "AND>"))
        FilLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        FilLst.Add(New TypedValue(DxfCode.Operator, "OR>"))
        Dim SSetFil As New SelectionFilter(FilLst.ToArray)
        Dim SSetRes As PromptSelectionResult = ActEdt.GetSelection(SSetFil)
        ' Only a non-empty selection leads to the folder dialog and export.
        If Not SSetRes.Value Is Nothing Then
            '
            ' Get Folder
            Using BrsFld As New Windows.Forms.FolderBrowserDialog
                BrsFld.Description = "Select GTFS Folder"
                BrsFld.ShowNewFolderButton = False
                ' The dialog starts in the drawing's folder and cannot create new folders.
                BrsFld.SelectedPath = DwgPath(ActEdt)
                If BrsFld.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    '
                    ' Process
                    Dim GtfPth As String = BrsFld.SelectedPath & "\"
                    ' A trailing backslash lets both file names be appended directly to the chosen
                    ' folder.
                    Dim StpLst As New List(Of ObjectId)
                    Dim StpFil As String = GtfPth & "stops.txt"
                    Dim ShpLst As New List(Of ObjectId)
                    Dim ShpFil As String = GtfPth & "shapes.txt"
                    Dim EntTyp As String = "BlockReference"
                    Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
                        ' Each entity is sorted by its runtime type name: names ending in
                        ' BlockReference go to stops and names ending in Polyline go to shapes.
                        For Each MrkId As ObjectId In SSetRes.Value.GetObjectIds
                            Dim CrmEnt As Entity = MrkId.GetObject(OpenMode.ForRead)
                            Select Case True
                                Case CrmEnt.GetType.ToString.EndsWith(EntTyp)
                                    StpLst.Add(MrkId)
                                Case CrmEnt.GetType.ToString.EndsWith("Polyline")
                                    ShpLst.Add(MrkId)
                            End Select
                        Next
                        '
                        ' Write
                        If StpLst.Count > 0 Then
                            ' Reversing writes the rows in the opposite order to the selection
                            ' set.
                            StpLst.Reverse()
                            ' The existing stops.txt is backed up, then overwritten, because the
                            ' writer opens with append set to False.
                            Call BackupFile(StpFil, False)
                            Using StpTxt As New StreamWriter(StpFil, False, System.Text.Encoding.Default)
                                ' The header order matches the six String.Format fields below.
                                StpTxt.WriteLine("stop_id,stop_code,stop_name,stop_lat,stop_lon,stop_url")
                                For Each MrkId As ObjectId In StpLst
                                    Dim MrkEnt As Entity = MrkId.GetObject(OpenMode.ForRead)
                                    ' DSMW_XDATA holds the upper-cased column names written by
                                    ' GtfsImport, so an imported stop exports its original
                                    ' STOP_ID, STOP_CODE, STOP_NAME and STOP_URL.
                                    Dim StpXdt As Dictionary(Of String, String) = SupExtEntity.GetExtended(MrkEnt, "DSMW_XDATA")
                                    Dim MrkDat As GeoMarker.MarkerData = GeoMarker.GetData(MrkId)
                                    Dim LatLon As Point3d = ToLatLon(MrkDat.InsPnt, False)
                                    ' Without STOP_ID the handle is used in upper-case hex (handle
                                    ' 0x2A3 gives "2A3"); without STOP_CODE the ObjectId's string
                                    ' form is used.
                                    Dim StpId As String = MrkId.Handle.Value.ToString("X").ToUpper
                                    If StpXdt.ContainsKey("STOP_ID") Then StpId = StpXdt("STOP_ID")
                                    Dim StpCod As String = MrkId.ToString
                                    If StpXdt.ContainsKey("STOP_CODE") Then StpCod = StpXdt("STOP_CODE")
                                    Dim StpNam As String = ""
                                    If StpXdt.ContainsKey("STOP_NAME") Then StpNam = StpXdt("STOP_NAME")
                                    Dim StpUrl As String = ""
                                    If StpXdt.ContainsKey("STOP_URL") Then StpUrl = StpXdt("STOP_URL")
                                    ' Name and URL are wrapped with InQuotes and a double-quote
                                    ' character. Latitude is written from Y and longitude from X
                                    ' of the converted insertion point.
                                    StpTxt.WriteLine(String.Format("{0},{1},{2},{3},{4},{5}",
                                                                   StpId,
                                                                   StpCod,
                                                                   InQuotes(StpNam, """"),
                                                                   LatLon.Y.ToString,
                                                                   LatLon.X.ToString,
                                                                   InQuotes(StpUrl, """")))
                                Next
                                StpTxt.Close()
                            End Using
                        Else
                            EchoString(ActEdt, "DS> No Stops Found, Skipping File Update", True)
                        End If
                        '
                        ' Shapes
                        If ShpLst.Count > 0 Then
                            ' Shapes are also written in reverse selection order, after backing up
                            ' any existing shapes.txt.
                            ShpLst.Reverse()
                            Call BackupFile(ShpFil, False)
                            Using StpTxt As New StreamWriter(ShpFil, False, System.Text.Encoding.Default)
                                ' The columns are shape_id, longitude, latitude and sequence, and
                                ' the WriteLine below follows exactly that order.
                                StpTxt.WriteLine("shape_id,shape_pt_lon,shape_pt_lat,shape_pt_sequence")
                                For Each ShpId As ObjectId In ShpLst
                                    ' Only LWPOLYLINE entities reach this list, so the cast to
                                    ' Polyline holds.
                                    Dim ShpEnt As Polyline = ShpId.GetObject(OpenMode.ForRead)
                                    Dim ShpXdt As Dictionary(Of String, String) = SupExtEntity.GetExtended(ShpEnt, "DSMW_XDATA")
                                    ' The shape id defaults to the handle in hex and is replaced
                                    ' by a SHAPE_ID value stored by GtfsImport.
                                    Dim ShpName As String = ShpId.Handle.Value.ToString("X").ToUpper
                                    If ShpXdt.ContainsKey("SHAPE_ID") Then ShpName = ShpXdt("SHAPE_ID")
                                    Dim PntLst As New List(Of Point3d)
                                    ' Vertices are read in polyline order and converted to
                                    ' latitude and longitude as one list.
                                    For Inx As Integer = 0 To ShpEnt.NumberOfVertices - 1
                                        PntLst.Add(ShpEnt.GetPoint3dAt(Inx))
                                    Next
                                    Dim LatLon As List(Of Point3d) = ToLatLon(PntLst, False)
                                    For Inx As Integer = 0 To LatLon.Count - 1
                                        ' shape_pt_sequence is 1-based: the first vertex is
                                        ' written as 1.
                                        StpTxt.WriteLine(String.Format("{0},{1},{2},{3}",
                                                                       ShpName,
                                                                       LatLon(Inx).X.ToString,
                                                                       LatLon(Inx).Y.ToString,
                                                                       GenInteger.Add(Inx, 1).ToString
                                                                       ))
                                    Next
                                Next
                                StpTxt.Close()
                            End Using
                        Else
                            EchoString(ActEdt, "DS> No Shapes Found, Skipping File Update", True)
                        End If
                        '
                        ' Commit
                        TrXact.Commit()
                    End Using
                    ' Both counts are reported even when one of the files was skipped for lack of
                    ' entities.
                    EchoString(ActEdt, "DS> Total of (" & StpLst.Count & ") Stops and (" & ShpLst.Count & ") Shapes Exported.", True)
                End If
            End Using
        End If
    End Sub

    ' This command imports GTFS stops.txt files for mapping
    ' https://developers.google.com/transit/gtfs/reference/
    Public Sub GtfsImport()
        '
        ' Get Folder
        SetCommandHelp(ActEdt, "")
        Using BrsFld As New Windows.Forms.FolderBrowserDialog
            BrsFld.Description = "Select GTFS Folder"
            BrsFld.ShowNewFolderButton = False
            BrsFld.SelectedPath = DwgPath(ActEdt)
            If BrsFld.ShowDialog() = Windows.Forms.DialogResult.OK Then
                '
                ' Init
                Dim GtfPth As String = BrsFld.SelectedPath & "\"
                ' Each of stops.txt and shapes.txt is optional; a missing file is simply not read.
                Dim StpFil As String = GtfPth & "stops.txt"
                Dim ShpFil As String = GtfPth & "shapes.txt"
                ' Everything drawn from both files is committed in a single transaction at the
                ' end.
                Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
                    '
                    ' Get Model Space
                    Dim MdlSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    '
                    ' Process stops
                    If IO.File.Exists(StpFil) Then
                        Using StpTxt As IO.StreamReader = New IO.StreamReader(StpFil, System.Text.Encoding.Default)
                            Dim StpFld As List(Of String)
                            Dim StrVal As String
                            ' One MarkerData is reused for every stop; all three of its fields are
                            ' overwritten before each Add.
                            Dim MrkDat As New GeoMarker.MarkerData
                            Dim CmsDic As Dictionary(Of String, String)
                            Dim StpSeq As Integer
                            Dim StpDat As List(Of String)
                            Dim StpCod, StpLat, StpLon, StpNam As String
                            Dim StpPnt As Point3d
                            Dim MrkId As ObjectId
                            Dim CmsEnt As Entity
                            '
                            ' Draw stops
                            StrVal = StpTxt.ReadLine
                            ' The first line is the header, and columns are found by name, so
                            ' their order may vary. stop_id, stop_lat, stop_lon and stop_name must
                            ' all be present, because IndexOf returns −1 for a missing name and
                            ' indexing with it throws.
                            StpFld = New List(Of String)(StrVal.Split(","c))
                            ' A Peek result below 0 marks the end of the file.
                            Do Until StpTxt.Peek() < 0
                                StrVal = StpTxt.ReadLine
                                ' Each row is split on every comma; quotes are removed afterwards
                                ' by UnQuote.
                                StpDat = New List(Of String)(StrVal.Split(","c))
                                StpCod = StpDat(StpFld.IndexOf("stop_id"))
                                StpLat = StpDat(StpFld.IndexOf("stop_lat"))
                                StpLon = StpDat(StpFld.IndexOf("stop_lon"))
                                StpNam = StpDat(StpFld.IndexOf("stop_name"))
                                StpPnt = New Point3d(ToDouble(StpLon), ToDouble(StpLat), 0)
                                MrkDat.InsPnt = FromLatLon(StpPnt, -1)
                                ' The marker's text is the stop_id and its note is the stop_name.
                                MrkDat.TxtStr = UnQuote(StpCod)
                                MrkDat.NotStr = UnQuote(StpNam)
                                MrkId = GeoMarker.Add(MrkDat)
                                CmsEnt = MrkId.GetObject(OpenMode.ForWrite)
                                CmsDic = New Dictionary(Of String, String)
                                ' Every column of the row, not just the four above, is stored
                                ' under its upper-cased header name as DSMW_XDATA, which
                                ' GtfsExport reads back; header stop_url becomes key STOP_URL.
                                ' Each row needs at least as many fields as the header.
                                For StpSeq = 0 To StpFld.Count - 1
                                    CmsDic.Add(StpFld(StpSeq).ToUpper, UnQuote(StpDat(StpSeq)))
                                Next
                                SupExtEntity.SetExtended(CmsEnt, CmsDic, "DSMW_XDATA")
                            Loop
                            StpTxt.Close()
                        End Using
                    End If
                    '
                    ' Process Shapes
                    If IO.File.Exists(ShpFil) Then
                        ' Points are grouped per shape_id in the order their rows appear.
                        ' shape_pt_sequence is not read, so each shape's points must already be
                        ' listed in sequence.
                        Dim ShpLst As Dictionary(Of String, List(Of Point3d)) = New Dictionary(Of String, List(Of Point3d))
                        Using StpTxt As IO.StreamReader = New IO.StreamReader(ShpFil, System.Text.Encoding.Default)
                            Dim StpFld As List(Of String)
                            Dim StrVal As String
                            '
                            ' Read shape points
                            StrVal = StpTxt.ReadLine
                            StpFld = New List(Of String)(StrVal.Split(","c))
                            Do Until StpTxt.Peek() < 0
                                StrVal = StpTxt.ReadLine
                                Dim StpDat As List(Of String) = New List(Of String)(StrVal.Split(","c))
                                Dim ShpCod As String = StpDat(StpFld.IndexOf("shape_id"))
                                Dim ShpLat As String = StpDat(StpFld.IndexOf("shape_pt_lat"))
                                Dim ShpLon As String = StpDat(StpFld.IndexOf("shape_pt_lon"))
                                Dim StpPnt As New Point3d(ToDouble(ShpLon), ToDouble(ShpLat), 0)
                                ' The first row of a shape_id starts its list, and later rows
                                ' append to it.
                                If Not ShpLst.ContainsKey(ShpCod) Then
                                    ' Add new
                                    ShpLst.Add(ShpCod, New List(Of Point3d)({StpPnt}))
                                Else
                                    ' Add to existing
                                    Dim ShpPnt As List(Of Point3d) = ShpLst.Item(ShpCod)
                                    ShpPnt.Add(StpPnt)
                                    ShpLst.Item(ShpCod) = ShpPnt
                                End If
                            Loop
                            StpTxt.Close()
                        End Using
                        '
                        ' Create polylines
                        For Each Shape As KeyValuePair(Of String, List(Of Point3d)) In ShpLst
                            Dim ShpNam As String = Shape.Key
                            Dim ShpPnt As List(Of Point3d) = Shape.Value
                            ' Each shape's points are converted as a batch and become one
                            ' polyline.
                            Dim MapPnt As List(Of Point3d) = FromLatLon(ShpPnt, -1)
                            Dim ShpPly As Polyline = ToPolyline(MapPnt)
                            MdlSpc.AppendEntity(ShpPly)
                            TrXact.AddNewlyCreatedDBObject(ShpPly, True)
                            '
                            ' Adjust Extended Data
                            Dim ShpXdt As Dictionary(Of String, String) = New Dictionary(Of String, String)
                            ' Only SHAPE_ID is stored on the polyline, which is the key GtfsExport
                            ' looks for.
                            ShpXdt.Add("SHAPE_ID", ShpNam)
                            Call SupExtEntity.SetExtended(ShpPly, ShpXdt, "DSMW_XDATA")
                        Next
                    End If
                    TrXact.Commit()
                End Using
            End If
        End Using
    End Sub

    ' This obtains a region from OpenStreetMap
    ' Obtains the street data via OpenStreets as OSM format and then draws it as closed polylines
    ' Use ESRI compatible driver to translate into shape files
    ' https://wiki.openstreetmap.org/wiki/OsmDotNet
    ' http://www.openstreetmap.org/api/0.5/map?bbox=-85.7379150390625,42.048910314301406,-85.6536865234375,42.15810802075117
    ' <bounds minlat="34.07370" minlon="-118.00767" maxlat="34.07840" maxlon="-118.00203"/>
    Public Sub OsmGetData()
        '
        ' Initialize environment
        SetCommandHelp(ActEdt, "")
        Dim MbrNam As String = "PrjOsmImp"
        ' SystemAssigned guards the whole command, because both the bounding box and the drawn
        ' geometry depend on the drawing system.
        If SystemAssigned() Then
            '
            ' Check agreement
            Dim UseOk As Boolean = CBool(RegGetValue("MapWorks", MbrNam, "LicAcc", False))
            If Not UseOk Then
                Process.Start("http://www.openstreetmap.org/copyright")
                Dim RspTxt As MsgBoxResult = MsgBox("By accessing or using this service, you understand and agree that you will be subject to, have read and agree to be bound by the terms of use for 'Copyright © OpenStreetMap Contributors'.",
                                                    MsgBoxStyle.YesNo, "OpenStreetMaps Copyright")
                ' Answering No leaves UseOk False, and the command ends without requesting data.
                If RspTxt = MsgBoxResult.Yes Then
                    Call RegPutValue("MapWorks", MbrNam, "LicAcc", True)
                    UseOk = True
                End If
            End If
            '
            ' Process
            If UseOk Then
                '
                ' Prompt for 1st corner
                Dim CrnOpt As New PromptPointOptions("" & vbCrLf & "DS> First Corner:")
                Dim CrnRes As PromptPointResult = ActEdt.GetPoint(CrnOpt)
                If CrnRes.Status <> PromptStatus.OK Then Exit Sub
                '
                ' Prompt for other corner
                Dim OthOpt As New PromptCornerOptions("" & vbCrLf & "DS> Other Corner:", CrnRes.Value)
                ' GetCorner rubber-bands a rectangle from the first corner.
                Dim OthRes As PromptPointResult = ActEdt.GetCorner(OthOpt)
                If OthRes.Status <> PromptStatus.OK Then Exit Sub
                '
                ' Calculate extents
                Dim DocExt As New Extents3d
                ' Extents3d orders the two picks, so MinPoint and MaxPoint are the lower-left and
                ' upper-right corners however they were picked.
                DocExt.AddPoint(CrnRes.Value)
                DocExt.AddPoint(OthRes.Value)
                '
                ' Get current reference
                Dim CrrDbs As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                ' The transaction is taken directly from the active document's database, which
                ' CrrDbs also supplies for the polyline defaults below.
                Using TrXact As Transaction = CrrDbs.TransactionManager.StartTransaction
                    Dim BlkTbl As BlockTable = CrrDbs.BlockTableId.GetObject(OpenMode.ForRead, False)
                    Dim MdlSpc As BlockTableRecord = BlkTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)
                    '
                    ' Get Lat Lon extents
                    Dim MinPnt As Point3d = ToLatLon(DocExt.MinPoint, False)
                    Dim MaxPnt As Point3d = ToLatLon(DocExt.MaxPoint, False)
                    ' The bbox is built from the converted minimum and maximum corners, each
                    ' written by ToStringXY, minimum first.
                    Dim OsmStr As String = RegGetValue("MapWorks", MbrNam, "SrvUrl", "http://api.openstreetmap.org/api/0.6/") & "map?bbox="
                    OsmStr &= ToStringXY(MinPnt, "") & ","
                    OsmStr &= ToStringXY(MaxPnt, "")
                    '
                    Try
                        EchoString(ActEdt, "DS> Obtaining OSM Data ... ", False)
                        GenSystem.DoEvents()
                        ' The process-wide protocol is set to TLS 1.2 before the request.
                        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                        Dim OsmRqt As HttpWebRequest = WebRequest.Create(OsmStr)
                        ' GetResponse blocks until the reply arrives. Any web, file or parse error
                        ' is caught below and echoed, and the transaction still commits whatever
                        ' was appended before the error.
                        Dim OsmRps As WebResponse = OsmRqt.GetResponse
                        Dim SrdTxt As New StreamReader(OsmRps.GetResponseStream)
                        Dim ResTxt As String = SrdTxt.ReadToEnd
                        SrdTxt.Close()
                        ' The reply is written to tempfile.osm in the temp folder, replacing any
                        ' earlier copy, and then reloaded as XML.
                        Dim OsmFil As String = Path.GetTempPath & "tempfile.osm"
                        Using SwrTxt As New IO.StreamWriter(OsmFil, False, System.Text.Encoding.UTF8)
                            SwrTxt.Write(ResTxt)
                            SwrTxt.Close()
                        End Using
                        '
                        ' Communication complete, process feedback data
                        EchoString(ActEdt, "DS> Obtaining Data ...", False)
                        GenSystem.DoEvents()
                        Dim XmlDoc As New XmlDocument
                        XmlDoc.XmlResolver = Nothing
                        XmlDoc.Load(OsmFil)
                        ' Normalize merges adjacent text nodes before the queries run.
                        XmlDoc.Normalize()
                        Dim XmlElm As XmlElement = XmlDoc.DocumentElement
                        Dim XmlNap As New XmlNamespaceManager(XmlDoc.NameTable)
                        XmlNap.AddNamespace("osm", XmlDoc.DocumentElement.NamespaceURI)
                        '
                        ' Process Nodes in file
                        Dim NodDic As Dictionary(Of Long, Point3d) = New Dictionary(Of Long, Point3d)
                        ' All nodes are indexed by id first, because ways refer to their nodes
                        ' only by id.
                        Dim NodLst As XmlNodeList = XmlElm.SelectNodes(".//osm:node", XmlNap)
                        For Each NodNod As XmlNode In NodLst
                            ' The attribute strings are converted implicitly to Long and Double.
                            Dim NodId As Long = NodNod.Attributes.GetNamedItem("id").Value
                            Dim Lon As Double = NodNod.Attributes.GetNamedItem("lon").Value
                            Dim Lat As Double = NodNod.Attributes.GetNamedItem("lat").Value
                            Call NodDic.Add(NodId, New Point3d(Lon, Lat, 0))
                        Next
                        '
                        ' Process all ways
                        Dim WayLst As XmlNodeList = XmlElm.SelectNodes(".//osm:way", XmlNap)
                        EchoString(ActEdt, "DS> Obtaining OSM Data, Drawing ...", False)
                        GenSystem.DoEvents()
                        ' The progress meter counts ways and is bumped once per way drawn.
                        ProgressInit(ActEdt, "Generating:", WayLst.Count)
                        For Each WayNod As XmlNode In WayLst
                            '
                            ' Create line points
                            Dim WayPnt As New List(Of Point3d)
                            ' Node references are resolved in the order listed. A reference
                            ' missing from the downloaded nodes makes the dictionary lookup throw,
                            ' which the Catch reports.
                            Dim NodLst2 As XmlNodeList = WayNod.SelectNodes("nd", XmlNap)
                            For Each NodRef As XmlNode In NodLst2
                                Dim NdrId As Long = NodRef.Attributes.GetNamedItem("ref").Value
                                WayPnt.Add(NodDic(NdrId))
                            Next
                            '
                            ' Create attributes
                            Dim WayDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
                            ' Every k/v tag of the way becomes an entry stored as DSMW_XDATA on
                            ' its polyline.
                            Dim TagLst As XmlNodeList = WayNod.SelectNodes("tag", XmlNap)
                            For Each TagNod As XmlNode In TagLst
                                Dim TagKey As String = TagNod.Attributes.GetNamedItem("k").Value
                                Dim TagVal As String = TagNod.Attributes.GetNamedItem("v").Value
                                Call WayDic.Add(TagKey, TagVal)
                            Next
                            '
                            ' Create object
                            Using WayPly As New Polyline(WayPnt.Count)
                                ' The active database's defaults set layer, colour and the other
                                ' common properties.
                                WayPly.SetDatabaseDefaults(CrrDbs)
                                For CrtSeg As Integer = 0 To WayPnt.Count - 1
                                    Dim DegPnt As Point3d = WayPnt(CrtSeg)
                                    ' Each node is mapped from lat/lon into the drawing system,
                                    ' and Z is dropped when the vertex becomes a Point2d.
                                    Dim MapPnt As Point3d = FromLatLon(DegPnt, -1)
                                    WayPly.AddVertexAt(CrtSeg, New Point2d(MapPnt.X, MapPnt.Y), 0, 0, 0)
                                Next
                                '
                                ' Close polyline if endpoints intersect
                                Dim Fpt As Point2d = WayPly.GetPoint2dAt(0)
                                ' A way whose first and last nodes coincide is drawn closed with
                                ' the duplicate last vertex removed. Nodes A, B, C, A become
                                ' vertices A, B, C with Closed set.
                                If Fpt.Equals(WayPly.GetPoint2dAt(WayPly.NumberOfVertices - 1)) Then
                                    WayPly.RemoveVertexAt(WayPly.NumberOfVertices - 1)
                                    WayPly.Closed = True
                                End If
                                '
                                ' Add to drawing
                                WayPly.Plinegen = True
                                ' Plinegen, set just above, keeps linetype patterns continuous
                                ' across vertices. The tags are attached before the polyline is
                                ' appended and registered with the transaction.
                                Call SupExtEntity.SetExtended(WayPly, WayDic, "DSMW_XDATA")
                                MdlSpc.AppendEntity(WayPly)
                                TrXact.AddNewlyCreatedDBObject(WayPly, True)
                            End Using
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                        EchoString(ActEdt, "DS> Obtaining OSM Data, Drawing ... Done.", True)
                        Call GenSystem.DoEvents()
                        EchoString(ActEdt, "DS> Map Copyright © OpenStreetMap Contributors.", True)
                        EchoString(ActEdt, "DS> http://www.openstreetmap.org/copyright", True)
                        '
                        ' Delete temp file if in release mode
                        If System.Diagnostics.Debugger.IsAttached = False Then
                            ' The temp file is kept when a debugger is attached, so the raw reply
                            ' can be inspected.
                            IO.File.Delete(OsmFil)
                        End If
                    Catch ex As Exception
                        ' ex.ToString echoes the full exception text, including the stack trace,
                        ' to the command line.
                        EchoString(ActEdt, ex.ToString, True)
                    End Try
                    '
                    ' Complete transaction
                    TrXact.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
        End If
    End Sub

    ' This command moves the sapce for the OSMmaps
    Public Sub OsmSetView()
        '
        ' Set browser view
        SetCommandHelp(ActEdt, "")
        ' Entries 0 and 2 of CurrWindow are taken as the view's opposite corners and converted to
        ' latitude and longitude.
        Dim VewPnt As List(Of Point3d) = CurrWindow(ActEdt)
        Dim TopLft As Point3d = ToLatLon(VewPnt(0), False)
        Dim BotRgt As Point3d = ToLatLon(VewPnt(2), False)
        '
        ' Compose Url
        Dim UrlAdr As String = "http://www.openstreetmap.org/index.html"
        ' The corner values are written with the default ToString into minlat, minlon, maxlat and
        ' maxlon, and box=yes is appended.
        UrlAdr += "?minlat=" & TopLft.Y.ToString
        UrlAdr += "&minlon=" & TopLft.X.ToString
        UrlAdr += "&maxlat=" & BotRgt.Y.ToString
        UrlAdr += "&maxlon=" & BotRgt.X.ToString
        UrlAdr += "&box=yes"
        '
        ' Open Browser
        Process.Start(UrlAdr)
        ' Focus returns to the CAD window after the browser starts.
        AppActivate(Caption(ActEdt))
    End Sub

    ' This process sets all proj4 strings from specified external references
    Public Sub SetExternalDwgs()
        '
        ' Get option
        Const MbrNam As String = "PrjSetDwg"
        ' SrqTxt is written as the first string of the ProjCode xrecord, ahead of the system code.
        Const SrqTxt As String = "7.0"
        Dim PriOpt As New PromptKeywordOptions(vbCrLf & "DS> Option: ")
        PriOpt.Keywords.Add("Remove")
        PriOpt.Keywords.Add("Set")
        PriOpt.Keywords.Default = RegGetValue("MapWorks", MbrNam, "PriOpt", "Set")
        Dim PriRes As PromptResult = ActEdt.GetKeywords(PriOpt)
        ' Every processed file is saved in the MapSav format, whatever version it was read from.
        Const MapSav As DwgVersion = DwgVersion.AC1024
        ' Only an OK answer continues, and the choice is stored only after that check.
        If PriRes.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("MapWorks", MbrNam, "PriOpt", PriRes.StringResult)
        ' The current working database is remembered so it can be restored after each external
        ' file is edited.
        Dim PrvDbs As Database = HostApplicationServices.WorkingDatabase
        Dim DwgNam As String
        Select Case PriRes.StringResult
            Case "Remove"
                '
                ' Remove MapWorks Proj4 key from all selected drawings
                Using Ofn As New Windows.Forms.OpenFileDialog
                    Ofn.Filter = "CAD Drawing FIles (*.dwg)|*.dwg"
                    Ofn.Title = "Select DWG Files"
                    Ofn.Multiselect = True
                    If Ofn.ShowDialog = Windows.Forms.DialogResult.OK Then
                        '
                        ' Process
                        For Each DwgNam In Ofn.FileNames
                            '
                            ' Initialize
                            Dim StrTim As Date = Now
                            ' Files are processed one at a time; the message is echoed without a
                            ' line end so the result can complete it.
                            EchoString(ActEdt, "DS> Processing File [" & Path.GetFileName(DwgNam) & "] ... ", False)
                            GenSystem.DoEvents()
                            '
                            ' Process drawing
                            Try
                                ' A backup is made before the file is opened and overwritten.
                                BackupFile(DwgNam, False)
                                ' The database is created empty and without a document, so the
                                ' file can be read into it.
                                Using ExtDrw As New Database(False, True)
                                    ' The file is opened without sharing; CloseInput(True) loads
                                    ' it fully, so SaveAs can later write over the same path.
                                    ExtDrw.ReadDwgFile(DwgNam, FileOpenMode.OpenForReadAndWriteNoShare, True, "")
                                    ExtDrw.CloseInput(True)
                                    ' The external database is made the working database while its
                                    ' xrecord is edited, then switched back before saving.
                                    HostApplicationServices.WorkingDatabase = ExtDrw
                                    Using TrXact As Transaction = ExtDrw.TransactionManager.StartTransaction
                                        ' Removes the ProjCode entry under MapWorks, the same
                                        ' entry the Set option writes.
                                        XRecordDelete(ExtDrw, "MapWorks", "ProjCode")
                                        TrXact.Commit()
                                    End Using
                                    HostApplicationServices.WorkingDatabase = PrvDbs
                                    ' SaveAs writes back over the original file name.
                                    ExtDrw.SaveAs(DwgNam, MapSav)
                                End Using
                            Catch Ex As Exception
                                ' Restoring the working database in the handler keeps a failed
                                ' file from leaving the external database current. Continue For
                                ' moves on to the next file without a timing message.
                                HostApplicationServices.WorkingDatabase = PrvDbs
                                EchoString(ActEdt, "DS> Processing File [" & Path.GetFileName(DwgNam) & "] ... Failed: " & Ex.Message, True)
                                Continue For
                            End Try
                            '
                            ' Complete
                            EchoString(ActEdt, "DS> Processing File [" & Path.GetFileName(DwgNam) & "] ... " & DateTime.Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                            GenSystem.DoEvents()
                        Next
                    End If
                End Using
            Case "Set"
                '
                ' Set MapWorks Proj4 key in all selected drawings
                Using Ofn As New Windows.Forms.OpenFileDialog
                    Ofn.Filter = "CAD Drawing FIles (*.dwg)|*.dwg"
                    Ofn.Title = "Select DWG Files"
                    Ofn.Multiselect = True
                    If Ofn.ShowDialog = Windows.Forms.DialogResult.OK Then
                        '
                        ' System data
                        Dim DefSys As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Assign System Code")
                        ' The code has no default; an empty answer passes the prompt but processes
                        ' no files.
                        DefSys.DefaultValue = ""
                        Dim CmdRes As PromptResult = ActEdt.GetString(DefSys)
                        ' Cancelling the code prompt exits before any file is touched.
                        If CmdRes.Status <> PromptStatus.OK Then Exit Sub
                        Dim DwgNew As String = CmdRes.StringResult
                        '
                        ' Open command results if acceptable
                        If DwgNew.Length > 0 Then
                            '
                            ' Process
                            For Each DwgNam In Ofn.FileNames
                                '
                                ' Initialize
                                Dim StrTim As Date = Now
                                EchoString(ActEdt, "DS> Processing File [" & Path.GetFileName(DwgNam) & "] ... ", False)
                                GenSystem.DoEvents()
                                '
                                ' Process drawing
                                Try
                                    BackupFile(DwgNam, False)
                                    Using ExtDrw As New Database(False, True)
                                        ExtDrw.ReadDwgFile(DwgNam, FileOpenMode.OpenForReadAndWriteNoShare, True, "")
                                        ExtDrw.CloseInput(True)
                                        HostApplicationServices.WorkingDatabase = ExtDrw
                                        Using TrXact As Transaction = ExtDrw.TransactionManager.StartTransaction
                                            Using RbfLst As New ResultBuffer
                                                ' The xrecord holds two strings: SrqTxt first, then
                                                ' the new system code.
                                                RbfLst.Add(New TypedValue(1000, SrqTxt))
                                                RbfLst.Add(New TypedValue(1000, DwgNew))
                                                XRecordSet(ExtDrw, "MapWorks", "ProjCode", RbfLst)
                                            End Using
                                            TrXact.Commit()
                                        End Using
                                        HostApplicationServices.WorkingDatabase = PrvDbs
                                        ExtDrw.SaveAs(DwgNam, MapSav)
                                    End Using
                                Catch Ex As Exception
                                    '
                                    ' Report any that fail
                                    HostApplicationServices.WorkingDatabase = PrvDbs
                                    ' Each failure is reported with its file name and exception
                                    ' message, and the remaining files are still processed.
                                    EchoString(ActEdt, "DS> Processing File [" & Path.GetFileName(DwgNam) & "] ... Failed: " & Ex.Message, True)
                                    Continue For
                                End Try
                                '
                                ' Print results
                                EchoString(ActEdt, "DS> Processing File [" & Path.GetFileName(DwgNam) & "] ... " & DateTime.Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                                GenSystem.DoEvents()
                            Next
                        End If
                    End If
                End Using
            Case Else
                Exit Sub
        End Select
        '
        ' End
    End Sub

    ' This command draws all tiles that contain a region
    ' https://wiki.openstreetmap.org/wiki/Slippy_map_tilenames
    ' OpenStreetMap:   https://tiles.wmflabs.org/osm-no-labels/_z_/_x_/_y_.png
    ' OpenStreetMap:   http://a.tile.openstreetmap.org/_z_/_x_/_y_.png
    ' OpenCyre Map:    https://a.tile.thunderforest.com/cycle/_z_/_x_/_y_.png
    ' OpenCyre Street: https://a.tile.thunderforest.com/transport/_z_/_x_/_y_.png
    ' Bing Maps Sattelite: (q are converted pixels https://docs.microsoft.com/en-us/bingmaps/articles/bing-maps-tile-system)
    Public Sub SlippyTiles()
        '
        ' Initialize
        SetCommandHelp(ActEdt, "")
        '
        ' Prompt for 1st corner
        Dim CrnOpt As New PromptPointOptions("" & vbCrLf & "DS> First Corner:")
        Dim CrnRes As PromptPointResult = ActEdt.GetPoint(CrnOpt)
        ' Cancelling either corner prompt ends the command before anything is drawn.
        If CrnRes.Status <> PromptStatus.OK Then Exit Sub
        '
        ' Prompt for other corner
        Dim OthOpt As New PromptCornerOptions("" & vbCrLf & "DS> Other Corner:", CrnRes.Value)
        Dim OthRes As PromptPointResult = ActEdt.GetCorner(OthOpt)
        If OthRes.Status <> PromptStatus.OK Then Exit Sub
        '
        ' Prompt for zoom level
        EchoString(ActEdt, "DS> Important: Maximum zoom varies with server, see reference URL ...", True)
        ' The prompt limits the zoom to 1–22; the last value, with 15 as fallback, becomes the
        ' default and is saved.
        Dim LvlOpt As New PromptIntegerOptions(vbCrLf & "DS> Zoom Level (1-22):")
        LvlOpt.LowerLimit = 1
        LvlOpt.UpperLimit = 22
        LvlOpt.DefaultValue = CType(RegGetValue("MapWorks", "PrjSlpTil", "ZomLvl", 15), Integer)
        Dim LvlRes As PromptIntegerResult = ActEdt.GetInteger(LvlOpt)
        If LvlRes.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("MapWorks", "PrjSlpTil", "ZomLvl", LvlRes.Value)
        '
        ' Create rectangle
        Using TrXact As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            ' Get Model Space
            Dim MdlSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            '
            ' Set limits
            Dim DocExp As New Extents3d
            ' Extents3d orders the two corners, and the extent as a whole is transformed from the
            ' drawing system to "LL84".
            DocExp.AddPoint(CrnRes.Value)
            DocExp.AddPoint(OthRes.Value)
            Dim PrjCod As String = DwgCodeGet()
            Dim LatExp As Extents3d = TransformExtents(PrjCod, "LL84", DocExp)
            ' TileWindow returns the row and column ranges of the tiles that cover the extent at
            ' the chosen zoom.
            Dim TilLst As RowColWind = TileWindow(LatExp, LvlRes.Value)
            Dim StrTim As Date = Now
            EchoString(ActEdt, "DS> Drawing (" & TilLst.TotCnt & ") Tiles ... ", False)
            GenSystem.DoEvents()
            ProgressInit(ActEdt, "Drawing:", TilLst.TotCnt)
            '
            ' Create polylines
            For TilRow As Integer = TilLst.RowMin To TilLst.RowMax
                ' Both loops include their end values, so rows 10–11 and columns 20–22 draw 6
                ' tiles.
                For TilCol As Integer = TilLst.ColMin To TilLst.ColMax
                    ' TileExtents returns the tile's corners in lat/lon. The label reads point 1
                    ' for the top edge, point 0 for the bottom and left edges, and point 3 for the
                    ' right edge.
                    Dim LatPnt As List(Of Point3d) = TileExtents(TilRow, TilCol, LvlRes.Value)
                    Dim GooPnt As List(Of Point3d) = FromLatLon(LatPnt, -1)
                    '
                    ' Create description
                    Dim TxtStr As String
                    ' \P is the MText paragraph break, so each field appears on its own line.
                    TxtStr = "ROW: " & TilRow & "\PCOL: " & TilCol & "\PLEV: " & LvlRes.Value
                    TxtStr &= "\PTOP: " & FmtLatitude(LatPnt(1).Y, 2)
                    TxtStr &= "\PBOT: " & FmtLatitude(LatPnt(0).Y, 2)
                    TxtStr &= "\PLFT: " & FmtLongitude(LatPnt(0).X, 2)
                    TxtStr &= "\PRGT: " & FmtLongitude(LatPnt(3).X, 2)
                    '
                    ' Create polyline
                    Dim CmsPly As New Polyline(4)
                    ' Vertices are added in the order TileExtents returned the corners, and Closed
                    ' joins the last corner back to the first.
                    CmsPly.SetDatabaseDefaults()
                    For Seg As Integer = 0 To GooPnt.Count - 1
                        CmsPly.AddVertexAt(Seg, SupExtPoint3d.To2D(GooPnt(Seg)), 0, 0, 0)
                    Next
                    CmsPly.Closed = True
                    MdlSpc.AppendEntity(CmsPly)
                    TrXact.AddNewlyCreatedDBObject(CmsPly, True)
                    '
                    ' Create description
                    Dim CmsTxt As MText = New MText
                    CmsTxt.SetDatabaseDefaults()
                    CmsTxt.Attachment = AttachmentPoint.MiddleCenter
                    ' The label is centred in the outline's geometric extents with MiddleCenter
                    ' attachment, so it sits in the middle of the tile.
                    CmsTxt.Location = SupExtExtents3d.Center(CmsPly.GeometricExtents)
                    CmsTxt.Contents = TxtStr
                    MdlSpc.AppendEntity(CmsTxt)
                    TrXact.AddNewlyCreatedDBObject(CmsTxt, True)
                    '
                    ' Increment progress
                    ProgressBump(ActEdt)
                Next
            Next
            '
            ' Complete
            EchoString(ActEdt, "DS> Drawing (" & TilLst.TotCnt & ") Tiles ... " & DateTime.Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()
            ProgressStop(ActEdt)
            ' All tile outlines and labels are committed together after the loops finish.
            TrXact.Commit()
        End Using
    End Sub

End Module
