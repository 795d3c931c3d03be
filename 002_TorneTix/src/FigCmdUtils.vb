' Provides four interactive figure-editing commands for AutoCAD drawings. AreaSlide moves one side
' of a closed curve until it encloses a target area. Audit checks figures for bad closure,
' duplicate vertices, self-intersection and region failure. Break splits figures at set distances,
' elevations, surface crossings or vertices, and Close closes figures. Each command prompts for
' entities, then for an option or value, opens a transaction, reads vertices through
' GenFigures.GetData and commits. Most option prompts default to the last choice, which is read
' from and saved back to the registry under a MapWorks key. The break and close work itself is
' handed to SupExtEntity.Break and GenFigures.FigClose.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp

Partial Module FigCmdUtils
#Region "==========================================================================="
#Region "AREA SLIDE Function Calls"
    '==========================================================================
    '   AREA SLIDE Function Calls
    '==========================================================================
    '   Area------------------
    '       7/28/02 - Moved prompt for target area out of loop.
    '       9/14/02 - Default to Target Area and default value.
    '       9/14/02 - Add Select Line to Control Points.
    Public Sub AreaSlide()
        'Turn off Draw Clear
        Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)

        ' The False argument to AddAllowedClass admits every class derived from Curve, not just
        ' Curve itself.
        Dim entPopObject As New PromptEntityOptions(vbCrLf & "Select Segment:")
        entPopObject.SetRejectMessage(vbCrLf & "DS> Selected Object Is Not A Curve.")
        entPopObject.AddAllowedClass(GetType(Curve), False)
        Dim entRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(entPopObject)
        ' A cancelled or failed pick ends the command without opening a transaction.
        If entRes.Status = PromptStatus.OK Then
            ' Once an entity is picked, the transaction is committed on every path, including an
            ' open figure or a cancelled target prompt; vertex changes reach the drawing only
            ' through SetData after a converged search.
            Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Dim figEntity As Entity = entRes.ObjectId.GetObject(OpenMode.ForRead)

                ' vrtData is the working vertex list; the loop below rewrites two of its points on
                ' every pass, and it is written back only after a successful fit.
                Dim vrtData As List(Of Vertex3d) = GenFigures.GetData(figEntity)

                ' The prompt admits only curves, so this assignment always succeeds.
                Dim figCurve As Curve = figEntity

                ' Area is only meaningful for a closed figure; open figures fall through to the
                ' message at the end and nothing is changed.
                If figCurve.Closed Then
                    Dim tempArea As Double = Vertex3dList.Area(vrtData)
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Area: " & tempArea.ToString("N4"), True)

                    ' count and restrict are read after the loop to report the outcome.
                    Dim count As Integer = 0
                    Dim restrict As Boolean = False

                    ' As used below, keys(1) and keys(2) are the vertices that move and keys(0)
                    ' and keys(3) stay fixed; each moving vertex travels along the line from its
                    ' fixed partner.
                    Dim keys As List(Of Integer) = SupExtCurve.SegmentKeys(figCurve, entRes.PickedPoint)
                    ' The two azimuths fix each moving vertex's direction of travel, and the two
                    ' base distances are the lengths that areaSpan is added to, so both vertices
                    ' shift by the same amount along their own lines.
                    Dim mazStd As Double = SupExtMath.Azimuth(vrtData(keys.Item(0)).Point, vrtData(keys.Item(1)).Point)
                    Dim maz2nd As Double = SupExtMath.Azimuth(vrtData(keys.Item(3)).Point, vrtData(keys.Item(2)).Point)

                    Dim distStd As Double = SupExtMath.Distance(vrtData(keys.Item(0)).Point, vrtData(keys.Item(1)).Point, False)
                    Dim dist2nd As Double = SupExtMath.Distance(vrtData(keys.Item(3)).Point, vrtData(keys.Item(2)).Point, False)

                    ' When glyph display is on, dots mark the four key vertices and pointers along
                    ' mazStd in both directions mark the two moving vertices.
                    If MapDefault.DisGlyTog Then
                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, vrtData(keys.Item(0)).Point, 8)

                        SupExtEditor.DrawPointer(SupExtEditor.ActEdt, vrtData(keys.Item(1)).Point, mazStd, 8)
                        SupExtEditor.DrawPointer(SupExtEditor.ActEdt, vrtData(keys.Item(1)).Point, mazStd + 180, 8)
                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, vrtData(keys.Item(1)).Point, 8)

                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, vrtData(keys.Item(3)).Point, 8)

                        SupExtEditor.DrawPointer(SupExtEditor.ActEdt, vrtData(keys.Item(2)).Point, mazStd, 8)
                        SupExtEditor.DrawPointer(SupExtEditor.ActEdt, vrtData(keys.Item(2)).Point, mazStd + 180, 8)
                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, vrtData(keys.Item(2)).Point, 8)
                    End If

                    ' The default is the last target stored under FigAraSld, or 43560 the first
                    ' time; an accepted value is saved back before the search starts.
                    Dim pdoPopObject As New PromptDoubleOptions(vbCrLf & "DS> Target Area:")
                    pdoPopObject.DefaultValue = GenRegistry.RegGetValue("MapWorks", "FigAraSld", "TarVal", 43560D)
                    Dim pdoRetObject As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdoPopObject)

                    Dim targetArea As Double
                    Dim areaSpan As Double
                    If pdoRetObject.Status = PromptStatus.OK Then
                        Call GenRegistry.RegPutValue("MapWorks", "FigAraSld", "TarVal", pdoRetObject.Value)
                        targetArea = pdoRetObject.Value
                        ' The first trial offset is half a percent of the area error: going from
                        ' 40000 to a target of 43560 gives (43560 - 40000) * 0.005 = 17.8 added to
                        ' both side lengths, while a smaller target gives a negative offset that
                        ' shortens them.
                        areaSpan = (targetArea - tempArea) * 0.005
                        Dim direction As Boolean = IIf(tempArea < pdoRetObject.Value, True, False)

                        ' Each pass places the moving vertices at base length plus areaSpan,
                        ' remeasures the area, and nudges areaSpan by one thousandth of the
                        ' remaining error, so steps shrink as the area closes in; the search gives
                        ' up after 100000 passes.
                        For i As Integer = 1 To 100000
                            ' Positions are always measured from the fixed base lengths distStd
                            ' and dist2nd, so each pass fully replaces the previous vertex
                            ' positions rather than adding to them.
                            vrtData.Item(keys.Item(1)).Point = SupExtMath.PntPolar(vrtData.Item(keys.Item(0)).Point, mazStd, distStd + areaSpan, Double.MinValue)
                            vrtData.Item(keys.Item(2)).Point = SupExtMath.PntPolar(vrtData.Item(keys.Item(3)).Point, maz2nd, dist2nd + areaSpan, Double.MinValue)

                            tempArea = Vertex3dList.Area(vrtData)
                            Dim areaDeltaAbs As Double = (Math.Abs(tempArea - targetArea))
                            ' Example: an area of 43000 against a target of 43560 gives an error
                            ' of 560 and a step of 0.56 added to areaSpan, while an area of 43600
                            ' gives 40 and 0.04 subtracted.
                            Dim step1000th As Double = Math.Abs(areaDeltaAbs / 1000)

                            ' Convergence means the area is within the 0.001 tolerance passed to
                            ' FuzzEqual; restrict records this so the result is applied.
                            If GenDouble.FuzzEqual(tempArea, targetArea, 0.001) Then
                                restrict = True
                                Exit For
                            Else
                                If tempArea < targetArea Then
                                    areaSpan += step1000th
                                    direction = True
                                ElseIf tempArea > targetArea Then
                                    areaSpan -= step1000th
                                    direction = False
                                End If
                            End If
                            ' count advances only on passes that did not converge, so the reported
                            ' number leaves out the final, successful pass.
                            count += 1
                        Next

                        ' If all passes run without converging, the figure is left as it was and
                        ' only the failure message is shown.
                        If restrict Then
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Final Area " & tempArea.ToString("0.0000") _
                                & " (" & GenDouble.Variance(tempArea, targetArea).ToString("0.00") _
                                & "% Variance) in " & count & " Iterations", True)

                            ' figEntity was opened for read above; writing the new vertices back
                            ' happens inside SetData.
                            Call GenFigures.SetData(figEntity, vrtData)
                        Else
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Sliding Side Area Failed!", True)
                        End If
                    End If
                Else
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Object Is Not Closed !!!", True)
                End If
                tr.Commit()
            End Using
        End If
    End Sub
