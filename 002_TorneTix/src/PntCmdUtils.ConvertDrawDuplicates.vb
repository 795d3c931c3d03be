' Provides four drawing commands that turn leaders with their text, and circles, block inserts and
' points, into survey points; draw arcs, lines, multilines, polylines and splines from picked
' points; and erase duplicate survey points. Each command clears the command help, prompts through
' the active editor, and works inside one transaction on the active database that it commits at
' its end. The leader and node conversions collect SurveyPoint objects in a list and post them
' with Points.Add, while the duplicate check erases point objects through
' SupExtDatabase.ObjectErase. Prompt answers are stored under "MapWorks" registry subkeys and
' offered as defaults on the next run.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module PntCmdUtils

#Region "Methods - Points"

    ''' <summary>
    ''' Turns leaders into survey points at their base points, taking the label text from the leader
    ''' itself or, failing that, from the nearest cluster of free text, then parses that text into
    ''' point number, elevation and description.
    ''' </summary>
    Public Sub ConvertLeaders()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Registry subkey under which the expansion scale is stored between runs.
        Dim cMnuNam As String = "PntCnvLea"

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Leaders & Additional Text/Mtext ...", True)

        Dim vTypNew As TypedValue
        Dim delBufTyp As New List(Of TypedValue)

        ' A comma list in the DxfCode.Start filter lets the selection keep any of these four
        ' entity types and reject everything else.
        vTypNew = New TypedValue(CInt(DxfCode.Start), "LEADER,MULTILEADER,MTEXT,TEXT")
        delBufTyp.Add(vTypNew)

        Dim selMax As New SelectionFilter(delBufTyp.ToArray)
        Dim selRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selMax)

        If selRes.Status = PromptStatus.OK Then

            Dim dblSca As PromptDoubleOptions
            Dim dblRes As PromptDoubleResult
            dblSca = New PromptDoubleOptions(vbCrLf & "DS> Bounding Box Expansion Scale:")
            ' Falls back to 0.75 when nothing is stored; the entered value is written back only
            ' after the prompt returns OK.
            dblSca.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("MapWorks", cMnuNam, "SclOpt", 0.75)
            dblRes = SupExtEditor.ActEdt.GetDouble(dblSca)

            If dblRes.Status = PromptStatus.OK Then

                DotNetSupp.GenRegistry.RegPutValue("MapWorks", cMnuNam, "SclOpt", dblRes.Value)

                Dim ldroId As New List(Of ObjectId)
                Dim txtId As New List(Of ObjectId)
                Dim workPoints As New List(Of SurveyPoint)

                ' Entities opened below through ObjectId.GetObject belong to this transaction, so
                ' they stay open until the Finally block disposes it; an exception skips Commit
                ' and the Dispose aborts the work.
                Dim actTrnsact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Try

                    Dim selId As ObjectId
                    Dim actEnt As Entity
                    ' First pass splits the selection into leader-type objects and text-type
                    ' objects.
                    For Each selId In selRes.Value.GetObjectIds
                        actEnt = selId.GetObject(OpenMode.ForRead)
                        If TypeOf actEnt Is Leader Then
                            ldroId.Add(selId)
                        ElseIf TypeOf actEnt Is MLeader Then
                            ldroId.Add(selId)
                        ElseIf TypeOf actEnt Is MText Then
                            txtId.Add(selId)
                        ElseIf TypeOf actEnt Is DBText Then
                            txtId.Add(selId)
                        End If
                    Next

                    Dim ldrId As ObjectId
                    Dim ldrEnt As Entity
                    ' A classic Leader's attached annotation is removed from the free text list so
                    ' it cannot also be grabbed as a cluster by another leader; MLeaders are not
                    ' checked here because their text is read from the MLeader itself later.
                    For Each ldrId In ldroId
                        ldrEnt = ldrId.GetObject(OpenMode.ForRead)
                        Dim ldr As Leader
                        If TypeOf ldrEnt Is Leader Then
                            ldr = ldrEnt
                            If txtId.Contains(ldr.Annotation) Then
                                txtId.Remove(ldr.Annotation)
                            End If
                        End If
                    Next

                    Dim dtmBeg As Date = Now
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Text/Mtext Clusters ... ", False)
                    DotNetSupp.GenSystem.DoEvents()
                    ' Groups the remaining text into clusters using the entered scale; each inner
                    ' list becomes one candidate label block.
                    Dim allTxtClr As List(Of List(Of ObjectId)) = SupExtText.MultipleClusters(txtId, dblRes.Value)

                    Dim allTxtCen As New List(Of Point3d)

                    Dim grpTxtId As List(Of ObjectId)
                    For Each grpTxtId In allTxtClr
                        ' A cluster's box starts from its first entity's extents and grows with
                        ' each later one; the extSet flag keeps the origin-based default Extents3d
                        ' from being merged into the box.
                        Dim exts As New Extents3d
                        Dim extSet As Boolean = False
                        Dim txtOid As ObjectId
                        Dim txtEnt As Entity
                        For Each txtOid In grpTxtId
                            txtEnt = txtOid.GetObject(OpenMode.ForRead)
                            If extSet Then
                                exts.AddExtents(txtEnt.GeometricExtents)
                            Else
                                exts = txtEnt.GeometricExtents
                                extSet = True
                            End If
                        Next
                        ' Centers are appended in cluster order, so allTxtCen(idx) always belongs
                        ' to allTxtClr(idx), which the nearest-cluster search relies on.
                        allTxtCen.Add(SupExtExtents3d.Center(exts))
                    Next
                    ' Echoes the elapsed clustering time measured from dtmBeg.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Text/Mtext Clusters ... " & (Now.Subtract(dtmBeg)).TotalSeconds.ToString("0.0000 Seconds"), True)
                    DotNetSupp.GenSystem.DoEvents()

                    Dim curOid As ObjectId
                    For Each curOid In ldroId
                        Dim ldrBas As New Point3d
                        Dim ldrTip As New Point3d
                        Dim ldrTxt As String = ""
                        Dim curEnt As Entity = curOid.GetObject(OpenMode.ForRead)
                        If TypeOf curEnt Is Leader Then
                            Dim ldr As Leader = curEnt
                            ldrBas = SupExtLeader.BasePoint(ldr)
                            ldrTip = SupExtLeader.TipPoint(ldr)
                            ldrTxt = SupExtEntity.GetText(ldr, False)
                        ElseIf TypeOf curEnt Is MLeader Then
                            Dim ldr As MLeader = curEnt
                            ldrBas = SupExtLeader.BasePoint(ldr)
                            ldrTip = SupExtLeader.TipPoint(ldr)
                            ldrTxt = SupExtEntity.GetText(ldr, False)
                        End If
                        ' Only leaders without their own text search the clusters. The cluster
                        ' whose center is closest to the leader tip wins: with the tip at (0,0)
                        ' and centers at (3,4) and (1,1), distances 5 and about 1.41 pick the
                        ' second. Clusters are not consumed, so two leaders can take the same
                        ' text, and with no clusters minPos stays -1.
                        If DotNetSupp.GenStrings.IsInvalid(ldrTxt) Then
                            Dim dblMin As Double = Double.MaxValue
                            Dim minPos As Integer = -1
                            Dim dblTst As Double
                            Dim idx As Integer
                            For idx = 0 To (allTxtClr.Count - 1) Step 1
                                dblTst = SupExtMath.Distance(ldrTip, allTxtCen(idx), False)
                                If dblTst < dblMin Then dblMin = dblTst : minPos = idx
                            Next
                            If minPos > -1 Then
                                Dim txtOids As List(Of ObjectId) = allTxtClr(minPos)
                                Dim temOid As ObjectId
                                For Each temOid In txtOids
                                    Dim temEnt As Entity = temOid.GetObject(OpenMode.ForRead)
                                    ' Texts of the chosen cluster are joined with vbCr, the
                                    ' separator being added only once ldrTxt already holds
                                    ' something, so the first text gets no leading break.
                                    ldrTxt = ldrTxt & CStr(IIf(DotNetSupp.GenStrings.IsValid(ldrTxt), vbCr, "")) & SupExtEntity.GetText(temEnt, False)
                                Next temOid
                            End If
                        End If
                        ' A leader whose base point SupExtPoint3d.IsValid rejects yields no survey
                        ' point at all.
                        If SupExtPoint3d.IsValid(ldrBas) Then
                            Dim worPnt As New SurveyPoint
                            ' The "<Auto>" name stays unless some text line reads as a whole
                            ' number.
                            worPnt.Point = "<Auto>"
                            worPnt.Location = ldrBas
                            If DotNetSupp.GenStrings.IsValid(ldrTxt) Then
                                Dim itmAry As New List(Of String)(ldrTxt.Split(vbCr))
                                Dim itmStr As String
                                For Each itmStr In itmAry
                                    ' Lines starting with N= or E= are skipped because position
                                    ' comes from the leader base. An ELEV line sets the elevation
                                    ' from its numeric part; other lines with a decimal number set
                                    ' the elevation, with a plain number become the point name,
                                    ' and every non-ELEV line overwrites RawDescription, so the
                                    ' last one wins. For lines "105", "TREE", "ELEV 12.5", if
                                    ' Numbers yields 105 for the first, the point is named "105",
                                    ' described "TREE" and set to elevation 12.5.
                                    If Not (itmStr.Trim.StartsWith("N=") OrElse itmStr.Trim.StartsWith("E=")) Then
                                        If itmStr.Trim.ToUpper.StartsWith("ELEV") Then
                                            SupExtPoint3d.SetElevAbsolute(worPnt.Location, DotNetSupp.GenStrings.ToDouble(DotNetSupp.GenStrings.StripNonNumber(itmStr, True)))
                                        Else
                                            Dim tmpStr As String = DotNetSupp.GenStrings.Numbers(itmStr)
                                            If IsNumeric(tmpStr) Then
                                                If tmpStr.Contains(".") Then
                                                    SupExtPoint3d.SetElevAbsolute(worPnt.Location, DotNetSupp.GenStrings.ToDouble(tmpStr))
                                                Else
                                                    worPnt.Point = itmStr
                                                End If
                                            End If
                                            worPnt.RawDescription = itmStr
                                        End If
                                    End If
                                Next itmStr
                            End If
                            ' Points are collected only; nothing is written to the drawing until
                            ' the whole leader list is processed.
                            workPoints.Add(worPnt)
                        End If
                    Next curOid

                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Posting Points to Drawing ... ", False)
                    DotNetSupp.GenSystem.DoEvents()
                    ' The collected list is audited before it is posted in one Points.Add call.
                    PointList.Audit(workPoints)
                    Points.Add(workPoints, False, "")
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Posting Points to Drawing ... " & "Done.", True)
                    DotNetSupp.GenSystem.DoEvents()

                    ' Committed only after the points are posted, so a failure while posting
                    ' discards the whole run.
                    actTrnsact.Commit()

                Finally

                    actTrnsact.Dispose()

                End Try

            End If

        End If

    End Sub

    ''' <summary>
    ''' Converts circles, block inserts and points into survey points at their center or position,
    ''' optionally erasing the source objects.
    ''' </summary>
    Public Sub ConvertNodes()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Convertable Objects ...")

        Dim filTyps As String = "CIRCLE,INSERT,POINT,POSITIONMARKER"

        Dim vTypNew As TypedValue
        Dim delBufTyp As New List(Of TypedValue)

        vTypNew = New TypedValue(CInt(DxfCode.Start), filTyps)
        delBufTyp.Add(vTypNew)

        Dim selMax As New SelectionFilter(delBufTyp.ToArray)
        Dim selRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selMax)
        If selRes.Status = PromptStatus.OK Then

            Dim ldrId As New List(Of ObjectId)
            Dim workPoints As New List(Of SurveyPoint)

            Dim actTrnsact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Try

                Dim workPoint As SurveyPoint
                Dim selId As ObjectId
                For Each selId In selRes.Value.GetObjectIds
                    workPoint = New SurveyPoint
                    Dim actEnt As Entity = selId.GetObject(OpenMode.ForWrite)
                    ' Dispatch is by runtime class name: BlockReference gives its insertion
                    ' position, Circle its center and DBPoint its position; any other type leaves
                    ' Location at its default.
                    Select Case actEnt.GetType.Name
                        Case "BlockReference"
                            Dim blkRef As BlockReference = actEnt
                            workPoint.Location = blkRef.Position
                        Case "Circle"
                            Dim circer As Circle = actEnt
                            workPoint.Location = circer.Center
                        Case "DBPoint"
                            Dim dbPoint As DBPoint = actEnt
                            workPoint.Location = dbPoint.Position
                    End Select
                    ' A location equal to the default (0,0,0) counts as not converted, so a source
                    ' lying exactly at the origin is neither turned into a point nor erased.
                    If Not workPoint.Location.Equals(New Point3d) Then
                        workPoints.Add(workPoint)
                        ldrId.Add(selId)
                    End If
                Next selId

                ' Sources are erased only when DELOBJ is above zero, and ldrId holds only those
                ' that produced a point.
                If Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("DELOBJ") > 0 Then
                    SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, ldrId)
                End If

                ' Points are added before Commit so they land in the same transaction as the
                ' erase.
                Points.Add(workPoints, False, "")
                actTrnsact.Commit()

            Finally

                actTrnsact.Dispose()

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Draws one linear object from picked points, with the object type chosen by keyword and
    ''' remembered for the next run.
    ''' </summary>
    Public Sub DrawLinear()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Using tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' Model space is opened for write and used only for the arc; the other object types
            ' are added to SupExtEditor.ActSpc.
            Dim btrModel As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim ptrBeg As PromptResult
            Dim pkoOpt As New PromptKeywordOptions(vbCrLf & "DS> Object:")
            pkoOpt.Keywords.Add("Arc")
            pkoOpt.Keywords.Add("Line")
            pkoOpt.Keywords.Add("Multiline")
            pkoOpt.Keywords.Add("Polyline")
            pkoOpt.Keywords.Add("Spline")
            ' Stored choice defaults the keyword prompt, with "Line" when nothing has been saved.
            pkoOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PntDrwLin", "ObjTyp", "Line")
            ptrBeg = SupExtEditor.ActEdt.GetKeywords(pkoOpt)

            ' Either status is accepted because a typed keyword and an accepted default can come
            ' back with different statuses.
            If ptrBeg.Status = PromptStatus.OK Or ptrBeg.Status = PromptStatus.Keyword Then

                Dim strTyp As String = ptrBeg.StringResult
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntDrwLin", "ObjTyp", strTyp)

                Select Case strTyp

                    Case "Arc"

                        ' The arc passes through three picks in order, each prompt receiving the
                        ' previous pick's location; an invalid pick at any step ends the command
                        ' without drawing.
                        Dim ptkBeg, ptkMid, ptkEnd As Points.PickPoint
                        ptkBeg = Points.SelectPoint("DS> First Point:", Nothing)
                        If ptkBeg.ValPik Then
                            ptkMid = Points.SelectPoint("DS> Second Point:", ptkBeg.PntLoc)
                            If ptkMid.ValPik Then
                                ptkEnd = Points.SelectPoint("DS> Third Point:", ptkMid.PntLoc)
                                If ptkEnd.ValPik Then
                                    Dim actArc As New CircularArc3d(ptkBeg.PntLoc, ptkMid.PntLoc, ptkEnd.PntLoc)
                                    Dim actObj As Arc = SupExtBlockRec.AddArc(btrModel, actArc)
                                End If
                            End If
                        End If

                    Case "Line"

                        Dim ptkBeg, ptkEnd As Points.PickPoint
                        ptkBeg = Points.SelectPoint("DS> First Point:", Nothing)
                        If ptkBeg.ValPik Then
                            ptkEnd = Points.SelectPoint("DS> Second Point:", ptkBeg.PntLoc)
                            If ptkEnd.ValPik Then
                                SupExtBlockRec.AddLine(SupExtEditor.ActSpc, ptkBeg.PntLoc, ptkEnd.PntLoc)
                            End If
                        End If

                    ' Multiline, Polyline and Spline share one open-ended pick loop.
                    Case Else

                        Dim ptkBeg As Points.PickPoint
                        ptkBeg = Points.SelectPoint("DS> Begin Point:", Nothing)
                        If ptkBeg.ValPik Then
                            Dim keepIt As Boolean = False
                            Dim pntLst As New List(Of Point3d)({ptkBeg.PntLoc})
                            ' Points are collected until a pick comes back invalid; after each
                            ' valid pick the preview is cleared and redrawn as lines through every
                            ' point so far, in color 7.
                            Do While Not keepIt
                                Dim pntNxt As Points.PickPoint = Points.SelectPoint("DS> Next Point:", pntLst.Item(pntLst.Count - 1))
                                If pntNxt.ValPik Then
                                    pntLst.Add(pntNxt.PntLoc)
                                    SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                                    SupExtEditor.DrawLines(SupExtEditor.ActEdt, pntLst, 7)
                                Else
                                    keepIt = True
                                End If
                            Loop
                            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                            ' At least two points are needed; a single begin point draws nothing.
                            If pntLst.Count > 1 Then
                                ' With OSNAPZ set to 1, every point is flattened to the current
                                ' ELEVATION value before the object is built.
                                If Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("OSNAPZ") = 1 Then
                                    SupExtPoint3d.Flatten(pntLst, CDbl(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("ELEVATION")))
                                End If
                                Select Case strTyp
                                    Case "Multiline"
                                        SupExtBlockRec.AddMline(SupExtEditor.ActSpc, pntLst)
                                    Case "Polyline"
                                        ' A flat point list becomes a lightweight polyline,
                                        ' otherwise a 3D polyline so the varying heights are kept.
                                        If SupExtPoint3d.IsFlat(pntLst, -1) Then
                                            SupExtBlockRec.AddLwPolyline(SupExtEditor.ActSpc, pntLst, Nothing)
                                        Else
                                            SupExtBlockRec.Add3dPolyline(SupExtEditor.ActSpc, pntLst)
                                        End If
                                    Case "Spline"
                                        SupExtBlockRec.AddSpline(SupExtEditor.ActSpc, pntLst)
                                End Select
                            End If
                        End If

                End Select

            End If

            ' Committed even when a prompt was cancelled, in which case nothing was added.
            tx.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Finds survey points that share a key built from their coordinates, and optionally elevation
    ''' and description, and erases all but one point per key.
    ''' </summary>
    Public Sub Duplicates()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Using actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points to Evaluate ...", True)
            Dim workPoints As List(Of SurveyPoint) = Points.SelectPoints("")
            ' Two or more points are required; this also guarantees dupRecs(0) exists below.
            If workPoints.Count > 1 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & workPoints.Count.ToString & ")" & " Points Selected.", True)
                Dim pkoDes As New PromptKeywordOptions(vbCrLf & "DS> Descriptions Must Match:")
                pkoDes.Keywords.Add("Yes")
                pkoDes.Keywords.Add("No")
                pkoDes.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PntEdtDup", "DesOpt", "Yes")
                pkoDes.AllowNone = True
                Dim priDes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pkoDes)
                If priDes.Status = PromptStatus.OK Then
                    Dim pkoElv As New PromptKeywordOptions(vbCrLf & "DS> Consider Elevation:")
                    pkoElv.Keywords.Add("Yes")
                    pkoElv.Keywords.Add("No")
                    pkoElv.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PntEdtDup", "ElvOpt", "Yes")
                    Dim priElv As PromptResult = SupExtEditor.ActEdt.GetKeywords(pkoElv)
                    If priElv.Status = PromptStatus.OK Then
                        ' Both answers are saved only once both prompts have returned OK.
                        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntEdtDup", "DesOpt", priDes.StringResult)
                        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntEdtDup", "ElvOpt", priElv.StringResult)
                        Dim drnVal As Integer = CInt(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("LUPREC"))
                        ' The format mask follows the drawing's LUPREC, so values are compared at
                        ' display precision: LUPREC 3 gives "0000000000.000", turning 1234.56789
                        ' into "0000001234.568", and two points differing only past the third
                        ' decimal get equal keys. LUPREC 0 rounds to whole units.
                        Dim dimStr As String = CStr(IIf(drnVal = 0, "0000000000", "0000000000." & StrDup(drnVal, "0")))
                        Dim dupRecs As New List(Of DupRecType)
                        For Each workPoint As SurveyPoint In workPoints
                            Dim keyStr As String = ""
                            If priElv.StringResult = "Yes" Then
                                ' Fields are joined with "¦" so neighbouring numbers cannot run
                                ' together into the same key.
                                keyStr = Format(workPoint.Northing, dimStr) & "¦" & Format(workPoint.Easting, dimStr) & "¦" & Format(workPoint.Elevation, dimStr)
                            Else
                                keyStr = Format(workPoint.Northing, dimStr) & "¦" & Format(workPoint.Easting, dimStr)
                            End If
                            If priDes.StringResult = "Yes" Then
                                ' The trimmed description is appended, so with this option points
                                ' must also match in description text to count as duplicates.
                                keyStr = keyStr & "¦" & Trim(workPoint.RawDescription)
                            End If
                            Dim dupRec As New DupRecType
                            dupRec.KeyStr = keyStr
                            dupRec.PntOid = workPoint.ObjectId
                            dupRec.PntNam = workPoint.Point
                            dupRecs.Add(dupRec)
                        Next workPoint
                        ' The scan below compares only neighbours, so equal keys must sort
                        ' together under DupRecComp.
                        dupRecs.Sort(AddressOf DupRecComp)
                        Dim delPnts As New List(Of String)
                        Dim delOids As New List(Of ObjectId)
                        ' prvRec stays on the first record of each run of equal keys and every
                        ' later match is marked; keys A, A, B, B, B mark the second, fourth and
                        ' fifth records, keeping one point per key.
                        Dim prvRec As DupRecType = dupRecs(0)
                        For idx As Integer = 1 To (dupRecs.Count - 1) Step 1
                            Dim curRec As DupRecType = dupRecs(idx)
                            If curRec.KeyStr = prvRec.KeyStr Then
                                delOids.Add(curRec.PntOid)
                                delPnts.Add(curRec.PntNam)
                            Else
                                prvRec = curRec
                            End If
                        Next idx
                        If delOids.Count > 0 Then
                            ' Reports the marked point names through Points.RangeString before
                            ' erasing their objects.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Removing Duplicates: " & Points.RangeString(delPnts), True)
                            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, delOids)
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Qualifying Duplicates Found !!!" & Points.RangeString(delPnts), True)
                        End If
                    End If
                End If
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Insufficient Number of Points to Compare !!!", True)
            End If
            ' Committed on every path, including the message-only ones, since the transaction
            ' holds only the erase.
            actTrans.Commit()
        End Using

    End Sub

#End Region

End Module
