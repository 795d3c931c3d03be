' Provides four editor commands that work on the drawing's point objects. Selects gathers every
' point once and builds a pickfirst selection from one of seven criteria. SetNext shows and sets
' the next point number. Shrink draws a closed 3D polyline through the hull of the picked points.
' Snap moves picked points in plan onto a curve, an object snap or section sample lines, keeping
' their elevations. Each command does all its prompting inside one transaction on ActDbs and
' commits at the end, even after a cancelled prompt. Keyword and tolerance defaults are read from
' the registry under "MapWorks" and written back after each accepted answer, so the last answer
' becomes the next default.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Public Module PntCmdUtils

    ''' <summary>
    ''' Every point is gathered once into oPoints, and the chosen criterion adds matching ObjectIds
    ''' to oSelIds. The selection is applied only when something matched, but the total is echoed in
    ''' every case, including zero after a cancelled prompt.
    ''' </summary>
    Public Sub Selects()
        SupExtEditor.SetCommandHelp(ActEdt, "")
        ' DebugId is the registry section for this command's stored defaults, so Selects keeps its
        ' own "DisTol" apart from the one Snap uses.
        Const DebugId As String = "PntInqSel"
        Using moTrans = ActDbs.TransactionManager.StartTransaction()
            ActEdt.EchoString("DS> Collecting Points ... ", False)
            ' DoEvents lets the echoed text reach the command line before the possibly long GetAll
            ' call runs.
            GenSystem.DoEvents()
            Dim oPoints = Points.GetAll()
            ActEdt.EchoString("DS> Collecting Points ... Done.", True)
            GenSystem.DoEvents()
            If oPoints.Count > 0 Then
                Dim oSelIds As New List(Of ObjectId)
                Dim oOpts As New PromptKeywordOptions(vbCrLf & "DS> Option ")
                oOpts.Keywords.Add("Alignment")
                oOpts.Keywords.Add("Duplicate")
                oOpts.Keywords.Add("Number")
                oOpts.Keywords.Add("Rawdesc")
                oOpts.Keywords.Add("Fulldesc")
                oOpts.Keywords.Add("Elevation")
                oOpts.Keywords.Add("Surface")
                oOpts.AllowNone = False
                ' If nothing is stored yet, the default keyword is "Number". The chosen keyword is
                ' written back only when the prompt returns OK.
                oOpts.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", DebugId, "DefMth", "Number"))
                Dim oRes = ActEdt.GetKeywords(oOpts)
                If oRes.Status = PromptStatus.OK Then
                    GenRegistry.RegPutValue("MapWorks", DebugId, "DefMth", oRes.StringResult)
                    Select Case oRes.StringResult
                        Case "Alignment"
                            ActEdt.EchoString("DS> Select Alignments to process ...", True)
                            Dim oAliIds = Alignments.SelectAlignments()
                            If oAliIds.Count > 0 Then
                                Dim oDisOpts As New PromptDistanceOptions(vbCrLf & "DS> Distance Tolerance:")
                                ' The stored tolerance is 0.1 the first time, before any value has
                                ' been saved for this section.
                                oDisOpts.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", DebugId, "DisTol", 0.1))
                                Dim oDisRes = ActEdt.GetDistance(oDisOpts)
                                If oDisRes.Status = PromptStatus.OK Then
                                    GenRegistry.RegPutValue("MapWorks", DebugId, "DisTol", oDisRes.Value)
                                    Dim oPtLin As New Point3d()
                                    Dim oTime As Date = Now
                                    ActEdt.EchoString("DS> Evaluating Alignments ... ", False)
                                    GenSystem.DoEvents()
                                    ' Each point within tolerance of an alignment is selected and
                                    ' then removed from oPoints. A later alignment never tests it
                                    ' again, so oSelIds gets no duplicate id when alignments
                                    ' overlap.
                                    For Each oAliId In oAliIds
                                        Dim oIndex As Integer = 0
                                        Dim oRemove As New List(Of Integer)
                                        Dim oAliInf = Alignments.GetInfo(oAliId)
                                        ActEdt.SetStatus(oAliInf.AliNam)
                                        For Each oPoint In oPoints
                                            Dim oDis As Double
                                            Dim oSta As Double
                                            ' StationOffset is given Y before X and returns the
                                            ' offset in oDis. Only points it returns True for are
                                            ' tested against the tolerance.
                                            If Alignments.StationOffset(oAliInf.HorOid, oPoint.Location.Y, oPoint.Location.X, oSta, oDis) Then
                                                ' Math.Abs counts points on both sides of the
                                                ' alignment. With tolerance 0.1, an offset of -0.08
                                                ' is selected and one of 0.12 is not.
                                                If Math.Abs(oDis) <= oDisRes.Value Then
                                                    oSelIds.Add(oPoint.ObjectId)
                                                    oRemove.Add(oIndex)
                                                End If
                                            End If
                                            ' oIndex goes up for every point, matched or not, so
                                            ' it always equals the point's position in oPoints.
                                            oIndex += 1
                                        Next
                                        ' Removal waits until the loop has finished because
                                        ' oPoints is being enumerated, and changing it inside the
                                        ' For Each would throw.
                                        If oRemove.Count > 0 Then
                                            oRemove.Sort()
                                            ' Indices are removed from highest to lowest so
                                            ' earlier removals don't shift later ones. For [2, 5],
                                            ' 5 goes first. Removing 2 first would move the point
                                            ' at 5 to position 4 and the wrong point would be
                                            ' deleted.
                                            oRemove.Reverse()
                                            For Each oIdx In oRemove
                                                oPoints.RemoveAt(oIdx)
                                            Next
                                        End If
                                        ActEdt.SetStatus("")
                                    Next
                                    ActEdt.EchoString("DS> Evaluating Alignments ... " & Now.Subtract(oTime).TotalSeconds.ToString("0.0000 Seconds"), True)
                                    GenSystem.DoEvents()
                                End If
                            End If
                        ' Point numbers are compared case-insensitively through ToUpper, testing
                        ' every pair. oSelPnt holds numbers already reported, so each duplicated
                        ' number is echoed once and the outer loop skips later points that share
                        ' it.
                        Case "Duplicate"
                            Dim oSelPnt As New List(Of String)
                            Dim oDb = Application.DocumentManager.MdiActiveDocument.Database
                            For Each oPnt1 In oPoints
                                If Not oSelPnt.Contains(oPnt1.Point.ToUpper) Then
                                    For Each oPnt2 In oPoints
                                        ' The ObjectId test stops a point matching itself. If
                                        ' three points share "A", the inner loop for the first one
                                        ' reaches the other two, so all three are selected and "A"
                                        ' is reported once.
                                        If Not oPnt1.ObjectId.Equals(oPnt2.ObjectId) AndAlso oPnt1.Point.ToUpper = oPnt2.Point.ToUpper Then
                                            ' draw a line between the two points
                                            SupExtEditor.GrDraw(oPnt1.Location, oPnt2.Location, 1, True)
                                            If Not oSelPnt.Contains(oPnt1.Point.ToUpper) Then
                                                ActEdt.EchoString("DS> Point Number [" & oPnt1.Point & "] Appears Duplicated !!!", True)
                                                oSelPnt.Add(oPnt1.Point.ToUpper)
                                                ' The Contains checks keep each ObjectId in oSelIds
                                                ' only once, even though one point can show up in
                                                ' several pairs.
                                                If Not oSelIds.Contains(oPnt1.ObjectId) Then
                                                    oSelIds.Add(oPnt1.ObjectId)
                                                End If
                                            End If
                                            If Not oSelIds.Contains(oPnt2.ObjectId) Then
                                                oSelIds.Add(oPnt2.ObjectId)
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        ' The range is inclusive and only point numbers that IsNumeric accepts are
                        ' considered. With a begin of "10" and an end of "20", "15" and "20" are
                        ' selected and "15A" is skipped. If begin is greater than end, nothing
                        ' matches.
                        Case "Number"
                            Dim oBegOpts As New PromptStringOptions(vbCrLf & "DS> Begin Number: ")
                            Dim oBegRes = ActEdt.GetString(oBegOpts)
                            If oBegRes.Status = PromptStatus.OK Then
                                Dim oEndOpts As New PromptStringOptions(vbCrLf & "DS> Ending Number: ")
                                Dim oEndRes = ActEdt.GetString(oEndOpts)
                                If oEndRes.Status = PromptStatus.OK Then
                                    For Each oPoint In oPoints
                                        If IsNumeric(oPoint.Point) AndAlso
                                            oPoint.Point.ToInteger >= oBegRes.StringResult.ToInteger AndAlso
                                            oPoint.Point.ToInteger <= oEndRes.StringResult.ToInteger Then
                                            oSelIds.Add(oPoint.ObjectId)
                                        End If
                                    Next
                                End If
                            End If
                        Case "Rawdesc"
                            Dim oRawOpts As New PromptStringOptions(vbCrLf & "DS> Raw Description Match: ")
                            Dim oRawRes = ActEdt.GetString(oRawOpts)
                            If oRawRes.Status = PromptStatus.OK Then
                                For Each oPoint In oPoints
                                    ' Like takes the VB wildcards *, ?, # and [ ], so a pattern
                                    ' such as "TR*" matches any raw description that starts with
                                    ' TR. Case handling follows the module's Option Compare
                                    ' setting.
                                    If oPoint.RawDescription Like oRawRes.StringResult Then
                                        oSelIds.Add(oPoint.ObjectId)
                                    End If
                                Next
                            End If
                        Case "Fulldesc"
                            Dim oFulOpts As New PromptStringOptions(vbCrLf & "DS> Full Description Match: ")
                            Dim oFulRes = ActEdt.GetString(oFulOpts)
                            If oFulRes.Status = PromptStatus.OK Then
                                For Each oPoint In oPoints
                                    ' The same Like matching is applied here to the full
                                    ' description instead of the raw one.
                                    If oPoint.FullDescription Like oFulRes.StringResult Then
                                        oSelIds.Add(oPoint.ObjectId)
                                    End If
                                Next
                            End If
                        Case "Elevation"
                            Dim oMinOpts As New PromptDoubleOptions(vbCrLf & "DS> Minimum Elevation:")
                            oMinOpts.DefaultValue = Double.MinValue
                            Dim oMinRes = ActEdt.GetDouble(oMinOpts)
                            If oMinRes.Status = PromptStatus.OK Then
                                Dim oMaxOpts As New PromptDoubleOptions(vbCrLf & "DS> Maximum Elevation:")
                                oMaxOpts.DefaultValue = Double.MaxValue
                                Dim oMaxRes = ActEdt.GetDouble(oMaxOpts)
                                If oMaxRes.Status = PromptStatus.OK Then
                                    For Each oPoint In oPoints
                                        ' Both bounds are inclusive, so a point sitting exactly at
                                        ' the minimum or maximum is selected.
                                        If oPoint.Elevation >= oMinRes.Value AndAlso oPoint.Elevation <= oMaxRes.Value Then
                                            oSelIds.Add(oPoint.ObjectId)
                                        End If
                                    Next
                                End If
                            End If
                        Case "Surface"
                            ' Continues only when oSur.ValRes is True. The surface name it returns
                            ' is used to look up an elevation for each point.
                            Dim oSur = Surfaces.EditorSelect()
                            If oSur.ValRes Then
                                Dim oSurOpts As New PromptKeywordOptions(vbCrLf & "DS> Select:")
                                oSurOpts.Keywords.Add("Above")
                                oSurOpts.Keywords.Add("Below")
                                oSurOpts.Keywords.Add("Equal")
                                ' The comparison keyword has its own stored default, "SurMth",
                                ' which starts as "Above".
                                oSurOpts.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", DebugId, "SurMth", "Above"))
                                Dim oSurRes = ActEdt.GetKeywords(oSurOpts)
                                If oSurRes.Status = PromptStatus.OK Then
                                    GenRegistry.RegPutValue("MapWorks", DebugId, "SurMth", oSurRes.StringResult)
                                    For Each oPoint In oPoints
                                        Dim lSelect As Boolean = False
                                        Dim oElev = Surfaces.ElevAtPoint(oPoint.Location, oSur.SurNam)
                                        ' A surface elevation of -9999 or lower is treated as no
                                        ' value, so lSelect stays False and that point is never
                                        ' selected whichever keyword was chosen.
                                        If oElev > -9999 Then
                                            Select Case oSurRes.StringResult
                                                Case "Above"
                                                    ' "Above" selects points whose own elevation is
                                                    ' lower than the surface elevation at their
                                                    ' location, and "Below" selects the reverse.
                                                    lSelect = (oElev > oPoint.Elevation)
                                                Case "Below"
                                                    lSelect = (oElev < oPoint.Elevation)
                                                Case "Equal"
                                                    ' With tolerance 0.001, a surface at 100.0004 and a
                                                    ' point at 100.0000 count as equal, but a surface at
                                                    ' 100.002 does not.
                                                    lSelect = GenDouble.FuzzEqual(oElev, oPoint.Elevation, 0.001)
                                            End Select
                                        End If
                                        If lSelect Then
                                            oSelIds.Add(oPoint.ObjectId)
                                        End If
                                    Next
                                End If
                            End If
                    End Select
                End If
                If oSelIds.Count > 0 Then
                    ' The ids replace the editor's current pickfirst selection, so a following
                    ' command can work on them directly.
                    ActEdt.SetSelection(oSelIds)
                End If
                ActEdt.EchoString(String.Format("DS> Total of [{0}] Points Found/Selected.", oSelIds.Count), True)
            Else
                ActEdt.EchoString("DS> No Points Found !!!", True)
            End If
            ' Selects writes nothing, so the commit only ends the transaction.
            moTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Zero and negative numbers are rejected at the prompt. Pressing Enter accepts the value from
    ''' Points.GetNext, which is then passed back through Points.SetNext.
    ''' </summary>
    Public Sub SetNext()
        SupExtEditor.SetCommandHelp(ActEdt, "")
        Using moTrans = ActDbs.TransactionManager.StartTransaction()
            Dim oOpts As New PromptIntegerOptions(vbCrLf & "DS> Set Number: ")
            oOpts.AllowZero = False
            oOpts.AllowNegative = False
            oOpts.DefaultValue = Points.GetNext()
            oOpts.UseDefaultValue = True
            Dim oRes = ActEdt.GetInteger(oOpts)
            If oRes.Status = PromptStatus.OK Then
                Points.SetNext(oRes.Value)
            End If
            moTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Model space is opened for write before the points are picked, because the hull polyline is
    ''' appended to it later in the same transaction.
    ''' </summary>
    Public Sub Shrink()
        SupExtEditor.SetCommandHelp(ActEdt, "")
        Using moTrans = ActDbs.TransactionManager.StartTransaction()
            Dim oModSpc = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim oPoints = Points.SelectPoints("")
            If oPoints.Count > 0 Then
                Dim oOpts As New PromptKeywordOptions(vbCrLf & "DS> Method ")
                oOpts.Keywords.Add("Graham")
                oOpts.Keywords.Add("Jarvis")
                ' The method default is stored under the "PntDrwWrp" section, not under a DebugId,
                ' and is "Graham" the first time.
                oOpts.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", "PntDrwWrp", "ConMth", "Graham"))
                Dim oRes = ActEdt.GetKeywords(oOpts)
                If oRes.Status = PromptStatus.OK Then
                    GenRegistry.RegPutValue("MapWorks", "PntDrwWrp", "ConMth", oRes.StringResult)
                    Dim oTime As Date = Now
                    ActEdt.EchoString("DS> Processing Selected Points ... ", False)
                    GenSystem.DoEvents()
                    Dim oHull As List(Of Point3d)
                    Dim oPntCol = PointList.Locations(oPoints)
                    ' oHull starts as an empty list. If neither keyword matched, the Count test
                    ' below finds nothing and no polyline is made.
                    oHull = New List(Of Point3d)
                    If oRes.StringResult = "Graham" Then
                        oHull = SupExtPoint3d.HullGraham(oPntCol)
                    ElseIf oRes.StringResult = "Jarvis" Then
                        oHull = SupExtPoint3d.HullJarvis(oPntCol)
                    End If
                    ' A polyline needs at least two vertices, so a hull with fewer makes nothing.
                    ' The True argument closes the polyline, joining the last vertex back to the
                    ' first.
                    If oHull.Count >= 2 Then
                        Using x As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(oHull), True)
                            x.SetDatabaseDefaults()
                            ' The entity is appended to model space and registered with the
                            ' transaction before the Using block disposes the wrapper, so the
                            ' commit saves it.
                            oModSpc.AppendEntity(x)
                            moTrans.AddNewlyCreatedDBObject(x, True)
                        End Using
                    End If
                    ActEdt.EchoString("DS> Processing Selected Points ... " & Now.Subtract(oTime).TotalSeconds.ToString("0.000 Seconds"), True)
                    GenSystem.DoEvents()
                End If
            End If
            moTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Only X and Y change, while each point keeps its own elevation. Moved points are collected in
    ''' oCollection and handed to Points.Relocate in a single call after the method has run. If a
    ''' sub-prompt is cancelled, Relocate still runs, with whatever the list holds.
    ''' </summary>
    Public Sub Snap()
        SupExtEditor.SetCommandHelp(ActEdt, "")
        Const DebugId As String = "PntEdtSnp"
        Using moTrans = ActDbs.TransactionManager.StartTransaction()
            ActEdt.EchoString("DS> Select Points to Process ...", True)
            Dim oPoints = Points.SelectPoints("")
            If oPoints.Count > 0 Then
                ActEdt.EchoString("DS> Total of (" & oPoints.Count.ToString() & ") Points Selected.", True)
                Dim oMthOpt As New PromptKeywordOptions(vbCrLf & "DS> Method ")
                oMthOpt.Keywords.Add("Line")
                oMthOpt.Keywords.Add("Osnap")
                oMthOpt.Keywords.Add("Samples")
                ' Snap's defaults live under the "PntEdtSnp" section, starting with "Line" and a
                ' distance tolerance of 1.0.
                oMthOpt.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", DebugId, "SnpMth", "Line"))
                Dim oMthRes = ActEdt.GetKeywords(oMthOpt)
                If oMthRes.Status = PromptStatus.OK Then
                    Dim oCollection As New List(Of SurveyPoint)
                    GenRegistry.RegPutValue("MapWorks", DebugId, "SnpMth", oMthRes.StringResult)
                    Select Case oMthRes.StringResult
                        Case "Line"
                            Dim oEntOpt As New PromptEntityOptions(vbLf & "DS> Select Linear Object: ")
                            oEntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
                            Dim oEntRes = ActEdt.GetEntity(oEntOpt)
                            If oEntRes.Status = PromptStatus.OK Then
                                Dim oEntity = CType(oEntRes.ObjectId.GetObject(OpenMode.ForRead), Entity)
                                ' Only Curve entities can be used. Any other entity echoes an
                                ' error and leaves oCollection empty.
                                Dim oCurve = TryCast(oEntity, Curve)
                                If oCurve IsNot Nothing Then
                                    For Each oPnt In oPoints
                                        ' Passing True measures to the curve extended past its
                                        ' ends. A point beyond the end of a line lands on the
                                        ' line's extension, not on its endpoint.
                                        Dim oClosest = oCurve.GetClosestPointTo(oPnt.Location, True)
                                        oPnt.Location = New Point3d(oClosest.X, oClosest.Y, oPnt.Elevation)
                                        oCollection.Add(oPnt)
                                    Next
                                Else
                                    ActEdt.EchoString("DS> Linear Object > Curve Error !!!", True)
                                End If
                            End If
                        Case "Osnap"
                            For Each oPnt In oPoints
                                ' Points with no valid object snap are left where they are and are
                                ' not passed to Relocate.
                                Dim oOsnap = SupExtEditor.GetOsnap(ActEdt, oPnt.Location, "", True)
                                If SupExtPoint3d.IsValid(oOsnap) Then
                                    oPnt.Location = New Point3d(oOsnap.X, oOsnap.Y, oPnt.Elevation)
                                    oCollection.Add(oPnt)
                                End If
                            Next
                        Case "Samples"
                            Dim oAli = Alignments.SelectAlignment()
                            ' Continues only when an alignment was picked and
                            ' ComSections.ChooseSeriesName returns a series name that
                            ' GenStrings.IsValid accepts.
                            If oAli.HorOid.IsValid Then
                                Dim oSerNam As String = ComSections.ChooseSeriesName(oAli.HorOid)
                                If GenStrings.IsValid(oSerNam) Then
                                    Dim oDisOpts As New PromptDistanceOptions(vbCrLf & "DS> Distance Tolerance:")
                                    oDisOpts.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", DebugId, "DisTol", 1.0))
                                    Dim oDisRes = ActEdt.GetDistance(oDisOpts)
                                    If oDisRes.Status = PromptStatus.OK Then
                                        GenRegistry.RegPutValue("MapWorks", DebugId, "DisTol", oDisRes.Value)
                                        Dim oSamIds = ComSections.GetSampleIds(oAli.HorOid, oSerNam, False)
                                        If oSamIds.Count > 0 Then
                                            For Each oSamId In oSamIds
                                                Dim oPtLin As List(Of Point3d) = ComSections.GetSamplePoints(oSamId.Value, False)
                                                ' Each sample line is treated as one straight plan
                                                ' segment from its first point to its last, so any
                                                ' vertices in between are ignored.
                                                Using oLin As New LineSegment2d(SupExtPoint3d.To2D(SupExtPoint3d.First(oPtLin)), SupExtPoint3d.To2D(SupExtPoint3d.Last(oPtLin)))
                                                    ' Every point is tested against every sample
                                                    ' segment. A point within tolerance of several
                                                    ' samples is moved, and added to oCollection, once
                                                    ' per match. Each later test starts from the point's
                                                    ' new location, so the last matching sample decides
                                                    ' where it ends up.
                                                    For Each oPnt In oPoints
                                                        Using oClosest = oLin.GetClosestPointTo(SupExtPoint3d.To2D(oPnt.Location))
                                                            ' With tolerance 1.0, a point 0.6 from its closest
                                                            ' point on the segment is moved onto it, and one 1.4
                                                            ' away stays put.
                                                            If SupExtMath.Distance(oPnt.Location, SupExtPoint2d.To3D(oClosest.Point), False) <= oDisRes.Value Then
                                                                oPnt.Location = New Point3d(oClosest.Point.X, oClosest.Point.Y, oPnt.Elevation)
                                                                oCollection.Add(oPnt)
                                                            End If
                                                        End Using
                                                    Next
                                                End Using
                                            Next
                                        Else
                                            ActEdt.EchoString("DS> No Sample Objects Found !!!", True)
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                    ' Relocate returns False when it could not move every point it was given. The
                    ' message then warns that at least one point kept its old position.
                    If Not Points.Relocate(oCollection) Then
                        ActEdt.EchoString("DS> One or more points were not moved !!!", True)
                    End If
                End If
            End If
            moTrans.Commit()
        End Using
    End Sub

End Module
