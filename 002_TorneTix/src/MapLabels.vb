' Adds map annotation to the active drawing: coordinate, direction-distance, curve, slope, area
' and tag labels, leaders, a line or curve table, and segment or perpendicular-offset dimensions.
' Each public command prompts the user, loads the label block it needs with
' SupExtBlockRec.LoadFromPath, and then writes entities inside a transaction it starts itself. The
' private Add* helpers never start a transaction; they use TransactionManager.TopTransaction, so
' they must be called while a caller's transaction is open. Many created entities get DSMW_UPDATE
' extended data with a short string code, and many of their ids are passed to
' AppCommand.ObjectUpdate after the commit. Commands that change OSMODE save the old value first
' and restore it once their prompt loop ends.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module MapLabels
    ''' <summary>
    ''' Places coordinate label blocks, one per picked point, until a point prompt ends with any
    ''' status other than OK. Each label is committed in its own transaction, and all new ids are
    ''' sent to AppCommand.ObjectUpdate in one call at the end.
    ''' </summary>
    Public Sub CoordBlock()
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'VALIDATE AVAILABLE BLOCK
        If Not SupExtBlockRec.LoadFromPath(GenDatFol, "LabCrdBlk") Then Exit Sub

        'VERIFY PROCESSING
        Dim AddLis As New List(Of ObjectId)
        ' The loop has no counter; only a non-OK point result leaves it, so Enter (allowed by
        ' AllowNone) or Esc ends the command.
        Do
            'GET LABEL INSERTION POINT
            Dim PtyCor As New PromptPointOptions(vbCrLf & "DS> Coordinate Point:")
            ' AllowNone lets a bare Enter return a non-OK status instead of re-prompting, which is
            ' how the user finishes the loop without cancelling.
            PtyCor.AllowNone = True
            Dim PtyRes As PromptPointResult = ActEdt.GetPoint(PtyCor)
            If PtyRes.Status <> PromptStatus.OK Then Exit Do

            'ADD LABEL TO DRAWING
            Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

                'DETREMINE ACTIVE DRAWING
                Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                'VALIDATE CORRECT BLOCK REFERENCE
                Dim Bks As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                ' The definition is opened only to read its attribute definitions below;
                ' LoadFromPath has already been checked, so the "LabCrdBlk" entry is expected to
                ' exist.
                Dim BotBlk As BlockTableRecord = Bks.Item("LabCrdBlk").GetObject(OpenMode.ForRead, False)
                ' The reference is built from the BlockTable entry directly, so its insertion
                ' point is exactly the picked point.
                Dim BotBrf As New BlockReference(PtyRes.Value, Bks.Item("LabCrdBlk"))
                BotBrf.SetDatabaseDefaults()
                ' Uniform scale equals the drawing's TEXTSIZE, so a block drawn at unit size comes
                ' out in step with the current text height. For example, TEXTSIZE 2.5 gives scale
                ' 2.5 on all three axes.
                BotBrf.ScaleFactors = New Scale3d(ActDbs.Textsize, ActDbs.Textsize, ActDbs.Textsize)
                ' The reference must be in model space and known to the transaction before
                ' attributes are appended, because AppendAttribute and FieldUpdate work on a
                ' database-resident owner.
                ModSpc.AppendEntity(BotBrf)
                Tr.AddNewlyCreatedDBObject(BotBrf, True)
                If BotBlk.HasAttributeDefinitions Then
                    ' Iterating a BlockTableRecord yields the ids of every entity in the
                    ' definition; only AttributeDefinition entries produce attribute references.
                    For Each AttDefId As ObjectId In BotBlk
                        Dim AttDefEnt As Entity = Tr.GetObject(AttDefId, OpenMode.ForWrite)
                        If TypeOf AttDefEnt Is AttributeDefinition Then
                            Dim AttDef As AttributeDefinition = AttDefEnt
                            Using AttRef As New AttributeReference()
                                AttRef.SetDatabaseDefaults()
                                ' SetAttributeFromBlock copies the definition's text and placement
                                ' and applies the reference's BlockTransform, so the attribute
                                ' follows the label's position and scale.
                                AttRef.SetAttributeFromBlock(AttDef, BotBrf.BlockTransform)
                                BotBrf.AttributeCollection.AppendAttribute(AttRef)
                                Tr.AddNewlyCreatedDBObject(AttRef, True)
                                ' Only attributes whose definitions hold fields are passed to
                                ' FieldUpdate, together with the owning reference's id.
                                If AttDef.HasFields Then SupExtAttributeRef.FieldUpdate(AttRef, BotBrf.ObjectId)
                            End Using
                        End If
                    Next AttDefId
                End If

                'SET FLAG FOR UPDATING
                SupExtDatabase.RegAppAdd(ActDbs, "DSMW_UPDATE")
                ' Extended data starts with group 1001 naming the registered application, followed
                ' by group 1000 strings; RegAppAdd above registers the name first, since XData for
                ' an unregistered application is rejected.
                Dim XDat As New ResultBuffer
                XDat.Add(New TypedValue(1001, "DSMW_UPDATE"))
                XDat.Add(New TypedValue(1000, "FU1"))
                BotBrf.XData = XDat
                ' The id is collected before Commit; ObjectIds stay valid after the transaction
                ' ends, so the batch update after the loop can still use them.
                AddLis.Add(BotBrf.ObjectId)
                Tr.Commit()

            End Using
        Loop

        'CALL FOR UDPATE
        If AddLis.Count > 0 Then Call AppCommand.ObjectUpdate(AddLis)
    End Sub

    ''' <summary>
    ''' Labels one curve segment per pick: osnaps taken from the pick point supply the points passed
    ''' to AddCrvSeg, and each label is committed and sent to AppCommand.ObjectUpdate before the
    ''' next pick.
    ''' </summary>
    Public Sub CrvLabOne()
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'VERIFY PROCESSING
        If SupExtBlockRec.LoadFromPath(GenDatFol, "LabCrvBlk") Then
            ' Any non-OK selection leaves the whole Sub with Exit Sub; nothing after the loop
            ' needs to run.
            Do
                'SELECT CURVE ENTITY
                Dim PrmAcc As New PromptEntityOptions(vbLf & "DS> Select Curve Segment:")
                PrmAcc.SetRejectMessage(vbLf & "DS> Selection Error !")
                Dim EntAce As PromptEntityResult = ActEdt.GetEntity(PrmAcc)
                If EntAce.Status <> PromptStatus.OK Then Exit Sub

                'PREPARE VARIABLES FROM CENTER POINT
                Dim LabPnt As Point3d = Point3d.Origin
                Dim CurOid As ObjectId = ObjectId.Null
                ' Every later snap starts from this nearest-point result rather than the raw pick,
                ' so all four points are taken from the same spot on the selected segment.
                Dim EndPnt As Point3d = GetOsnap(ActEdt, EntAce.PickedPoint, "_nea", True)
                Dim CntPnt As Point3d = GetOsnap(ActEdt, EndPnt, "_cen", True)
                Dim MidPnt As Point3d = GetOsnap(ActEdt, EndPnt, "_mid", True)
                Dim BegPnt As Point3d = GetOsnap(ActEdt, EndPnt, "_end", True)
                ' AngleInt gets the center, the midpoint and the endpoint; its result is the angle
                ' used below to step around the center.
                Dim IntAng As Double = AngleInt(CntPnt, MidPnt, BegPnt)
                Dim EndAng As Double = Azimuth(CntPnt, MidPnt) + 360
                Dim BegAng As Double = Azimuth(CntPnt, BegPnt) + 360
                ' The Clockwise test on midpoint, endpoint and center picks the sign: clockwise
                ' subtracts the angle from the midpoint azimuth, otherwise it is added.
                If SupExtPoint3d.Clockwise(New List(Of Point3d)({MidPnt, BegPnt, CntPnt})) Then
                    ' The radius given to PntPolar is the center-to-midpoint distance, so the
                    ' label point is offset from the center by the same distance as the curve's
                    ' midpoint.
                    LabPnt = PntPolar(CntPnt, EndAng - IntAng, Distance(CntPnt, MidPnt, False), Double.MinValue)
                Else
                    LabPnt = PntPolar(CntPnt, EndAng + IntAng, Distance(CntPnt, MidPnt, False), Double.MinValue)
                End If

                'ADD LABEL TO DRAWING
                Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' Arguments bind by position: the computed LabPnt fills AddCrvSeg's BegPnt,
                    ' the snapped endpoint fills its EndPnt, and the nearest point fills its
                    ' LabPnt.
                    CurOid = AddCrvSeg(ActDbs.Textsize, LabPnt, BegPnt, EndPnt)
                    Tr.Commit()
                End Using
                ' ObjectUpdate runs after Commit and outside the Using block, so it sees the
                ' committed label.
                Call AppCommand.ObjectUpdate(SupExtObjectId.ToList(CurOid))
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Labels curves from three picked points (start, end and a point on the curve) instead of a
    ''' selected entity, with OSMODE switched to endpoint and midpoint snaps for the duration.
    ''' </summary>
    Public Sub CrvLabPik()
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'VERIFY PROCESSING
        If SupExtBlockRec.LoadFromPath(GenDatFol, "LabCrvBlk") Then

            'SET ENDPOINT AND MIDPOINT OSNAP
            Dim ExtOsm As Int16 = Application.GetSystemVariable("OSMODE")
            ' OSMODE is a bit field: 1 is Endpoint and 2 is Midpoint, so 3 turns on both, matching
            ' this message.
            ActEdt.EchoString("DS> Osnap set to EndPoint, MidPoint ...", True)
            Application.SetSystemVariable("OSMODE", 3)
            ' Each of the three prompts leaves with Exit Do, not Exit Sub, so the saved OSMODE is
            ' always restored after the loop.
            Do
                'ACQUIRE FIRST POINT
                Dim PrmBeg As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
                Dim BegRes As PromptPointResult = ActEdt.GetPoint(PrmBeg)
                If BegRes.Status <> PromptStatus.OK Then Exit Do

                'ACQUIRE SECOND POINT
                Dim PrmEnd As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
                Dim EndRes As PromptPointResult = ActEdt.GetPoint(PrmEnd)
                If EndRes.Status <> PromptStatus.OK Then Exit Do

                'ACQUIRE LABEL POINT
                Dim PrmMid As New PromptPointOptions(vbCrLf & "DS> Label Point (On Curve):")
                Dim MidRes As PromptPointResult = ActEdt.GetPoint(PrmMid)
                If MidRes.Status <> PromptStatus.OK Then Exit Do

                'ADD LABEL TO DRAWING
                Dim CurOid As ObjectId = ObjectId.Null
                Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' The third pick is passed as AddCrvSeg's LabPnt, the point that positions or
                    ' offsets the label.
                    CurOid = AddCrvSeg(ActDbs.Textsize, BegRes.Value, EndRes.Value, MidRes.Value)
                    Tr.Commit()
                End Using
                Call AppCommand.ObjectUpdate(SupExtObjectId.ToList(CurOid))
            Loop

            'RESET OSNAPMODE TO PREVIOUS VALUE
            Application.SetSystemVariable("OSMODE", ExtOsm)
        End If
    End Sub

    ''' <summary>
    ''' Adds one aligned dimension for each pair of consecutive points of every selected figure,
    ''' using a style named MapFigDis that is created on first use so that only the text is shown.
    ''' </summary>
    Public Sub DimFigureDist()
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'SELECT ENTITIES
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim SelFil As SelectionFilter = Nothing
        Dim SelLis As New List(Of TypedValue)
        ' Group 0 filters on DXF entity type; the comma list accepts any of the six linear or
        ' curved entity types.
        SelLis.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        SelFil = New SelectionFilter(SelLis.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If SelRes.Status <> PromptStatus.OK Then Exit Sub

        'ENTER TRANSACTION
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

            'SET DEFAULT VARIABLES
            Dim DimOid As ObjectId = ActDbs.TextStyleTableId
            ' DIMSCALE is read before the style is made so the new style copies the drawing's
            ' current dimension scale; an existing MapFigDis keeps whatever scale it already has.
            Dim DimScl As Double = Application.GetSystemVariable("DIMSCALE")
            Dim DstYes As Boolean
            Dim EntOid As ObjectId
            Dim DimEnt As Entity

            'CREATE AND SET DIMSTYLE
            Dim DimSty As DimStyleTable =
                Tr.GetObject(ActDbs.DimStyleTableId, OpenMode.ForRead)
            ' The style is created only when missing, so repeated runs reuse the first definition
            ' and ignore later changes to DIMSCALE.
            If Not DimSty.Has("MapFigDis") Then
                'CREATE NEW DIMSTYLE
                Using DisRec As New DimStyleTableRecord()
                    DisRec.Name = "MapFigDis"
                    ' Zero arrow size and zero center mark, together with suppressed dimension
                    ' lines (Dimsd1/Dimsd2) and extension lines (Dimse1/Dimse2), leave only the
                    ' measurement text.
                    DisRec.Dimasz = 0.0
                    DisRec.Dimcen = 0.0
                    DisRec.Dimdec = 1
                    DisRec.Dimsd1 = True
                    DisRec.Dimsd2 = True
                    DisRec.Dimse1 = True
                    DisRec.Dimse2 = True
                    ' Dimtad 1 places the text above the dimension line; Dimdec 1 gives one
                    ' decimal place, for example 12.3.
                    DisRec.Dimtad = 1
                    ' Dimtmove 2 lets text move without a leader, and with Dimtih/Dimtoh off the
                    ' text is aligned with the dimension line both inside and outside the
                    ' extension lines.
                    DisRec.Dimtmove = 2
                    DisRec.Dimscale = DimScl
                    DisRec.Dimtih = False
                    DisRec.Dimtoh = False

                    ' The table was opened ForRead; UpgradeOpen is needed before Add can insert a
                    ' new record.
                    DimSty.UpgradeOpen()
                    DimSty.Add(DisRec)
                    Tr.AddNewlyCreatedDBObject(DisRec, True)
                End Using
            End If
            ' This check follows the creation block on purpose, so DimOid gets the style's id
            ' whether it was just added or already existed.
            If DimSty.Has("MapFigDis") Then
                Dim DidLvl As DimStyleTableRecord = Tr.GetObject(DimSty("MapFigDis"), OpenMode.ForRead)
                DimOid = DidLvl.ObjectId
            End If

            'GET CURRENT SPACE
            Dim BlkRec As BlockTableRecord =
                Tr.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)

            'LOOP THROUGH ENTITIES
            For Each EntOid In SelRes.Value.GetObjectIds
                'GET ENTITY AND CURVE DATA
                DimEnt = EntOid.GetObject(OpenMode.ForRead)
                ' Only lists with at least two points produce dimensions; the loop runs to Count -
                ' 2 so each index pairs with the next, for example 4 points give 3 dimensions.
                Dim EntLis As List(Of Point3d) = DimEnt.Points(-1)
                DstYes = SupExtPoint3d.Clockwise(EntLis)
                If EntLis.Count > 1 Then
                    'LOOP THROUGH POLYLINE SEGMENTS
                    For iInt As Integer = 0 To EntLis.Count - 2
                        Using AliDim As New AlignedDimension()

                            'ASSIGN DEFAULT VALUES
                            AliDim.SetDatabaseDefaults(ActDbs)
                            AliDim.XLine1Point = EntLis.Item(iInt + 0)
                            AliDim.XLine2Point = EntLis.Item(iInt + 1)
                            ' Placing the dimension line at the segment's midpoint puts it on the
                            ' segment, so the text sits on the figure with zero offset.
                            AliDim.DimLinePoint = HalfWayTo(EntLis.Item(iInt + 0), EntLis.Item(iInt + 1))
                            ' The style is set after SetDatabaseDefaults, which would otherwise
                            ' leave the drawing's current dimension style on the dimension.
                            AliDim.DimensionStyle = DimOid

                            'ASSIGN TO DRAWING
                            BlkRec.AppendEntity(AliDim)
                            Tr.AddNewlyCreatedDBObject(AliDim, True)
                        End Using
                    Next iInt
                End If
            Next EntOid

            'END TRANSACTION
            Tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Dimensions the perpendicular distance from each vertex of the selected objects to each
    ''' segment of one target object, skipping a vertex when the perpendicular line crosses the
    ''' object's own segments.
    ''' </summary>
    Public Sub DimPerpOffsets()
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'CREATE AND SET TARGET DIMSTYLE
        If Not DimStyleList(False).Contains("MapPerOfs") Then
            ' The MapPerOfs style is created and committed in its own transaction before any
            ' prompt, so a later cancel does not undo it.
            Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim DimSty As DimStyleTable = Tr.GetObject(ActDbs.DimStyleTableId, OpenMode.ForWrite)
                Using DimAli As New DimStyleTableRecord
                    DimAli.Name = "MapPerOfs"
                    DimAli.Dimcen = 0D
                    DimAli.Dimdec = 1
                    DimAli.Dimse1 = True
                    DimAli.Dimse2 = True
                    DimAli.Dimtmove = 2
                    ' DIMSCALE is copied into the new style at creation; an existing MapPerOfs
                    ' keeps its stored scale.
                    DimAli.Dimscale = Application.GetSystemVariable("DIMSCALE")
                    DimAli.Dimtih = False
                    DimAli.Dimtoh = False
                    DimSty.Add(DimAli)
                    Tr.AddNewlyCreatedDBObject(DimAli, True)
                End Using
                Tr.Commit()
            End Using
        End If

        'QUERY TARGET OBJECT
        Dim PrmCrv As PromptEntityOptions
        ' The target is picked as a single entity; its point list supplies the segments that the
        ' vertices are projected onto.
        Dim CrvEnt As PromptEntityResult
        PrmCrv = New PromptEntityOptions(vbLf & "DS> Select Target Object:")
        PrmCrv.SetRejectMessage(vbLf & "DS> Selection Error !")
        CrvEnt = ActEdt.GetEntity(PrmCrv)
        If CrvEnt.Status <> PromptStatus.OK Then Exit Sub

        'ENTER TRANSACTION
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()

            'DETERMINE ACTIVE DRAWING
            Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim TarEnt As Entity = CrvEnt.ObjectId.GetObject(OpenMode.ForRead)

            'VERIFY FROM POINT IS GREATER THAN ONE
            Dim TarLis As List(Of Point3d) = TarEnt.Points(-1)
            ' A target with fewer than two points has no segment to project onto, so the command
            ' only prints a message; the transaction still commits with no changes.
            If TarLis.Count > 1 Then

                'QUERY OBJECT
                ActEdt.WriteMessage(vbLf & "DS> Select Objects to Project ...")
                Dim SelLis As New List(Of TypedValue)
                SelLis.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
                Dim SelFil As New SelectionFilter(SelLis.ToArray())
                Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
                If SelRes.Status = PromptStatus.OK Then

                    'LOOP THROUGH OBJECT
                    For Each EntOid As ObjectId In SelRes.Value.GetObjectIds()

                        'GET ENTITY AND VERTEX LIST
                        Dim OthEnt As Entity = EntOid.GetObject(OpenMode.ForRead)
                        ' Every vertex of the object is tried against every target segment, so a
                        ' 3-segment target and a 4-vertex object can give up to 12 dimensions.
                        Dim OthLis As List(Of Point3d) = OthEnt.Points(-1)

                        'LOOP THROUGH POLYLINE SEGMENTS
                        Dim iEnd As Int32
                        ' The segment is taken from consecutive points of the target list; no
                        ' segment from the last point back to the first is added.
                        For iInt As Int32 = 0 To TarLis.Count - 2
                            Dim BegPnt As Point3d = TarLis.Item(iInt + 0)
                            Dim EndPnt As Point3d = TarLis.Item(iInt + 1)
                            For Each EndVtx As Point3d In OthLis

                                'GET PERPENDICULAR POINT
                                Dim BegVtx As Point3d = PntPerpendicular(BegPnt, EndPnt, EndVtx)
                                Dim Blocked As Boolean = False
                                ' With only two points the object is one segment and the
                                ' visibility test is skipped, so every vertex is dimensioned.
                                If OthLis.Count > 2 Then
                                    'CHECK IF CAN SEE
                                    For jInt As Int32 = 0 To OthLis.Count - 2
                                        Dim EndPt1 As Point3d = EndVtx
                                        Dim EndPt2 As Point3d = BegVtx
                                        Dim BegPt1 As Point3d = OthLis.Item(jInt + 0)
                                        Dim BegPt2 As Point3d = OthLis.Item(jInt + 1)
                                        Dim NewPnt As Point3d = Nothing
                                        ' Each segment of the object is tested against the line
                                        ' from the vertex to its perpendicular point; the first
                                        ' result equal to 1 marks the vertex as blocked and stops
                                        ' the test.
                                        iEnd = PntIntDirDir(EndPt1, EndPt2, BegPt1, BegPt2, NewPnt)
                                        If iEnd = 1 Then Blocked = True : Exit For
                                    Next
                                End If

                                If Not Blocked Then

                                    'ASSIGN DIMENSION INFORMATION
                                    Dim DimSty As DimStyleTable =
                                        Tr.GetObject(ActDbs.DimStyleTableId, OpenMode.ForRead)
                                    Dim TxtPnt As Point3d = HalfWayTo(EndVtx, BegVtx)
                                    ' The constructor sets the drawing's current style, but it is
                                    ' replaced with MapPerOfs two steps later; the text argument
                                    ' is passed as "".
                                    Using AliDim As New AlignedDimension(EndVtx, BegVtx, TxtPnt, "", ActDbs.Dimstyle)
                                        'ASSIGN VARIABLES
                                        AliDim.SetDatabaseDefaults()
                                        Dim DidLvl As DimStyleTableRecord =
                                            Tr.GetObject(DimSty.Item("MapPerOfs"), OpenMode.ForRead)
                                        AliDim.DimensionStyle = DidLvl.ObjectId

                                        'ASSIGN TO DRAWING
                                        ModSpc.AppendEntity(AliDim)
                                        Tr.AddNewlyCreatedDBObject(AliDim, True)
                                    End Using
                                End If
                            Next
                        Next
                    Next
                End If

            Else
                ActEdt.EchoString("DS> Can't Project To Nodal Objects !!!", True)
            End If

            'END TRANSACTION
            Tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Labels one straight segment per pick with a direction-distance block, taking its two ends
    ''' from osnaps at the pick point.
    ''' </summary>
    Public Sub DirDisOne()
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'VERIFY PROCESSING
        If SupExtBlockRec.LoadFromPath(GenDatFol, LblLinBlk) Then
            Do
                'SELECT LINE SEGMENT
                Dim PrmAcc As New PromptEntityOptions(vbLf & "DS> Select Linear Segment:")
                PrmAcc.SetRejectMessage(vbLf & "DS> Selection Error !")
                PrmAcc.AllowNone = True
                Dim EntAce As PromptEntityResult = ActEdt.GetEntity(PrmAcc)
                ' With AllowNone set, Enter returns a non-OK status, and Exit Sub then ends the
                ' command.
                If EntAce.Status <> PromptStatus.OK Then Exit Sub

                'PREPARE VARIABLES FROM STARTING POINT
                Dim LabPnt As Point3d
                Dim CurOid As ObjectId = ObjectId.Null
                ' The nearest point starts the chain so midpoint and endpoint both come from the
                ' segment under the pick.
                Dim BegPnt As Point3d = GetOsnap(ActEdt, EntAce.PickedPoint, "_nea", True)
                Dim MidPnt As Point3d = GetOsnap(ActEdt, BegPnt, "_mid", True)
                Dim EndPnt As Point3d = GetOsnap(ActEdt, BegPnt, "_end", True)
                ' The endpoint-to-midpoint distance doubled is laid off from EndPnt toward MidPnt,
                ' reaching the other end of a straight segment. For example, EndPnt (0,0) and
                ' MidPnt (5,0) give LabPnt (10,0).
                LabPnt = PntPolar(EndPnt, Azimuth(EndPnt, MidPnt), Distance(EndPnt, MidPnt, False) * 2, Double.MinValue)

                'ADD LABEL TO DRAWING
                Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' LabPnt and EndPnt become the segment's two ends in AddLinSeg, which reads
                    ' and writes through the transaction opened here.
                    CurOid = AddLinSeg(ActDbs.Textsize, LabPnt, EndPnt, LblTxtOri)
                    Tr.Commit()
                End Using
                Call AppCommand.ObjectUpdate(SupExtObjectId.ToList(CurOid))
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Labels a direction and distance between two picked points, with OSMODE set to Node and
    ''' Endpoint until the loop ends.
    ''' </summary>
    Public Sub DirDisTwo()
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'VERIFY BLOCK
        If SupExtBlockRec.LoadFromPath(GenDatFol, LblLinBlk) Then

            'ASSIGN OSNAP
            Dim ExtOsm As Int16 = Application.GetSystemVariable("OSMODE")
            ActEdt.EchoString("DS> Osnap set to Node, EndPoint ...", True)
            ' OSMODE 9 is the sum of Endpoint (1) and Node (8), matching the message printed
            ' above.
            Application.SetSystemVariable("OSMODE", 9)
            Do
                'PREPARE VARIABLES FROM STARTING POINT
                Dim PrmBeg As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
                PrmBeg.AllowNone = True
                Dim BegRes As PromptPointResult = ActEdt.GetPoint(PrmBeg)
                ' Either prompt can end the loop with Enter or Esc; Exit Do reaches the OSMODE
                ' restore after the loop.
                If BegRes.Status <> PromptStatus.OK Then Exit Do

                'PREPARE VARIABLES FROM ENDING POINT
                Dim PrmCnt As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
                PrmCnt.AllowNone = True
                Dim CntRes As PromptPointResult = ActEdt.GetPoint(PrmCnt)
                If CntRes.Status <> PromptStatus.OK Then Exit Do

                'ADD LABEL TO DRAWING
                Dim CurOid As ObjectId = ObjectId.Null
                Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    CurOid = AddLinSeg(ActDbs.Textsize, BegRes.Value, CntRes.Value, LblTxtOri)
                    Tr.Commit()
                End Using
                Call AppCommand.ObjectUpdate(SupExtObjectId.ToList(CurOid))
            Loop

            'REASSIGN OSNAP
            Application.SetSystemVariable("OSMODE", ExtOsm)
        End If
    End Sub

    ''' <summary>
    ''' Draws a leader with an arrowhead from a start point to an end point and attaches a
    ''' placeholder MText; UpdCod picks the start snap and is stored in the leader's extended data.
    ''' </summary>
    Public Sub LeaderTools(ByVal UpdCod As String)
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'ASSIGN OSNAP
        Dim StrStr As String = ""
        Dim OsnVal As Int32 = 0
        ' Only "LC1" (Endpoint, bit 1) and "LS1" (Nearest, bit 512) set a snap; any other code
        ' leaves OSMODE 0 and an empty name in the message.
        If UpdCod = "LC1" Then StrStr = "EndPoint" : OsnVal = 1
        If UpdCod = "LS1" Then StrStr = "Nearest" : OsnVal = 512
        ' The original OSMODE is saved before any change and restored at the end of the Sub, which
        ' every path reaches because nothing after this exits early.
        Dim OsnOrg As Integer = Application.GetSystemVariable("OSMODE")
        Application.SetSystemVariable("OSMODE", OsnVal)
        ActEdt.EchoString("DS> Osnap set to " & StrStr & " (Starting Point only) ...", True)

        'PREPARE VARIABLES FROM STARTING POINT
        Dim BegPrm As New PromptPointOptions(vbCrLf & "DS> Leader Start Point:")
        Dim BegRes As PromptPointResult = ActEdt.GetPoint(BegPrm)
        ' Snapping applies only to the start pick; OSMODE is set to 0 before the end prompt so the
        ' end point is free.
        If BegRes.Status = PromptStatus.OK Then

            'ADD LABEL TO DRAWING
            Application.SetSystemVariable("OSMODE", 0)
            Dim EndPrm As New PromptPointOptions(vbCrLf & "DS> Leader End Point:")
            ' With a base point the end prompt shows a rubber-band line from the start point.
            EndPrm.BasePoint = BegRes.Value
            EndPrm.UseBasePoint = True
            Dim EndRes As PromptPointResult = ActEdt.GetPoint(EndPrm)
            If EndRes.Status = PromptStatus.OK Then
                Dim CurOid As ObjectId = ObjectId.Null
                Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    'ADD MTEXT LABEL
                    Dim BlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Dim TxtEnt As MText = New MText()
                    TxtEnt.SetDatabaseDefaults()
                    TxtEnt.Contents = "???"
                    ' The text goes on the side the leader points to: an end right of the start
                    ' anchors it MiddleLeft, otherwise MiddleRight.
                    If EndRes.Value.X > BegRes.Value.X Then
                        TxtEnt.Attachment = AttachmentPoint.MiddleLeft
                        ' The location is offset from the end point by half the text height, at
                        ' angle 0 for the right-hand case.
                        TxtEnt.Location = PntPolar(EndRes.Value, 0, TxtEnt.TextHeight * 0.5, Double.MinValue)
                    Else
                        TxtEnt.Attachment = AttachmentPoint.MiddleRight
                        TxtEnt.Location = PntPolar(EndRes.Value, Math.PI * 0.5, TxtEnt.TextHeight * 0.5, Double.MinValue)
                    End If
                    ' Width 0 turns off wrapping, so the text stays on one line.
                    TxtEnt.Width = 0.0
                    BlkRec.AppendEntity(TxtEnt)
                    Tr.AddNewlyCreatedDBObject(TxtEnt, True)

                    'ADD LEADER TO LABEL
                    Dim LdrEnt As Leader = New Leader()
                    LdrEnt.SetDatabaseDefaults()
                    LdrEnt.Dimscale = ActDbs.Dimscale
                    LdrEnt.AppendVertex(BegRes.Value)
                    LdrEnt.AppendVertex(EndRes.Value)
                    LdrEnt.HasArrowHead = True
                    ' The leader must be in the database before Annotation is set, since it links
                    ' to the MText by ObjectId; EvaluateLeader then recomputes the leader with the
                    ' annotation attached.
                    BlkRec.AppendEntity(LdrEnt)
                    Tr.AddNewlyCreatedDBObject(LdrEnt, True)
                    LdrEnt.Annotation = TxtEnt.ObjectId
                    LdrEnt.EvaluateLeader()
                    CurOid = LdrEnt.ObjectId

                    'ASSIGN XDATA
                    SupExtDatabase.RegAppAdd(ActDbs, "DSMW_UPDATE")
                    Dim LdrBuf As New ResultBuffer
                    LdrBuf.Add(New TypedValue(1001, "DSMW_UPDATE"))
                    ' The command's own code (for example "LC1") is stored as the 1000 string, so
                    ' leaders made with different snaps carry different codes.
                    LdrBuf.Add(New TypedValue(1000, UpdCod))
                    LdrEnt.XData = LdrBuf
                    Tr.Commit()
                End Using
                Call AppCommand.ObjectUpdate(SupExtObjectId.ToList(CurOid))
            End If
        End If

        'RESET OSNAP MODE
        Application.SetSystemVariable("OSMODE", OsnOrg)
    End Sub

    ''' <summary>
    ''' Manages numbered tags for short lines or curves: TblTyp is the one-letter prefix, and the
    ''' chosen keyword adds, checks, edits, finds, renumbers or reports tags, or inserts the
    ''' matching table.
    ''' </summary>
    Public Sub LineCurveTable(ByVal TblTyp As String)
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'VERIFY PROCESSING
        If Not SupExtBlockRec.LoadFromPath(GenDatFol, "LabTagBlk") Then Exit Sub

        'QUERY FOR PROCESSING OPTION
        Dim TagCnt As Int32 = LastTagValue(TblTyp)
        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Option ")
        PrmOpt.Keywords.Add("Add")
        PrmOpt.Keywords.Add("Check")
        PrmOpt.Keywords.Add("Edit")
        PrmOpt.Keywords.Add("Find")
        PrmOpt.Keywords.Add("Renumber")
        PrmOpt.Keywords.Add("Status")
        PrmOpt.Keywords.Add("Table")
        ' The last option chosen is kept in the registry and offered as the default next time,
        ' with "Add" on first use.
        PrmOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppSegTbl", "PrcOpt", "Add")
        PrmOpt.AllowNone = True
        Dim ResOpt As PromptResult = ActEdt.GetKeywords(PrmOpt)
        ' OK covers Enter accepting the default and Keyword covers a typed choice; any other
        ' status, such as Esc, ends the command.
        If Not (ResOpt.Status = PromptStatus.OK Or ResOpt.Status = PromptStatus.Keyword) Then Exit Sub
        ' The choice is saved before it is carried out, so it becomes the default even if the
        ' chosen action is cancelled later.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppSegTbl", "PrcOpt", ResOpt.StringResult)
        Select Case ResOpt.StringResult.ToUpper
            Case "ADD"
                Do
                    'SELECT SEGMENT FOR NEXT TAG
                    TagCnt += 1
                    Dim PrmSeg As New PromptEntityOptions(vbLf & "DS> Tag [" & TblTyp & TagCnt.ToString & "] Select Segment:")
                    PrmSeg.SetRejectMessage(vbLf & "DS> Selection Error !")
                    PrmSeg.AllowNone = True
                    Dim SegRes As PromptEntityResult = ActEdt.GetEntity(PrmSeg)
                    If SegRes.Status <> PromptStatus.OK Then Exit Do

                    'PREPARE LABEL POINT
                    Dim PikPnt As Point3d = SegRes.PickedPoint
                    Dim NeaPnt As Point3d = GetOsnap(ActEdt, PikPnt, "_nea", True)
                    ' The tag is placed at the midpoint of the segment found through the nearest
                    ' point to the pick.
                    Dim MidPnt As Point3d = GetOsnap(ActEdt, NeaPnt, "_mid", True)

                    'ADD TAG TO DRAWING
                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim SegOid As ObjectId = SegRes.ObjectId
                        Dim SegEnt As Entity = SegOid.GetObject(OpenMode.ForRead)
                        Dim RotAng As Double = 0.0
                        ' The branch is chosen by the string SplitLast returns from the entity's
                        ' full type name; only "Arc" and "Polyline" set an angle, and every other
                        ' result leaves 0.
                        Select Case DotNetSupp.GenStrings.SplitLast(SegEnt.GetType.ToString, "")
                            Case "Arc"
                                Dim ArcEnt As Arc = SegEnt
                                ' An arc's rotation follows its chord, from start point to end
                                ' point.
                                RotAng = AngleMath(ArcEnt.StartPoint, ArcEnt.EndPoint)
                            Case "Polyline"
                                Dim PntLis As List(Of Point3d) = SegEnt.Points(0)
                                Dim SegVal As Double = SupExtCurve.Segment(SegEnt, PikPnt)
                                ' The segment value from SupExtCurve.Segment is cut into the
                                ' vertex indices on either side, for example 2.4 gives vertices 2
                                ' and 3.
                                Dim BegPnt As Point3d = PntLis(CInt(Math.Floor(SegVal)))
                                Dim EndPnt As Point3d = PntLis(CInt(Math.Ceiling(SegVal)))
                                RotAng = AngleMath(BegPnt, EndPnt)
                        End Select

                        'KEEP TEXT READABLE
                        If RotAng > Math.PI * 0.5 AndAlso RotAng <= 4.71238898038469 Then RotAng += Math.PI
                        ' The tag text is prefix plus number, and the extended-data code is the
                        ' prefix plus "T1", such as "LT1", with the segment's handle added by
                        ' AddTagLab.
                        AddTagLab(ActDbs.Textsize, MidPnt, RotAng, TblTyp & TagCnt.ToString, TblTyp & "T1", SegRes.ObjectId)
                        Tr.Commit()
                    End Using
                Loop

            Case "CHECK"
                'SELECT TAGS
                Dim ErrFnd As Boolean = False
                Dim SelLis As New List(Of TypedValue)
                SelLis.Add(New TypedValue(0, "INSERT"))
                SelLis.Add(New TypedValue(2, "LabTagBlk"))
                Dim SelFil As New SelectionFilter(SelLis.ToArray)
                Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
                If SelRes.Status = PromptStatus.OK Then
                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

                        'LOOK FOR DUPLICATE TAGS
                        Dim TagLis As New List(Of String)
                        ' The transaction is only for reading and is never committed; disposing it
                        ' ends it without changes.
                        For Each TagOid As ObjectId In SelRes.Value.GetObjectIds
                            Dim TagBrf As BlockReference = TagOid.GetObject(OpenMode.ForRead)
                            Dim AttDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(TagBrf)
                            If AttDic.ContainsKey("TAGATT") Then
                                Dim TagStr As String = AttDic("TAGATT")
                                If TagStr.StartsWith(TblTyp) Then
                                    If Not TagLis.Contains(TagStr) Then
                                        TagLis.Add(TagStr)
                                    Else
                                        ActEdt.EchoString("DS> Duplicate Tag [" & TagStr & "] Found " & SupExtPoint3d.ToStringXYZ(TagBrf.Position, ""), True)
                                        GrMarker(TagBrf.Position, 1)
                                        ErrFnd = True
                                    End If
                                End If
                            End If
                        Next
                    End Using
                End If
                ' This message also prints when the tag selection is cancelled, because ErrFnd is
                ' still False then.
                If Not ErrFnd Then ActEdt.EchoString("DS> No Tag Errors Found in Drawing.", True)

            Case "EDIT"
                'SELECT TAG
                Dim PrmTag As New PromptEntityOptions(vbLf & "DS> Select Tag:")
                PrmTag.SetRejectMessage(vbLf & "DS> Selection Error !")
                ' AddAllowedClass limits the pick to block references; the passed True also
                ' accepts classes derived from it.
                PrmTag.AddAllowedClass(GetType(BlockReference), True)
                Dim TagRes As PromptEntityResult = ActEdt.GetEntity(PrmTag)
                If TagRes.Status = PromptStatus.OK Then
                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim TagOid As ObjectId = TagRes.ObjectId
                        Dim TagBrf As BlockReference = TagOid.GetObject(OpenMode.ForRead)
                        Dim AttDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(TagBrf)
                        If AttDic.ContainsKey("TAGATT") Then
                            'QUERY NEW VALUE
                            Dim OldTag As String = AttDic("TAGATT")
                            Dim NewTag As String = InputBox("Enter the desired tag value:", "MapWorks", OldTag, -1, -1)
                            ' The new value is written only when IsValid accepts it and it differs
                            ' from the old one; the dictionary holds every attribute, so the
                            ' others are written back unchanged.
                            If DotNetSupp.GenStrings.IsValid(NewTag) And NewTag <> OldTag Then
                                AttDic("TAGATT") = NewTag
                                SupExtBlockRef.SetAttributes(TagBrf, AttDic)
                            End If
                        End If
                        Tr.Commit()
                    End Using
                End If

            Case "FIND"
                'SELECT TAGS
                Dim SelLis As New List(Of TypedValue)
                SelLis.Add(New TypedValue(0, "INSERT"))
                SelLis.Add(New TypedValue(2, "LabTagBlk"))
                Dim SelFil As New SelectionFilter(SelLis.ToArray)
                Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
                If SelRes.Status = PromptStatus.OK Then
                    'QUERY TAG VALUE
                    Dim PrmStr As New PromptStringOptions(vbCrLf & "DS> Find TAG Value:")
                    Dim StrRes As PromptResult = ActEdt.GetString(PrmStr)
                    If StrRes.Status = PromptStatus.OK Then
                        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                            For Each TagOid As ObjectId In SelRes.Value.GetObjectIds
                                Dim TagBrf As BlockReference = TagOid.GetObject(OpenMode.ForRead)
                                Dim AttDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(TagBrf)
                                ' The match ignores case through ToUpper on both sides; only the
                                ' first matching tag in selection order is zoomed to.
                                If AttDic.ContainsKey("TAGATT") AndAlso AttDic("TAGATT").ToUpper = StrRes.StringResult.ToUpper Then
                                    'ZOOM TO TAG
                                    ZoomCenter(ActEdt, TagBrf.Position, CDbl(Application.GetSystemVariable("VIEWSIZE")))
                                    GrMarker(TagBrf.Position, 1)
                                    Exit For
                                End If
                            Next
                        End Using
                    End If
                End If

            Case "RENUMBER"
                'SELECT TAGS
                Dim SelLis As New List(Of TypedValue)
                ActEdt.EchoString("DS> Select Tags to Renumber ...", True)
                SelLis.Add(New TypedValue(0, "INSERT"))
                SelLis.Add(New TypedValue(2, "LabTagBlk"))
                Dim SelFil As New SelectionFilter(SelLis.ToArray)
                Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
                If SelRes.Status = PromptStatus.OK Then
                    'QUERY STARTING NUMBER
                    Dim PrmInt As New PromptIntegerOptions(vbCrLf & "DS> Starting Number:")
                    ' Zero and negative values are refused, so numbering starts at 1 or higher,
                    ' and 1 is offered by default.
                    PrmInt.DefaultValue = 1
                    PrmInt.AllowZero = False
                    PrmInt.AllowNegative = False
                    Dim IntRes As PromptIntegerResult = ActEdt.GetInteger(PrmInt)
                    If IntRes.Status = PromptStatus.OK Then
                        Dim TagNum As Int32 = IntRes.Value
                        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                            ' Tags are numbered in the order the selection set returns them; tags
                            ' without the prefix are skipped and use no number. For example, start
                            ' 5 and three matching tags give 5, 6 and 7.
                            For Each TagOid As ObjectId In SelRes.Value.GetObjectIds
                                Dim TagBrf As BlockReference = TagOid.GetObject(OpenMode.ForRead)
                                Dim AttDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(TagBrf)
                                If AttDic.ContainsKey("TAGATT") AndAlso AttDic("TAGATT").StartsWith(TblTyp) Then
                                    AttDic("TAGATT") = TblTyp & TagNum.ToString
                                    SupExtBlockRef.SetAttributes(TagBrf, AttDic)
                                    TagNum += 1
                                End If
                            Next
                            Tr.Commit()
                        End Using
                    End If
                End If

            ' TagCnt still holds the value read before the keyword prompt, so this reports the
            ' highest existing number.
            Case "STATUS" : ActEdt.EchoString("DS> Highest Tag: " & TagCnt.ToString, True)

            Case "TABLE"
                'CHECK FOR EXISTING TABLE
                Dim TblFnd As Boolean = False
                Dim SelLis As New List(Of TypedValue)
                ' Group 0 limits the search to tables and group 1001 to entities with DSMW_UPDATE
                ' extended data; SelectAll searches the whole drawing without prompting.
                SelLis.Add(New TypedValue(0, "ACAD_TABLE"))
                SelLis.Add(New TypedValue(1001, "DSMW_UPDATE"))
                Dim SelFil As New SelectionFilter(SelLis.ToArray)
                Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)
                If SelRes.Status = PromptStatus.OK Then
                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                        For Each TblOid As ObjectId In SelRes.Value.GetObjectIds
                            Dim XdtTyp As Short() = Nothing
                            Dim XdtVal As Object() = Nothing
                            Dim TblEnt As Entity = TblOid.GetObject(OpenMode.ForRead)
                            ' XdtVal(1) is compared with the prefix plus "T1" (for example "CT1"),
                            ' the same code written when this command inserts a table, so one
                            ' table per prefix is allowed.
                            If SupExtEntity.XdataGet(TblEnt, "DSMW_UPDATE", XdtTyp, XdtVal) AndAlso XdtVal(1) = TblTyp & "T1" Then
                                TblFnd = True
                                Exit For
                            End If
                        Next
                    End Using
                End If

                If Not TblFnd Then
                    'INSERT TABLE BLOCK
                    Dim BlkNam As String = "Lab" & IIf(TblTyp = "C", "Crv", "Lin") & "Tbl"
                    If SupExtBlockRec.LoadFromPath(GenDatFol, BlkNam) Then
                        Dim PrmIns As New PromptPointOptions(vbCrLf & "DS> Table Insertion (Upper Left):")
                        Dim InsRes As PromptPointResult = ActEdt.GetPoint(PrmIns)
                        If InsRes.Status = PromptStatus.OK Then
                            Dim TblOid As ObjectId = ObjectId.Null
                            Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                                Dim TexSiz As Double = ActDbs.Textsize
                                Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                                Dim Bks As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                                Dim TblBlk As BlockTableRecord = Bks.Item(BlkNam).GetObject(OpenMode.ForWrite, False)
                                Dim TblBrf As New BlockReference(InsRes.Value, Bks.Item(BlkNam))
                                TblBrf.SetDatabaseDefaults()
                                TblBrf.ScaleFactors = New Scale3d(TexSiz, TexSiz, TexSiz)
                                ' The last id is recorded before the reference is added so the ids
                                ' created afterward can be found once the block is exploded.
                                Dim LasOid As ObjectId = LastObjectId(ActDbs)
                                ModSpc.AppendEntity(TblBrf)
                                Tr.AddNewlyCreatedDBObject(TblBrf, True)

                                'EXPLODE AND PURGE BLOCK
                                TblBrf.ExplodeToOwnerSpace()
                                TblBrf.Erase()
                                Dim PrgIds As New ObjectIdCollection
                                PrgIds.Add(TblBlk.ObjectId)
                                ' Purge removes from the collection any id that cannot be purged;
                                ' if the definition's id is still there it is unused and is
                                ' erased.
                                ActDbs.Purge(PrgIds)
                                If PrgIds.Count = 1 Then TblBlk.Erase()

                                'IDENTIFY TABLE FOR UPDATE
                                Dim NewLis As List(Of ObjectId) = NewObjectIds(ActDbs, LasOid, Nothing)
                                ' The table is tagged only when exactly one new id is found;
                                ' otherwise TblOid stays Null and no update is requested.
                                If NewLis.Count = 1 Then
                                    TblOid = NewLis(0)
                                    Dim TblEnt As Table = TblOid.GetObject(OpenMode.ForWrite)
                                    SupExtDatabase.RegAppAdd(ActDbs, "DSMW_UPDATE")
                                    Dim TblBuf As New ResultBuffer
                                    TblBuf.Add(New TypedValue(1001, "DSMW_UPDATE"))
                                    TblBuf.Add(New TypedValue(1000, TblTyp & "T1"))
                                    TblEnt.XData = TblBuf
                                End If
                                Tr.Commit()
                            End Using
                            If TblOid.IsValid Then Call AppCommand.ObjectUpdate(SupExtObjectId.ToList(TblOid))
                        End If
                    End If
                Else
                    ActEdt.EchoString("DS> Table Already Exists!", True)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Labels every segment of the selected figures: long straight and curved segments get full
    ''' labels, short ones get numbered tags, and closed figures also get an area label at their
    ''' centroid.
    ''' </summary>
    Public Sub Objects()
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'VERIFY BLOCK
        If Not SupExtBlockRec.LoadFromPath(GenDatFol, "LabCrvBlk") Then Exit Sub
        If Not SupExtBlockRec.LoadFromPath(GenDatFol, LblLinBlk) Then Exit Sub
        If Not SupExtBlockRec.LoadFromPath(GenDatFol, "LabTagBlk") Then Exit Sub

        'SET DEFAULT VARIABLES
        Dim CrvTag As Int32 = LastTagValue("C")
        ' Both counters start at the highest existing tag number, so new tags continue the
        ' sequence.
        Dim LinTag As Int32 = LastTagValue("L")
        ' InsOri holds the orientation setting at the start of the command; the calls below pass
        ' LblTxtOri directly.
        Dim InsOri As Boolean = LblTxtOri
        Dim TexSiz As Double = ActDbs.Textsize
        ' Only full line and curve labels go into AddLis; tags and area labels are not sent to
        ' ObjectUpdate.
        Dim AddLis As New List(Of ObjectId)

        'GET DATA
        Dim EntLis As New List(Of Point3d)
        Dim SelFil As SelectionFilter = Nothing
        Dim SelLis As New List(Of TypedValue)
        SelLis.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        SelFil = New SelectionFilter(SelLis.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If SelRes.Status = PromptStatus.OK Then

            'ENTER TRANSACTION
            Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

                'PROCESS ENTITIES
                For Each EntOid As ObjectId In SelRes.Value.GetObjectIds
                    Dim Ent As Entity = EntOid.GetObject(OpenMode.ForRead)
                    ' Each vertex carries the bulge of the segment that leaves it; a closed figure
                    ' gets its first vertex appended so the closing segment is also processed.
                    Dim Dat As List(Of Vertex3d) = GenFigures.GetData(Ent)
                    If Ent.IsClosed Then Dat.Add(Dat.Item(0))

                    ' The last vertex only ends a segment, so the loop stops at Count - 2.
                    For jInt As Int32 = 0 To Dat.Count - 2
                        Dim BacBlg As Double = Dat.Item(jInt).Bulge
                        Dim BegPnt As Point3d = Dat.Item(jInt + 0).Point
                        Dim EndPnt As Point3d = Dat.Item(jInt + 1).Point
                        'CHECK IF LINEAR OR CURVE
                        If Dat.Item(jInt).Bulge = 0 Then
                            'PROCESS SEGMENT
                            Dim MidPnt As Point3d = HalfWayTo(BegPnt, EndPnt)
                            ' Straight segments are keyed by their midpoint; a matching rounded
                            ' midpoint means the segment was already labeled in this run.
                            If EntLis.Contains(Rounded(MidPnt, 2)) = False Then
                                ' Segments at least LblLinMin long get a line label; shorter ones
                                ' get an "L" tag numbered after the highest one in the drawing.
                                If Distance(BegPnt, EndPnt, False) >= LblLinMin Then
                                    'ADD LINEAR SEGMENT
                                    AddLis.Add(AddLinSeg(ActDbs.Textsize, BegPnt, EndPnt, LblTxtOri))
                                Else
                                    'ADD LINEAR TAG
                                    LinTag += 1
                                    AddTagLab(TexSiz, MidPnt, AngleMath(BegPnt, EndPnt),
                                              "L" & LinTag.ToString, "LT1", EntOid)
                                End If
                                ' The key is recorded whichever label type was used, so a short
                                ' shared segment is also tagged once.
                                EntLis.Add(Rounded(MidPnt, 2))
                            End If
                        Else
                            'PROCESS CURVE SEGMENT
                            Dim BegAng As Double = Azimuth(BegPnt, EndPnt)
                            Dim DraLen As Double = Distance(BegPnt, EndPnt, False)
                            Dim MidPnt As Point3d = HalfWayTo(BegPnt, EndPnt)
                            ' Bulge is the tangent of a quarter of the included angle, so four
                            ' times its arctangent gives the angle; bulge 1 gives pi, a half
                            ' circle.
                            Dim IncAng As Double = Math.Atan(Math.Abs(BacBlg)) * 4
                            ' Radius is half the chord over the sine of half the included angle.
                            ' For bulge 1 and chord 10, the radius is 5 divided by sin(pi/2),
                            ' which is 5.
                            Dim IncRad As Double = Math.Abs((DraLen * 0.5) / Math.Sin(Math.Atan(Math.Abs(BacBlg)) * 2))
                            ' Arc length is the included angle times the radius, so the half
                            ' circle above is 5 times pi, about 15.71 units, the value compared
                            ' with LblCrvMin.
                            Dim IncLen As Double = IncAng * IncRad
                            ' The offset is the middle ordinate, the distance from chord midpoint
                            ' to arc midpoint; for the half circle it is 5 times (1 minus
                            ' cos(pi/2)), which is 5.
                            Dim IncOfs As Double = IncRad * (1 - Math.Cos(IncAng / 2))
                            ' The bulge sign sets the side of the chord: positive adds 90 to the
                            ' chord azimuth and negative adds 270, so LabPnt lands on the arc
                            ' itself.
                            Dim BacAng As Double = IIf(BacBlg > 0, BegAng + 90, BegAng + 270)
                            Dim LabPnt As Point3d = PntPolar(MidPnt, BacAng, IncOfs, Double.MinValue)
                            ' Curves are keyed by their rounded arc midpoint, in the same list as
                            ' the straight midpoints.
                            If EntLis.Contains(Rounded(LabPnt, 2)) = False Then
                                If IncLen >= LblCrvMin Then
                                    'ADD CURVE SEGMENT
                                    AddLis.Add(AddCrvSeg(ActDbs.Textsize, BegPnt, EndPnt, LabPnt))
                                Else
                                    'ADD CURVE TAG
                                    CrvTag += 1
                                    AddTagLab(TexSiz, LabPnt, AngleMath(BegPnt, EndPnt),
                                              "C" & CrvTag.ToString, "CT1", EntOid)
                                End If
                                EntLis.Add(Rounded(LabPnt, 2))
                            End If
                        End If
                    Next

                    'ADD FIGURE LABEL
                    If Ent.IsClosed Then
                        ' The centroid is computed from the figure's points and becomes the
                        ' bottom-center anchor of the area label.
                        Dim MidPnt As Point3d = Centroid(Ent.Points(0), CentroidMethod.Standard)
                        ' AddFigLab also rewrites the figure's DSMW_UPDATE extended data, which is
                        ' why the figure is opened ForWrite there.
                        AddFigLab(ActDbs.Textsize, MidPnt, EntOid, LblAreTpl)
                    End If
                Next

                'END TRANSACTION
                Tr.Commit()
            End Using
        End If

        'CALL FOR UDPATE
        Call AppCommand.ObjectUpdate(AddLis)
    End Sub

    ''' <summary>
    ''' Places an area label at the centroid of each selected closed figure; open figures are
    ''' skipped and counted in a single warning.
    ''' </summary>
    Public Sub PlnLabAdd()
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'SELECT ENTITIES
        Dim SelFil As SelectionFilter = Nothing
        Dim SelLis As New List(Of TypedValue)
        SelLis.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        SelFil = New SelectionFilter(SelLis.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If SelRes.Status <> PromptStatus.OK Then Exit Sub

        'ENTER TRANSACTION
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

            'PROCESS FIGURES
            Dim NotDon As Boolean = False
            ' All labels are added in one transaction, so a failure on any figure leaves none of
            ' them committed.
            For Each FigOid As ObjectId In SelRes.Value.GetObjectIds

                'POPULATE LIST
                Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForRead)

                'VERIFY FIGURE IS CLOSED
                If FigEnt.IsClosed Then
                    ' The centroid of the figure's points positions the label.
                    Dim TstPnt As Point3d = Centroid(FigEnt.Points(0), CentroidMethod.Standard)
                    AddFigLab(ActDbs.Textsize, TstPnt, FigOid, LblAreTpl)
                Else
                    ' Open figures are not labeled; the flag only controls the single warning
                    ' printed after the loop.
                    NotDon = True
                End If
                FigEnt.Dispose()
            Next

            'VERIFY POLYLINES ARE CLOSED
            If NotDon Then ActEdt.EchoString("DS> One or more figures were not closed (and not labeled) !!!", True)

            'RESOLVE TRANSATION
            Tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Adds slope labels as aligned dimensions between two points, taken from every straight
    ''' segment of the selected figures, from two picked points, or from one picked segment per
    ''' pass.
    ''' </summary>
    Public Sub SlopeLabel()
        'VERIFY SET COMMAND STRING
        SetCommandHelp(ActEdt, "")

        'LABEL SCOPE
        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Label ")
        PrmOpt.Keywords.Add("All")
        PrmOpt.Keywords.Add("Points")
        PrmOpt.Keywords.Add("Segments")
        ' The scope keyword is read from and saved to the registry, just as in LineCurveTable,
        ' with "Segments" offered on first use.
        PrmOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppLabSlp", "PrcOpt", "Segments")
        PrmOpt.AllowNone = True
        Dim ResOpt As PromptResult = ActEdt.GetKeywords(PrmOpt)
        If Not (ResOpt.Status = PromptStatus.OK Or ResOpt.Status = PromptStatus.Keyword) Then Exit Sub
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppLabSlp", "PrcOpt", ResOpt.StringResult)
        Select Case ResOpt.StringResult.ToUpper

            'ENTIRE DRAWING
            Case "ALL"

                'SELECT FIGURES
                Dim SelFil As SelectionFilter = Nothing
                Dim SelLis As New List(Of TypedValue)
                SelLis.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
                SelFil = New SelectionFilter(SelLis.ToArray)
                Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
                If SelRes.Status <> PromptStatus.OK Then Exit Sub

                'ENTER TRANSACTION
                Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

                    'PROCESS ENTITIES
                    For Each FigOid As ObjectId In SelRes.Value.GetObjectIds

                        'POPULATE VERTEX DATA
                        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForRead)
                        Dim VxtLis As List(Of Vertex3d) = GenFigures.GetData(FigEnt)
                        ' Closed figures get their first vertex appended so the closing segment is
                        ' labeled too.
                        If FigEnt.IsClosed Then VxtLis.Add(VxtLis.Item(0))

                        'LOOP THROUGH VERTICES
                        For iInt As Int32 = 0 To VxtLis.Count - 2
                            'ACQUIRE VERTICES AND DETERMINE IF CURVE OR LINEAR
                            Dim BacBlg As Double = VxtLis.Item(iInt + 0).Bulge
                            Dim BegPnt As Point3d = VxtLis.Item(iInt + 0).Point
                            Dim EndPnt As Point3d = VxtLis.Item(iInt + 1).Point
                            ' Only zero-bulge segments are labeled; curved segments are skipped.
                            If VxtLis.Item(iInt).Bulge = 0 Then
                                'PROCESS SEGMENT
                                AddSlpLab(BegPnt, EndPnt, LblSlpTpl)
                            End If
                        Next
                    Next

                    'END TRANSACTION
                    Tr.Commit()
                End Using

                'SINGLE POINT
            Case "POINTS"

                'ASSIGN OSNAP
                Dim ExtOsm As Int16 = Application.GetSystemVariable("OSMODE")
                ActEdt.EchoString("DS> Osnap set to Node, Nearest, EndPoint ...", True)
                ' OSMODE 521 is Endpoint (1), Node (8) and Nearest (512) added together.
                Application.SetSystemVariable("OSMODE", 521)

                'QUERY FOR POINT DATA
                Do
                    'PREPARE VARIABLES FROM STARTING POINT
                    Dim PrmBeg As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
                    PrmBeg.AllowNone = True
                    Dim BegRes As PromptPointResult = ActEdt.GetPoint(PrmBeg)
                    ' Enter or Esc at either prompt leaves the loop, after which OSMODE is
                    ' restored.
                    If BegRes.Status <> PromptStatus.OK Then Exit Do

                    'PREPARE VARIABLES FROM ENDING POINT
                    Dim PrmCnt As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
                    PrmCnt.AllowNone = True
                    Dim CntRes As PromptPointResult = ActEdt.GetPoint(PrmCnt)
                    If CntRes.Status <> PromptStatus.OK Then Exit Do

                    'ADD LABEL TO DRAWING
                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                        AddSlpLab(BegRes.Value, CntRes.Value, LblSlpTpl)
                        Tr.Commit()
                    End Using
                Loop

                'REASSIGN OSNAP
                Application.SetSystemVariable("OSMODE", ExtOsm)

                'SEGEMENTS ONLY
            Case "SEGMENTS"
                Do
                    'VALIDATE POINTS
                    Dim PrmAcc As New PromptEntityOptions(vbLf & "DS> Select Segment:")
                    PrmAcc.SetRejectMessage(vbLf & "DS> Selection Error !")
                    Dim EntAce As PromptEntityResult = ActEdt.GetEntity(PrmAcc)
                    If EntAce.Status <> PromptStatus.OK Then Exit Do

                    'PREPARE VARIABLES FROM STARTING POINT
                    Dim CurOid As ObjectId = ObjectId.Null
                    ' The osnap chain matches DirDisOne: nearest, then midpoint and endpoint of
                    ' the segment under the pick.
                    Dim BegPnt As Point3d = GetOsnap(ActEdt, EntAce.PickedPoint, "_nea", True)
                    Dim MidPnt As Point3d = GetOsnap(ActEdt, BegPnt, "_mid", True)
                    Dim EndPnt As Point3d = GetOsnap(ActEdt, BegPnt, "_end", True)
                    ' Doubling the endpoint-to-midpoint distance gives the other end of a straight
                    ' segment, so the label covers the whole segment.
                    Dim LabPnt As Point3d = PntPolar(EndPnt, Azimuth(EndPnt, MidPnt), Distance(EndPnt, MidPnt, False) * 2, Double.MinValue)

                    'ADD LABEL TO DRAWING
                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                        AddSlpLab(LabPnt, EndPnt, LblSlpTpl)
                        Tr.Commit()
                    End Using
                Loop
        End Select
    End Sub

    ''' <summary>
    ''' Creates a curve label reference in model space inside the caller's transaction. A dynamic
    ''' block stays at BegPnt and gets its geometry through block properties; a plain block is moved
    ''' to LabPnt.
    ''' </summary>
    Private Function AddCrvSeg(ByVal UseScl As Double, _
                               ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, _
                               ByVal LabPnt As Point3d) As ObjectId
        'ENTER TRANSACTION
        Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction

        'DETREMINE ACTIVE DRAWING
        Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

        'VALIDATE CORRECT BLOCK REFERENCE
        Dim Bks As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
        ' The definition is opened for read only; its id is also passed to the BlockReference
        ' constructor on the next line.
        Dim SegBlk As BlockTableRecord = Bks.Item("LabCrvBlk").GetObject(OpenMode.ForRead, False)
        Dim SegBrf As New BlockReference(BegPnt, Bks.Item("LabCrvBlk"))
        ' IsDynamicBlock is read before the reference is in the database; a plain block is moved
        ' to LabPnt at once, while a dynamic one keeps BegPnt as its base.
        If SegBrf.IsDynamicBlock = False Then SegBrf.Position = LabPnt

        'ADD LABEL TO DRAWING
        SegBrf.SetDatabaseDefaults()
        ' Scale comes from TEXTSIZE; the UseScl argument is not read here.
        SegBrf.ScaleFactors = New Scale3d(ActDbs.Textsize, ActDbs.Textsize, ActDbs.Textsize)
        ModSpc.AppendEntity(SegBrf)
        ' The reference is appended before its dynamic properties are set, since those are set on
        ' a database-resident reference.
        Tr.AddNewlyCreatedDBObject(SegBrf, True)

        'ASSIGN DYNAMIC BLOCK PROPERTIES
        If SegBrf.IsDynamicBlock Then
            Dim BlkDic As New Dictionary(Of String, String)
            ' Angle comes from AngleMath and Distance from Distance, both between BegPnt and
            ' EndPnt, and are passed as text to SetProperties.
            BlkDic.Add("Angle", AngleMath(BegPnt, EndPnt).ToString)
            BlkDic.Add("Distance", Distance(BegPnt, EndPnt, False).ToString)
            ' Label offsets are relative to BegPnt, the block's base. For example, BegPnt
            ' (100,200) and LabPnt (105,207) give offsets 5 and 7.
            BlkDic.Add("LabPnt X", (LabPnt.X - BegPnt.X).ToString)
            BlkDic.Add("LabPnt Y", (LabPnt.Y - BegPnt.Y).ToString)
            Call SupExtBlockRef.SetProperties(SegBrf, BlkDic)

            'IDENTIFY FOR UPDATE
            SupExtDatabase.RegAppAdd(ActDbs, "DSMW_UPDATE")
            Dim SegBuf As New ResultBuffer
            SegBuf.Add(New TypedValue(1001, "DSMW_UPDATE"))
            ' Only dynamic curve labels get the "CL1" extended data; plain ones are returned
            ' without it.
            SegBuf.Add(New TypedValue(1000, "CL1"))
            SegBrf.UpgradeOpen()
            SegBrf.XData = SegBuf
        End If

        'RETURN OBJECTID
        Return SegBrf.ObjectId
    End Function

    ''' <summary>
    ''' Creates a direction-distance label reference in model space inside the caller's transaction
    ''' and fills it either through dynamic block properties or through TOPLINE and BOTLINE
    ''' attributes.
    ''' </summary>
    Private Function AddLinSeg(ByVal UseScl As Double, _
                               ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, _
                               ByVal AttOri As Boolean) As ObjectId

        'ENTER TRANSACTION
        Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction

        'DETREMINE ACTIVE DRAWING
        Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

        'VALIDATE CORRECT BLOCK REFERENCE
        Dim Bks As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
        ' LblLinBlk names the definition, which the calling commands load with LoadFromPath before
        ' calling here.
        Dim LinBlk As BlockTableRecord = Bks.Item(LblLinBlk).GetObject(OpenMode.ForRead, False)
        Dim LinBrf As New BlockReference(BegPnt, Bks.Item(LblLinBlk))

        'ADD LABEL TO DRAWING
        LinBrf.SetDatabaseDefaults()
        ' A plain block sits at the segment midpoint and is turned to the segment angle; a dynamic
        ' block is positioned later.
        If LinBrf.IsDynamicBlock = False Then
            LinBrf.Position = HalfWayTo(BegPnt, EndPnt)
            LinBrf.Rotation = AngleMath(BegPnt, EndPnt)
        End If
        LinBrf.ScaleFactors = New Scale3d(ActDbs.Textsize, ActDbs.Textsize, ActDbs.Textsize)
        ModSpc.AppendEntity(LinBrf)
        Tr.AddNewlyCreatedDBObject(LinBrf, True)
        'CHECK FOR ATTRIBUTES
        If LinBlk.HasAttributeDefinitions Then
            For Each AttDefId As ObjectId In LinBlk
                Dim AttDefEnt As Entity = Tr.GetObject(AttDefId, OpenMode.ForWrite)
                If TypeOf AttDefEnt Is AttributeDefinition Then
                    Dim AttDef As AttributeDefinition = AttDefEnt
                    Using AttRef As New AttributeReference()
                        AttRef.SetDatabaseDefaults()
                        AttRef.SetAttributeFromBlock(AttDef, LinBrf.BlockTransform)
                        LinBrf.AttributeCollection.AppendAttribute(AttRef)
                        Tr.AddNewlyCreatedDBObject(AttRef, True)
                        If AttDef.HasFields Then SupExtAttributeRef.FieldUpdate(AttRef, LinBrf.ObjectId)
                    End Using
                End If
            Next AttDefId
        End If

        'ASSIGN DYNAMIC BLOCK PROPERTIES
        If LinBrf.IsDynamicBlock Then
            'DYNAMIC BLOCK
            LinBrf.Position = BegPnt
            Dim BlkDic As New Dictionary(Of String, String)
            BlkDic.Add("Angle", AngleMath(BegPnt, EndPnt).ToString)
            BlkDic.Add("Distance", Distance(BegPnt, EndPnt, False).ToString)
            BlkDic.Add("Visibility", LblLinVis)
            Call SupExtBlockRef.SetProperties(LinBrf, BlkDic)
        Else
            'NON-DYNAMIC - CHECK IF ATTRIBUTE ORIENTATION WAS ASSIGNED
            Dim TxtDic As New Dictionary(Of String, String)
            Dim TopTpl As String = LblLinTop
            Dim BotTpl As String = LblLinBot
            ' Each line's text comes from LinTplEval with the segment ends and the module's
            ' template, and the results are written into the TOPLINE and BOTLINE attributes.
            TxtDic.Add("TOPLINE", LinTplEval(BegPnt, EndPnt, TopTpl))
            TxtDic.Add("BOTLINE", LinTplEval(BegPnt, EndPnt, BotTpl))
            Call SupExtBlockRef.SetAttributes(LinBrf, TxtDic)
            ' AttrOrient runs only when the caller's orientation flag is True, after the text is
            ' written.
            If AttOri Then SupExtBlockRef.AttrOrient(LinBrf)
        End If

        'IDENTIFY FOR UPDATE
        SupExtDatabase.RegAppAdd(ActDbs, "DSMW_UPDATE")
        Dim LinBuf As New ResultBuffer
        LinBuf.Add(New TypedValue(1001, "DSMW_UPDATE"))
        ' Unlike AddCrvSeg, "DD1" is written for both dynamic and plain line labels.
        LinBuf.Add(New TypedValue(1000, "DD1"))
        LinBrf.UpgradeOpen()
        LinBrf.XData = LinBuf

        'RETURN OBJECTID
        Return LinBrf.ObjectId
    End Function

    ''' <summary>
    ''' Builds a field-based area or length label in an MText at InsPnt and links it to the figure
    ''' both ways through DSMW_UPDATE extended data.
    ''' </summary>
    Private Sub AddFigLab(ByVal UseSiz As Double, _
                          ByVal InsPnt As Point3d, _
                          ByVal ObjOid As ObjectId, _
                          ByVal TplStr As String)
        'STRING BUILDER TO ATTACH OBJECT TO MTEXT FIELD
        Dim OutStr As String = TplStr
        ' FldStr is the start of an object-property field that points at the figure through its id
        ' string; each token below adds a property name and a format and closes it with ">%".
        Dim FldStr As String = "%<\AcObjProp Object(%<\_ObjId " & SupExtObjectId.AsString(ObjOid) & ">%)"

        'RELACE AREA STRINGS
        For iInt As Int32 = 0 To 8
            ' "[AC,n]" becomes the area with n decimals, so with n = 2 the format string ends in
            ' "%pr2"; "[AA,n]" adds a conversion factor, and "[PC,n]" uses the figure's length.
            OutStr = OutStr.Replace("[AC," & iInt.ToString & "]",
                                    FldStr & ".Area \f " & DotNetSupp.GenStrings.InQuotes("%lu2%pr" & iInt.ToString, """") & ">%")
            OutStr = OutStr.Replace("[AA," & iInt.ToString & "]",
                                    FldStr & ".Area \f " & DotNetSupp.GenStrings.InQuotes("%lu2%pr" & iInt.ToString & "%ct8[2.295684113865932e-005]", """") & ">%") 'Acres
            OutStr = OutStr.Replace("[PC," & iInt.ToString & "]",
                                    FldStr & ".Length \f " & DotNetSupp.GenStrings.InQuotes("%lu2%pr" & iInt.ToString, """") & ">%") 'Length
        Next

        'ENTER TRANSACTION
        Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction

        'DETREMINE ACTIVE DRAWING
        Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

        ' The MText is appended and added to the transaction before the field is set, since the
        ' field is attached to a database-resident object.
        Using LabFld As MText = New MText()
            'ASSIGN STRING
            LabFld.SetDatabaseDefaults()
            LabFld.Attachment = AttachmentPoint.BottomCenter
            LabFld.TextHeight = UseSiz
            LabFld.Location = InsPnt
            ModSpc.AppendEntity(LabFld)
            Tr.AddNewlyCreatedDBObject(LabFld, True)

            'CREATE FIELD FOR DOCUMENT OBJECT
            Dim LabNum As Field = New Field(OutStr, True)
            'CREATE FIELD STRING
            LabNum.Evaluate()
            'WRITE FIELD TO DRAWING
            LabFld.SetField(LabNum)
            Tr.AddNewlyCreatedDBObject(LabNum, True)

            'IDENTIFY FOR UPDATE
            SupExtDatabase.RegAppAdd(ActDbs, "DSMW_UPDATE")

            'PLACE DATA IN TEXT FIELD
            Using LabXdt As New ResultBuffer
                LabXdt.Add(New TypedValue(1001, "DSMW_UPDATE"))
                LabXdt.Add(New TypedValue(1000, "FU1")) ' FIELD UPDATE
                ' Group 1005 stores a database handle: the label keeps the figure's handle under
                ' code "FU1".
                LabXdt.Add(New TypedValue(1005, ObjOid.Handle))
                LabFld.XData = LabXdt
            End Using

            'MARK POLYLINE FOR UPDATE
            Dim LabPln As Entity = ObjOid.GetObject(OpenMode.ForWrite)
            Using LabXdt As New ResultBuffer
                LabXdt.Add(New TypedValue(1001, "DSMW_UPDATE"))
                LabXdt.Add(New TypedValue(1000, "FL1")) ' FIELD LABEL
                LabXdt.Add(New TypedValue(1005, LabFld.ObjectId.Handle))
                LabPln.XData = LabXdt
            End Using
        End Using
        ModSpc.Dispose()
    End Sub

    ''' <summary>
    ''' Creates a slope label as an aligned dimension between two points, with text from SlpTplEval,
    ''' under a MapSlpLab style created on first use, and returns its id.
    ''' </summary>
    Private Function AddSlpLab(ByVal BegPnt As Point3d, _
                               ByVal EndPnt As Point3d, ByVal LabTpl As String) As ObjectId
        'ENTER TRANSACTION
        Dim OnlOid As ObjectId = ObjectId.Null
        ' TexOid ends up holding the dimension style id; the text style id set here is replaced in
        ' both branches below.
        Dim TexOid As ObjectId = ActDbs.Textstyle
        Dim LabPnt As Point3d = HalfWayTo(BegPnt, EndPnt)
        Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction

        'VALIDATE DIMENSION OVERRIDE
        Dim DimSty As DimStyleTable =
            Tr.GetObject(ActDbs.DimStyleTableId, OpenMode.ForRead)
        ' The style is checked on every call and created only once, with the same text-only
        ' settings as MapFigDis but no fixed decimal count or text-above placement.
        If DimSty.Has("MapSlpLab") = False Then
            Using DimAli As New DimStyleTableRecord
                DimAli.Name = "MapSlpLab"
                DimAli.Dimasz = 0D
                DimAli.Dimcen = 0D
                DimAli.Dimsd1 = True
                DimAli.Dimsd2 = True
                DimAli.Dimse1 = True
                DimAli.Dimse2 = True
                DimAli.Dimtmove = 2
                DimAli.Dimscale = Application.GetSystemVariable("DIMSCALE")
                DimAli.Dimtih = False
                DimAli.Dimtoh = False
                DimSty.UpgradeOpen()
                DimSty.Add(DimAli)
                Tr.AddNewlyCreatedDBObject(DimAli, True)
                TexOid = DimAli.ObjectId
            End Using
        Else
            Dim DidLvl As DimStyleTableRecord =
                Tr.GetObject(DimSty("MapSlpLab"), OpenMode.ForRead)
            TexOid = DidLvl.ObjectId
        End If

        'DETREMINE ACTIVE DRAWING
        Dim BlkTbl As BlockTable =
            Tr.GetObject(ActDbs.BlockTableId, OpenMode.ForRead)
        ' Model space is opened here through the block table's ModelSpace entry, in the caller's
        ' transaction.
        Dim ModSpc As BlockTableRecord =
            Tr.GetObject(BlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

        'ADD LABEL TO DRAWING
        Using SlpDim As New AlignedDimension()
            'ASSIGN DEFAULT VALUES
            SlpDim.SetDatabaseDefaults()
            SlpDim.XLine1Point = New Point3d(BegPnt.X, BegPnt.Y, BegPnt.Z)
            SlpDim.XLine2Point = New Point3d(EndPnt.X, EndPnt.Y, EndPnt.Z)
            ' Dimension line and text both sit at the midpoint, so the text lies on the segment
            ' and Elevation takes its Z.
            SlpDim.DimLinePoint = New Point3d(LabPnt.X, LabPnt.Y, LabPnt.Z)
            SlpDim.TextPosition = New Point3d(LabPnt.X, LabPnt.Y, LabPnt.Z)
            SlpDim.Elevation = LabPnt.Z
            SlpDim.DimensionStyle = TexOid
            ' The measured value is overridden with the template result, so the shown text is the
            ' slope from SlpTplEval rather than the length.
            SlpDim.DimensionText = SlpTplEval(BegPnt, EndPnt, LabTpl)

            'ASSIGN TO DRAWING
            ModSpc.AppendEntity(SlpDim)
            Tr.AddNewlyCreatedDBObject(SlpDim, True)
            ' The id is saved before the Using block ends so it can be returned.
            OnlOid = SlpDim.ObjectId

            'IDENTIFY FOR UPDATE
            SupExtDatabase.RegAppAdd(ActDbs, "DSMW_UPDATE")
            Dim BotBuf As New ResultBuffer
            BotBuf.Add(New TypedValue(1001, "DSMW_UPDATE"))
            BotBuf.Add(New TypedValue(1000, "SL1"))
            SlpDim.UpgradeOpen()
            SlpDim.XData = BotBuf
        End Using

        'RETURN OBJECTID
        Return OnlOid
    End Function

    ''' <summary>
    ''' Creates a tag block reference at InsPnt with the given rotation, writes TxtStr into its
    ''' TAGATT attribute, and links the tag to the tagged segment with extended data.
    ''' </summary>
    Private Function AddTagLab(ByVal UseScl As Double,
                               ByVal InsPnt As Point3d, ByVal RotAng As Double,
                               ByVal TxtStr As String, ByVal TagStr As String,
                               ByVal ObjOid As ObjectId) As ObjectId
        'ENTER TRANSACTION
        Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction

        'DETREMINE ACTIVE DRAWING
        Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

        'VALIDATE CORRECT BLOCK REFERENCE
        Dim Bks As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
        Dim TagBlk As BlockTableRecord = Bks.Item("LabTagBlk").GetObject(OpenMode.ForRead, False)
        Dim TagBrf As New BlockReference(InsPnt, Bks.Item("LabTagBlk"))

        'ADD LABEL TO DRAWING
        TagBrf.SetDatabaseDefaults()
        ' Rotation is set before attributes are created so SetAttributeFromBlock picks it up
        ' through BlockTransform.
        TagBrf.Rotation = RotAng
        TagBrf.ScaleFactors = New Scale3d(ActDbs.Textsize, ActDbs.Textsize, ActDbs.Textsize)
        ModSpc.AppendEntity(TagBrf)
        Tr.AddNewlyCreatedDBObject(TagBrf, True)
        'CHECK FOR ATTRIBUTES
        If TagBlk.HasAttributeDefinitions Then
            For Each AttDefId As ObjectId In TagBlk
                Dim AttDefEnt As Entity = Tr.GetObject(AttDefId, OpenMode.ForWrite)
                If TypeOf AttDefEnt Is AttributeDefinition Then
                    Dim AttDef As AttributeDefinition = AttDefEnt
                    Using AttRef As New AttributeReference()
                        AttRef.SetDatabaseDefaults()
                        AttRef.SetAttributeFromBlock(AttDef, TagBrf.BlockTransform)
                        TagBrf.AttributeCollection.AppendAttribute(AttRef)
                        ' The attribute tag is compared in upper case; any other attributes keep
                        ' their default text.
                        If AttRef.Tag.ToUpper = "TAGATT" Then AttRef.TextString = TxtStr
                        Tr.AddNewlyCreatedDBObject(AttRef, True)
                    End Using
                End If
            Next AttDefId
        End If

        'IDENTIFY FOR UPDATE
        SupExtDatabase.RegAppAdd(ActDbs, "DSMW_UPDATE")
        Dim TagBuf As New ResultBuffer
        TagBuf.Add(New TypedValue(1001, "DSMW_UPDATE"))
        TagBuf.Add(New TypedValue(1000, TagStr))
        ' The tag keeps the segment's handle next to its code, for example "LT1" or "CT1".
        TagBuf.Add(New TypedValue(1005, ObjOid.Handle))
        TagBrf.UpgradeOpen()
        TagBrf.XData = TagBuf

        'RETURN OBJECTID
        Return TagBrf.ObjectId
    End Function

    ''' <summary>
    ''' Scans every "LabTagBlk" reference in the drawing and returns the largest number among TAGATT
    ''' values that begin with TblTyp, or 0 when none exist or the search fails.
    ''' </summary>
    Private Function LastTagValue(ByRef TblTyp As String) As Int32
        'DECLARE DEFAULTS
        Dim LasVal As Int32 = 0

        'GET ENTITIES FROM SELECTION SET
        Dim SelFil As SelectionFilter = Nothing
        Dim SelLis As New List(Of TypedValue)
        SelLis.Add(New TypedValue(0, "INSERT"))
        SelLis.Add(New TypedValue(2, "LabTagBlk"))
        SelFil = New SelectionFilter(SelLis.ToArray)
        ' SelectAll searches the whole drawing, not a user selection, so the result is independent
        ' of what the user picks.
        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)
        If Not SelRes.Status = PromptStatus.OK Then Return LasVal

        'ENTER TRANSACTION
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

            'GET LABELS
            For Each TagOid As ObjectId In SelRes.Value.GetObjectIds

                'VERIFY LINE DATA
                Dim TagBrf As BlockReference = TagOid.GetObject(OpenMode.ForRead)
                Dim AttDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(TagBrf)
                ' References without a TAGATT attribute are ignored.
                If Not AttDic.ContainsKey("TAGATT") Then Continue For
                Dim TagStr As String = AttDic("TAGATT")
                ' The number is read from the second character onward, so this expects a
                ' one-letter prefix such as L or C. For example, "L12" gives 12; a tag whose
                ' remainder is not a number, such as "LA", is skipped.
                If Not TagStr.StartsWith(TblTyp) Then Continue For
                If Not IsNumeric(TagStr.Substring(1)) Then Continue For

                'EVALUATE VALUE
                LasVal = Math.Max(LasVal, CInt(TagStr.Substring(1)))
            Next
        End Using

        'RETURN VALUE
        Return LasVal
    End Function
End Module
