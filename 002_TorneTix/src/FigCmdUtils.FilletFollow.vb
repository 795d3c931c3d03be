' Provides two editor commands for polyline-like figures. VertexFillet rounds the corners of the
' selected figures using a radius and a middle ordinate that are remembered in the registry.
' Lightweight polylines go to the FILLET command's polyline option. 3D polylines and multilines
' are split into temporary lines, and each neighbouring pair of lines is filleted. The figure's
' vertices are then rebuilt from those lines and from arcs turned into point runs, and the
' temporaries are erased. Follow finds a picked entry point and exit point among a figure's points
' and feeds the points between them, in order, to the active command.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Module FigCmdUtils

    ''' <summary>
    ''' Both prompts must succeed before anything is saved or changed, so cancelling either one
    ''' leaves the stored defaults and the drawing untouched.
    ''' </summary>
    Public Sub VertexFillet()

        Call SupExtEditor.SetCommandHelp(ActEdt, "")

        Dim bChngs = False
        ' The registry subkey holds both defaults, so values entered in one run are offered as
        ' defaults in the next run.
        Dim sKey = "FigVtxFil"

        Dim tvLst As New List(Of TypedValue)
        ' The filter matches on DXF entity names, so other entity types are dropped during
        ' selection.
        tvLst.Add(New TypedValue(CInt(DxfCode.Start), "POLYLINE,LWPOLYLINE,MLINE"))
        Dim selFilter As New SelectionFilter(tvLst.ToArray())
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(selFilter)
        If selRes.Status <> PromptStatus.OK Then Return

        Dim oFigLst As List(Of ObjectId) = New List(Of ObjectId)(selRes.Value.GetObjectIds)

        Dim prDblOpts1 As PromptDoubleOptions
        prDblOpts1 = New PromptDoubleOptions(vbLf & "DS> Fillet Radius:")
        prDblOpts1.AllowNone = True
        ' The stored radius is offered as the default, or 1.0 when nothing is stored.
        prDblOpts1.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sKey, "FilRad", 1.0))
        Dim prDblRes1 As PromptDoubleResult = ActEdt.GetDouble(prDblOpts1)
        If prDblRes1.Status <> PromptStatus.OK Then Return

        Dim prDblOpts2 As PromptDoubleOptions
        prDblOpts2 = New PromptDoubleOptions(vbLf & "DS> Middle Ordinate:")
        prDblOpts2.AllowNone = True
        ' The middle ordinate is later passed to ExtCircularArc.Points as the spacing rule when
        ' each fillet arc is turned into vertices. Its fallback default is 0.1.
        prDblOpts2.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sKey, "MidOrd", 0.1))
        Dim prDblRes2 As PromptDoubleResult = ActEdt.GetDouble(prDblOpts2)
        If prDblRes2.Status <> PromptStatus.OK Then Return

        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", sKey, "FilRad", prDblRes1.Value)
        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", sKey, "MidOrd", prDblRes2.Value)

        ' The FILLET calls below never pass a radius, so they take it from FILLETRAD.
        Call Application.SetSystemVariable("FILLETRAD", prDblRes1.Value)

        ' The figures are classified in a separate read-only transaction so the loop below can
        ' issue commands with no transaction open. An entity matching none of the three type
        ' checks gets no entry and is not processed.
        Dim oTypDic As New Dictionary(Of ObjectId, String)
        Using oDbTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each oObjId In oFigLst
                Dim oEntity As Entity = CType(oObjId.GetObject(OpenMode.ForRead), Entity)
                If TypeOf oEntity Is Mline Then
                    ' The Select Case below matches this exact spelling, so both places must
                    ' change together.
                    oTypDic.Add(oObjId, "MulitLine2D")
                ElseIf TypeOf oEntity Is Polyline Then
                    oTypDic.Add(oObjId, "Polyline2D")
                ElseIf TypeOf oEntity Is Polyline3d Then
                    oTypDic.Add(oObjId, "Polyline3D")
                End If
            Next
            oDbTrans.Commit()
        End Using

        Call ProgressInit(ActEdt, "Processing: ", oFigLst.Count)
        For Each oItem In oTypDic
            Select Case oItem.Value
                Case "Polyline2D"
                    If True Then
                        ' CMDECHO 0 hides the prompts of the scripted FILLET. Afterwards it is set
                        ' to 1.
                        Call Application.SetSystemVariable("CMDECHO", 0)
                        Using oResBuf As New ResultBuffer
                            oResBuf.Add(New TypedValue(CInt(LispDataType.Text), "_FILLET"))
                            ' "_P" picks FILLET's polyline option, which rounds every vertex of
                            ' the given polyline in one call.
                            oResBuf.Add(New TypedValue(CInt(LispDataType.Text), "_P"))
                            oResBuf.Add(New TypedValue(CInt(LispDataType.ObjectId), oItem.Key))
                            Call RunCommand(oResBuf)
                        End Using
                        Call Application.SetSystemVariable("CMDECHO", 1)
                        bChngs = True
                    End If
                Case "Polyline3D", "MulitLine2D"
                    If True Then
                        Dim oArcsLst As New List(Of Arc)
                        Dim oLinsLst As New List(Of Line)
                        Dim bClosed As Boolean = False

                        Using oDbTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim oEntity As Entity = CType(oItem.Key.GetObject(OpenMode.ForRead), Entity)
                            ' The figure's points are read with the 0.0 argument, and the first
                            ' point is re-added when the figure is closed.
                            Dim oPntsLst As List(Of Point3d) = SupExtEntity.Points(oEntity, 0.0)
                            ' For a closed figure, the first point is appended so the closing
                            ' segment also becomes a line and its corners are filleted.
                            bClosed = SupExtEntity.IsClosed(oEntity)
                            If bClosed Then oPntsLst.Add(oPntsLst(0))
                            For nIdx As Integer = 0 To oPntsLst.Count - 2
                                Dim oLine3d As Line
                                ' Each consecutive point pair becomes a temporary Line. For
                                ' example, an open figure with 4 points gives 3 lines, and a
                                ' closed square gives 5 points after the append and so 4 lines.
                                oLine3d = CType(SupExtBlockRec.AddLine(ActSpc, oPntsLst(nIdx + 0), oPntsLst(nIdx + 1)).GetObject(OpenMode.ForWrite), Line)
                                oLinsLst.Add(oLine3d)
                            Next
                            oDbTrans.Commit()
                        End Using

                        '--- Apply Fillets ...

                        For nIdx2 As Integer = 0 To oLinsLst.Count - If(bClosed, 1, 2)
                            ' Each neighbouring pair of lines is filleted in turn, so a figure
                            ' with one segment gets no arcs. On a closed figure the last pair is
                            ' the closing line and the first line.
                            Dim oLine31 = oLinsLst(nIdx2 + 0)
                            ' Mod wraps only on a closed figure. With 4 closed lines, nIdx2 runs
                            ' 0..3 and the last pair is (3,0). With 3 open lines it runs 0..1,
                            ' giving the pairs (0,1) and (1,2).
                            Dim oLine32 = oLinsLst((nIdx2 + 1) Mod oLinsLst.Count)
                            Dim nRes As Integer = 0
                            Using oResBuf As New ResultBuffer
                                oResBuf.Add(New TypedValue(CInt(LispDataType.Text), "_FILLET"))
                                oResBuf.Add(New TypedValue(CInt(LispDataType.ObjectId), oLine31.ObjectId))
                                oResBuf.Add(New TypedValue(CInt(LispDataType.ObjectId), oLine32.ObjectId))
                                ' FILLET on two lines trims or extends them to the tangent points
                                ' and adds the arc. The lines' ObjectIds stay the same, which is
                                ' why they are reopened later instead of using the Line objects
                                ' held here.
                                nRes = RunCommand(oResBuf)
                            End Using

                            '--- Collect created arcs ...

                            If nRes = PromptStatus.OK Then
                                ' The new arc is taken to be the last object found when iterating
                                ' model space. If that object is not an Arc, no arc is recorded
                                ' for this corner, and the two lines simply stay joined at the
                                ' corner in the rebuilt vertices.
                                Using oDbTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    Dim oMspRec = ModelSpace(ActDbs, OpenMode.ForWrite)
                                    Dim oObjIdPrv = ObjectId.Null
                                    For Each oObjIdCur As ObjectId In oMspRec
                                        oObjIdPrv = oObjIdCur
                                    Next
                                    Dim oEntity = CType(oObjIdPrv.GetObject(OpenMode.ForRead), Entity)
                                    If TypeOf oEntity Is Arc Then
                                        Dim oArc3d As Arc = CType(oEntity, Arc)
                                        oArcsLst.Add(oArc3d)
                                    End If
                                    oDbTrans.Commit()
                                End Using
                            End If

                        Next

                        ' This list collects every temporary line and every arc that was used, and
                        ' they are erased together once the figure has its new vertices.
                        Dim oErsLst As New List(Of ObjectId)
                        Using oDbTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                            ' Vertices are built line by line: the line's start and end, then the
                            ' points of any arc that touches that end. This gives one continuous
                            ' run from each line through its fillet into the next line.
                            Dim oEntity As Entity = CType(oItem.Key.GetObject(OpenMode.ForWrite), Entity)
                            Dim oVtx3dLst As New List(Of Vertex3d)
                            For Each oLinItm As Line In oLinsLst
                                Dim oLine3d As Line = CType(oLinItm.ObjectId.GetObject(OpenMode.ForRead), Line)
                                oVtx3dLst.Add(New Vertex3d(oLine3d.StartPoint))
                                oVtx3dLst.Add(New Vertex3d(oLine3d.EndPoint))
                                For Each oArcItm As Arc In oArcsLst
                                    Dim oArc3d As Arc = CType(oArcItm.ObjectId.GetObject(OpenMode.ForRead), Arc)
                                    ' An arc may touch the line end at either its start or its
                                    ' end. In the second case its points are reversed below so
                                    ' they still run away from the line end.
                                    If SupExtPoint3d.FuzzEquals(oArc3d.StartPoint, oLine3d.EndPoint, True) Then
                                        Dim oCirArc3d As New CircularArc3d(oArc3d.StartPoint, SupExtArc.MidPoint(oArc3d), oArc3d.EndPoint)
                                        For Each oPnt3d In ExtCircularArc.Points(oCirArc3d, prDblRes2.Value)
                                            oVtx3dLst.Add(New Vertex3d(oPnt3d))
                                        Next
                                        oErsLst.Add(oArc3d.ObjectId)
                                        ' At most one arc is attached to each line, namely the
                                        ' first one found touching its end.
                                        Exit For
                                    ElseIf SupExtPoint3d.FuzzEquals(oArc3d.EndPoint, oLine3d.EndPoint, True) Then
                                        Dim oCirArc3d As New CircularArc3d(oArc3d.StartPoint, SupExtArc.MidPoint(oArc3d), oArc3d.EndPoint)
                                        For Each oPnt3d In SupExtPoint3d.Reversed(ExtCircularArc.Points(oCirArc3d, prDblRes2.Value))
                                            oVtx3dLst.Add(New Vertex3d(oPnt3d))
                                        Next
                                        oErsLst.Add(oArc3d.ObjectId)
                                        Exit For
                                    End If
                                Next
                                oErsLst.Add(oLine3d.ObjectId)
                            Next
                            ' The rebuilt list replaces the figure's vertices, and then the
                            ' temporary lines and consumed arcs are erased inside the same
                            ' transaction.
                            Call SetData(oEntity, oVtx3dLst)
                            Call ObjectErase(ActDbs, oErsLst)
                            oDbTrans.Commit()
                        End Using

                    End If

            End Select
            ' The progress bar advances once for each classified figure.
            Call ProgressBump(ActEdt)
        Next
        Call ProgressStop(ActEdt)

        ' bChngs is set only in the lightweight-polyline branch, so ShowPrompt runs only when one
        ' of those was filleted.
        If bChngs = True Then Call ShowPrompt(ActEdt)

    End Sub

    ''' <summary>
    ''' This command is meant to be used while another command is waiting for points. It feeds that
    ''' command the figure's points from the entry pick to the exit pick.
    ''' </summary>
    Public Sub Follow()

        Call SupExtEditor.SetCommandHelp(ActEdt, "")

        Dim prEntOpts As New PromptEntityOptions(vbCrLf & "DS> Select Figure:")
        Dim prEntRes = ActEdt.GetEntity(prEntOpts)
        If prEntRes.Status <> PromptStatus.OK Then Return

        Dim oFigId As ObjectId = prEntRes.ObjectId

        ' The user's OSMODE is saved so it can be restored on the cancel path and at the end. The
        ' value 1 snaps only to endpoints, so picks land on vertices.
        Dim nOsnMod As Short = CShort(Application.GetSystemVariable("OSMODE"))

        Call EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
        Call Application.SetSystemVariable("OSMODE", 1)

        Dim prPntOpts1 As New PromptPointOptions(vbCrLf & "DS> Figure Entry Point:")
        Dim prPntRes1 = ActEdt.GetPoint(prPntOpts1)
        If prPntRes1.Status <> PromptStatus.OK Then
            Call Application.SetSystemVariable("OSMODE", nOsnMod)
            Return
        End If
        ' A size-10 triangle marks each pick, and DrawClear removes the markers at the end.
        Call DrawTriangle(ActEdt, prPntRes1.Value, 10)

        Dim prPntOpts2 As New PromptPointOptions(vbCrLf & "DS> Figure Exit Point:")
        Dim prPntRes2 = ActEdt.GetPoint(prPntOpts2)
        If prPntRes2.Status = PromptStatus.OK Then
            Call DrawTriangle(ActEdt, prPntRes2.Value, 10)

            Dim oResPnt3dLst As New List(Of Point3d)
            ' The document is locked around the transaction that reads the figure.
            Using oDocLck As DocumentLock = ActDoc.LockDocument()
                Using oDbTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' The picks and the figure points are both rounded to 4 decimals and dropped
                    ' to 2D before comparing. For example, (1.00004, 2, 5) and (1, 2, 0) both
                    ' become (1, 2), so Z and tiny float noise do not block a match.
                    Dim oPnt2d1 = SupExtPoint3d.To2D(SupExtPoint3d.Rounded(prPntRes1.Value, 4))
                    Dim oPnt2d2 = SupExtPoint3d.To2D(SupExtPoint3d.Rounded(prPntRes2.Value, 4))
                    Dim nRng1 As Integer = -1
                    Dim nRng2 As Integer = -1
                    Using oEntity As Entity = CType(oFigId.GetObject(OpenMode.ForRead), Entity)
                        Dim oPnts3dLst As List(Of Point3d) = SupExtTransform.GetPoints(oFigId)
                        If oPnts3dLst.Count > 0 Then
                            For nIdx = 0 To oPnts3dLst.Count - 1
                                Dim oPnt2d3 = SupExtPoint3d.To2D(SupExtPoint3d.Rounded(oPnts3dLst(nIdx), 4))
                                ' A point equal to the entry point is never checked against the
                                ' exit point. When several points match, the last index wins.
                                If oPnt2d3.Equals(oPnt2d1) = True Then
                                    nRng1 = nIdx
                                ElseIf oPnt2d3.Equals(oPnt2d2) = True Then
                                    nRng2 = nIdx
                                End If
                            Next
                            '--- Heuristic approach ...
                            If nRng1 > -1 AndAlso nRng2 > -1 Then
                                ' The span is inclusive and runs in the direction of the picks.
                                ' For example, entry 5 and exit 2 gives indices 5, 4, 3, 2. Equal
                                ' indices or an unmatched pick leave the list empty, which leads
                                ' to the not-found message.
                                If nRng2 > nRng1 Then
                                    For nIdx = nRng1 To nRng2
                                        oResPnt3dLst.Add(oPnts3dLst(nIdx))
                                    Next
                                ElseIf nRng1 > nRng2 Then
                                    For nIdx = nRng1 To nRng2 Step -1
                                        oResPnt3dLst.Add(oPnts3dLst(nIdx))
                                    Next
                                End If
                            End If
                        End If
                    End Using
                    oDbTrans.Commit()
                End Using
            End Using

            '--- Follow the estracted portion of the figure ...
            If oResPnt3dLst.Count > 0 Then
                Call EchoString(ActEdt, "DS> Following (" + prEntRes.ObjectId.ObjectClass.Name + ") Object (" + CStr(oResPnt3dLst.Count) + ") Total Points.", True)
                For Each oPnt3d In oResPnt3dLst
                    ' Each point is pushed into the running command in order, and pushing stops at
                    ' the first failure so no later points are sent.
                    If PumpPntString(ActEdt, oPnt3d) = False Then
                        Call EchoString(ActEdt, "DS> Error pushing point information into command !!!", True)
                        Exit For
                    End If
                Next
            Else
                Call EchoString(ActEdt, "DS> Could not find figure entry/exit points !!!", True)
            End If
        End If

        '--- Return to calling alibi environment ...
        Call Application.SetSystemVariable("OSMODE", nOsnMod)
        ' DrawClear removes the triangle markers drawn at the entry and exit picks.
        Call DrawClear(ActEdt)

    End Sub

End Module
