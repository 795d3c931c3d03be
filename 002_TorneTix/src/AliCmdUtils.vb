' Provides the alignment commands: converting picked lines, arcs, polylines and feature lines into
' alignments, making polylines from alignment horizontals, labelling station and offset, inverting
' between two points, rotating or snapping survey points to an alignment, feeding station-offset
' coordinates to the command line, tagging polylines with figure names, and zooming to a station.
' Each command prompts through SupExtEditor.ActEdt and opens its own transactions on
' SupExtDatabase.ActDbs. Most commands start with Alignments.SelectAlignment and go on only when
' the returned HorOid is valid. From there, Alignments.StationOffset turns a northing and easting
' into station and offset, and Alignments.PointLocation turns them back. Defaults that outlive a
' command are kept under the "MapWorks" registry key, one section per command. The Colors
' namespace is imported only when the AutoCAD2000 compile constant is not True.
#If AutoCAD2000 <> True Then
Imports Autodesk.AutoCAD.Colors
#End If
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Friend Module AliCmdUtils

#Region "Convert Ents to Alignments"
    ''' <summary>
    ''' Builds one alignment per selected entity in three passes. The first transaction reads each
    ''' entity's vertices and layer under a generated figure name. Alignments.CreateFromPoly then
    ''' runs outside any transaction, creating the alignments. A second transaction copies each
    ''' source layer onto its new alignment and, depending on DELOBJ, erases the source entities.
    ''' </summary>
    Public Sub ConvertEnts()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim strSect As String = "AliCnvEnt"
        Dim prmNam As New PromptStringOptions(vbCrLf & "DS> Base Name:")
        prmNam.DefaultValue = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
        Dim prrNam As PromptResult = SupExtEditor.ActEdt.GetString(prmNam)
        If prrNam.Status = PromptStatus.OK Then
            Dim prmSta As New PromptDoubleOptions(vbCrLf & "DS> Begin Station:")
            ' The begin station is remembered per drawing session in the registry, defaulting to
            ' 0.0. It is written back below before the selection is made, so even a cancelled
            ' selection keeps the newly typed station as the next default.
            prmSta.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("MapWorks", strSect, "StaVal", 0.0))
            Dim prrSta As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(prmSta)
            If prrSta.Status = PromptStatus.OK Then
                Dim NumFig As Integer = 1
                Dim colAlnOids As New List(Of ObjectId)
                Dim nAlignData As New Dictionary(Of String, List(Of Vertex3d))
                Dim nFeatData As New Dictionary(Of String, List(Of Point2d))
                ' Figure names are the base name plus a three-digit counter. For example, base
                ' "RD" gives "RD-001", then "RD-002". The "000" format only pads, so a thousandth
                ' entity gets "RD-1000".
                Dim FigNam As String = prrNam.StringResult & "-" & NumFig.ToString("000")
                Dim FigLays As New Dictionary(Of String, ObjectId)
                Dim colLayOid As New List(Of KeyValuePair(Of String, ObjectId))
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", strSect, "StaVal", prrSta.Value)

                Dim colTypVal As New List(Of TypedValue)
                With colTypVal
                    ' The DxfCode.Start filter takes a comma-separated list of DXF names, so only
                    ' these five entity types can be picked. LWPOLYLINE is the DXF name of a
                    ' lightweight Polyline, and POLYLINE covers the older 2D and 3D polylines.
                    Dim tv0 As New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE,ARC,LINE,LWPOLYLINE,POLYLINE") : .Add(tv0)
                End With
                Dim SelFil As New SelectionFilter(colTypVal.ToArray)
                Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFil)
                If SelRes.Status = PromptStatus.OK Then
                    Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        For Each oidEnt As ObjectId In SelRes.Value.GetObjectIds
                            Using entEnt As Entity = DirectCast(oidEnt.GetObject(OpenMode.ForRead), Entity)

                                ' GenFigures.GetData supplies the vertex list, with bulges, that
                                ' later becomes the alignment geometry. The list is stored under
                                ' the current figure name together with the entity's layer.
                                Dim colVerts As List(Of Vertex3d) = GenFigures.GetData(entEnt)
                                ' FigNam advances after every entity, so each key added here is
                                ' new and Dictionary.Add cannot meet a duplicate.
                                nAlignData.Add(FigNam, colVerts)
                                FigLays.Add(FigNam, entEnt.LayerId)

                                If oidEnt.ObjectClass.DxfName.ToUpper = "POLYLINE" Or oidEnt.ObjectClass.DxfName.ToUpper = "AECC_FEATURE_LINE" Then
                                    Using curFeat As Curve = DirectCast(entEnt, Curve)
                                        Using plyAlig As New Polyline(colVerts.Count)
                                            For intPnt As Integer = 0 To colVerts.Count - 1
                                                plyAlig.AddVertexAt(intPnt, SupExtPoint3d.To2D(colVerts(intPnt).Point), colVerts(intPnt).Bulge, 0, 0)
                                            Next intPnt
                                            Dim colFeatPnts As New List(Of Point2d)
                                            For dblSta As Double = plyAlig.StartParam To plyAlig.EndParam
                                                Dim plnPnt As Point3d = plyAlig.GetPointAtParameter(dblSta)
                                                Dim fetPnt As Point3d = curFeat.GetPointAtParameter(dblSta)
                                                Dim sngDist As Double = plyAlig.GetDistanceAtParameter(dblSta)
                                                colFeatPnts.Add(New Point2d(sngDist, fetPnt.Z))
                                            Next dblSta
                                            nFeatData.Add(FigNam, colFeatPnts)
                                        End Using
                                    End Using
                                End If
                                ' The counter steps for every selected entity, whether or not it
                                ' took the POLYLINE or feature-line branch above, so names stay
                                ' sequential in selection order.
                                NumFig = NumFig + 1
                                FigNam = prrNam.StringResult & "-" & NumFig.ToString("000")
                                colAlnOids.Add(entEnt.ObjectId)
                            End Using
                        Next oidEnt
                        tr.Commit()
                    End Using
                End If

                ' Creation waits until the reading transaction has committed. Every alignment gets
                ' the same begin station typed by the user.
                For Each kvp As KeyValuePair(Of String, List(Of Vertex3d)) In nAlignData
                    Dim alInfo As Alignments.AlignInfo = Alignments.CreateFromPoly(kvp.Value, kvp.Key, prrSta.Value, Nothing)
                    ' The returned alignment name and horizontal ObjectId are paired so the layer
                    ' pass below can find the source layer.
                    colLayOid.Add(New KeyValuePair(Of String, ObjectId)(alInfo.AliNam, alInfo.HorOid))
                Next

                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    For Each kvp As KeyValuePair(Of String, ObjectId) In colLayOid
                        Dim objLayO As ObjectId = kvp.Value
                        If objLayO.IsValid Then
                            Using myAlig As Entity = DirectCast(kvp.Value.GetObject(OpenMode.ForWrite), Entity)
                                ' The layer is looked up in FigLays by the alignment name returned
                                ' from CreateFromPoly. That name must equal the figure name passed
                                ' in, or Item has no matching key.
                                myAlig.LayerId = FigLays.Item(kvp.Key)
                            End Using
                        End If
                    Next
                    ' DELOBJ is the AutoCAD system variable for keeping or deleting source
                    ' objects. Only a value above zero erases the selected entities here, so 0 or
                    ' a negative setting leaves them in the drawing.
                    If Application.GetSystemVariable("DELOBJ") > 0 Then SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, colAlnOids)
                    tr.Commit()
                End Using
            End If
        End If
    End Sub
