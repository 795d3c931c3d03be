' Tracks cross-section sample lines and section entities in an AutoCAD drawing by tagging them
' with XData under the application names DSMW_SECSMP and DSMW_SECSRC. It reads them back by
' selecting every entity that carries one of those tags. SetSampleInfo and SetSectionInfo write
' the tag as application name, version text, alignment handle and series name. GetSampleIds,
' GetSeriesNames and GetSeriesStations read the same positions (2 for the handle, 3 for the
' series), so writers and readers must keep that layout in step. Section views are block
' references whose Line geometry gives their offset and elevation range, and ChooseSeriesName lets
' the user pick one series at the command line.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Module ComSections
    Public Function GetSampleName(ByVal SmpOid As ObjectId) As String
        Return ""
    End Function

    ' Structures
    Public Structure SampleInfo
        Dim AliOid As ObjectId 'alignment objectid
        Dim NamStr As String 'sample name
        Dim DesStr As String 'sample description
        Dim SerNam As String 'Series Name
        Dim StaVal As Double 'station value
        Dim BegOfs As Double 'begin sample offset
        Dim EndOfs As Double 'end sample offset
        Dim BegPnt As Point3d 'begin offset point
        Dim CenPnt As Point3d 'alignment point
        Dim EndPnt As Point3d 'end offset point
    End Structure

    ''' <summary>
    ''' Same fields as SampleInfo plus an elevation range; SetSectionInfo writes only AliOid and
    ''' SerNam, with version text 2.0 instead of 1.0.
    ''' </summary>
    Public Structure SectionInfo
        Dim AliOid As ObjectId 'alignment objectid
        Dim NamStr As String 'sample name
        Dim DesStr As String 'sample description
        Dim SerNam As String 'Series Name
        Dim StaVal As Double 'station value
        Dim BegOfs As Double 'begin sample offset
        Dim EndOfs As Double 'end sample offset
        Dim BegPnt As Point3d 'begin offset point
        Dim CenPnt As Point3d 'alignment point
        Dim EndPnt As Point3d 'end offset point
        Dim MinElv As Double
        Dim MaxElv As Double
    End Structure

    ''' <summary>
    ''' Filled by ViewGetParameters: ElvMin/ElvMax and OfsLft/OfsRgt are the Y and X bounds of the
    ''' Lines inside the block definition, and GeoMin/GeoMax are the reference's extents in the
    ''' drawing. ValRes marks a filled record, and ViewGetSelection keeps only records where it is
    ''' set.
    ''' </summary>
    Public Structure SectViewData
        Dim NamStr As String
        Dim DesStr As String
        Dim OidVal As ObjectId
        Dim ElvMin As Double
        Dim ElvMax As Double
        Dim GeoMin As Point3d
        Dim GeoMax As Point3d
        Dim OfsLft As Double
        Dim OfsRgt As Double
        Dim ValRes As Boolean
    End Structure

    ''' <summary>
    ''' Returns station-to-sample pairs for one alignment and one series, added in ascending station
    ''' order, or descending when SrtRev is True; with no tagged entities the result is empty.
    ''' </summary>
    Public Function GetSampleIds(ByVal AliOid As ObjectId, ByVal SerNam As String _
                                 , Optional ByVal SrtRev As Boolean = False) _
                                 As Dictionary(Of Double, ObjectId)
        'local variable(s)
        Dim RtnDat As Dictionary(Of Double, ObjectId), SmpDat As SortedDictionary(Of Double, ObjectId)
        SmpDat = New SortedDictionary(Of Double, ObjectId)
        Dim FltPrp As List(Of TypedValue), TypVal As TypedValue
        Dim SelFlt As SelectionFilter, SelRes As PromptSelectionResult
        FltPrp = New List(Of TypedValue)
        TypVal = New TypedValue(1001, "DSMW_SECSMP") : FltPrp.Add(TypVal)
        SelFlt = New SelectionFilter(FltPrp.ToArray)
        ' SelectAll with a 1001 filter picks every entity carrying XData for that application,
        ' whatever alignment or series it names; matching against AliOid and SerNam is done in the
        ' loop below.
        SelRes = ActEdt.SelectAll(New SelectionFilter(FltPrp.ToArray))
        If SelRes.Value IsNot Nothing Then
            Dim AliInf As AlignInfo = GetInfo(AliOid)
            Dim AliPol As Polyline = AliInf.HorOid.GetObject(OpenMode.ForRead)
            Dim FltCrv As Curve = SupExtCurve.Flattened(AliPol)
            For Each CurOid As ObjectId In SelRes.Value.GetObjectIds
                'check if sample belongs to alignment
                Dim CurPol As Polyline = CurOid.GetObject(OpenMode.ForRead)
                ' XData positions are 0 application name, 1 version, 2 alignment handle and 3
                ' series name, as written by SetSampleInfo. Each selected entity is cast to
                ' Polyline, so only polylines may carry this tag.
                Dim XtdInf As Array = CurPol.GetXDataForApplication("DSMW_SECSMP").AsArray
                TypVal = XtdInf(2)
                ' The stored handle must resolve to the alignment's horizontal polyline HorOid,
                ' not to AliOid itself, for the sample to count; the series test below ignores
                ' letter case.
                If AliInf.HorOid = ObjMix2Oid(TypVal.Value) Then
                    'check if sample belongs to selected Series
                    If SerNam.ToUpper = CType(XtdInf(3), TypedValue).Value.ToString.ToUpper Then
                        ' Vertex 1 is the sample's point on the alignment. Its distance along the
                        ' alignment polyline plus the alignment's start station gives the key, so
                        ' BegSta 1000 and a distance of 25.5 give station 1025.5.
                        Dim PntOst As Double = AliPol.GetDistAtPoint(CurPol.GetPoint3dAt(1))
                        ' Two samples of one series at the same station give a duplicate key; only
                        ' the first one found is kept.
                        If Not SmpDat.ContainsKey(AliInf.BegSta + PntOst) Then
                            SmpDat.Add(AliInf.BegSta + PntOst, CurOid)
                        End If
                    End If
                End If
            Next
        End If
        'check if sorting is required
        RtnDat = New Dictionary(Of Double, ObjectId)
        ' SmpDat is already sorted ascending by station. The reverse branch copies keys and ids
        ' into parallel lists and reverses both so each pair stays matched; for example, stations
        ' 100, 200 and 300 are added as 300, 200, 100.
        If Not SrtRev Then
            For Each SmpItm As KeyValuePair(Of Double, ObjectId) In SmpDat
                RtnDat.Add(SmpItm.Key, SmpItm.Value)
            Next
        Else
            Dim SmpKey As List(Of Double) = New List(Of Double)
            Dim SmpVal As List(Of ObjectId) = New List(Of ObjectId)
            For Each SmpItm As KeyValuePair(Of Double, ObjectId) In SmpDat
                SmpKey.Add(SmpItm.Key)
                SmpVal.Add(SmpItm.Value)
            Next
            SmpKey.Reverse()
            SmpVal.Reverse()
            For CurOst As Integer = 0 To SmpKey.Count - 1
                RtnDat.Add(SmpKey(CurOst), SmpVal(CurOst))
            Next
        End If
        'return data
        Return RtnDat
    End Function

    ''' <summary>
    ''' Returns every vertex of the sample polyline through SupExtCurve.Points; index 1 is the
    ''' vertex GetSampleIds measures the station from, and indexes 0 and 2 are the ones
    ''' SetSamplePoints moves.
    ''' </summary>
    Public Function GetSamplePoints(ByVal SmpOid As ObjectId, Optional ByVal FltPts As Boolean = False) _
                                    As List(Of Point3d)
        'local variable(s)
        Dim RtnLst As List(Of Point3d)
        RtnLst = New List(Of Point3d)
        Dim SmpPol As Polyline = SmpOid.GetObject(OpenMode.ForRead)
        RtnLst.AddRange(SupExtCurve.Points(SmpPol))
        'return value
        Return RtnLst
    End Function

    ''' <summary>
    ''' Replaces the entity's DSMW_SECSMP XData with version 1.0, the alignment handle and the
    ''' series name. The entity must be open for write, and the application name must be registered
    ''' in the drawing.
    ''' </summary>
    Public Sub SetSampleInfo(ByVal PrcEnt As Entity, ByVal SmpInf As SampleInfo)
        Using BufObj As ResultBuffer = New ResultBuffer
            Dim TypVal As TypedValue
            TypVal = New TypedValue(1001, "DSMW_SECSMP") : BufObj.Add(TypVal)
            TypVal = New TypedValue(1000, "1.0") : BufObj.Add(TypVal)
            TypVal = New TypedValue(1005, SmpInf.AliOid.Handle) : BufObj.Add(TypVal)
            TypVal = New TypedValue(1000, SmpInf.SerNam) : BufObj.Add(TypVal)
            PrcEnt.XData = BufObj
        End Using
    End Sub

    Public Sub SetSampleName(ByVal SmpOid As ObjectId, ByVal NewNam As String)
    End Sub

    ''' <summary>
    ''' Moves only the two offset ends, indexes 0 and 2, and leaves vertex 1, so the sample's
    ''' station in GetSampleIds does not change. PntLst needs at least three items, and item 1 is
    ''' ignored.
    ''' </summary>
    Public Sub SetSamplePoints(ByVal SmpOid As ObjectId, ByVal PntLst As List(Of Point3d))
        Dim SmpPol As Polyline = SmpOid.GetObject(OpenMode.ForWrite)
        SmpPol.SetPointAt(0, SupExtPoint3d.To2D(PntLst(0)))
        SmpPol.SetPointAt(2, SupExtPoint3d.To2D(PntLst(2)))
    End Sub

    'section
    Public Function GetAllSectionIds(ByVal AliOid As ObjectId) As List(Of ObjectId)
        'local variable(s)
        Dim RtnLst As List(Of ObjectId)
        ' Collects every entity tagged DSMW_SECSRC in the drawing, whatever alignment or series
        ' its XData names.
        RtnLst = New List(Of ObjectId)
        Dim FltPrp As List(Of TypedValue), TypVal As TypedValue
        FltPrp = New List(Of TypedValue)
        TypVal = New TypedValue(1001, "DSMW_SECSRC") : FltPrp.Add(TypVal)
        Dim SelFlt As SelectionFilter = New SelectionFilter(FltPrp.ToArray)
        Dim SelRes As PromptSelectionResult = _
            ActEdt.SelectAll(New SelectionFilter(FltPrp.ToArray))
        If SelRes.Value IsNot Nothing Then
            RtnLst.AddRange(SelRes.Value.GetObjectIds)
        End If
        'return data
        Return RtnLst
    End Function

    ''' <summary>
    ''' Uses the same layout as SetSampleInfo, under DSMW_SECSRC with version 2.0, so
    ''' GetSeriesStations can read the handle at position 2 and the series at position 3.
    ''' </summary>
    Public Sub SetSectionInfo(ByVal PrcEnt As Entity, ByVal SctInf As SectionInfo)
        '# local variables
        Dim TypVal As TypedValue
        '# update extension record
        Using BufObj As ResultBuffer = New ResultBuffer
            TypVal = New TypedValue(1001, "DSMW_SECSRC") : BufObj.Add(TypVal) 'application
            TypVal = New TypedValue(1000, "2.0") : BufObj.Add(TypVal) 'version
            TypVal = New TypedValue(1005, SctInf.AliOid.Handle) : BufObj.Add(TypVal) 'alignment
            TypVal = New TypedValue(1000, SctInf.SerNam) : BufObj.Add(TypVal) 'series name
            PrcEnt.XData = BufObj
        End Using
    End Sub

    ''' <summary>
    ''' Gathers series names from every DSMW_SECSMP sample in the drawing, read from XData position
    ''' 3, collects them through GenStrings.CheckAdd and returns them sorted. ChooseSeriesName
    ''' builds its numbered menu from this list.
    ''' </summary>
    Public Function GetSeriesNames(ByVal AliOid As ObjectId) As List(Of String)
        'local variable(s)
        Dim RtnLst As List(Of String)
        RtnLst = New List(Of String)
        Dim FltPrp As List(Of TypedValue), TypVal As TypedValue
        FltPrp = New List(Of TypedValue)
        TypVal = New TypedValue(1001, "DSMW_SECSMP") : FltPrp.Add(TypVal)
        Dim SelFlt As SelectionFilter = New SelectionFilter(FltPrp.ToArray)
        Dim SelRes As PromptSelectionResult = _
            ActEdt.SelectAll(New SelectionFilter(FltPrp.ToArray))
        If SelRes.Value IsNot Nothing Then
            For Each CurOid As ObjectId In SelRes.Value.GetObjectIds
                Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)
                Dim XtdInf As Array = CurEnt.GetXDataForApplication("DSMW_SECSMP").AsArray
                If XtdInf.Length > 0 Then
                    GenStrings.CheckAdd(RtnLst, CStr(CType(XtdInf(3), TypedValue).Value))
                End If
            Next
        End If
        RtnLst.Sort()
        'return data
        Return RtnLst
    End Function

    ''' <summary>
    ''' Gathers the stations of DSMW_SECSRC sections whose position-2 value and series name both
    ''' match. CenNam is compared with the stored alignment handle as text, ignoring case, and the
    ''' result is sorted ascending.
    ''' </summary>
    Public Function GetSeriesStations(ByVal CenNam As String, ByVal SerNam As String) As List(Of Double)
        'local variable(s)
        Dim RtnLst As List(Of Double)
        RtnLst = New List(Of Double)
        Dim FltPrp As List(Of TypedValue), TypVal As TypedValue
        FltPrp = New List(Of TypedValue)
        TypVal = New TypedValue(1001, "DSMW_SECSRC") : FltPrp.Add(TypVal)
        Dim SelFlt As SelectionFilter = New SelectionFilter(FltPrp.ToArray)
        Dim SelRes As PromptSelectionResult = _
            ActEdt.SelectAll(New SelectionFilter(FltPrp.ToArray))
        If SelRes.Value IsNot Nothing Then
            For Each CurOid As ObjectId In SelRes.Value.GetObjectIds
                Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)
                Dim XtdInf As Array = CurEnt.GetXDataForApplication("DSMW_SECSRC").AsArray
                If XtdInf.Length > 0 Then
                    'check if sample belongs to alignment
                    TypVal = XtdInf(2)
                    If CenNam.ToUpper = TypVal.Value.ToString.ToUpper Then
                        'check if sample belongs to selected Series
                        If SerNam.ToUpper = CType(XtdInf(3), TypedValue).Value.ToString.ToUpper Then
                            ' The station is the one stored as text at index 4, where one is
                            ' stored ("1+025.50" gives 1025.5); SetSectionInfo stores none, so it
                            ' is then measured where the section crosses the alignment.
                            Dim SngSta As Double = GetSectionInfo(CurEnt, True).StaVal
                            GenDouble.CheckAdd(RtnLst, SngSta)
                        End If
                    End If
                End If
            Next
        End If
        RtnLst.Sort()
        'return data
        Return RtnLst
    End Function

    Public Sub ViewSetAutoStatus(ByVal VueOid As ObjectId, ByVal NewSta As Boolean)
    End Sub

    Public Function ViewGetParameters(ByVal VueOid As ObjectId) As SectViewData
        '# union variable(s)
        Dim VueDat As SectViewData = New SectViewData
        ' The block name and its definition's comments become the view name and description.
        Dim BlkRef As BlockReference = VueOid.GetObject(OpenMode.ForRead)
        Dim BlkDef As BlockTableRecord = BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)
        'look for lines in blockdefinition
        Dim MyExt As New Extents3d
        ' Only Line entities widen the box, measured in the block definition's own coordinates, so
        ' offsets and elevations are not shifted by where or how the block is inserted, unlike
        ' GeoMin/GeoMax.
        For Each BlkOid As ObjectId In BlkDef
            Dim BlkEnt As Entity = BlkOid.GetObject(OpenMode.ForRead)
            If TypeOf (BlkEnt) Is Line Then
                Dim BlkLin As Line = BlkEnt
                MyExt.AddPoint(BlkLin.StartPoint)
                MyExt.AddPoint(BlkLin.EndPoint)
            End If
        Next
        '# Fill up data
        VueDat.NamStr = BlkRef.Name : VueDat.DesStr = BlkDef.Comments : VueDat.OidVal = BlkRef.ObjectId
        VueDat.ElvMin = MyExt.MinPoint.Y : VueDat.ElvMax = MyExt.MaxPoint.Y
        VueDat.GeoMin = BlkRef.GeometricExtents.MinPoint : VueDat.GeoMax = BlkRef.GeometricExtents.MaxPoint
        VueDat.OfsLft = MyExt.MinPoint.X : VueDat.OfsRgt = MyExt.MaxPoint.X
        ' ValRes is set True for every view read here.
        VueDat.ValRes = True : Return VueDat
    End Function

    Public Function ViewGetPoints(ByVal VueOid As ObjectId) As List(Of List(Of Point2d))
        '# union variable(s)
        Dim RtnDat As List(Of List(Of Point2d)) = New List(Of List(Of Point2d))
        Return RtnDat
    End Function

    ''' <summary>
    ''' Returns parameters for section-view blocks, either every one in the drawing when GetAll is
    ''' True or those the user picks.
    ''' </summary>
    Public Function ViewGetSelection(Optional ByVal GetAll As Boolean = False) As List(Of SectViewData)
        '# union variable(s)
        Dim RtnLst As List(Of SectViewData) = New List(Of SectViewData)
        Dim FltPrp As List(Of TypedValue), TypVal As TypedValue, SelFlt As SelectionFilter
        FltPrp = New List(Of TypedValue)
        TypVal = New TypedValue(0, "INSERT") : FltPrp.Add(TypVal)
        ' Block-name wildcard: only insertions whose block name contains a plus sign pass the
        ' filter.
        TypVal = New TypedValue(2, "*+*") : FltPrp.Add(TypVal)
        SelFlt = New SelectionFilter(FltPrp.ToArray)
        Dim SelRes As PromptSelectionResult = Nothing
        If GetAll Then
            SelRes = ActEdt.SelectAll(SelFlt)
        Else
            SelRes = ActEdt.GetSelection(SelFlt)
        End If
        ' A cancelled or empty selection leaves the returned list empty.
        If SelRes.Status = PromptStatus.OK Then
            For Each VueOid As ObjectId In SelRes.Value.GetObjectIds
                Dim VueDat As SectViewData = ViewGetParameters(VueOid)
                If VueDat.ValRes Then
                    RtnLst.Add(VueDat)
                End If
            Next
        End If
        'return value
        Return RtnLst
    End Function

    Public Sub ViewSetParameters(ByVal DatRec As SectViewData)
    End Sub

    ''' <summary>
    ''' Returns the chosen series name, or an empty string when the alignment has no series, the
    ''' user cancels, or the number entered is above the list size.
    ''' </summary>
    Public Function ChooseSeriesName(ByVal AliOid As ObjectId) As String
        'local variable(s)
        Dim SerNam As String = "", CurPos As Integer = 0, SerLst As List(Of String) = GetSeriesNames(AliOid)
        'check number of series
        If SerLst.Count > 1 Then
            For Each CurIcn As String In SerLst
                ' Numbers start at 1, so with three series the user sees 1 to 3, and entering 2
                ' picks SerLst(1).
                EchoString(ActEdt, Format(CurPos + 1, "") & ". " & CurIcn, True)
                CurPos += 1
            Next
            Dim GetInt As PromptIntegerOptions = New PromptIntegerOptions(ControlChars.NewLine & "DS> Process Group:")
            ' Zero and negatives are refused by the prompt, so IntRes.Value - 1 cannot go below
            ' zero; pressing Enter takes the first series.
            GetInt.AllowZero = False : GetInt.AllowNegative = False : GetInt.DefaultValue = 1 : GetInt.UseDefaultValue = True
            Dim IntRes As PromptIntegerResult = ActEdt.GetInteger(GetInt)
            If IntRes.Status = PromptStatus.OK AndAlso IntRes.Value <= SerLst.Count Then
                SerNam = SerLst(IntRes.Value - 1)
            End If
        ElseIf SerLst.Count = 1 Then
            ' A single series is taken without prompting.
            SerNam = SerLst(0)
        End If
        'return data
        Return SerNam
    End Function

End Module