#End Region
#Region "SELF INTERSECT Function Calls"
    '==========================================================================
    '   SELF INTERSECT Function Calls
    '==========================================================================
    '   Use it to find self intersections of figure.
    '       8/21/02 - Changed to AUDIT and written from scratch.
    Public Sub Audit()
        'Turn off Draw Clear
        Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        'Select All Figures
        Dim selectList As New List(Of TypedValue)
        ' The DXF start-code filter limits the selection to these curve types; unlike Close,
        ' feature lines are not included.
        selectList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim selectFilter As New SelectionFilter(selectList.ToArray)
        Dim selectResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selectFilter)
        If selectResult.Status = PromptStatus.OK Then
            'Audit Type Option
            Dim keyRetObject As New PromptKeywordOptions(vbCrLf + "DS> Option:")
            '   Build Audit Option List
            keyRetObject.Keywords.Add("All")
            keyRetObject.Keywords.Add("Closing")     'Does Closes
            keyRetObject.Keywords.Add("Duplicates")  'Identical SEQUENTIAL vertices
            keyRetObject.Keywords.Add("Intersects")  'Self Intersecting
            keyRetObject.Keywords.Add("Region")      'Region Success
            '   Set Default Keyword
            keyRetObject.Keywords.Default = GenRegistry.RegGetValue("MapWorks", "FigGeoAud", "PriOpt", "All")
            '   Retrive Keyword Result
            Dim keyRetResult As PromptResult = SupExtEditor.ActEdt.GetKeywords(keyRetObject)
            '   Set Keyword Default if Accepted or Enter
            If keyRetResult.Status = PromptStatus.OK Or keyRetResult.Status = PromptStatus.Keyword Then
                ' The chosen option, or the default accepted with Enter, is saved so the next run
                ' offers it first; Break and Close store their choices the same way.
                Call GenRegistry.RegPutValue("MapWorks", "FigGeoAud", "PriOpt", keyRetResult.StringResult)

                Dim auditOption As String = keyRetResult.StringResult

                ' Each problem is stored as a label plus its figure's extents. Labels are drawn
                ' only after the transaction ends, and a figure failing several checks gets
                ' several labels at the same centre.
                Dim foundProblems As New List(Of KeyValuePair(Of String, Extents3d))

                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    'Loop All Figures for Option
                    For Each figID As ObjectId In selectResult.Value.GetObjectIds
                        Dim intersectsBool As Boolean = False
                        Dim figEnt As Entity = figID.GetObject(OpenMode.ForRead)
                        Dim figVrt As List(Of Vertex3d) = GenFigures.GetData(figEnt)
                        ' The intersection test walks poiLst rather than figVrt, treating each
                        ' pair of consecutive points as a segment.
                        Dim poiLst As List(Of Point3d) = SupExtEntity.Points(figEnt, -1D)
                        If auditOption = "All" Or auditOption = "Closing" Then
                            ' A figure is flagged only when it is not marked closed yet its
                            ' vertices fail the ClosesBad test; figures already marked closed are
                            ' never reported here.
                            If Not SupExtEntity.IsClosed(figEnt) And Vertex3dList.ClosesBad(figVrt) Then
                                foundProblems.Add(New KeyValuePair(Of String, Extents3d)("Improperly\PClosed\PFigure", figEnt.GeometricExtents))
                            End If
                        End If
                        If auditOption = "All" Or auditOption = "Duplicates" Then
                            If Vertex3dList.HasDuplicates(figVrt) Then
                                foundProblems.Add(New KeyValuePair(Of String, Extents3d)("Duplicate\PVertices\PDetected", figEnt.GeometricExtents))
                            End If
                        End If
                        If auditOption = "All" Or auditOption = "Intersects" Then
                            Dim intPnt As Point3d = Point3d.Origin
                            ' Only result codes 1, 3 and 4 from PntIntDirDir are considered; any
                            ' other code is ignored.
                            Dim valLst As New List(Of Integer)(New Integer() {1, 3, 4})
                            ' Every segment is tested against every segment, including itself and
                            ' each pair in both orders, so the work grows with the square of the
                            ' point count.
                            For firPnt As Integer = 0 To poiLst.Count - 2
                                Dim tmpLin0P0 As Point3d = poiLst(firPnt + 0)
                                Dim tmpLin0P1 As Point3d = poiLst(firPnt + 1)
                                For secPnt As Integer = 0 To poiLst.Count - 2
                                    Dim tmpLin1P0 As Point3d = poiLst(secPnt + 0)
                                    Dim tmpLin1P1 As Point3d = poiLst(secPnt + 1)
                                    Dim intTyp As Integer = SupExtMath.PntIntDirDir(tmpLin0P0, tmpLin0P1, tmpLin1P0, tmpLin1P1, intPnt)
                                    If valLst.Contains(intTyp) Then
                                        If intTyp = 1 Then
                                            Call SupExtEditor.DrawDot(SupExtEditor.ActEdt, intPnt, 10)
                                            intersectsBool = True
                                        ElseIf intTyp = 3 OrElse intTyp = 4 Then
                                            ' For codes 3 and 4, segments joined end to start are
                                            ' not counted, so consecutive segments meeting at
                                            ' their shared vertex don't raise a report.
                                            If Not tmpLin0P1.Equals(tmpLin1P0) AndAlso Not tmpLin0P0.Equals(tmpLin1P1) Then
                                                Call SupExtEditor.DrawDot(SupExtEditor.ActEdt, intPnt, 10)
                                                intersectsBool = True
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                            ' One label is added per figure, however many crossings were dotted.
                            If intersectsBool Then
                                foundProblems.Add(New KeyValuePair(Of String, Extents3d)("Self\PIntersecting\PFigure", figEnt.GeometricExtents))
                            End If
                        End If
                        ' Region creation acts as a final validity test: if AutoCAD cannot build a
                        ' region from the single curve it throws, and catching that throw is what
                        ' records the problem.
                        If auditOption = "All" Or auditOption = "Region" Then
                            Dim dbcCol As New DBObjectCollection
                            Call dbcCol.Add(figEnt)
                            Try
                                Dim regCol As DBObjectCollection = Region.CreateFromCurves(dbcCol)
                                ' Regions produced by a successful test are disposed at once and
                                ' never added to the database.
                                regCol.Dispose()
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                Call foundProblems.Add(New KeyValuePair(Of String, Extents3d)("Region\PCheck\PFailed", figEnt.GeometricExtents))
                            End Try
                        End If
                    Next
                    ' The commit comes before drawing, so labels are placed from the stored
                    ' extents, not from open objects.
                    tr.Commit()
                End Using
                If foundProblems.Count > 0 Then
                    For Each pnt As KeyValuePair(Of String, Extents3d) In foundProblems
                        ' Each label is centred on its figure's extents at the drawing's current
                        ' text size; \P is AutoCAD's MText paragraph code, splitting each label
                        ' into three lines where rendered as MText.
                        Call SupExtEditor.DrawText(SupExtEditor.ActEdt, SupExtExtents3d.Center(pnt.Value), pnt.Key, SupExtDatabase.ActDbs.Textsize, 0, 1)
                    Next
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Use the GMCLEAR command to remove markers.", True)
                Else
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No errors detected in selected geometry.", True)
                End If
            End If
        End If
    End Sub