#End Region

#Region "Create Polylines from Alignment Horizontals"
    ''' <summary>
    ''' Appends a polyline copy of each selected alignment's horizontal geometry to model space in
    ''' one transaction, then reports how many were added. Alignments for which
    ''' Alignments.GetPolyLine returns Nothing are skipped and not counted.
    ''' </summary>
    Public Sub CreatePolys()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim strSect As String = "AliMakPol"
        Dim ColAlns As List(Of ObjectId)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Alignments to process ...", True)
        ColAlns = Alignments.SelectAlignments
        If ColAlns.Count > 0 Then
            Dim IntAdd As Integer = 0
            Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim btrMS As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                For Each oidAlg As ObjectId In ColAlns
                    Dim plyAli As Polyline = Alignments.GetPolyLine(oidAlg)
                    If Not plyAli Is Nothing Then
                        ' SetDatabaseDefaults gives the new polyline the drawing's current layer,
                        ' color, linetype and similar properties before it is appended.
                        plyAli.SetDatabaseDefaults()
                        btrMS.AppendEntity(plyAli)
                        ' Registering the new polyline with the transaction lets the commit close
                        ' it along with the model space record.
                        tr.AddNewlyCreatedDBObject(plyAli, True)
                        IntAdd = IntAdd + 1
                    End If
                Next oidAlg
                tr.Commit()
            End Using
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & CStr(IntAdd) & ") Polylines added to drawing.", True)
        End If
    End Sub
#End Region

#Region "Event Command ---------------------------------"
    ''' <summary>
    ''' Labels station and offset against one alignment in a loop. Each pass gathers points by
    ''' picking, selecting objects, selecting survey points, random picks or the alignment's own
    ''' vertices. It then labels them all with either an "AliStaOfs" block insert or a multileader.
    ''' Every label is tagged with DSMW_UPDATE xdata that points back to the alignment. The loop
    ''' ends on Cancel or an empty Enter at the main prompt.
    ''' </summary>
    Public Sub LabelStaOfs()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim strSect As String = "AliStaOfs"
        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim blkTbl As BlockTable = DirectCast(SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
            ' The label block definition is built only the first time the command runs in a
            ' drawing. Later runs reuse whatever definition already carries that name.
            If Not blkTbl.Has(strSect) Then
                Using btrBlk As New BlockTableRecord
                    btrBlk.Name = strSect
                    blkTbl.Add(btrBlk)
                    tr.AddNewlyCreatedDBObject(btrBlk, True)
                    Dim colStrs As New List(Of String)
                    colStrs.Add("LL,0,-0.5,0.0,0.5,0.0")
                    colStrs.Add("LL,0,0.0,-0.5,0.0,0.5")
                    colStrs.Add("TA,0,0.75,0.25,STATION,1.0,BL")
                    colStrs.Add("TA,0,0.75,-1.25,OFFSET,1.0,BL")
                    ' SupExtBlockRec.AddStrings turns these strings into the definition's geometry
                    ' and text. The STATION and OFFSET tags are the keys the Block mode fills in
                    ' when inserting.
                    SupExtBlockRec.AddStrings(btrBlk, colStrs)
                End Using
            End If
            tr.Commit()
        End Using
        Dim EvnAlin As Alignments.AlignInfo = Alignments.SelectAlignment()
        If EvnAlin.HorOid.IsValid Then
            ' The label mode, "Block" or "Leader", persists in the registry. "Block" is used when
            ' nothing has been stored yet.
            Dim strMode As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AliStaOfs", "PrcMod", "Block"))
            Dim blnDone As Boolean = False
            While Not blnDone
                Dim pntBeg As New Point3d
                Dim colPnts As New List(Of Point3d)
                Dim prmOpt As New PromptPointOptions(vbCrLf & "DS> {" & strMode & " Mode} Pick Point or:")
                ' Only the mode not currently in use is offered as a keyword. Choosing it falls
                ' through to Case Else below, which switches and saves the mode.
                If strMode = "Block" Then prmOpt.Keywords.Add("Leader")
                If strMode = "Leader" Then prmOpt.Keywords.Add("Block")
                prmOpt.Keywords.Add("Objects")
                prmOpt.Keywords.Add("Points")
                prmOpt.Keywords.Add("Random")
                prmOpt.Keywords.Add("Vertices")
                ' AllowNone lets a bare Enter return PromptStatus.None, which ends the loop just
                ' as Cancel does.
                prmOpt.AllowNone = True
                Dim prrPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(prmOpt)
                If prrPnt.Status = PromptStatus.OK Then
                    colPnts.Add(prrPnt.Value)
                    ' In Leader mode a second point, rubber-banded from the pick, becomes the
                    ' leader's other end. If that prompt is cancelled, pntBeg keeps its default,
                    ' and the fallback position below is used.
                    If strMode = "Leader" Then
                        Dim prmTxp As New PromptPointOptions(vbCrLf & "DS> Leader Second Point:")
                        prmTxp.UseBasePoint = True
                        prmTxp.BasePoint = prrPnt.Value
                        Dim prrTxp As PromptPointResult = SupExtEditor.ActEdt.GetPoint(prmTxp)
                        If prrTxp.Status = PromptStatus.OK Then
                            pntBeg = prrTxp.Value
                        End If
                    End If
                ElseIf prrPnt.Status = PromptStatus.Keyword Then
                    Select Case prrPnt.StringResult
                        Case "Objects" 'Either Import or Selection 
                            Dim prrSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
                            If prrSet.Status = PromptStatus.OK Then
                                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    For Each oidSel As ObjectId In prrSet.Value.GetObjectIds
                                        Dim entSel As Entity = DirectCast(oidSel.GetObject(OpenMode.ForRead), Entity)
                                        ' SupExtEntity.Points supplies the coordinates of every
                                        ' selected entity of any type. These become the label
                                        ' locations.
                                        colPnts.AddRange(SupExtEntity.Points(entSel, 0).ToArray)
                                    Next
                                End Using
                            End If
                        Case "Points"
                            Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points ...", True)
                                ' Only the locations of the selected survey points are labelled;
                                ' the survey points themselves are left unchanged.
                                Dim colPnt As List(Of SurveyPoint) = Points.SelectPoints("")
                                If colPnt.Count > 0 Then
                                    For Each PntCol As SurveyPoint In colPnt
                                        colPnts.Add(PntCol.Location)
                                    Next
                                End If

                                tr.Commit()
                            End Using
                        Case "Random"
                            Dim UsrDon As Boolean = False
                            ' Picks repeat until a non-OK result, such as Enter or Cancel. Each
                            ' accepted pick gets a temporary dot so the user can see what is
                            ' queued.
                            While Not UsrDon
                                Dim prmPnt As New PromptPointOptions(vbCrLf & "DS> Pick Point:")
                                prmPnt.AllowNone = True
                                Dim prrRan As PromptPointResult = SupExtEditor.ActEdt.GetPoint(prmPnt)
                                If prrRan.Status = PromptStatus.OK Then
                                    ' Only exact coordinate matches count as repeats, so a point
                                    ' picked twice is labelled once.
                                    If Not colPnts.Contains(prrRan.Value) Then
                                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, prrRan.Value, 4)
                                        colPnts.Add(prrRan.Value)
                                    End If
                                Else
                                    UsrDon = True
                                End If
                            End While
                        Case "Vertices"
                            Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                ' Uses the alignment's own horizontal entity as the point source,
                                ' giving one label per point it yields.
                                Dim entVer As Entity = DirectCast(EvnAlin.HorOid.GetObject(OpenMode.ForRead), Entity)
                                colPnts.AddRange(SupExtEntity.Points(entVer, 0).ToArray)
                            End Using
                        ' Reached only by the "Block" or "Leader" keywords. colPnts stays empty on
                        ' this pass, so nothing is labelled until the next pick.
                        Case Else
                            strMode = prrPnt.StringResult
                            DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AliStaOfs", "PrcMod", strMode)
                    End Select
                ElseIf prrPnt.Status = PromptStatus.Cancel Then
                    blnDone = True
                ElseIf prrPnt.Status = PromptStatus.None Then
                    blnDone = True
                End If
                ' All points gathered in this pass are labelled in one transaction. The temporary
                ' dots are cleared first.
                If colPnts.Count > 0 Then
                    SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                    Dim colBlks As New List(Of ObjectId)
                    Using trEvn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim btrMs As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                        For Each pntSel As Point3d In colPnts
                            Dim sngStaDbl As Double
                            Dim sngOfsDbl As Double
                            ' Points are passed with Y as northing and X as easting. A point for
                            ' which StationOffset returns False gets no label and no message.
                            If Alignments.StationOffset(EvnAlin.HorOid, pntSel.Y, pntSel.X, sngStaDbl, sngOfsDbl) Then
                                Select Case strMode
                                    Case "Block"
                                        Dim btrBlk As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, "AliStaOfs", OpenMode.ForWrite)
                                        Dim dctStaOff As New Dictionary(Of String, String)
                                        ' MapDefault.AliStaFmt decides how the station text looks.
                                        dctStaOff.Add("STATION", sngStaDbl.ToString(MapDefault.AliStaFmt))
                                        ' The offset uses the drawing's linear precision (LUPREC),
                                        ' and the station uses the alignment station format.
                                        dctStaOff.Add("OFFSET", sngOfsDbl.ToString(DotNetSupp.GenFormat.FormatStr(SupExtDatabase.ActDbs.Luprec, False)))
                                        ' The block is scaled by the drawing's TEXTSIZE, inserted
                                        ' at the point with zero rotation, and its STATION and
                                        ' OFFSET attributes are filled from the dictionary.
                                        Dim blrBlk As BlockReference = SupExtBlockRec.AddInsert(btrMs, btrBlk, pntSel, SupExtDatabase.ActDbs.Textsize, 0, dctStaOff)
                                        colBlks.Add(blrBlk.ObjectId)
                                    Case "Leader"
                                        ' Without a picked second point, the leader end is placed
                                        ' from the label point by SupExtMath.PntPolar, using 45
                                        ' and three text heights as its inputs.
                                        If Not SupExtPoint3d.IsValid(pntBeg) Then pntBeg = SupExtMath.PntPolar(pntSel, 45, SupExtDatabase.ActDbs.Textsize * 3, Double.MinValue)
                                        Dim strLea As String = MapDefault.AliLeaFmt
                                        ' Tokens in the AliLeaFmt template give decimals from 0 to
                                        ' 8. For example, station 1234.567 replaces "[ST,2]" with
                                        ' "12+34.57", because the format "0+00.00" puts a literal
                                        ' plus sign before the last two whole digits. Offset -5.25
                                        ' replaces "[OF,3]" with "-5.250".
                                        For i As Integer = 0 To 8
                                            strLea = strLea.Replace("[ST," & i.ToString & "]", sngStaDbl.ToString("0+00." & StrDup(i, "0")))
                                            strLea = strLea.Replace("[OF," & i.ToString & "]", sngOfsDbl.ToString("0." & StrDup(i, "0")))
                                        Next i
                                        colBlks.Add(SupExtBlockRec.AddMleader(btrMs, pntSel, pntBeg, strLea))
                                        ' The picked second point serves only the first label.
                                        ' Each later point in the same pass falls back to the
                                        ' computed position.
                                        pntBeg = New Point3d
                                End Select
                            End If
                        Next
                        ' The application name has to be registered in the drawing before xdata
                        ' under it can be stored on entities.
                        SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSMW_UPDATE")

                        Using rbfEnt As New ResultBuffer
                            rbfEnt.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_UPDATE"))
                            ' Every label from this pass receives the same buffer: the "SO1"
                            ' marker and the handle of the alignment's horizontal entity. Through
                            ' that handle the label can be traced back to its alignment.
                            rbfEnt.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "SO1"))
                            rbfEnt.Add(New TypedValue(DxfCode.ExtendedDataHandle, EvnAlin.HorOid.Handle))
                            For Each oidBlk As ObjectId In colBlks
                                Dim entBlk As Entity = DirectCast(oidBlk.GetObject(OpenMode.ForWrite), Entity)
                                entBlk.XData = rbfEnt
                            Next
                        End Using
                        trEvn.Commit()
                    End Using
                End If
            End While
        End If
    End Sub
