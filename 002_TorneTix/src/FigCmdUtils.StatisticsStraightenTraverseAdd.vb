' AutoCAD commands for measuring, straightening and drawing linework figures. Statistics takes a
' selection of arcs, lines, multilines, polylines and splines and asks for Label or Report. Label
' draws aligned dimensions or a centroid marker for each figure in model space inside one
' transaction. Report fills a DataGridView with one row of measurements per figure and shows it.
' Straighten sends one picked figure and two endpoint-snapped points to GenFigures.FigStraighten,
' then restores OSMODE. Traverse builds a chain of points from typed distances and bearings with
' temporary graphics, then writes it out as a lightweight polyline.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Module FigCmdUtils

    ''' <summary>
    ''' Each keyword chosen is saved through GenRegistry and read back as the default the next time
    ''' this runs.
    ''' </summary>
    Public Sub Statistics()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Section key for every GenRegistry read and write in this command, under the "MapWorks"
        ' root.
        Dim RegAppName As String = "FigExtInf"

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        Dim FigIds As List(Of ObjectId)
        Dim SelType As New List(Of TypedValue)
        With SelType
            ' The selection filter matches on the DXF entity name, so only these six types can be
            ' selected.
            .Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        End With
        Dim SelFilter As New SelectionFilter(SelType.ToArray)
        Dim SelResult As PromptSelectionResult = _
            SupExtEditor.ActEdt.GetSelection(SelFilter)
        ' A cancelled or empty selection ends the command before any prompt or database work.
        If (SelResult.Status <> PromptStatus.OK) Then Exit Sub

        Dim PriOptKeys As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        With PriOptKeys
            .Keywords.Add("Label")
            .Keywords.Add("Report")
            .Keywords.Add("eXit")
            ' The stored answer from the last run becomes the default, and "Report" is used if
            ' nothing was stored.
            .Keywords.Default = GenRegistry.RegGetValue("MapWorks", _
                RegAppName, "PriOpt", "Report")
        End With
        Dim PriOptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PriOptKeys)
        If (PriOptRes.Status <> PromptStatus.OK) Then Exit Sub
        FigIds = New List(Of ObjectId)(SelResult.Value.GetObjectIds)
        ' This runs before the Select Case, so choosing eXit is also saved and becomes the next
        ' default.
        GenRegistry.RegPutValue("MapWorks", RegAppName, "PriOpt", PriOptRes.StringResult)

        Select Case PriOptRes.StringResult
            Case "Label"
                Dim SecOptKeys As New PromptKeywordOptions(vbCrLf & "DS> Label:")
                With SecOptKeys
                    .Keywords.Add("boxHgt")
                    .Keywords.Add("boxWid")
                    .Keywords.Add("Ctrpnt")
                    .Keywords.Add("Gapmax")
                    .Keywords.Add("segMin")
                    .Keywords.Add("Segmax")
                    ' "Gapmax" is the default when no answer was stored.
                    .Keywords.Default = GenRegistry.RegGetValue("MapWorks", _
                        RegAppName, "SecOpt", "Gapmax")
                End With
                Dim SecOptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(SecOptKeys)
                If (SecOptRes.Status <> PromptStatus.OK) Then Exit Sub
                ' The current text size sets how far the box dimensions are pushed off the
                ' figure's extents.
                Dim TxtSiz As Double = SupExtEditor.TextSize(SupExtEditor.ActEdt)
                GenRegistry.RegPutValue("MapWorks", RegAppName, "SecOpt", SecOptRes.StringResult)
                ' All dimensions and markers are committed together after the loop, so an
                ' exception part way through discards every figure's output.
                Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim BlkTbl As BlockTableRecord = _
                       SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    ' The progress bar is sized to the figure count, bumped once per figure and
                    ' stopped before the commit.
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", FigIds.Count)
                    For Each FigId As ObjectId In FigIds
                        Dim FigEnt As Entity = FigId.GetObject(OpenMode.ForRead)
                        Dim FigNameDesc As GenStrings.StringPair = GenFigures.GetNameDesc(FigEnt)
                        Dim FigNam As String = FigNameDesc.Item1
                        ' VetCol is the figure's vertex list, used only for the centroid here.
                        Dim VetCol As List(Of Point3d) = Vertex3dList.Points(GenFigures.GetData(FigEnt))
                        Dim FigExt As Extents3d = FigEnt.GeometricExtents
                        Select Case SecOptRes.StringResult
                            Case "boxHgt"
                                ' The height dimension runs up the right edge of the extents,
                                ' shifted east by five text heights. For example, a text size of
                                ' 2.5 puts it 12.5 units clear.
                                SupExtBlockRec.AddDimAli(BlkTbl, _
                                    SupExtPoint3d.East(SupExtExtents3d.LowerRight(FigExt), TxtSiz * 5), _
                                    SupExtPoint3d.East(SupExtExtents3d.UpperRight(FigExt), TxtSiz * 5), _
                                    String.Empty)

                            Case "boxWid"
                                ' The width dimension runs along the bottom edge, shifted south by
                                ' one text height.
                                SupExtBlockRec.AddDimAli(BlkTbl, _
                                    SupExtPoint3d.South(SupExtExtents3d.LowerLeft(FigExt), TxtSiz), _
                                    SupExtPoint3d.South(SupExtExtents3d.LowerRight(FigExt), TxtSiz), _
                                    String.Empty)

                            Case "Ctrpnt"
                                ' AlwaysInside is passed so the marker point is chosen with that
                                ' centroid method rather than the plain one.
                                Dim CtrPnt As Point3d = _
                                    SupExtPoint3d.Centroid(VetCol, SupExtPoint3d.CentroidMethod.AlwaysInside)
                                Dim CtrPntI As New Point3d(CtrPnt.X, CtrPnt.Y, CtrPnt.Z)
                                ' The marker carries the figure name and the centroid coordinates,
                                ' each formatted to three decimals.
                                Dim MrkId As ObjectId = _
                                    GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = CtrPntI, _
                                         .TxtStr = FigNam, .NotStr = SupExtPoint3d.ToStringXYZ(CtrPnt, "F3")})
                                Dim OrgEnt As Entity = MrkId.GetObject(OpenMode.ForWrite)

                            Case "Gapmax"
                                ' +1 is the same argument the Report branch uses for its GapMax
                                ' column. The returned pair gives the two dimension points.
                                Dim P3dPairGap As SupExtPoint3d.Point3dPair = GenFigures.FigGapMinMax(FigId, +1)
                                Dim AliDim As AlignedDimension = _
                                        SupExtBlockRec.AddDimAli(BlkTbl, P3dPairGap.Item1, P3dPairGap.Item2, String.Empty)
                                ' Suppressing both extension lines leaves only the dimension line
                                ' between the two points.
                                AliDim.Dimse1 = True
                                AliDim.Dimse2 = True

                            Case "segMin"
                                ' -1 matches the Report branch's SegMin column, and +1 below
                                ' matches SegMax.
                                Dim P3dPairSeg As SupExtPoint3d.Point3dPair = GenFigures.FigSegMinMax(FigId, -1)
                                Dim AliDim As AlignedDimension = _
                                      SupExtBlockRec.AddDimAli(BlkTbl, P3dPairSeg.Item1, P3dPairSeg.Item2, String.Empty)
                                AliDim.Dimse1 = True
                                AliDim.Dimse2 = True

                            Case "Segmax"
                                Dim P3dPairSeg As SupExtPoint3d.Point3dPair = GenFigures.FigSegMinMax(FigId, +1)
                                Dim AliDim As AlignedDimension = _
                                      SupExtBlockRec.AddDimAli(BlkTbl, P3dPairSeg.Item1, P3dPairSeg.Item2, String.Empty)
                                AliDim.Dimse1 = True
                                AliDim.Dimse2 = True
                        End Select
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                    Tx.Commit()
                End Using

            Case "Report"
                ' The grid is disposed when this block ends, after PromptOutput has returned.
                Using Dgv As New DataGridView
                    Dim SegMaxStr As String
                    Dim SegMinStr As String

                    Dim GapMaxStr As String
                    Dim GapMinStr As String
                    Dim CtrPntStr As String

                    Dim GapMin As Double
                    Dim GapMax As Double

                    Dim SegMin As Double
                    Dim SegMax As Double

                    With Dgv
                        ' Hiding the blank new-row and the row headers keeps the output to data
                        ' rows only.
                        .AllowUserToAddRows = False
                        .RowHeadersVisible = False
                        ' The column order must match the argument order in Rows.Add below.
                        .Columns.Add("COL000", "FigNam")
                        .Columns.Add("COL001", "VtxCnt")
                        .Columns.Add("COL002", "ClkWis")
                        .Columns.Add("COL003", "BoxWid")
                        .Columns.Add("COL004", "BoxHgt")
                        .Columns.Add("COL005", "GapMin")
                        .Columns.Add("COL006", "GapMax")
                        .Columns.Add("COL007", "SegMin")
                        .Columns.Add("COL008", "SegMax")
                        .Columns.Add("COL009", "CtrPnt")
                    End With

                    Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim BlkTbl As BlockTableRecord = _
                           SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", FigIds.Count)
                        For Each FigId As ObjectId In FigIds
                            Dim FigEnt As Entity = FigId.GetObject(OpenMode.ForRead)
                            Dim FigNamePair As GenStrings.StringPair = GenFigures.GetNameDesc(FigEnt)
                            Dim FigNam As String = FigNamePair.Item1
                            Dim VetCol As List(Of Point3d) = Vertex3dList.Points(GenFigures.GetData(FigEnt))
                            Dim FigExt As Extents3d = FigEnt.GeometricExtents

                            ' All four measures use Distance2D, so Z differences are ignored. Each
                            ' is formatted to three decimals, for example 12.34567 becomes
                            ' "12.346".
                            Dim P3dPairGap As SupExtPoint3d.Point3dPair = GenFigures.FigGapMinMax(FigId, -1)
                            GapMin = P3dPairGap.Distance2D
                            GapMinStr = GapMin.ToString("F3")

                            P3dPairGap = GenFigures.FigGapMinMax(FigId, +1)
                            GapMax = P3dPairGap.Distance2D
                            GapMaxStr = GapMax.ToString("F3")

                            Dim P3dPairSeg As SupExtPoint3d.Point3dPair = GenFigures.FigSegMinMax(FigId, -1)
                            SegMin = P3dPairSeg.Distance2D
                            SegMinStr = SegMin.ToString("F3")

                            P3dPairSeg = GenFigures.FigSegMinMax(FigId, +1)
                            SegMax = P3dPairSeg.Distance2D
                            SegMaxStr = SegMax.ToString("F3")

                            CtrPntStr = _
                                SupExtPoint3d.ToStringXYZ( _
                                    SupExtPoint3d.Centroid(VetCol, SupExtPoint3d.CentroidMethod.AlwaysInside), "F3")

                            ' VtxCnt is the number of points in VetCol, and ClkWis is whatever
                            ' Clockwise returns for those points.
                            Dgv.Rows.Add( _
                                FigNam, VetCol.Count, _
                                SupExtPoint3d.Clockwise(VetCol), _
                                SupExtExtents3d.Width(FigExt).ToString("F3"), _
                                SupExtExtents3d.Height(FigExt).ToString("F3"), _
                                GapMinStr, GapMaxStr, SegMinStr, SegMaxStr, _
                                CtrPntStr)

                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        Tx.Commit()
                    End Using
                    ' The grid is shown only after the transaction has been committed and closed.
                    SupExtDataGrid.PromptOutput(Dgv)
                End Using

            ' eXit does nothing more, although the choice has already been stored as the next
            ' default.
            Case "eXit"

        End Select
    End Sub

    ''' <summary>
    ''' Changes one picked figure using a start and end point, with endpoint snapping forced on only
    ''' for the two picks.
    ''' </summary>
    Public Sub Straighten()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim FigRes As PromptEntityResult
        Dim FigOpt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        Dim FigTyp As New List(Of TypedValue)
        With FigTyp
            .Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        End With
        ' GetEntity does not apply FigTyp. That list is used only by the type check on the next
        ' line.
        FigRes = SupExtEditor.ActEdt.GetEntity(FigOpt)
        If (FigRes.Status <> PromptStatus.OK) Then Exit Sub
        ' The filter string is split on commas and compared with the DXF name of the picked
        ' object's class. Any other type ends the command silently.
        If Array.IndexOf(FigTyp(0).Value.ToString.Split(","c), FigRes.ObjectId.ObjectClass.DxfName) < 0 Then Exit Sub

        Dim OriDwg As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using OrgTrn As Transaction = OriDwg.TransactionManager.StartTransaction
            ' The current snap mode is saved so it can be put back on every exit path through
            ' BadRes.
            Dim Osmode As Int16 = Application.GetSystemVariable("OSMODE")
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap set to EndPoint ...", True)
            ' An OSMODE value of 1 leaves only endpoint snap active.
            Application.SetSystemVariable("OSMODE", 1)

            Dim OriOpt As New PromptPointOptions(vbCrLf & "DS> Start Point:")
            Dim OriRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(OriOpt)
            ' Cancelling jumps to BadRes, so OSMODE is still restored and the temporary graphics
            ' are cleared.
            If (OriRes.Status <> PromptStatus.OK) Then GoTo BadRes
            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, OriRes.Value, 10)

            Dim EndOpt As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
            ' The end prompt rubber-bands from the start point.
            EndOpt.UseBasePoint = True
            EndOpt.BasePoint = OriRes.Value
            Dim EndRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(EndOpt)
            If (EndRes.Status <> PromptStatus.OK) Then GoTo BadRes
            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, EndRes.Value, 10)

            GenFigures.FigStraighten(FigRes.ObjectId, OriRes.Value, EndRes.Value)