#End Region
#Region "BREAK Function Calls"
    '==========================================================================
    '   BREAK Function Calls
    '==========================================================================
    '   Reintroduced 9/5/02 EOD
    '       Added Distance Break Option
    Public Sub Break()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        'Select All Figures
        Dim selectList As New List(Of TypedValue)
        ' These are the same figure types that Audit accepts.
        selectList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim selectFilter As New SelectionFilter(selectList.ToArray)
        Dim selectResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selectFilter)
        If selectResult.Status = PromptStatus.OK Then
            'Break Type Option
            Dim keyRetObject As New PromptKeywordOptions(vbCrLf + "DS> Option:")
            '   Build Break Option List
            keyRetObject.Keywords.Add("Distance")
            keyRetObject.Keywords.Add("Elevation")
            keyRetObject.Keywords.Add("Surface")
            keyRetObject.Keywords.Add("Vertices")
            '   Set Default Keyword
            keyRetObject.Keywords.Default = GenRegistry.RegGetValue("MapWorks", "FigBrkElv", "PriOpt", "Elevation")
            '   Retrive Keyword Result
            Dim keyRetResult As PromptResult = SupExtEditor.ActEdt.GetKeywords(keyRetObject)
            '   Set Keyword Default if Accepted or Enter
            If keyRetResult.Status = PromptStatus.OK Or keyRetResult.Status = PromptStatus.Keyword Then
                ' The option is stored under FigBrkElv whichever option is chosen, and Elevation
                ' is the default the first time.
                Call GenRegistry.RegPutValue("MapWorks", "FigBrkElv", "PriOpt", keyRetResult.StringResult)
                '   Match Option to Action
                Select Case keyRetResult.StringResult
                    Case "Distance"
                        ' The distance has no stored default and refuses zero, which would keep
                        ' the stepping loop below from advancing.
                        Dim pdoPopObject As New PromptDoubleOptions(vbCrLf & "DS> Break Distance:")
                        pdoPopObject.AllowZero = False
                        Dim pdoRetObject As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdoPopObject)
                        If pdoRetObject.Status = PromptStatus.OK Then
                            '   Loop All Figures for Option
                            For Each figID As ObjectId In selectResult.Value.GetObjectIds
                                Dim dblLst As New List(Of Point3d)
                                ' Each figure gets its own transaction, so figures already broken
                                ' stay committed if a later one fails.
                                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim figEnt As Entity = figID.GetObject(OpenMode.ForRead)
                                    Dim figCrv As Curve = TryCast(figEnt, Curve)
                                    If figCrv IsNot Nothing Then
                                        ' Break points fall at whole multiples of the distance, up
                                        ' to the curve's 2D length: a distance of 25 on a 110-unit
                                        ' curve yields points at 25, 50, 75 and 100, and the curve
                                        ' start is never included.
                                        For i As Double = pdoRetObject.Value To SupExtCurve.Length2D(figCrv) Step pdoRetObject.Value
                                            dblLst.Add(figCrv.GetPointAtDist(i))
                                        Next
                                    End If
                                    ' A non-curve entity reaches Break with an empty point list.
                                    Call SupExtEntity.Break(figEnt, dblLst, True)
                                    tr.Commit()
                                End Using
                            Next
                        End If
                    Case "Elevation"
                        ' Unlike the distance prompt, any elevation is accepted, including zero.
                        Dim pdoPopObject As New PromptDoubleOptions(vbCrLf & "DS> Break Elevation:")
                        Dim pdoRetObject As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdoPopObject)
                        If pdoRetObject.Status = PromptStatus.OK Then
                            '   Loop All Figures for Option
                            For Each figID As ObjectId In selectResult.Value.GetObjectIds
                                Dim breakLst As New List(Of Point3d)
                                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim figEnt As Entity = figID.GetObject(OpenMode.ForRead)
                                    Dim figVer As List(Of Vertex3d) = GenFigures.GetData(figEnt)
                                    Dim pntLst As List(Of Point3d) = Vertex3dList.Points(figVer)
                                    ' Figures that IsFlat reports as flat are skipped, leaving
                                    ' breakLst empty.
                                    If SupExtPoint3d.IsFlat(pntLst, -1) = False Then
                                        If SupExtEntity.IsClosed(figEnt) Then
                                            ' For closed figures the first point is appended, so
                                            ' the closing segment from the last vertex back to the
                                            ' first is tested too.
                                            pntLst.Add(pntLst.Item(0))
                                        End If
                                        For vrt As Integer = 0 To pntLst.Count - 2
                                            Dim s As Point3d = pntLst.Item(vrt + 0)
                                            Dim e As Point3d = pntLst.Item(vrt + 1)
                                            ' A segment qualifies when the elevation lies between
                                            ' its end Z values: for elevation 15, a segment from Z
                                            ' 10 to Z 20 qualifies and one from Z 20 to Z 30 does
                                            ' not.
                                            If GenDouble.Between(pdoRetObject.Value, s.Z, e.Z) Then
                                                ' DistOnLine gives how far along the segment from s
                                                ' the elevation is reached, and PntOnLine turns that
                                                ' distance back into a point.
                                                Dim tempDist As Double = SupExtPoint3d.DistOnLine(s, e, pdoRetObject.Value)
                                                Dim tempPnt As Point3d = SupExtMath.PntOnLine(s, e, tempDist)
                                                breakLst.Add(tempPnt)
                                            End If
                                        Next
                                    End If
                                    Call SupExtEntity.Break(figEnt, breakLst, True)
                                    tr.Commit()
                                End Using
                            Next
                        End If
                    Case "Surface"
                        ' Unlike the per-figure transactions above, one transaction wraps the
                        ' surface pick and all figures.
                        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim sel As Surfaces.SurfaceInfo = Surfaces.EditorSelect
                            ' Without a valid surface choice nothing is broken, but the
                            ' transaction still commits.
                            If sel.ValRes Then
                                '   Loop All Figures for Option
                                For Each figID As ObjectId In selectResult.Value.GetObjectIds
                                    Dim pntColl As New List(Of Point3d)
                                    Dim figEnt As Entity = figID.GetObject(OpenMode.ForRead)
                                    Dim figVer As List(Of Vertex3d) = GenFigures.GetData(figEnt)
                                    Dim pntLst As List(Of Point3d) = Vertex3dList.Points(figVer)
                                    ' Only segments between consecutive vertices are tested; no
                                    ' closing segment is added here, unlike the Elevation option.
                                    For vrt As Integer = 0 To pntLst.Count - 2
                                        Dim firLinPnt As Point3d = pntLst.Item(vrt + 0)
                                        Dim secLinPnt As Point3d = pntLst.Item(vrt + 1)
                                        Dim intPnt As Point3d = Surfaces.Intersection(sel.SurNam, firLinPnt, secLinPnt)
                                        ' Only points that IsValid accepts become break points.
                                        If SupExtPoint3d.IsValid(intPnt) Then
                                            pntColl.Add(intPnt)
                                        End If
                                    Next
                                    Call SupExtEntity.Break(figEnt, pntColl, True)
                                Next
                            End If
                            tr.Commit()
                        End Using
                    Case "Vertices"
                        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            '   Loop All Figures for Option
                            For Each figID As ObjectId In selectResult.Value.GetObjectIds
                                Dim figEnt As Entity = figID.GetObject(OpenMode.ForRead)
                                Dim figVer As List(Of Vertex3d) = GenFigures.GetData(figEnt)
                                Dim pntLst As List(Of Point3d) = Vertex3dList.Points(figVer)
                                ' Every vertex point of the figure is passed to Break as a break
                                ' location.
                                Call SupExtEntity.Break(figEnt, pntLst, True)
                            Next
                            tr.Commit()
                        End Using
                End Select
            End If
        End If
    End Sub