#End Region

#Region "Point Inverse"
    ''' <summary>
    ''' Repeatedly takes two points and reports each one's northing, easting, station and offset on
    ''' the chosen alignment, plus the station difference between them. Temporary dots and a line
    ''' are drawn at the points' projections onto the alignment. All pairs share one transaction,
    ''' and the loop ends when either point prompt returns an invalid pick.
    ''' </summary>
    Public Sub PointInverse()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim salDraw As Boolean = False
        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim curAli As Alignments.AlignInfo = Alignments.SelectAlignment()
            If curAli.HorOid.IsValid Then
                Dim salDone As Boolean = False
                While Not salDone
                    Dim fmPnt As Points.PickPoint = Points.SelectPoint("DS> First Point:", New Point3d)
                    If fmPnt.ValPik Then
                        Dim ToPnt As Points.PickPoint = Points.SelectPoint("DS> Second Point:", New Point3d)
                        If ToPnt.ValPik Then
                            Dim fmNth As Double, fmEst As Double, fmSta As Double, fmOff As Double
                            Dim toNth As Double, toEst As Double, toSta As Double, toOff As Double
                            ' Four calls are chained: a station and offset for each point, then
                            ' each station projected back onto the alignment at offset 0. If any
                            ' call fails, nothing is drawn or echoed for that pair.
                            If Alignments.StationOffset(curAli.HorOid, fmPnt.PntLoc.Y, fmPnt.PntLoc.X, fmSta, fmOff) Then
                                If Alignments.StationOffset(curAli.HorOid, ToPnt.PntLoc.Y, ToPnt.PntLoc.X, toSta, toOff) Then
                                    If Alignments.PointLocation(curAli.HorOid, fmSta, 0, fmNth, fmEst) Then
                                        If Alignments.PointLocation(curAli.HorOid, toSta, 0, toNth, toEst) Then
                                            ' The drawn dots and line sit on the alignment itself
                                            ' at the two stations, not at the picked points.
                                            Dim fmPnts As New Point3d(fmEst, fmNth, 0)
                                            Dim toPnts As New Point3d(toEst, toNth, 0)

                                            SupExtEditor.DrawDot(SupExtEditor.ActEdt, fmPnts, 8)
                                            SupExtEditor.DrawDot(SupExtEditor.ActEdt, toPnts, 8)
                                            SupExtEditor.DrawLine(SupExtEditor.ActEdt, fmPnts, toPnts, 4)

                                            ' The echoed northing and easting are the original
                                            ' picked coordinates, not the projected ones.
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("{0}  N:{1:F4}  E:{2:F4}  S:{3:F4}  O:{4:F4}", fmPnt.PntNam, fmPnt.PntLoc.Y, fmPnt.PntLoc.X, fmSta, fmOff), True)
                                            ' Second minus first. For example, stations 100.0 and
                                            ' 250.5 give 150.5000, and picking the points in
                                            ' reverse order gives a negative value.
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("     Station Difference: {0:F4}", toSta - fmSta), True)
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("{0}  N:{1:F4}  E:{2:F4}  S:{3:F4}  O:{4:F4}", ToPnt.PntNam, ToPnt.PntLoc.Y, ToPnt.PntLoc.X, toSta, toOff), True)
                                        End If
                                    End If
                                End If
                            End If
                            ' The flag is set once any pair has been fully picked, even if its
                            ' stations could not be computed, so temporary graphics are cleared on
                            ' exit.
                            salDraw = True
                        Else
                            salDone = True
                        End If
                    Else
                        salDone = True
                    End If
                End While
            End If
            tr.Commit()
        End Using
        If salDraw Then SupExtEditor.DrawClear(SupExtEditor.ActEdt)
    End Sub
