' Four interactive AutoCAD commands work on drawing figures: relocating one end of a picked
' segment, selecting figures by area, elevation or length bounds, turning figures to a chosen
' rotation, and snapping figure vertices onto nearby survey points. Each command prompts through
' the active editor and saves the option it accepts under a MapWorks registry key, which becomes
' the default offered the next time. The editing commands read a figure's vertices as a Vertex3d
' list with GenFigures.GetData, change them, and write them back with GenFigures.SetData, or they
' call GenFigures helpers by ObjectId. All database work happens inside one transaction per
' command, which is committed at the end.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Module FigCmdUtils

    ''' <summary>
    ''' Lets the user pick a segment of an open Line or 3D polyline and move the segment's vertex
    ''' nearest the pick while the other vertex stays fixed. The new position comes from a requested
    ''' 3D segment length, from a target elevation along the segment's current slope, or from the
    ''' segment's intersection with a chosen surface. Closed figures, and figures rejected by
    ''' Vertex3dList.ClosesBad, are reported and left unchanged.
    ''' </summary>
    Public Sub Segment()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim PntEnt As PromptEntityOptions
        Dim EntRes As PromptEntityResult
        Dim FigObj As ObjectId
        Dim OnSegDec As Double
        Dim OnSegInt As Double
        Dim OnSegEnd As Integer
        Dim OnSegSta As Integer
        Dim OnSegSP0 As Point3d
        Dim OnSegSP1 As Point3d
        Dim OnSegAzm As Double
        Dim OnSegDis As Double
        Dim TheLin3d As Double
        Dim PickPnt As Point3d
        Dim ActEdt As Editor
        Dim PrcMth As PromptKeywordOptions
        Dim PrcMthRes As PromptResult
        Dim DblOpt As PromptDoubleOptions
        Dim DblRes As PromptDoubleResult
        Dim OnVerAdd As Double
        Dim OnHorAdd As Double
        Dim SegDis2D As Double
        Dim SegDis3D As Double
        Dim TmpPneEle As Double
        Dim SurInfo As Surfaces.SurfaceInfo
        Dim IntPt3d As Point3d
        Dim DxoFig As List(Of Vertex3d)
        ' Only the Elevation method on a flat segment clears this, which keeps the unchanged
        ' vertex list from being written back.
        Dim AllOk As Boolean = True
        Dim ActDbs As Database
        '---------------------------------------------------------------------------------------------------------------------
        ActEdt = SupExtEditor.ActEdt()
        ActDbs = SupExtDatabase.ActDbs()
        '---------------------------------------------------------------------------------------------------------------------
        '--Setup Prompt.
        PntEnt = New PromptEntityOptions(vbLf & "DS> Select Figure Segment:")
        ' AutoCAD requires the reject message to be set before AddAllowedClass is called;
        ' otherwise AddAllowedClass throws.
        PntEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' The True argument asks for an exact class match, so only Line and Polyline3d objects
        ' themselves are accepted, not their subclasses.
        PntEnt.AddAllowedClass(GetType(Line), True)
        PntEnt.AddAllowedClass(GetType(Polyline3d), True)
        EntRes = ActEdt.GetEntity(PntEnt)

        If EntRes.Status = PromptStatus.OK Then
            FigObj = EntRes.ObjectId
            PickPnt = EntRes.PickedPoint

            ' The figure is opened for write because the chosen method may rewrite its vertices in
            ' this same transaction.
            Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim FigEnt As Entity
                FigEnt = TrnAct.GetObject(FigObj, OpenMode.ForWrite)

                If Not SupExtEntity.IsClosed(FigEnt) Then
                    DxoFig = GenFigures.GetData(FigEnt)

                    If Not Vertex3dList.ClosesBad(DxoFig) Then
                        ' The result is a fractional segment position at the pick point: the whole
                        ' part picks the segment and the fraction gives how far along it the pick
                        ' falls.
                        OnSegDec = SupExtCurve.Segment(FigEnt, PickPnt)
                        OnSegInt = OnSegDec - Fix(OnSegDec)
                        ' The vertex nearer the pick becomes OnSegSta, the one that moves. For
                        ' example, 2.3 gives Sta 2 and End 3, 2.7 gives Sta 3 and End 2, and an
                        ' exact 2.0 gives Sta 2 and End 1. An exact 0 fails the > 0 test and falls
                        ' to the next branch, giving Sta 0 and End 1.
                        If OnSegInt = 0 AndAlso OnSegDec > 0 Then
                            OnSegSta = Fix(OnSegDec) - 0
                            OnSegEnd = Fix(OnSegDec) - 1
                        ElseIf OnSegInt < 0.5 Then
                            OnSegSta = Fix(OnSegDec) + 0
                            OnSegEnd = Fix(OnSegDec) + 1
                        Else
                            OnSegSta = Fix(OnSegDec) + 1
                            OnSegEnd = Fix(OnSegDec) + 0
                        End If
                        ' SP0 is the vertex that will move and SP1 the fixed vertex. The code
                        ' below measures azimuth, horizontal-flag distance and slope with SP1 as
                        ' the first argument.
                        OnSegSP0 = DxoFig(OnSegSta).Point
                        OnSegSP1 = DxoFig(OnSegEnd).Point
                        OnSegAzm = SupExtMath.Azimuth(OnSegSP1, OnSegSP0)
                        OnSegDis = SupExtMath.Distance(OnSegSP1, OnSegSP0, False)
                        TheLin3d = SupExtPoint3d.SlopeTo(OnSegSP1, OnSegSP0)

                        ' The optional glyphs mark the fixed vertex with a dot, the pick with a
                        ' plus, and the movable vertex with an arrow along the segment's azimuth.
                        ' They are cleared after the method finishes.
                        If MapDefault.DisGlyTog Then
                            SupExtEditor.DrawDot(ActEdt, OnSegSP1, 10)
                            SupExtEditor.DrawPlus(ActEdt, PickPnt, 10)
                            SupExtEditor.DrawArrow(ActEdt, OnSegSP0, OnSegAzm, 10)
                        End If

                        PrcMth = New PromptKeywordOptions(vbNewLine & "DS> Method:")
                        PrcMth.Keywords.Add("Distance")
                        PrcMth.Keywords.Add("Elevation")
                        PrcMth.Keywords.Add("Surface")
                        ' The last method chosen is read back as the default and saved again just
                        ' below once a keyword is accepted.
                        PrcMth.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", "FigExtEnd", "PrcMth", "Elevation"))
                        PrcMthRes = ActEdt.GetKeywords(PrcMth)
                        If PrcMthRes.Status = PromptStatus.OK Or PrcMthRes.Status = PromptStatus.Keyword Then
                            GenRegistry.RegPutValue("MapWorks", "FigExtEnd", "PrcMth", PrcMthRes.StringResult)
                            Select Case PrcMthRes.StringResult.ToUpper
                                Case "DISTANCE"
                                    ' The 3D length is shown so the user can type a new 3D length
                                    ' relative to it.
                                    SegDis3D = SupExtMath.Distance(OnSegSP1, OnSegSP0, True)
                                    SupExtEditor.EchoString(ActEdt, "DS> Current Segment (3D): " & SegDis3D.ToString("0.000"), True)
                                    DblOpt = New PromptDoubleOptions(vbNewLine & "DS> Distance (3D):")
                                    DblRes = ActEdt.GetDouble(DblOpt)
                                    If DblRes.Status = PromptStatus.OK Then
                                        ' SegDis2D holds the ratio of 3D length to the False-flag
                                        ' distance, not a length. Example: a horizontal run of 4
                                        ' that rises 3 has a 3D length of 5 and a ratio of 1.25.
                                        ' An entered 10 becomes a polar distance of 8, and the new
                                        ' Z is SP1.Z + 3 × (8 / 4) = SP1.Z + 6. The segment keeps
                                        ' its slope while growing to a 3D length of 10.
                                        SegDis2D = SegDis3D / OnSegDis
                                        OnVerAdd = OnSegSP0.Z - OnSegSP1.Z
                                        TmpPneEle = DblRes.Value / SegDis2D
                                        ' OnSegDec is reused here to hold the new vertex
                                        ' elevation.
                                        OnSegDec = OnSegSP1.Z + (OnVerAdd * (TmpPneEle / OnSegDis))
                                        ' PntPolar steps from the fixed vertex along the segment
                                        ' azimuth, so the moved vertex stays on the segment's
                                        ' bearing.
                                        DxoFig(OnSegSta).Point = SupExtMath.PntPolar(OnSegSP1, OnSegAzm, TmpPneEle, OnSegDec)
                                    End If
                                Case "ELEVATION"
                                    ' A zero slope would make the division below divide by zero,
                                    ' so flat segments are refused.
                                    If TheLin3d <> 0 Then
                                        DblOpt = New PromptDoubleOptions(vbNewLine & "DS> Elevation:")
                                        DblOpt.DefaultValue = OnSegSP0.Z
                                        DblRes = ActEdt.GetDouble(DblOpt)
                                        If DblRes.Status = PromptStatus.OK Then

                                            ' The vertex slides along the existing slope until it
                                            ' reaches the requested elevation. Example: with a
                                            ' slope of 0.5, a current elevation of 10 and an
                                            ' entered 12, the rise is 2 and the horizontal run
                                            ' grows by 4, so the polar distance becomes OnSegDis +
                                            ' 4.
                                            OnVerAdd = DblRes.Value - OnSegSP0.Z
                                            OnHorAdd = OnVerAdd / TheLin3d
                                            TmpPneEle = OnSegDis + OnHorAdd

                                            Dim NewEleLoc As Point3d
                                            NewEleLoc = SupExtMath.PntPolar(OnSegSP1, OnSegAzm, TmpPneEle, DblRes.Value)
                                            DxoFig(OnSegSta).Point = NewEleLoc

                                        End If
                                    Else
                                        SupExtEditor.EchoString(ActEdt, "DS> Flat Segment, Elevation Option Not Applicable !!!", True)
                                        AllOk = False
                                    End If
                                Case "SURFACE"
                                    ' The surface is intersected with the line through the fixed
                                    ' and movable vertices. The vertex changes only when the
                                    ' returned point passes SupExtPoint3d.IsValid.
                                    SurInfo = Surfaces.EditorSelect()
                                    If SurInfo.ValRes Then
                                        IntPt3d = Surfaces.Intersection(SurInfo.SurNam, OnSegSP1, OnSegSP0)
                                        If SupExtPoint3d.IsValid(IntPt3d) Then
                                            DxoFig(OnSegSta).Point = IntPt3d
                                            SupExtEditor.EchoString(ActEdt, "DS> Insersect: " & SupExtPoint3d.ToStringXYZ(IntPt3d, "0.00"), True)
                                        End If
                                    End If
                            End Select
                            ' If a value prompt or the surface pick is cancelled, DxoFig is still
                            ' unchanged here, so SetData writes back the same vertices.
                            If AllOk Then
                                GenFigures.SetData(FigEnt, DxoFig)
                            End If

                        End If
                    Else
                        ' Reached when the figure's vertex data fails the ClosesBad check. No
                        ' method prompt is shown.
                        SupExtEditor.EchoString(ActEdt, "DS> Selected Figure Is Improperly Closed !!!", True)
                    End If

                    ' The glyphs are drawn only inside this open-figure branch, so they are
                    ' cleared only here.
                    If MapDefault.DisGlyTog Then
                        SupExtEditor.DrawClear(ActEdt)
                    End If
                Else
                    SupExtEditor.EchoString(ActEdt, "DS> Selected Figure Is Closed !!!", True)
                End If

                ' The commit runs whatever branch was taken, including the rejected and cancelled
                ' ones.
                TrnAct.Commit()
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Builds a new pickfirst selection from a user selection set, keeping the figures whose 2D
    ''' area, vertex elevations or 2D length fall within bounds the user enters. Nothing in the
    ''' drawing is modified. Only the editor's selection and the saved method choice change.
    ''' </summary>
    Public Sub SelectBy()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim SelFigIds As List(Of ObjectId)
        Dim SelSetPrp As SelectionFilter
        Dim FigTypLst As List(Of TypedValue)
        Dim SelectRes As PromptSelectionResult
        Dim DblOpt As PromptDoubleOptions
        Dim DblRes As PromptDoubleResult
        Dim DblMaxRes As PromptDoubleResult
        Dim MinAre As Double
        Dim MaxAre As Double
        Dim OnAreVal As Double
        Dim AreSetOk As Boolean
        Dim TrnAct As Transaction
        Dim FigObjId As ObjectId
        Dim PrcMth As PromptKeywordOptions
        Dim PrcMthRes As PromptResult
        '---------------------------------------------------------------------------------------------------------------------
        '--Initialize.
        SelFigIds = New List(Of ObjectId)
        SupExtEditor.ActEdt().WriteMessage(vbLf & "DS> Select Figures To Evaluate ...")
        '--Set figure type list.
        FigTypLst = New List(Of TypedValue)
        ' DXF group code 0 filters by entity type name. The comma list lets any of these types be
        ' selected.
        FigTypLst.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

        SelSetPrp = New SelectionFilter(FigTypLst.ToArray())
        SelectRes = SupExtEditor.ActEdt.GetSelection(SelSetPrp)

        If SelectRes.Status = PromptStatus.OK Then
            PrcMth = New PromptKeywordOptions(vbNewLine & "DS> Method:")
            PrcMth.Keywords.Add("Area")
            PrcMth.Keywords.Add("Elevation")
            PrcMth.Keywords.Add("Length")
            ' The last method chosen is read as the default and saved once the user accepts a
            ' keyword.
            PrcMth.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", "FigSelCmd", "PriOpt", "Area"))
            PrcMthRes = SupExtEditor.ActEdt.GetKeywords(PrcMth)
            If PrcMthRes.Status = PromptStatus.OK Or PrcMthRes.Status = PromptStatus.Keyword Then

                GenRegistry.RegPutValue("MapWorks", "FigSelCmd", "PriOpt", PrcMthRes.StringResult)

                Select Case PrcMthRes.StringResult.ToUpper
                    Case "AREA"
                        AreSetOk = False
                        DblOpt = New PromptDoubleOptions(vbNewLine & "DS> Minimum Area:")
                        ' The default bounds of 0 and Int32.MaxValue accept every figure whose
                        ' area is not negative.
                        DblOpt.DefaultValue = 0.0
                        DblRes = SupExtEditor.ActEdt.GetDouble(DblOpt)
                        If DblRes.Status = PromptStatus.OK Then

                            DblOpt = New PromptDoubleOptions(vbNewLine & "DS> Maximum Area:")
                            DblOpt.DefaultValue = Int32.MaxValue
                            DblMaxRes = SupExtEditor.ActEdt.GetDouble(DblOpt)
                            If DblMaxRes.Status = PromptStatus.OK Then

                                MaxAre = DblMaxRes.Value
                                MinAre = DblRes.Value

                                AreSetOk = True

                            End If
                        End If

                        'Iterate through figures and test lines, polylines, and polygons to conform to the area bounds.
                        If AreSetOk Then
                            ' The figures are opened through ObjectId.GetObject, which relies on
                            ' this transaction being the top transaction.
                            TrnAct = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                            Dim OnFigEnt As Curve
                            Using (TrnAct)
                                For Each FigObjId In SelectRes.Value.GetObjectIds()
                                    ' Selected entities that are not Curve objects cannot be
                                    ' measured, so the cast skips them.
                                    OnFigEnt = TryCast(FigObjId.GetObject(OpenMode.ForRead), Curve)
                                    If OnFigEnt Is Nothing Then Continue For
                                    OnAreVal = SupExtCurve.Area2D(OnFigEnt)
                                    ' Both bounds are inclusive. With bounds 10 and 20, areas of
                                    ' 10 and 20 are kept and 20.001 is dropped.
                                    If OnAreVal >= MinAre Then
                                        If OnAreVal <= MaxAre Then
                                            SelFigIds.Add(FigObjId)
                                        End If
                                    End If
                                Next
                                TrnAct.Commit()
                            End Using
                        End If
                    Case "ELEVATION"
                        'Get object bounds.
                        Dim HowToSel As PromptKeywordOptions
                        Dim HowToRes As PromptResult
                        Dim ElevOkay As Boolean
                        Dim MinPic As Double
                        Dim MaxPic As Double
                        ' Flat needs no bounds. Range asks for a minimum and a maximum, and
                        ' cancelling either leaves ElevOkay false so no figure is tested.
                        HowToSel = New PromptKeywordOptions(vbNewLine & "DS> Option:")
                        HowToSel.Keywords.Add("Flat")
                        HowToSel.Keywords.Add("Range")
                        HowToRes = SupExtEditor.ActEdt.GetKeywords(HowToSel)
                        If HowToRes.Status = PromptStatus.OK Or HowToRes.Status = PromptStatus.Keyword Then
                            ElevOkay = True
                            If HowToRes.StringResult.ToUpper = "RANGE" Then
                                ElevOkay = False
                                DblOpt = New PromptDoubleOptions(vbNewLine & "DS> Minimum Elevation:")
                                ' The Int32 limits act as open-ended defaults for the range.
                                DblOpt.DefaultValue = Int32.MinValue
                                DblRes = SupExtEditor.ActEdt.GetDouble(DblOpt)
                                If DblRes.Status = PromptStatus.OK Then

                                    DblOpt = New PromptDoubleOptions(vbNewLine & "DS> Maximum Elevation:")
                                    DblOpt.DefaultValue = Int32.MaxValue
                                    DblMaxRes = SupExtEditor.ActEdt.GetDouble(DblOpt)
                                    If DblMaxRes.Status = PromptStatus.OK Then

                                        MaxPic = DblMaxRes.Value
                                        MinPic = DblRes.Value

                                        ElevOkay = True

                                    End If
                                End If
                            End If
                        End If

                        'Iterate through figures and test lines, polylines, and polygons to conform to the elevation bounds.
                        If ElevOkay Then
                            TrnAct = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                            Dim OnEntEnt As Entity
                            Dim OnAllVer As List(Of Vertex3d)
                            Dim OnAllEle As List(Of Double)
                            Dim OnEleMin As Double
                            Dim OnEleMax As Double
                            Using (TrnAct)
                                For Each FigObjId In SelectRes.Value.GetObjectIds()
                                    OnEntEnt = FigObjId.GetObject(OpenMode.ForRead)
                                    ' Elevations come from every vertex of the figure, not from
                                    ' its extents.
                                    OnAllVer = GenFigures.GetData(OnEntEnt)
                                    OnAllEle = Vertex3dList.Elevations(OnAllVer)
                                    OnEleMin = GenDouble.Minimum(OnAllEle)
                                    OnEleMax = GenDouble.Maximum(OnAllEle)
                                    If HowToRes.StringResult.ToUpper = "FLAT" Then
                                        ' Flat means the lowest and highest vertex elevations are
                                        ' exactly equal. No tolerance is applied.
                                        If OnEleMin.Equals(OnEleMax) Then
                                            SelFigIds.Add(FigObjId)
                                        End If
                                    ElseIf HowToRes.StringResult.ToUpper = "RANGE" Then
                                        ' A figure qualifies only when all its vertex elevations
                                        ' lie inside the inclusive range. With a range of 100 to
                                        ' 110, vertices at 99 and 105 fail.
                                        If OnEleMin >= MinPic Then
                                            If OnEleMax <= MaxPic Then
                                                SelFigIds.Add(FigObjId)
                                            End If
                                        End If
                                    End If
                                Next
                                TrnAct.Commit()
                            End Using

                        End If
                    Case "LENGTH"
                        ' The area variables and flag are reused here to hold the length bounds.
                        AreSetOk = False
                        DblOpt = New PromptDoubleOptions(vbNewLine & "DS> Minimum Length:")
                        DblOpt.DefaultValue = 0.0
                        DblRes = SupExtEditor.ActEdt.GetDouble(DblOpt)
                        If DblRes.Status = PromptStatus.OK Then

                            DblOpt = New PromptDoubleOptions(vbNewLine & "DS> Maximum Length:")
                            DblOpt.DefaultValue = Int32.MaxValue
                            DblMaxRes = SupExtEditor.ActEdt.GetDouble(DblOpt)
                            If DblMaxRes.Status = PromptStatus.OK Then

                                MaxAre = DblMaxRes.Value
                                MinAre = DblRes.Value

                                AreSetOk = True

                            End If
                        End If

                        'Iterate through figures and test lines, polylines, and polygons to conform to the length bounds.
                        If AreSetOk Then
                            TrnAct = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                            Dim OnFigEnt As Curve
                            Dim OnLenVal As Double
                            Using (TrnAct)
                                For Each FigObjId In SelectRes.Value.GetObjectIds()
                                    OnFigEnt = TryCast(FigObjId.GetObject(OpenMode.ForRead), Curve)
                                    If OnFigEnt Is Nothing Then Continue For
                                    ' The inclusive bound test matches the area case but uses the
                                    ' 2D length.
                                    OnLenVal = SupExtCurve.Length2D(OnFigEnt)
                                    If OnLenVal >= MinAre Then
                                        If OnLenVal <= MaxAre Then
                                            SelFigIds.Add(FigObjId)
                                        End If
                                    End If
                                Next
                                TrnAct.Commit()
                            End Using
                        End If
                End Select
            End If
        End If

        ' This runs even when a prompt was cancelled, so a cancel also reports that no figures
        ' qualified.
        If SelFigIds.Count > 0 Then
            SupExtEditor.SetSelection(SupExtEditor.ActEdt, SelFigIds)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & SelFigIds.Count & ") Figures Selected", True)
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Qualifying Figures Found !!!", True)
        End If

    End Sub

    ''' <summary>
    ''' Reverses selected figures whose rotation differs from the requested one, and counts closed
    ''' and open figures that were reversed. Figures with a rounded area of zero ignore the
    ''' requested rotation and are reversed only when their first point lies east of their last, so
    ''' they end up running west to east.
    ''' </summary>
    Public Sub SetClkWise()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim ActDbs As Database
        Dim SelFig As SelectionFilter
        Dim FigTypSet As List(Of TypedValue)
        Dim PntSelRes As PromptSelectionResult
        Dim ClsFigs As Integer
        Dim OpnFigs As Integer
        Dim GoClkWse As Boolean
        Dim KeyOptRes As PromptResult
        Dim KeyOptDef As PromptKeywordOptions
        Dim TrnAct As Transaction
        Dim FigEnt As Entity
        Dim FigVerIds As List(Of Vertex3d)
        Dim FigVerPts As List(Of Point3d)
        Dim FigAreval As Double
        Dim WstPntPos As Point3d
        Dim EstPntPos As Point3d

        '--Initialize.
        ClsFigs = 0
        OpnFigs = 0
        ActDbs = SupExtDatabase.ActDbs()

        '--Set figure type list.
        FigTypSet = New List(Of TypedValue)
        ' Removing "ARC," leaves the filter LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE.
        FigTypSet.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE".Replace("ARC,", "")))

        '--Get figures that you want to set direction clockwise or counterclockwise.
        SelFig = New SelectionFilter(FigTypSet.ToArray())
        PntSelRes = SupExtEditor.ActEdt().GetSelection(SelFig)

        If PntSelRes.Status = PromptStatus.OK Then

            KeyOptDef = New PromptKeywordOptions(vbNewLine & "DS> Set Direction to:")
            KeyOptDef.Keywords.Add("clockWise")
            KeyOptDef.Keywords.Add("Counterclockwise")
            KeyOptDef.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", "FigSetClk", "PriOpt", "clockWise"))
            KeyOptRes = SupExtEditor.ActEdt.GetKeywords(KeyOptDef)
            If KeyOptRes.Status = PromptStatus.OK Or KeyOptRes.Status = PromptStatus.Keyword Then
                GenRegistry.RegPutValue("MapWorks", "FigSetClk", "PriOpt", KeyOptRes.StringResult)
                ' The exact-case comparison works because the keyword result is returned in the
                ' spelling given to Keywords.Add.
                GoClkWse = CBool(IIf(KeyOptRes.StringResult = "clockWise", True, False))

                TrnAct = ActDbs.TransactionManager.StartTransaction()
                Using TrnAct

                    For Each ObjIdFig As ObjectId In PntSelRes.Value.GetObjectIds()
                        FigEnt = TrnAct.GetObject(ObjIdFig, OpenMode.ForWrite)
                        FigVerIds = GenFigures.GetData(FigEnt)
                        FigVerPts = Vertex3dList.Points(FigVerIds)
                        ' Rounding to five decimals makes nearly collinear vertex lists count as
                        ' zero area and go through the direction-by-X branch.
                        FigAreval = GenDouble.RoundTo(SupExtPoint3d.Area(FigVerPts), 5)

                        ' Example: a line from X 100 to X 50 is reversed, while one from X 50 to X
                        ' 100 is left as it is. Equal X values cause no change.
                        If FigAreval = 0 Then
                            WstPntPos = SupExtPoint3d.First(FigVerPts)
                            EstPntPos = SupExtPoint3d.Last(FigVerPts)
                            If WstPntPos.X > EstPntPos.X Then
                                GenFigures.FigReverse(ObjIdFig)
                                OpnFigs += 1
                            End If
                        Else
                            ' Only figures whose current rotation differs from the requested one
                            ' are reversed.
                            If SupExtPoint3d.Clockwise(FigVerPts) <> GoClkWse Then
                                GenFigures.FigReverse(ObjIdFig)
                                If SupExtEntity.IsClosed(FigEnt) Then
                                    ' FigVerPts was captured before the reversal, so this restores
                                    ' the closed figure's original first vertex as its starting
                                    ' point.
                                    GenFigures.FigOrigin(ObjIdFig, FigVerPts(0))
                                    ClsFigs += 1
                                Else
                                    OpnFigs += 1
                                End If
                            End If
                        End If
                    Next
                    TrnAct.Commit()
                End Using
                ' The counts include only figures that were reversed. Figures already in the
                ' requested orientation are not counted.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processed (" & ClsFigs & ") Closed Figures, (" & OpnFigs & ") Open Figures.", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves each vertex of the selected figures onto the closest survey point found near the
    ''' figure, when that point lies within a user tolerance. For every figure, candidate points are
    ''' gathered from the figure's extents widened by the tolerance. Each vertex is then compared
    ''' against every candidate, and the vertex list is written back when a vertex moved or when
    ''' "Grade Remaining Points" is Yes.
    ''' </summary>
    Public Sub VertexSnap()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim SelFig As SelectionFilter
        Dim FigTypSet As List(Of TypedValue)
        Dim PntSelRes As PromptSelectionResult
        Dim SnpTolOpt As PromptDistanceOptions
        Dim SnpTolRes As PromptDoubleResult
        Dim GrdRemOpt As PromptKeywordOptions
        Dim GrdRemRes As PromptResult
        Dim FigEnt As Entity
        Dim FigEndGeo As Extents3d
        Dim MtcObjId As ObjectId
        Dim MatCmdLst As List(Of SurveyPoint)
        Dim DxoAllOrg As List(Of Vertex3d)
        Dim DidChange As Boolean
        Dim SnpTolMin As Double
        Dim SnpTolOnn As Double
        Dim MtcCmdPos As Point3d
        Dim FigVerObj As Vertex3d
        Dim MtcPntObj As SurveyPoint
        Dim TheOnPrc As String
        '---------------------------------------------------------------------------------------------------------------------
        '--Initialize.
        TheOnPrc = "FigSnpPts"
        '---------------------------------------------------------------------------------------------------------------------

        Using TrnAct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            '--Set figure type list.
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
            FigTypSet = New List(Of TypedValue)
            FigTypSet.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

            SelFig = New SelectionFilter(FigTypSet.ToArray())
            PntSelRes = SupExtEditor.ActEdt().GetSelection(SelFig)

            If PntSelRes.Status = PromptStatus.OK Then

                SnpTolOpt = New PromptDistanceOptions(vbNewLine & "DS> Snap Tolerance:")
                SnpTolOpt.AllowZero = True
                ' The previous tolerance is the default, and 0.01 is used when nothing has been
                ' saved. AllowZero lets a zero tolerance through, which snaps only vertices that
                ' lie exactly on a point.
                SnpTolOpt.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", TheOnPrc, "TolVal", 0.01))
                SnpTolRes = SupExtEditor.ActEdt.GetDistance(SnpTolOpt)

                If SnpTolRes.Status = PromptStatus.OK Then
                    GrdRemOpt = New PromptKeywordOptions(vbNewLine & "DS> Grade Remaining Points:")
                    GrdRemOpt.Keywords.Add("Yes")
                    GrdRemOpt.Keywords.Add("No")
                    GrdRemOpt.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", TheOnPrc, "GrdOpt", "No"))
                    GrdRemRes = SupExtEditor.ActEdt.GetKeywords(GrdRemOpt)
                    If GrdRemRes.Status = PromptStatus.OK Or GrdRemRes.Status = PromptStatus.Keyword Then

                        ' Settings are saved only after both prompts succeed, before any figure is
                        ' processed.
                        GenRegistry.RegPutValue("MapWorks", TheOnPrc, "TolVal", SnpTolRes.Value)
                        GenRegistry.RegPutValue("MapWorks", TheOnPrc, "GrdOpt", GrdRemRes.StringResult)

                        For Each MtcObjId In PntSelRes.Value.GetObjectIds()
                            DidChange = False
                            FigEnt = TrnAct.GetObject(MtcObjId, OpenMode.ForWrite)
                            ' The extents are widened by 10% more than the tolerance, so a point
                            ' just beyond a figure's edge but within the tolerance of a vertex is
                            ' still collected.
                            FigEndGeo = SupExtExtents3d.ExpandBy(FigEnt.GeometricExtents, SnpTolRes.Value * 1.1)
                            MatCmdLst = Points.GetCrossing(FigEndGeo)
                            DxoAllOrg = GenFigures.GetData(FigEnt)

                            For Each FigVerObj In DxoAllOrg
                                ' Resetting the minimum to Double.MaxValue for each vertex means
                                ' an empty candidate list never passes the tolerance test below.
                                MtcCmdPos = New Point3d
                                SnpTolMin = Double.MaxValue

                                For Each MtcPntObj In MatCmdLst
                                    ' The False flag is passed to DistanceTo here, the same flag
                                    ' Segment passes to Distance for its horizontal length, so the
                                    ' nearest candidate is chosen by that measure.
                                    SnpTolOnn = SupExtPoint3d.DistanceTo(FigVerObj.Point, MtcPntObj.Location, False)
                                    If SnpTolOnn < SnpTolMin Then
                                        MtcCmdPos = MtcPntObj.Location
                                        SnpTolMin = SnpTolOnn
                                    End If
                                Next
                                ' The test is inclusive. With a tolerance of 0.01, a nearest point
                                ' 0.01 away snaps and one 0.0101 away does not.
                                If SnpTolMin <= SnpTolRes.Value Then
                                    FigVerObj.Point = MtcCmdPos
                                    DidChange = True
                                End If
                            Next

                            ' With Yes, the vertex list is written back for every figure, whether
                            ' or not any vertex snapped.
                            If GrdRemRes.StringResult = "Yes" Then
                                GenFigures.SetData(FigEnt, DxoAllOrg)
                            End If

                            If DidChange Then
                                GenFigures.SetData(FigEnt, DxoAllOrg)
                            End If
                        Next
                    End If
                End If
            End If
            ' The single transaction covers the prompts and all figures, and it is committed even
            ' when a prompt was cancelled.
            TrnAct.Commit()
        End Using
    End Sub

End Module
