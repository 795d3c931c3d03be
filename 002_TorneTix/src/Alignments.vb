' Treats lightweight polylines that carry "DSMW_CENTAG" extended data as named alignments. The tag
' holds a name, an optional description and a start station, and the station of any point is the
' start station plus the distance along the polyline. CreateFromPoly draws a polyline, tags it
' through SetInfo and reads it back through GetInfo. Name lookups (GetObjectId, GetList,
' GetDictionary) scan the whole drawing for tagged entities, while PointLocation and StationOffset
' convert between station/offset and easting/northing using GetInfo's start station. Apart from
' CreateFromPoly and SelectAlignment, members that call GetObject rely on a transaction the caller
' already has open.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports DotNetSupp

Module Alignments
    ''' <summary>
    ''' Snapshot of one alignment as filled by GetInfo. A default value has ValAli False and Nothing
    ''' strings, which is what every lookup returns when the id is invalid, not a polyline, or not
    ''' tagged.
    ''' </summary>
    Public Structure AlignInfo
        Public AliNam As String
        Public AliSit As String
        Public AliDes As String
        ''' <summary>
        ''' EndSta is BegSta plus the polyline length, so BegSta 1000 with a 250.5-unit polyline
        ''' gives EndSta 1250.5 and TotLen 250.5.
        ''' </summary>
        Public BegSta As Double
        Public EndSta As Double
        Public NumPts As Integer
        Public BegPnt As Point3d
        Public EndPnt As Point3d
        Public ExtBox As Extents3d
        Public TotLen As Double
        Public HorOid As ObjectId
        Public VerOid As ObjectId
        Public XtrOid As ObjectId
        Public ValAli As Boolean
    End Structure

    ''' <summary>
    ''' Adds a new polyline to model space in its own transaction and returns its freshly read info.
    ''' If anything throws before Commit, disposing the transaction aborts it, so no half-tagged
    ''' polyline is left in the drawing.
    ''' </summary>
    Public Function CreateFromPoly(ByVal VtxLst As List(Of Vertex3d), ByVal AliNam As String, ByVal BegSta As Double, Optional ByVal PviLst As List(Of Point2d) = Nothing) As AlignInfo
        CreateFromPoly = Nothing
        Using actTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim acBlkTblRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim AliPol As New Polyline(VtxLst.Count)
            For i As Integer = 0 To VtxLst.Count - 1
                ' Z is dropped from each vertex. The bulge on vertex i shapes the segment from
                ' vertex i to i+1, and start and end widths are zero.
                AliPol.AddVertexAt(i, SupExtPoint3d.To2D(VtxLst(i).Point), VtxLst(i).Bulge, 0.0, 0.0)
            Next
            ' The polyline must be appended and registered with the transaction before SetInfo,
            ' because SetInfo reopens it by ObjectId for write.
            acBlkTblRec.AppendEntity(AliPol)
            actTrans.AddNewlyCreatedDBObject(AliPol, True)
            CreateFromPoly.HorOid = AliPol.ObjectId
            CreateFromPoly.AliNam = AliNam
            CreateFromPoly.AliDes = ""
            CreateFromPoly.BegSta = BegSta
            SetInfo(CreateFromPoly)
            ' Reading back replaces the whole structure and fills the derived fields (EndSta,
            ' NumPts, extents) from the new geometry.
            CreateFromPoly = GetInfo(AliPol.ObjectId)
            CreateFromPoly.ValAli = True
            actTrans.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Maps each tagged name to its entity for any entity type, with lookups that ignore case. When
    ''' names repeat in any casing, only the first entity returned by the selection is kept. The
    ''' sorted dictionary orders the keys alphabetically, ignoring case, before they are copied out.
    ''' </summary>
    Public Function GetDictionary() As System.Collections.Generic.Dictionary(Of System.String, Autodesk.AutoCAD.DatabaseServices.ObjectId)
        Dim SorStr As New SortedDictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Dim TypValCol As New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        TypValCol.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_CENTAG"))
        Dim SelFilItm As New SelectionFilter(TypValCol.ToArray)
        ' SelectAll with an application-name filter selects every entity holding xdata for that
        ' application without prompting. When nothing matches, Value is Nothing and the result
        ' stays empty.
        Dim SelResItm As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(TypValCol.ToArray))
        Dim obid1 As ObjectId
        Dim acEnt1 As Entity
        Dim fltCod As Short() = Nothing
        Dim fltVal As Object() = Nothing
        If SelResItm.Value Is Nothing = False Then
            For Each obid1 In SelResItm.Value.GetObjectIds
                fltCod = Nothing : fltVal = Nothing
                ' Read access through GetObject needs the caller's open transaction.
                acEnt1 = obid1.GetObject(OpenMode.ForRead)
                ' Names go into a case-insensitive SortedDictionary, and the first entity found
                ' with a given name is kept.
                If XdataGet(acEnt1, "DSMW_CENTAG", fltCod, fltVal) = True AndAlso SorStr.ContainsKey(fltVal(2)) = False Then SorStr.Add(fltVal(2), obid1)
            Next
        End If
        GetDictionary = New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        For Each kvp As System.Collections.Generic.KeyValuePair(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId) In SorStr
            GetDictionary.Add(kvp.Key, kvp.Value)
        Next
    End Function

    ''' <summary>
    ''' Returns a default AlignInfo unless the id is valid and refers to a polyline. An untagged
    ''' polyline gets empty name strings and HorOid, but ValAli stays False. Tag layout: index 0 is
    ''' the application name and index 1 a version string; version "1.0" keeps the name at 2 and the
    ''' start station at 3, and "2.0" inserts a description at 3 and moves the start station to 4.
    ''' </summary>
    Public Function GetInfo(ByVal AliOid As ObjectId) As AlignInfo
        GetInfo = Nothing
        If AliOid.IsValid = True Then
            Dim acEnt As Entity = AliOid.GetObject(OpenMode.ForRead)
            If TypeOf acEnt Is Polyline Then
                GetInfo.AliNam = ""
                GetInfo.AliDes = ""
                GetInfo.AliSit = ""
                GetInfo.HorOid = AliOid
                Dim fltCod As Short() = Nothing
                Dim fltVal As Object() = Nothing
                If XdataGet(acEnt, "DSMW_CENTAG", fltCod, fltVal) = True Then
                    Dim acPol As Polyline = acEnt
                    ' For any other version string the name stays empty and BegSta stays 0, but
                    ' the geometry below is still filled and ValAli still becomes True.
                    If fltVal(1) = "1.0" Then
                        GetInfo.AliNam = fltVal(2)
                        GetInfo.AliDes = ""
                        GetInfo.BegSta = ToDouble(fltVal(3).ToString)
                    ElseIf fltVal(1) = "2.0" Then
                        GetInfo.AliNam = fltVal(2)
                        GetInfo.AliDes = fltVal(3)
                        GetInfo.BegSta = ToDouble(fltVal(4).ToString)
                    End If
                    ' Example: BegSta 500 and a polyline length of 120 give EndSta 620, and TotLen
                    ' below works back to 120.
                    GetInfo.EndSta = GetInfo.BegSta + acPol.Length
                    GetInfo.NumPts = acPol.NumberOfVertices
                    GetInfo.BegPnt = acPol.StartPoint
                    GetInfo.EndPnt = acPol.EndPoint
                    GetInfo.ExtBox = acPol.GeometricExtents
                    GetInfo.HorOid = acPol.ObjectId
                    GetInfo.TotLen = GetInfo.EndSta - GetInfo.BegSta
                    GetInfo.ValAli = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' GetObjectId returns ObjectId.Null for an unknown name, and Null fails the IsValid test in
    ''' GetInfo, so the result is a default with ValAli False.
    ''' </summary>
    Public Function GetInfo(ByVal AliNam As String) As AlignInfo
        GetInfo = Nothing
        Dim AliOid As ObjectId = GetObjectId(AliNam)
        GetInfo = GetInfo(AliOid)
    End Function

    ''' <summary>
    ''' Unlike GetDictionary, keeps every tagged entity's name, including duplicates. It covers any
    ''' entity type and sorts with the default culture-sensitive comparison.
    ''' </summary>
    Public Function GetList() As List(Of String)
        GetList = New List(Of String)
        '
        Dim TypValCol As New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        TypValCol.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_CENTAG"))
        Dim SelFilItm As New SelectionFilter(TypValCol.ToArray)
        Dim SelResItm As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(TypValCol.ToArray))
        Dim obid1 As ObjectId
        Dim acEnt1 As Entity
        Dim fltCod As Short() = Nothing
        Dim fltVal As Object() = Nothing
        If SelResItm.Value Is Nothing = False Then
            For Each obid1 In SelResItm.Value.GetObjectIds
                fltCod = Nothing : fltVal = Nothing
                acEnt1 = obid1.GetObject(OpenMode.ForRead)
                If XdataGet(acEnt1, "DSMW_CENTAG", fltCod, fltVal) = True Then GetList.Add(fltVal(2))
            Next
        End If
        GetList.Sort()
    End Function

    ''' <summary>
    ''' Returns Null when GenStrings.IsValid rejects the name or no match is found. Otherwise
    ''' returns the first tagged lightweight polyline, in selection order, whose stored name matches
    ''' without regard to case.
    ''' </summary>
    Public Function GetObjectId(ByVal AliNam As String) As ObjectId
        GetObjectId = ObjectId.Null
        If GenStrings.IsValid(AliNam) = True Then
            Dim TypValCol As New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
            TypValCol.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
            TypValCol.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_CENTAG"))
            Dim SelFilItm As New SelectionFilter(TypValCol.ToArray)
            Dim SelResItm As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(TypValCol.ToArray))
            Dim ObjOid As ObjectId
            Dim AliInf As AlignInfo
            If SelResItm.Value Is Nothing = False Then
                For Each ObjOid In SelResItm.Value.GetObjectIds
                    AliInf = GetInfo(ObjOid)
                    ' Both sides are upper-cased, so "Main" and "MAIN" match. A tagged polyline
                    ' with an unknown version has an empty name and only matches an empty search
                    ' string, which the IsValid check above filters out first.
                    If AliInf.AliNam.ToUpper = AliNam.ToUpper Then
                        GetObjectId = ObjOid
                        Exit For
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns a copy that is not in the database, so the caller owns it. The copy must be disposed
    ''' or appended by the caller.
    ''' </summary>
    Public Function GetPolyLine(ByVal AliOid As ObjectId) As Polyline
        GetPolyLine = Nothing
        If AliOid.IsValid = True Then
            GetPolyLine = CType(AliOid.GetObject(OpenMode.ForRead), Polyline).Clone()
            ' Assigning a buffer holding only the application name clears that application's data
            ' from the copy, so the copy no longer counts as a tagged alignment.
            GetPolyLine.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_CENTAG"))
            If GetPolyLine.Elevation.Equals(0.0) = False Then GetPolyLine.Elevation = 0.0
        End If
    End Function

    ''' <summary>
    ''' Converts a station and offset into northing and easting. The station is made relative to the
    ''' alignment start, so StaVal 1050 with BegSta 1000 finds the point 50 units along the
    ''' polyline.
    ''' </summary>
    Public Function PointLocation(ByVal AliOid As ObjectId, ByVal StaVal As Double, ByVal OfsVal As Double, ByRef RetNor As Double, ByRef RetEas As Double) As Boolean
        PointLocation = False
        Dim AliInf As AlignInfo = GetInfo(AliOid)
        Dim RelSta As Double = StaVal - AliInf.BegSta
        Dim AliCrv As Curve = AliOid.GetObject(OpenMode.ForRead)
        Dim AliPnt As Point3d = PointAtDist(AliCrv, RelSta, True)
        '
        Dim RetPnt As Point3d
        '
        If RelSta = 0.0 Then
            Dim TstPnt As Point3d = PointAtDist(AliCrv, RelSta + 0.05, True)
            RetPnt = PntPolar(AliPnt, Azimuth(AliPnt, TstPnt) + 90.0, OfsVal)
        Else
            Dim TstPnt As Point3d = PointAtDist(AliCrv, RelSta - 0.05, True)
            ' The backward azimuth plus 270 equals the forward azimuth plus 90 (mod 360), so both
            ' branches offset to the same side of the alignment.
            RetPnt = PntPolar(AliPnt, Azimuth(AliPnt, TstPnt) + 270.0, OfsVal)
        End If
        ' Point Y is returned as northing and X as easting.
        RetNor = RetPnt.Y
        RetEas = RetPnt.X
        PointLocation = True
    End Function

    ''' <summary>
    ''' Finds polylines of either kind carrying "DSMW_CENREL" data whose hard pointer refers to the
    ''' given alignment. It returns them keyed by the name stored in their ASCII string entry, with
    ''' lookups that ignore case.
    ''' </summary>
    Public Function RelatedFigures(ByVal AliOid As ObjectId) As System.Collections.Generic.Dictionary(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId)
        RelatedFigures = New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        '
        Dim TypValCol As New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        TypValCol.Add(New TypedValue(DxfCode.Start, "POLYLINE,LWPOLYLINE"))
        TypValCol.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_CENREL"))
        Dim SelFilItm As New SelectionFilter(TypValCol.ToArray)
        Dim SelResItm As PromptSelectionResult = ActEdt.SelectAll(SelFilItm)
        ' A cancelled or empty selection leaves the dictionary empty.
        If SelResItm.Status = PromptStatus.OK Then
            Dim RelNam As String
            Dim RelOid As ObjectId
            Dim obid1 As ObjectId
            Dim acent1 As Entity
            Dim acXda0 As ResultBuffer
            Dim acXdt1 As TypedValue
            Dim xdaOid As ObjectId
            For Each obid1 In SelResItm.Value.GetObjectIds
                RelNam = ""
                RelOid = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
                acent1 = obid1.GetObject(OpenMode.ForRead)
                acXda0 = acent1.GetXDataForApplication("DSMW_CENREL")
                For Each acXdt1 In acXda0
                    ' If a figure stores several string entries, the last one read becomes its
                    ' name.
                    If acXdt1.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        RelNam = acXdt1.Value
                    ElseIf acXdt1.TypeCode = DxfCode.ExtendedDataHardPointer Then
                        xdaOid = SupExtObjectId.ObjMix2Oid(acXdt1.Value)
                        ' RelOid is only set when the stored pointer matches AliOid, so figures
                        ' tied to other alignments stay Null and are skipped below.
                        If xdaOid.Equals(AliOid) = True Then RelOid = obid1
                    End If
                Next
                ' Only figures with a non-empty name that point at this alignment are kept. Of
                ' such figures whose names differ only in case, the first found is kept.
                If GenStrings.IsValid(RelNam) = True Then
                    If RelOid.IsValid = True AndAlso RelatedFigures.ContainsKey(RelNam) = False Then RelatedFigures.Add(RelNam, RelOid)
                End If
                acent1.Dispose()
            Next
        End If
    End Function

    ''' <summary>
    ''' Prompts for a single polyline and returns its info, echoing the name and station range to
    ''' two decimals. An untagged polyline returns ValAli False and echoes an empty name with "(0.00
    ''' &gt; 0.00)".
    ''' </summary>
    Public Function SelectAlignment() As AlignInfo
        SelectAlignment = Nothing
        Dim Sel As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        ' The reject message has to be set before AddAllowedClass, which the prompt options
        ' require.
        Sel.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' True restricts picking to the exact Polyline class.
        Sel.AddAllowedClass(GetType(Polyline), True)
        Dim Res As PromptEntityResult = ActEdt.GetEntity(Sel)
        If Res.Status = PromptStatus.OK Then
            Dim AliOid As ObjectId = Res.ObjectId
            ' The transaction is only read from, so letting it end without Commit leaves the
            ' drawing unchanged.
            Using actTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
                SelectAlignment = GetInfo(AliOid)
                EchoString(ActEdt, "DS> Alignment: " & SelectAlignment.AliNam & " (" & SelectAlignment.BegSta.ToString("0.00") & " > " & SelectAlignment.EndSta.ToString("0.00") & ")")
            End Using
        End If
    End Function

    ''' <summary>
    ''' Lets the user window-select tagged lightweight polylines. A cancelled prompt leaves Value as
    ''' Nothing, so an empty list is returned.
    ''' </summary>
    Public Function SelectAlignments() As List(Of ObjectId)
        SelectAlignments = New List(Of ObjectId)
        Dim TypValCol As New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        TypValCol.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        TypValCol.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_CENTAG"))
        Dim SelFilItm As New SelectionFilter(TypValCol.ToArray)
        Dim SelResItm As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(TypValCol.ToArray))
        If SelResItm.Value Is Nothing = False Then
            SelectAlignments.AddRange(SelResItm.Value.GetObjectIds)
        End If
    End Function

    ''' <summary>
    ''' Always writes the version "2.0" layout that GetInfo reads: name at 2, description at 3,
    ''' start station at 4. It replaces any earlier tag data for the application.
    ''' </summary>
    Public Sub SetInfo(ByVal AliInf As AlignInfo)
        Dim fltCod(4) As Short
        Dim fltVal(4) As String
        fltCod(0) = 1001 : fltVal(0) = "DSMW_CENTAG"
        fltCod(1) = 1000 : fltVal(1) = "2.0"
        fltCod(2) = 1000 : fltVal(2) = AliInf.AliNam
        fltCod(3) = 1000 : fltVal(3) = AliInf.AliDes
        fltCod(4) = 1000 : fltVal(4) = AliInf.BegSta.ToString
        ' HorOid must refer to a polyline that can be opened for write in the caller's
        ' transaction.
        Dim AliPol As Polyline = AliInf.HorOid.GetObject(OpenMode.ForWrite)
        XdataSet(AliPol, fltCod, fltVal)
    End Sub

    ''' <summary>
    ''' Every alignment gets the same map-wide format; the id is not consulted.
    ''' </summary>
    Public Function StationFormat(ByVal AliOid As ObjectId) As String
        StationFormat = MapDefault.AliStaFmt
    End Function

    ''' <summary>
    ''' Inverse of PointLocation: projects an easting/northing onto the polyline and adds the start
    ''' station. Example: 30 units along an alignment whose BegSta is 1000 gives RetSta 1030.
    ''' </summary>
    Public Function StationOffset(ByVal AliOid As ObjectId, ByVal ChkNor As Double, ByVal ChkEas As Double, ByRef RetSta As Double, ByRef RetOfs As Double) As Boolean
        StationOffset = False
        RetSta = 0.0 : RetOfs = 0.0
        ' On failure the result is False with station 0 and offset NaN, so a failed projection
        ' cannot be mistaken for a point lying on the line.
        RetSta = 0.0 : RetOfs = Double.NaN
        ' Easting is X and northing is Y, matching what PointLocation returns.
        Dim ChkPnt As New Point3d(ChkEas, ChkNor, 0.0)
        Dim AliCrv As Curve = AliOid.GetObject(OpenMode.ForRead)
        Dim acSta As Double
        Dim acOfs As Double
        If PointDistOffset(AliCrv, ChkPnt, acSta, acOfs) = True Then
            Dim AliInf As AlignInfo = GetInfo(AliOid)
            RetSta = acSta + AliInf.BegSta
            RetOfs = acOfs
            StationOffset = True
        End If
    End Function

    ''' <summary>
    ''' Writes one alignment as a LandXML file. Each segment becomes a Line or Curve element, and a
    ''' Profile of PVIs is added when the PVI list lines up with the vertices. Coordinates are
    ''' written northing first with eight decimals, and all numbers use the invariant culture so the
    ''' file does not depend on the machine's regional settings.
    ''' </summary>
    Private Sub AlignmentWriteXml(ByVal XmlFil As String, VtxLst As List(Of Vertex3d), ByVal AliNam As String, ByVal BegSta As Double, Optional ByVal PviLst As List(Of Point2d) = Nothing)
        Using actTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
            ' False overwrites any existing file. The text is UTF-8, as the declaration implies.
            Using acFilWrt As New StreamWriter(XmlFil, False, New UTF8Encoding(False))
                '
                ' ############################################################################################################################
                ' ############################################################################################################################
                '
                AliNam = System.Security.SecurityElement.Escape(AliNam)
                acFilWrt.WriteLine("<?xml version=" & InQuotes("1.0") & "?>")
                ' Header attributes are literal text and do not change with the inputs.
                acFilWrt.WriteLine("<LandXML xmlns=" & InQuotes("http://www.landxml.org/schema/LandXML-1.2") & " xmlns:xsi=" & InQuotes("http://www.w3.org/2001/XMLSchema-instance") & " xsi:schemaLocation=" & InQuotes("http://www.landxml.org/schema/LandXML-1.0/LandXML-1.0.Xsd") & " version=" & InQuotes("1.0") & " date=" & InQuotes("2005-03-01") & " time=" & InQuotes("15:12:52") & " readOnly=" & InQuotes("false") & " language=" & InQuotes("English") & ">")
                '
                acFilWrt.WriteLine(StrDup(2, " ") & "<Alignments>")
                ' The name is escaped above, so apostrophes cannot end the single-quoted attribute
                ' early.
                acFilWrt.WriteLine(StrDup(4, " ") & "<Alignment name='" & AliNam & "' staStart='" & BegSta.ToString(CultureInfo.InvariantCulture) & "' length='" & Vertex3dList.Length(VtxLst).ToString(CultureInfo.InvariantCulture) & "'>")
                acFilWrt.WriteLine(StrDup(6, " ") & "<CoordGeom>")
                ' Each pass writes the segment from vertex i to i+1, so four vertices yield three
                ' elements. The last vertex's bulge is never read.
                For i% = 0 To VtxLst.Count - 2
                    Dim StaPnt As Point3d = VtxLst(i + 0).Point
                    Dim EndPnt As Point3d = VtxLst(i + 1).Point
                    Dim Bulge As Double = VtxLst(i).Bulge
                    ' A zero bulge marks a straight segment, and any other value marks an arc.
                    If Bulge.Equals(0.0) = True Then
                        acFilWrt.WriteLine(StrDup(8, " ") & "<Line>")
                        acFilWrt.WriteLine(StrDup(10, " ") & "<Start>" & StaPnt.Y.ToString("F8", CultureInfo.InvariantCulture) & " " & StaPnt.X.ToString("F8", CultureInfo.InvariantCulture) & "</Start>")
                        acFilWrt.WriteLine(StrDup(10, " ") & "<End>" & EndPnt.Y.ToString("F8", CultureInfo.InvariantCulture) & " " & EndPnt.X.ToString("F8", CultureInfo.InvariantCulture) & "</End>")
                        acFilWrt.WriteLine(StrDup(8, " ") & "</Line>")
                    Else
                        ' The arc is rebuilt from its flattened end points and the bulge, with the
                        ' turning direction taken from the bulge's sign. Its radius, centre and
                        ' cw/ccw flag feed the Curve element.
                        Using ArcObj As CircularArc3d = CircularArcBy.ChordBulge(To3D(SupExtPoint3d.To2D(StaPnt)), To3D(SupExtPoint3d.To2D(EndPnt)), Bulge, ArcDirFromBulge(Bulge))
                            ' -left-
                            '        <Curve  rot="ccw" radius="1028.57742" crvType="arc">
                            '            <Start>2899387.1456  596674.1724</Start>
                            '            <Center>2898401.6311  596399.1593</Center>
                            '            <End>2899371.6871  596704.0784</End>
                            '        </Curve>
                            ' -right-
                            '        <Curve  rot="cw" radius="760.9064" crvType="arc">
                            '            <Start>2897251.6673  594353.5802</Start>
                            '            <Center>2897025.9469  593623.2795</Center>
                            '            <End>2897243.8049  594375.8361</End>
                            '        </Curve>
                            acFilWrt.WriteLine(StrDup(8, " ") & "<Curve" & " rot='" & IIf(ExtCircularArc.Clockwise(ArcObj) = True, "cw", "ccw") & "' radius='" & ArcObj.Radius.ToString(CultureInfo.InvariantCulture) & "' crvType='arc'>")
                            acFilWrt.WriteLine(StrDup(10, " ") & "<Start>" & StaPnt.Y.ToString("F8", CultureInfo.InvariantCulture) & " " & StaPnt.X.ToString("F8", CultureInfo.InvariantCulture) & "</Start>")
                            acFilWrt.WriteLine(StrDup(10, " ") & "<Center>" & ArcObj.Center.Y.ToString("F8", CultureInfo.InvariantCulture) & " " & ArcObj.Center.X.ToString("F8", CultureInfo.InvariantCulture) & "</Center>")
                            acFilWrt.WriteLine(StrDup(10, " ") & "<End>" & EndPnt.Y.ToString("F8", CultureInfo.InvariantCulture) & " " & EndPnt.X.ToString("F8", CultureInfo.InvariantCulture) & "</End>")
                            acFilWrt.WriteLine(StrDup(8, " ") & "</Curve>")

                        End Using
                    End If
                Next
                acFilWrt.WriteLine(StrDup(6, " ") & "</CoordGeom>")
                '
                ' ############################################################################################################################
                ' ############################################################################################################################
                '
                If PviLst Is Nothing = False Then
                    ' The profile is written only when there is exactly one PVI per vertex.
                    ' Otherwise it is left out without notice.
                    If PviLst.Count = VtxLst.Count Then
                        acFilWrt.WriteLine(StrDup(4, " ") & "<Profile name='" & AliNam & "'>")
                        acFilWrt.WriteLine(StrDup(6, " ") & "<ProfAlign name='PVI List - " & AliNam & "'>")
                        For Each Pnt2d As Point2d In PviLst
                            ' PVIs are written X then Y at full default precision, unlike the
                            ' fixed eight decimals used for the plan coordinates.
                            acFilWrt.WriteLine(StrDup(8, " ") & "<PVI>" & Pnt2d.X.ToString(CultureInfo.InvariantCulture) & " " & Pnt2d.Y.ToString(CultureInfo.InvariantCulture) & "</PVI>")
                        Next
                        acFilWrt.WriteLine(StrDup(6, " ") & "</ProfAlign>")
                        acFilWrt.WriteLine(StrDup(4, " ") & "</Profile>")
                    End If
                End If
                '
                ' ############################################################################################################################
                ' ############################################################################################################################
                '
                acFilWrt.WriteLine(StrDup(4, " ") & "</Alignment>")
                acFilWrt.WriteLine(StrDup(2, " ") & "</Alignments>")
                '
                ' ############################################################################################################################
                ' ############################################################################################################################
                '
                acFilWrt.WriteLine("</LandXML>")
                '
                ' ############################################################################################################################
                ' ############################################################################################################################
                '
                acFilWrt.Close()
            End Using
            ' The transaction is never used to change the drawing, so committing it leaves the
            ' database as it was.
            actTrans.Commit()
        End Using
    End Sub
End Module