#End Region

#Region "Rotate Points To Alignment"
    ''' <summary>
    ''' Sets each selected survey point's rotation to the alignment's direction at that point's
    ''' station. The direction is the chord between the station's on-alignment point and a point
    ''' 0.001 station units away.
    ''' </summary>
    Public Sub RotatePts()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim dblOff As Double
            Dim dblSta As Double
            Dim Nth1Dbl As Double
            Dim Est1Dbl As Double
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points ...", True)
            Dim colPnts As List(Of SurveyPoint) = Points.SelectPoints("")
            If colPnts.Count > 0 Then
                Dim curAli As Alignments.AlignInfo = Alignments.SelectAlignment()
                If curAli.HorOid.IsValid Then
                    For Each entPnt As SurveyPoint In colPnts
                        If Alignments.StationOffset(curAli.HorOid, entPnt.Northing, entPnt.Easting, dblSta, dblOff) Then
                            If Alignments.PointLocation(curAli.HorOid, dblSta, 0, Nth1Dbl, Est1Dbl) Then
                                Dim Pnt1 As New Point3d(Est1Dbl, Nth1Dbl, 0)
                                ' A 0.001 step approximates the tangent. The forward step is tried
                                ' first; the backward step is the fallback near the alignment's
                                ' end.
                                Dim Sta0 As Double = dblSta - 0.001

                                Dim Sta1 As Double = dblSta + 0.001
                                ' Forward case: the direction goes from the station point to the
                                ' point 0.001 further on. It is used whenever that further station
                                ' does not pass EndSta.
                                If Sta1 <= curAli.EndSta Then
                                    If Alignments.PointLocation(curAli.HorOid, Sta1, 0, Nth1Dbl, Est1Dbl) Then
                                        Dim Pnt2 As New Point3d(Est1Dbl, Nth1Dbl, 0)
                                        Dim dblAzm As Double = SupExtMath.Azimuth(Pnt1, Pnt2)
                                        Dim dblRot As Double = DotNetSupp.GenMath.Azimuth2Math(dblAzm)
                                        Points.SetRotation(entPnt, dblRot)
                                    End If
                                ElseIf Sta0 > 0.001 Then
                                    If Alignments.PointLocation(curAli.HorOid, Sta0, 0, Nth1Dbl, Est1Dbl) Then
                                        Dim Pnt0 As New Point3d(Est1Dbl, Nth1Dbl, 0)
                                        Dim dblAzm As Double = SupExtMath.Azimuth(Pnt1, Pnt0) + 180
                                        Dim dblRot As Double = DotNetSupp.GenMath.Azimuth2Math(dblAzm)
                                        Points.SetRotation(entPnt, dblRot)
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            tr.Commit()
        End Using
    End Sub
#End Region

#Region "Snap Points to Alignment Offset"
    ''' <summary>
    ''' Moves selected survey points sideways to a typed offset while keeping each point's own
    ''' station. All moved points are passed together to Points.Relocate.
    ''' </summary>
    Public Sub SnapPoints()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim curAli As Alignments.AlignInfo = Alignments.SelectAlignment()
        If curAli.HorOid.IsValid Then
            Dim colPnts As List(Of SurveyPoint) = Points.SelectPoints("")
            If colPnts.Count > 0 Then
                Dim prmOfs As New PromptDoubleOptions(vbCrLf & "DS> Offset:")
                ' With the default 0 each point lands on the alignment itself, because offset 0 is
                ' the on-alignment position that other commands here also use.
                prmOfs.DefaultValue = 0.000
                Dim prrOfs As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(prmOfs)
                If prrOfs.Status = PromptStatus.OK Then
                    Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim colRelocs As New List(Of SurveyPoint)
                        For Each entPnt As SurveyPoint In colPnts
                            Dim sngOfs As Double, sngStn As Double
                            If Alignments.StationOffset(curAli.HorOid, entPnt.Northing, entPnt.Easting, sngStn, sngOfs) Then
                                Dim sngNth As Double, sngEst As Double
                                ' For example, a point at station 150 and offset 3.2, with -5
                                ' entered, is moved to station 150 at offset -5. A point whose
                                ' StationOffset or PointLocation fails keeps its coordinates and
                                ' is not relocated.
                                If Alignments.PointLocation(curAli.HorOid, sngStn, prrOfs.Value, sngNth, sngEst) Then
                                    entPnt.Northing = sngNth
                                    entPnt.Easting = sngEst
                                    colRelocs.Add(entPnt)
                                End If
                            End If
                        Next
                        If colRelocs.Count > 0 Then Points.Relocate(colRelocs)
                        tr.Commit()
                    End Using
                End If
            End If
        End If
    End Sub
#End Region

#Region "Translate Plan coordinates by Station-Offset"
    ''' <summary>
    ''' Turns a typed station and offset on an alignment into plan coordinates and sends them to the
    ''' command line as typed input. NumDim 3 adds an elevation; any other value sends easting and
    ''' northing only.
    ''' </summary>
    Public Sub StaOffTrans(ByVal NumDim As Short)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim curAli As Alignments.AlignInfo = Alignments.SelectAlignment()
        Dim Nth1Dbl As Double
        Dim Est1Dbl As Double
        If curAli.HorOid.IsValid Then
            Dim prmSta As New PromptDoubleOptions(vbCrLf & "DS> Station:")
            ' The station prompt defaults to the alignment's begin station. The offset prompt has
            ' no default.
            prmSta.DefaultValue = curAli.BegSta
            Dim prrSta As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(prmSta)
            If prrSta.Status = PromptStatus.OK Then
                Dim prmOff As New PromptDoubleOptions(vbCrLf & "DS> Offset:")
                Dim prrOff As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(prmOff)
                If prrOff.Status = PromptStatus.OK Then
                    Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        If Alignments.PointLocation(curAli.HorOid, prrSta.Value, prrOff.Value, Nth1Dbl, Est1Dbl) Then
                            Dim strTrans As String = ""
                            ' Invariant culture keeps a period as the decimal mark, so it cannot
                            ' clash with the commas that separate values. For example, easting
                            ' 5000.25 and northing 2000.5 give "5000.25,2000.5".
                            strTrans = strTrans & Est1Dbl.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Nth1Dbl.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            ' SO3 adds the elevation at the station from the alignment's profile
                            ' (a curve of station X and elevation Y) where it has one, else 0.
                            If NumDim = 3 Then
                                Dim Elv1Dbl As Double = 0
                                ' The station is placed on the X axis and projected along Y onto
                                ' the profile curve, so the closest point found keeps that X and
                                ' its Y is read back.
                                If curAli.VerOid.IsValid Then Elv1Dbl = DirectCast(curAli.VerOid.GetObject(OpenMode.ForRead), Curve).GetClosestPointTo(New Point3d(prrSta.Value, 0, 0), Vector3d.YAxis, False).Y
                                strTrans = strTrans & "," & Elv1Dbl.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            End If
                            ' The trailing carriage return acts as Enter, so the coordinate string
                            ' is submitted as complete input.
                            strTrans = strTrans & ControlChars.Cr
                            SupExtEditor.SendCommand(SupExtEditor.ActEdt, strTrans, False, True, True)
                        End If
                        tr.Commit()

                    End Using
                End If
            End If
        End If
    End Sub