' Both the success path and the cancel path come through here.
BadRes:
            Application.SetSystemVariable("OSMODE", Osmode)
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            OrgTrn.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Bearings are in degrees, clockwise from north: North 0, East 90, South 180, West 270. CLOINT
    ''' records how the loop ended. 1 means Close, 0 means a status other than OK, keyword or None,
    ''' and -1 means Enter or still running.
    ''' </summary>
    Public Sub Traverse()
        Dim ORIOPT As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
        Dim ORIRES As PromptPointResult
        ORIRES = SupExtEditor.ActEdt.GetPoint(ORIOPT)
        If (ORIRES.Status <> PromptStatus.OK) Then Exit Sub
        Dim ANGRAD As Double = 0D
        Dim CLOINT As Int32 = -1
        Dim CLOLIC As Boolean = False
        Dim PNT3D As Point3d = ORIRES.Value
        SupExtEditor.DrawPointer(SupExtEditor.ActEdt, PNT3D, ANGRAD, 10)
        ' The list always starts with the picked point, which stays first through any Undo.
        Dim V3dLst As List(Of Point3d) = _
            New List(Of Point3d)(New Point3d() {PNT3D})
        Using FigTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            While Not CLOLIC
                Dim DstOpt As New PromptDistanceOptions(vbCrLf & "DS> Enter Distance or :")
                With DstOpt
                    .Keywords.Add("Angle")
                    .Keywords.Add("Close")
                    .Keywords.Add("Flip")
                    .Keywords.Add("Left")
                    .Keywords.Add("Right")
                    .Keywords.Add("North")
                    .Keywords.Add("South")
                    .Keywords.Add("East")
                    .Keywords.Add("West")
                    ' Undo is offered only when at least one leg exists, so it can never remove
                    ' the start point.
                    If V3dLst.Count > 1 Then .Keywords.Add("Undo")
                    ' AllowNone makes Enter return PromptStatus.None, which ends the loop.
                    .AllowNone = True
                End With

                Dim DstRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(DstOpt)
                ' The temporary graphics are wiped after each prompt, so every leg is redrawn. n
                ' points give n-1 segments.
                SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                If V3dLst.Count > 1 Then
                    For PNTIDX As Int32 = 0 To V3dLst.Count - 2
                        SupExtEditor.DrawLine(SupExtEditor.ActEdt, V3dLst(PNTIDX + 0), V3dLst(PNTIDX + 1), 1)
                    Next
                End If

                Select Case DstRes.Status
                    Case PromptStatus.Keyword
                        Select Case DstRes.StringResult.ToUpper
                            Case "ANGLE"
                                Dim ANGOPT As New PromptAngleOptions(vbCrLf & "DS> Enter or Pick Two Points for New Angle Direction:")
                                ANGOPT.BasePoint = PNT3D
                                ANGOPT.UseBasePoint = True
                                Dim ANGRES As PromptDoubleResult = SupExtEditor.ActEdt.GetAngle(ANGOPT)
                                ' The picked angle is converted through GenMath.Math2Azimuth. If
                                ' the prompt is cancelled, the old bearing is kept.
                                If ANGRES.Status = PromptStatus.OK Then ANGRAD = GenMath.Math2Azimuth(ANGRES.Value)

                            Case "CLOSE"
                                CLOLIC = True
                                CLOINT = 1
                            Case "EAST"
                                ANGRAD = 90.0
                            Case "FLIP"
                                ' Flip, Left and Right are relative to the current bearing. North,
                                ' South, East and West set it outright.
                                ANGRAD = ANGRAD + 180.0
                            Case "LEFT"
                                ANGRAD = ANGRAD - 90.0
                            Case "NORTH"
                                ANGRAD = 0.0
                            Case "RIGHT"
                                ANGRAD = ANGRAD + 90.0
                            Case "SOUTH"
                                ANGRAD = 180.0
                            Case "UNDO"
                                ' After the last point is removed, the new last point becomes the
                                ' current point and the remaining legs are redrawn.
                                If V3dLst.Count > 0 Then
                                    V3dLst.RemoveAt(V3dLst.Count - 1)
                                    PNT3D = V3dLst(V3dLst.Count - 1)
                                    SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                                    If V3dLst.Count > 1 Then
                                        For PNTIDX As Int32 = 0 To V3dLst.Count - 2
                                            SupExtEditor.DrawLine(SupExtEditor.ActEdt, V3dLst(PNTIDX + 0), V3dLst(PNTIDX + 1), 1)
                                        Next
                                    End If
                                End If
                            Case "WEST"
                                ANGRAD = 270.0
                        End Select

                        ' The bearing is wrapped back into range. For example, 0 then Left gives
                        ' -90, which becomes 270, and 300 then Right gives 390, which becomes 30.
                        ' Exactly 360 is left as it is.
                        If Not CLOLIC Then
                            If ANGRAD < 0.0 Then
                                ANGRAD = 360.0 - Math.Abs(ANGRAD)
                            ElseIf ANGRAD > 360.0 Then
                                ANGRAD = ANGRAD - 360.0
                            End If
                        End If
                    Case PromptStatus.OK
                        Dim DIST3D As Double = DstRes.Value
                        ' The new point is found by moving the given distance from the current
                        ' point along the current bearing.
                        Dim ENDPNT As Point3d = _
                            SupExtMath.PntPolar(PNT3D, ANGRAD, DIST3D, Double.MinValue)
                        SupExtEditor.DrawLine(SupExtEditor.ActEdt, PNT3D, ENDPNT, 1)
                        V3dLst.Add(ENDPNT)
                        ' The end point becomes the base for the next leg and for the pointer.
                        PNT3D = ENDPNT
                    Case PromptStatus.None
                        CLOLIC = True
                        CLOINT = -1
                    Case Else
                        CLOLIC = True
                        CLOINT = +0
                End Select
                ' The direction pointer is redrawn at the current point and bearing on every pass,
                ' including after Undo.
                SupExtEditor.DrawPointer(SupExtEditor.ActEdt, PNT3D, ANGRAD, 10)
            End While
            ' A polyline is written only if the loop did not end with CLOINT at -1 and at least
            ' one leg was entered.
            If CLOINT > -1 AndAlso V3dLst.Count > 1 Then
                Dim FigLin As ObjectId = ObjectId.Null
                Using LnwTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim BlkTbl As BlockTableRecord = _
                        SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    Using FigPol As New Autodesk.AutoCAD.DatabaseServices.Polyline(V3dLst.Count)
                        FigPol.SetDatabaseDefaults()
                        For VtxIdx As Int32 = 0 To V3dLst.Count - 1
                            ' Each vertex is flattened to 2D with zero bulge and zero widths, so
                            ' every segment is straight.
                            FigPol.AddVertexAt(VtxIdx, SupExtPoint3d.To2D(V3dLst(VtxIdx)), 0, 0, 0)
                        Next
                        ' Plinegen keeps the linetype pattern continuous across the vertices.
                        FigPol.Plinegen = True
                        ' The polyline is closed only when the loop ended with the Close keyword.
                        FigPol.Closed = IIf(CLOINT = 1, True, False)
                        BlkTbl.AppendEntity(FigPol)
                        LnwTrn.AddNewlyCreatedDBObject(FigPol, True)
                        FigLin = FigPol.ObjectId
                    End Using
                    ' The inner transaction commits first, then the outer one.
                    LnwTrn.Commit()
                End Using
            End If
            FigTrn.Commit()
        End Using
        ' Any pointer and leg graphics still showing are cleared once the polyline is written or
        ' skipped.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
    End Sub

    ''' <summary>
    ''' Sets the command help text and does nothing else.
    ''' </summary>
    Public Sub VertexAdd()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    End Sub

End Module