#End Region
#Region "CLOSE Function Calls"
    '==========================================================================
    '   CLOSE Function Calls
    '==========================================================================
    '   Standard Close Checks to see if figure is last entity
    '   Building Close Checks to see is figure is linked not to "Landscape"
    '       This is because earlier versions of the software had buildings
    '       open to what we now have as Landscape lines.  Doing them to this
    '       latest revision of the code was stripping the d'opening lines from
    '       buildings.
    Public Sub Close()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        'Select All Figures
        Dim selectList As New List(Of TypedValue)
        ' Compared with Audit and Break, this selection adds feature lines and drops arcs and
        ' lines.
        selectList.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim selectFilter As New SelectionFilter(selectList.ToArray)
        Dim selectResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selectFilter)
        If selectResult.Status = PromptStatus.OK Then
            'Close Type Option
            Dim keyRetObject As New PromptKeywordOptions(vbCrLf + "DS> Close Option ")
            '   Build Close Option List
            keyRetObject.Keywords.Add("Building")
            keyRetObject.Keywords.Add("Standard")     'Does Closes
            '   Set Default Keyword
            keyRetObject.Keywords.Default = GenRegistry.RegGetValue("MapWorks", "FigEdtCls", "ClsOpt", "Standard")
            '   Retrive Keyword Result
            Dim keyRetResult As PromptResult = SupExtEditor.ActEdt.GetKeywords(keyRetObject)
            '   Set Keyword Default if Accepted or Enter
            If keyRetResult.Status = PromptStatus.OK Or keyRetResult.Status = PromptStatus.Keyword Then
                Call GenRegistry.RegPutValue("MapWorks", "FigEdtCls", "ClsOpt", keyRetResult.StringResult)
                'Loop Selection for Open Figures
                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    '   Loop All Figures for Option
                    For Each figID As ObjectId In selectResult.Value.GetObjectIds
                        ' The Building option is passed to FigClose as True and Standard as False;
                        ' all figures share one transaction and are committed together.
                        Call GenFigures.FigClose(figID, keyRetResult.StringResult = "Building")
                    Next
                    tr.Commit()
                End Using
            End If
        End If
    End Sub
#End Region
#End Region
End Module