#End Region

#Region "Tag Curve Relationship"
    ''' <summary>
    ''' Adds or removes DSMW_CENREL xdata that ties a polyline to an alignment under a figure name.
    ''' The chosen option is remembered in the registry as the next default.
    ''' </summary>
    Public Sub TagRelatives()
        Dim strSect As String = "AliTagRel"
        Dim prmOpt As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Tag Option:")
        prmOpt.Keywords.Add("Add")
        prmOpt.Keywords.Add("Remove")
        prmOpt.AllowNone = True
        prmOpt.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", strSect, "PriOpt", "Add"))
        Dim prrOpt As PromptResult = SupExtEditor.ActEdt.GetKeywords(prmOpt)
        ' Pressing Enter accepts the default keyword and returns OK, while typing one returns
        ' Keyword; both reach the Select. None or Cancel skip everything, including saving the
        ' option.
        If prrOpt.Status = PromptStatus.OK Or prrOpt.Status = PromptStatus.Keyword Then
            Select Case prrOpt.StringResult
                Case "Add"
                    Dim SelAlin As Alignments.AlignInfo = Alignments.SelectAlignment
                    If SelAlin.HorOid.IsValid Then
                        Dim colDefigs As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
                        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            ' The figure names already related to this alignment come from
                            ' Alignments.RelatedFigures. They seed the duplicate check for this
                            ' session.
                            colDefigs = Alignments.RelatedFigures(SelAlin.HorOid)
                            tr.Commit()
                        End Using

                        Dim UsrDon As Boolean = False
                        While Not UsrDon
                            Dim prmEnt As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Select Polyline:")
                            prmEnt.SetRejectMessage(vbCrLf & "DS> Selection Error !")
                            ' Passing True to AddAllowedClass requires an exact class match. Only
                            ' lightweight Polyline and Polyline3d entities are accepted, so
                            ' derived classes are refused.
                            prmEnt.AddAllowedClass(GetType(Polyline), True)
                            prmEnt.AddAllowedClass(GetType(Polyline3d), True)
                            prmEnt.AllowNone = True
                            Dim prrEnt As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(prmEnt)
                            If prrEnt.Status = PromptStatus.OK Then
                                Dim FetNam As New PromptStringOptions(vbCrLf & "DS> Figure Name:")
                                Dim fetRes As PromptResult = SupExtEditor.ActEdt.GetString(FetNam)
                                ' Cancelling the name prompt skips this polyline and returns to
                                ' the polyline prompt, leaving the loop running.
                                If fetRes.Status = PromptStatus.OK Then
                                    ' A name already related to the alignment, or added earlier in
                                    ' this loop, is refused with a message box and no xdata is
                                    ' written.
                                    If Not colDefigs.ContainsKey(fetRes.StringResult) Then
                                        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                            SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSMW_CENREL")

                                            Using rbfEnt As New ResultBuffer
                                                rbfEnt.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_CENREL"))
                                                rbfEnt.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, fetRes.StringResult))
                                                rbfEnt.Add(New TypedValue(DxfCode.ExtendedDataHandle, SelAlin.HorOid.Handle))
                                                Using entRel As Entity = DirectCast(prrEnt.ObjectId.GetObject(OpenMode.ForWrite), Entity)
                                                    ' Assigning XData replaces whatever DSMW_CENREL data
                                                    ' the polyline already had, so re-tagging a polyline
                                                    ' relates it to this alignment and name only.
                                                    entRel.XData = rbfEnt
                                                End Using
                                            End Using
                                            tr.Commit()
                                        End Using
                                        ' The new name is added locally, so later picks in the
                                        ' same loop cannot reuse it.
                                        colDefigs.Add(fetRes.StringResult, prrEnt.ObjectId)
                                    Else
                                        MsgBox("Figure Name: [" + fetRes.StringResult + "] Already Exists", MsgBoxStyle.Exclamation, "MapWorks")
                                    End If
                                End If
                            Else
                                ' A bare Enter or Cancel at the polyline prompt ends the Add loop.
                                UsrDon = True
                            End If
                        End While
                    End If
                Case "Remove"
                    Dim colTypVal As New List(Of TypedValue)
                    With colTypVal
                        ' Only polylines that already carry DSMW_CENREL xdata can be selected for
                        ' removal.
                        Dim tv0 As New TypedValue(DxfCode.Start, "LWPOLYLINE,POLYLINE") : .Add(tv0)
                        Dim tv2 As New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_CENREL") : .Add(tv2)
                    End With
                    Dim SelFil As New SelectionFilter(colTypVal.ToArray)
                    Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFil)
                    If SelRes.Status = PromptStatus.OK Then
                        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            For Each oidEnt As ObjectId In SelRes.Value.GetObjectIds
                                Using entEnt As Entity = DirectCast(oidEnt.GetObject(OpenMode.ForWrite), Entity)
                                    ' A buffer holding only the application name removes that
                                    ' application's xdata from the entity and leaves xdata of
                                    ' other applications untouched.
                                    entEnt.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_CENREL"))
                                End Using
                            Next
                            tr.Commit()
                        End Using
                    End If
            End Select
            ' Saved after either branch, so the last option used becomes the default next time.
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", strSect, "PriOpt", prrOpt.StringResult)
        End If
    End Sub
#End Region

#Region "Zoom by Station Rotuine"
    ''' <summary>
    ''' Repeatedly zooms the view to the on-alignment point at a typed station and marks it. It
    ''' stops on Enter or any other non-OK result.
    ''' </summary>
    Public Sub ZoomSta()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim curAli As Alignments.AlignInfo = Alignments.SelectAlignment()
        If curAli.HorOid.IsValid Then
            Dim seldone As Boolean = False
            While Not seldone
                Dim prmSta As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Station:")
                prmSta.AllowNone = True
                Dim prrSta As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(prmSta)
                If prrSta.Status = PromptStatus.OK Then
                    ' DotNetSupp.GenDouble.Between checks the typed station against the
                    ' alignment's begin and end stations. Stations outside that range are reported
                    ' and no zoom is made.
                    If DotNetSupp.GenDouble.Between(prrSta.Value, curAli.BegSta, curAli.EndSta) Then
                        Dim UseNth As Double = 0
                        Dim UseEst As Double = 0
                        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            If Alignments.PointLocation(curAli.HorOid, prrSta.Value, 0, UseNth, UseEst) Then
                                Dim pntZoom As New Point3d(UseEst, UseNth, 0)
                                ' The zoom is centred at the station's point at offset 0, then
                                ' SupExtEditor.GrMarker marks that spot.
                                SupExtEditor.ZoomCenter(SupExtEditor.ActEdt, pntZoom, 0)
                                SupExtEditor.GrMarker(pntZoom, 1)
                            End If
                            tr.Commit()
                        End Using
                    Else
                        ' For example, an alignment from 0 to 1250 gives "DS> Station Outside
                        ' Range (0.00 > 1250.00)".
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Station Outside Range (" & curAli.BegSta.ToString("0.00") & " > " & curAli.EndSta.ToString("0.00") + ")", True)
                    End If
                Else
                    seldone = True
                End If
            End While
        End If
    End Sub
#End Region

End Module
