' Provides drawing commands that read a selection or prompt input through the active editor and
' write new geometry into model space, each stage inside its own transaction. The best-fit line
' and buffer zone commands pool points from selected entities and add either a least-squares
' polyline or the outline of merged circles and strips. The midway command samples or triangulates
' two polylines to build a line between them. The linked-geometry command stores handle links
' between arcs or lines and survey points as extended data on both sides, and can strip or refresh
' those links. The Thiessen command triangulates survey points, clips Voronoi edges to a boundary,
' traces cells with the BOUNDARY command, tags each cell with its point's data and can show an
' area report; prompt choices are remembered in the registry under MapWorks between runs.
Imports System.Windows.Forms
Imports DotNetSupp
Imports Autodesk.AutoCAD
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports acDbl = Autodesk.AutoCAD.DatabaseServices
Imports acGeo = Autodesk.AutoCAD.Geometry
Imports acGui = Autodesk.AutoCAD.EditorInput
Imports acWnd = Autodesk.AutoCAD.Windows

Module DrwCmdUtils

  ''' <summary>
  ''' Draws a best-fit line through the points of the selected objects.
  ''' </summary>
  Public Sub BestFitLine()

    SetCommandHelp(ActEdt, "")

    ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")

    ' Any selectable entity is accepted; points come from SupExtEntity.Points, so an entity that
    ' yields none adds nothing to the fit.
    Dim pSSt As acGui.PromptSelectionResult = ActEdt.GetSelection()

    If pSSt.Status = acGui.PromptStatus.OK Then

      Dim p3dIntPnts As New List(Of acGeo.Point3d)

      Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

        ' Model space is opened for write up front because the fitted polyline is appended to it
        ' in this same transaction.
        Dim pBtr As acDbl.BlockTableRecord = ModelSpace(ActDbs, acDbl.OpenMode.ForWrite)

        Dim pEnt As acDbl.Entity
        ' Points from every selected entity are pooled into one list, so the fit treats them as a
        ' single cloud whichever object they came from.
        For Each pOid As acDbl.ObjectId In pSSt.Value.GetObjectIds()
          pEnt = pTrn.GetObject(pOid, acDbl.OpenMode.ForRead)
          p3dIntPnts.AddRange(SupExtEntity.Points(pEnt, 0))
        Next

        Dim p3dBasePnt1 As New acGeo.Point3d
        Dim p3dBasePnt2 As New acGeo.Point3d

        ' With exactly two points the line simply joins them. With fewer than two, both ends stay
        ' at the origin and the check further down draws nothing.
        If p3dIntPnts.Count = 2 Then
          p3dBasePnt1 = p3dIntPnts.Item(0)
          p3dBasePnt2 = p3dIntPnts.Item(1)
        ElseIf p3dIntPnts.Count > 2 Then
          ' Sorting first makes item 0 and the last item the ends of the ordered cloud, which
          ' fixes both the chord used for the angle and the pivot used for both rotations.
          SortOrdered(p3dIntPnts)

          Dim dAng2Rot As Double = 0

          Dim dAzimuth As Double = Azimuth(p3dIntPnts.Item(0),
                                           p3dIntPnts.Item(p3dIntPnts.Count - 1))
          ' Case ranges are inclusive and tested in order, so a boundary value takes the earlier
          ' branch. Worked values: azimuth 30 gives 60, 120 gives -30, 200 gives -(90+20) = -110,
          ' and 300 gives 360-300+90 = 150.
          Select Case dAzimuth
            Case 0 To 90
              dAng2Rot = 90 - dAzimuth
            Case 90 To 180
              dAng2Rot = 0 - (dAzimuth - 90)
            Case 180 To 270
              dAng2Rot = 0 - (90 + (dAzimuth - 180))
            Case 270 To 360
              dAng2Rot = 360 - dAzimuth + 90
          End Select

          ' The cloud is rotated by the negated angle about the first sorted point, and the fit
          ' below runs in that frame; the same pivot with the opposite angle brings the result
          ' back.
          Dim p3dRotated As List(Of acGeo.Point3d) = Rotated(p3dIntPnts, p3dIntPnts.Item(0), -dAng2Rot)

          Dim p3dMin As New acGeo.Point3d
          Dim p3dMax As New acGeo.Point3d
          ' The minimum and maximum of the rotated cloud give the X span that the fitted line is
          ' cut to.
          PntExtents(p3dRotated, p3dMin, p3dMax)

          Dim dSum_X As Double = 0
          Dim dSum_XY As Double = 0
          Dim dSum_XX As Double = 0
          Dim dSum_Y As Double = 0

          ' Running sums feed the ordinary least-squares formulas for y = slope·x + intercept,
          ' which minimise vertical residuals in the rotated frame.
          For Each p3dPoint As acGeo.Point3d In p3dRotated
            dSum_X += p3dPoint.X
            dSum_Y += p3dPoint.Y
            dSum_XY += (p3dPoint.X * p3dPoint.Y)
            dSum_XX += (p3dPoint.X * p3dPoint.X)
          Next

          ' Slope = (n·Σxy − Σx·Σy) / (n·Σxx − Σx²). Example: points (0,0), (1,1), (2,2) give n=3,
          ' Σx=3, Σy=3, Σxy=5, Σxx=5, so slope = (15−9)/(15−9) = 1.
          Dim dSlope As Double = ((GenInteger.ToDouble(p3dRotated.Count) * dSum_XY) - (dSum_X * dSum_Y)) / ((p3dRotated.Count * dSum_XX) - (dSum_X * dSum_X))
          ' Intercept = (Σy − slope·Σx) / n; for the example above (3 − 3)/3 = 0.
          Dim dCoInter As Double = (dSum_Y - (dSlope * dSum_X)) / p3dRotated.Count

          Dim p3dTrend1 As New List(Of acGeo.Point3d)

          ' Evaluating the line at the minimum and maximum X gives the two ends, so the drawn
          ' segment spans exactly the X extent of the rotated cloud.
          Dim dY1 As Double = (dSlope * p3dMin.X) + dCoInter
          Dim dY2 As Double = (dSlope * p3dMax.X) + dCoInter

          p3dTrend1.Add(New acGeo.Point3d(p3dMin.X, dY1, 0))
          p3dTrend1.Add(New acGeo.Point3d(p3dMax.X, dY2, 0))

          ' Rotating back by +dAng2Rot about the same pivot returns the two ends to drawing
          ' coordinates.
          Dim p3dTrend2 As List(Of acGeo.Point3d) = Rotated(p3dTrend1, p3dIntPnts.Item(0), dAng2Rot)

          p3dBasePnt1 = p3dTrend2.Item(0)
          p3dBasePnt2 = p3dTrend2.Item(p3dTrend2.Count - 1)
        End If

        ' Both ends still at the origin means no line was derived because fewer than two points
        ' were collected.
        If Not p3dBasePnt1.Equals(acGeo.Point3d.Origin) AndAlso Not p3dBasePnt2.Equals(acGeo.Point3d.Origin) Then

          Dim pPln As New acDbl.Polyline(2)

          pPln.SetDatabaseDefaults()
          ' AddVertexAt takes 2D points, so each end goes through To2D; zero bulge and widths make
          ' a plain straight segment.
          pPln.AddVertexAt(0, SupExtPoint3d.To2D(p3dBasePnt1), 0, 0, 0)
          pPln.AddVertexAt(1, SupExtPoint3d.To2D(p3dBasePnt2), 0, 0, 0)

          pBtr.AppendEntity(pPln)
          pTrn.AddNewlyCreatedDBObject(pPln, True)

        End If

        ' Commit runs whether or not a polyline was added; without it a new polyline would be
        ' dropped when the transaction is disposed.
        pTrn.Commit()

      End Using

    End If

  End Sub

  ''' <summary>
  ''' Generates a buffer zone at the specified distance around the points of the selected objects.
  ''' </summary>
  Public Sub BufferZone()

    SetCommandHelp(ActEdt, "")

    ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")

    Dim pSSt As acGui.PromptSelectionResult = ActEdt.GetSelection()

    If pSSt.Status = acGui.PromptStatus.OK Then

      Dim pPdo1 As New acGui.PromptDistanceOptions(vbCrLf & "DS> Offset Distance:")

      ' The default offered is the current TEXTSIZE value; any typed or picked distance replaces
      ' it.
      pPdo1.DefaultValue = CDbl(acApp.GetSystemVariable("TEXTSIZE"))

      Dim pPdr1 As acGui.PromptDoubleResult = ActEdt.GetDistance(pPdo1)

      If pPdr1.Status = acGui.PromptStatus.OK Then

        Dim inumCircleInd As Integer

        ' Collects every temporary circle and strip so they can be turned into regions and erased
        ' once merged.
        Dim oidCircleLst As New List(Of acDbl.ObjectId)

        Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

          Dim pBtr As acDbl.BlockTableRecord = ModelSpace(ActDbs, acDbl.OpenMode.ForWrite)

          Dim pEnt As acDbl.Entity
          For Each oidEntInd As acDbl.ObjectId In pSSt.Value.GetObjectIds
            pEnt = pTrn.GetObject(oidEntInd, acDbl.OpenMode.ForRead)

            Dim p3dPntLst As List(Of acGeo.Point3d) = SupExtEntity.Points(pEnt, 0)

            ' The origin serves as the no-previous-point marker and is reset for each entity, so
            ' strips are only built between consecutive points of the same object, never across
            ' objects.
            Dim p3dPreVer2D As acGeo.Point3d = acGeo.Point3d.Origin

            Dim pCirc As acDbl.Polyline
            Dim pSegm As acDbl.Polyline

            For Each p3dAtVerLoc As acGeo.Point3d In p3dPntLst
              pCirc = New acDbl.Polyline(2)

              pCirc.SetDatabaseDefaults()
              ' Two vertices at x−d and x+d on the point's Y, each with bulge 1 (a half circle),
              ' closed, form a full circle of radius d centred on the point. Example: point (10,5)
              ' with d=2 gives vertices (8,5) and (12,5).
              pCirc.AddVertexAt(0, New acGeo.Point2d(p3dAtVerLoc.X - pPdr1.Value, p3dAtVerLoc.Y), 1, 0, 0)
              pCirc.AddVertexAt(1, New acGeo.Point2d(p3dAtVerLoc.X + pPdr1.Value, p3dAtVerLoc.Y), 1, 0, 0)

              pCirc.Closed = True

              pBtr.AppendEntity(pCirc)

              pTrn.AddNewlyCreatedDBObject(pCirc, True)

              oidCircleLst.Add(pCirc.ObjectId)

              If Not p3dPreVer2D.Equals(acGeo.Point3d.Origin) Then

                ' The strip is a closed four-vertex rectangle of width 2d over the run from the
                ' previous point to this one; with the circles at both ends it forms the buffer
                ' around that run.
                pSegm = New acDbl.Polyline(4)

                pSegm.SetDatabaseDefaults()

                Dim dAzimuth As Double = Azimuth(p3dPreVer2D, p3dAtVerLoc)

                ' Adding 270 and 90 to the azimuth turns the offset perpendicular to the run on
                ' either side, so vertices 0 and 1 lie on one side and 2 and 3 on the other,
                ' ordered to walk round the rectangle without crossing.
                pSegm.AddVertexAt(0, SupExtPoint3d.To2D(PntPolar(p3dPreVer2D, dAzimuth + 270, pPdr1.Value, Double.MinValue)), 0, 0, 0)
                pSegm.AddVertexAt(1, SupExtPoint3d.To2D(PntPolar(p3dAtVerLoc, dAzimuth + 270, pPdr1.Value, Double.MinValue)), 0, 0, 0)
                pSegm.AddVertexAt(2, SupExtPoint3d.To2D(PntPolar(p3dAtVerLoc, dAzimuth + 90, pPdr1.Value, Double.MinValue)), 0, 0, 0)
                pSegm.AddVertexAt(3, SupExtPoint3d.To2D(PntPolar(p3dPreVer2D, dAzimuth + 90, pPdr1.Value, Double.MinValue)), 0, 0, 0)

                pSegm.Closed = True

                pBtr.AppendEntity(pSegm)

                pTrn.AddNewlyCreatedDBObject(pSegm, True)

                oidCircleLst.Add(pSegm.ObjectId)

              End If

              p3dPreVer2D = p3dAtVerLoc
            Next

          Next

          ' The temporary curves are reopened from their ids because Region.CreateFromCurves needs
          ' the curve objects themselves.
          Dim pRgnCrvS As New acDbl.DBObjectCollection()

          For Each oidAtEntInd As acDbl.ObjectId In oidCircleLst
            Dim pCurveInd As acDbl.Entity = pTrn.GetObject(oidAtEntInd, acDbl.OpenMode.ForRead)
            pRgnCrvS.Add(pCurveInd)
          Next

          ' CreateFromCurves returns regions built from the closed loops it finds; they are not
          ' yet in the database.
          Dim pResRegs As acDbl.DBObjectCollection = acDbl.Region.CreateFromCurves(pRgnCrvS)

          ' The first region becomes the accumulator. Each later region is united into it and then
          ' disposed, because after the union its area lives in the accumulator and it is never
          ' added to the database.
          Dim pFinalRg As acDbl.Region = pResRegs.Item(0)

          pFinalRg.SetDatabaseDefaults()

          For inumCircleInd = 1 To pResRegs.Count - 1

            pFinalRg.BooleanOperation(acDbl.BooleanOperationType.BoolUnite, pResRegs.Item(inumCircleInd))

            pResRegs.Item(inumCircleInd).Dispose()

          Next

          ' Only the merged region is added to model space, so it can be converted to polylines
          ' and then erased.
          pBtr.AppendEntity(pFinalRg)
          pTrn.AddNewlyCreatedDBObject(pFinalRg, True)

          ' The temporary circles and strips are erased once the region holds their combined
          ' outline.
          ObjectErase(ActDbs, oidCircleLst)

          ' The region's loops become polylines appended to model space; these are the lasting
          ' output of the command.
          Dim pPlnCs As acDbl.DBObjectCollection = SupExtRegion.ToPolylines(pFinalRg)
          For Each pPlnEnt As acDbl.Entity In pPlnCs
            pBtr.AppendEntity(pPlnEnt)
            pTrn.AddNewlyCreatedDBObject(pPlnEnt, True)
          Next

          pFinalRg.Erase()

          pTrn.Commit()

        End Using

      End If

    End If

  End Sub

  ''' <summary>
  ''' Assigns a link between two points when creating arcs and lines. Edits and updates links.
  ''' </summary>
  Public Sub LinkedGeom()

    SetCommandHelp(ActEdt, "")

    ' sKey groups this command's remembered options under the MapWorks registry key; each
    ' sub-prompt stores its last choice under its own value name.
    Dim sKey As String = "DrwLnkGeo"

    Dim pPko As New acGui.PromptKeywordOptions(vbCrLf & "DS> Option: ")

    pPko.Keywords.Add("Create")
    pPko.Keywords.Add("Edit")
    pPko.Keywords.Add("Update")

    ' The default keyword is the last stored choice, or Create when nothing has been stored.
    pPko.Keywords.Default = GenRegistry.RegGetValue("MapWorks", sKey, "PriOpt", "Create")

    Dim pPrr As acGui.PromptResult = ActEdt.GetKeywords(pPko)

    ' Either status is taken as a valid choice; anything else, such as a cancel, ends the command.
    If pPrr.Status = acGui.PromptStatus.OK Or pPrr.Status = acGui.PromptStatus.Keyword Then

      ' The choice is stored before acting, so the next run offers it as the default even if a
      ' later prompt is cancelled.
      GenRegistry.RegPutValue("MapWorks", sKey, "PriOpt", pPrr.StringResult)

      Select Case pPrr.StringResult
        Case "Create"

          Dim pPkoMake As New acGui.PromptKeywordOptions(vbCrLf & "DS> Create: ")

          pPkoMake.Keywords.Add("Arc")
          pPkoMake.Keywords.Add("Line")
          pPkoMake.Keywords.Add("Existing")

          pPkoMake.Keywords.Default = GenRegistry.RegGetValue("MapWorks", sKey, "MakOpt", "Existing")

          Dim pPrrMake As acGui.PromptResult = ActEdt.GetKeywords(pPkoMake)

          If pPrrMake.Status = acGui.PromptStatus.OK Or pPrrMake.Status = acGui.PromptStatus.Keyword Then

            GenRegistry.RegPutValue("MapWorks", sKey, "MakOpt", pPrrMake.StringResult)

            Select Case pPrrMake.StringResult
              Case "Arc"
              Case "Line"
              Case "Existing"
                Dim tpvLineArcs As New List(Of acDbl.TypedValue)

                ' DXF group 0 filters by entity type, so only arcs and lines can be picked.
                tpvLineArcs.Add(New acDbl.TypedValue(0, "ARC,LINE"))

                Dim pSSf As New acGui.SelectionFilter(tpvLineArcs.ToArray)

                Dim pPrs As acGui.PromptSelectionResult = ActEdt.GetSelection(pSSf)

                If pPrs.Status = acGui.PromptStatus.OK Then

                  ' AppUpdAct is raised for the whole linking pass and lowered after the commit.
                  AppSupport.AppUpdAct = True

                  Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

                    Dim oidSP1 As acDbl.ObjectId
                    Dim oidSP2 As acDbl.ObjectId
                    Dim oidSP3 As acDbl.ObjectId

                    ' All survey points are fetched once and then searched for every picked
                    ' segment.
                    Dim lstSPs As List(Of SurveyPoint) = Points.GetAll()

                    Dim pSPt As SurveyPoint

                    For Each oidSegInd As acDbl.ObjectId In pPrs.Value.GetObjectIds()

                      ' The links are reset for each segment, so a miss leaves a null id instead
                      ' of the previous segment's match.
                      oidSP1 = acDbl.ObjectId.Null
                      oidSP3 = acDbl.ObjectId.Null
                      oidSP2 = acDbl.ObjectId.Null

                      If oidSegInd.ObjectClass.Name = "AcDbArc" Then
                        Using pArcSeg As acDbl.Arc = oidSegInd.GetObject(acDbl.OpenMode.ForWrite)

                          Dim p3dBegPnt As acGeo.Point3d = pArcSeg.StartPoint
                          Dim p3dEndPnt As acGeo.Point3d = pArcSeg.EndPoint
                          Dim p3dArcPnt As acGeo.Point3d

                          For Each pSPt In lstSPs
                            ' Locations are rounded to 4 decimals and compared in 2D, so elevation
                            ' is ignored. For example 100.00004 and 99.99996 both round to
                            ' 100.0000 and count as the same point.
                            If SupExtPoint3d.To2D(Rounded(pSPt.Location, 4)).Equals(SupExtPoint3d.To2D(Rounded(p3dBegPnt, 4))) Then
                              oidSP1 = pSPt.ObjectId
                            ElseIf SupExtPoint3d.To2D(Rounded(pSPt.Location, 4)).Equals(SupExtPoint3d.To2D(Rounded(p3dEndPnt, 4))) Then
                              oidSP2 = pSPt.ObjectId
                            ElseIf oidSP3.IsNull Then
                              ' False means the arc is not extended, so a point lying on the full
                              ' circle but off the arc itself is not matched.
                              p3dArcPnt = pArcSeg.GetClosestPointTo(pSPt.Location, False)
                              If Distance(p3dArcPnt, pSPt.Location, False) < 0.0001 Then
                                oidSP3 = pSPt.ObjectId
                              End If
                            End If
                          Next

                          ' The application name has to be registered in the database before xdata
                          ' under it can be written.
                          RegAppAdd(ActDbs, "DSMW_UPDATE")

                          Using rbdXData As New acDbl.ResultBuffer

                            ' Layout: group 1001 holds the app name, the 1000 strings PLG and SAC
                            ' follow, then three 1005 handles in start, on-arc, end order. Lines
                            ' below use the same layout without SAC and without the middle handle.
                            rbdXData.Add(New acDbl.TypedValue(1001, "DSMW_UPDATE"))

                            rbdXData.Add(New acDbl.TypedValue(1000, "PLG"))

                            rbdXData.Add(New acDbl.TypedValue(1000, "SAC"))

                            rbdXData.Add(New acDbl.TypedValue(1005, oidSP1.Handle))
                            rbdXData.Add(New acDbl.TypedValue(1005, oidSP3.Handle))
                            rbdXData.Add(New acDbl.TypedValue(1005, oidSP2.Handle))

                            ' Assigning XData replaces this application's earlier block on the
                            ' entity, so linking again overwrites the old links.
                            pArcSeg.XData = rbdXData

                          End Using

                        End Using

                      ElseIf oidSegInd.ObjectClass.Name = "AcDbLine" Then
                        Using pLineSeg As acDbl.Line = oidSegInd.GetObject(acDbl.OpenMode.ForWrite)

                          Dim p3dStaPnt As acGeo.Point3d = pLineSeg.StartPoint
                          Dim p3dEndPnt As acGeo.Point3d = pLineSeg.EndPoint

                          For Each pSPt In lstSPs
                            If SupExtPoint3d.To2D(Rounded(pSPt.Location, 4)).Equals(SupExtPoint3d.To2D(Rounded(p3dStaPnt, 4))) Then
                              oidSP1 = pSPt.ObjectId
                            ElseIf SupExtPoint3d.To2D(Rounded(pSPt.Location, 4)).Equals(SupExtPoint3d.To2D(Rounded(p3dEndPnt, 4))) Then
                              oidSP2 = pSPt.ObjectId
                            End If
                          Next

                          RegAppAdd(ActDbs, "DSMW_UPDATE")

                          Using rbdXData As New acDbl.ResultBuffer

                            rbdXData.Add(New acDbl.TypedValue(1001, "DSMW_UPDATE"))
                            rbdXData.Add(New acDbl.TypedValue(1000, "PLG"))
                            rbdXData.Add(New acDbl.TypedValue(1005, oidSP1.Handle))
                            rbdXData.Add(New acDbl.TypedValue(1005, oidSP2.Handle))
                            pLineSeg.XData = rbdXData

                          End Using

                        End Using

                      End If

                      ' The order start, on-arc, end matches the xdata order; for a line oidSP3
                      ' stays null.
                      Dim oidAssEnts(2) As acDbl.ObjectId

                      oidAssEnts(0) = oidSP1
                      oidAssEnts(1) = oidSP3
                      oidAssEnts(2) = oidSP2

                      Dim idsAssEnts As New List(Of acDbl.ObjectId)(oidAssEnts)

                      For Each oidSegInd1 As acDbl.ObjectId In idsAssEnts

                        ' IsValid skips the null ids of unmatched ends and, for lines, the empty
                        ' middle slot.
                        If oidSegInd1.IsValid Then
                          Dim oidAssEnts1 As New List(Of acDbl.ObjectId)

                          Dim pSegEnt1 As acDbl.Entity
                          pSegEnt1 = oidSegInd1.GetObject(acDbl.OpenMode.ForWrite)

                          ' Each survey point keeps its own list of linked segments under
                          ' DSCS_LNKGEOUPD. Its stored handles are read back, the current segment
                          ' is added, and the whole list is written again, so the link is held on
                          ' both sides.
                          If Not pSegEnt1.GetXDataForApplication("DSCS_LNKGEOUPD") Is Nothing Then
                            Using rbdXData1 As acDbl.ResultBuffer = pSegEnt1.GetXDataForApplication("DSCS_LNKGEOUPD")

                              For Each tpvXData As acDbl.TypedValue In rbdXData1
                                ' Only handle entries are collected; the leading app-name entry is
                                ' skipped.
                                If tpvXData.TypeCode = 1005 Then
                                  SupExtObjectId.CheckAdd(oidAssEnts1, ObjMix2Oid(tpvXData.Value))
                                End If
                              Next

                            End Using
                          End If

                          SupExtObjectId.CheckAdd(oidAssEnts1, oidSegInd)

                          RegAppAdd(ActDbs, "DSCS_LNKGEOUPD")

                          ' The new buffer starts with the app name, as xdata requires, followed
                          ' by one handle per collected id.
                          Using rbdEntXdata As New acDbl.ResultBuffer
                            rbdEntXdata.Add(New acDbl.TypedValue(acDbl.DxfCode.ExtendedDataRegAppName, "DSCS_LNKGEOUPD"))

                            For Each oidSegInd2 As acDbl.ObjectId In oidAssEnts1
                              rbdEntXdata.Add(New acDbl.TypedValue(acDbl.DxfCode.ExtendedDataHandle, oidSegInd2.Handle))
                            Next

                            pSegEnt1.XData = rbdEntXdata
                          End Using

                        End If
                      Next

                    Next

                    ' One commit covers the links written for every picked segment.
                    pTrn.Commit()

                  End Using

                  AppSupport.AppUpdAct = False

                End If

            End Select

          End If

        Case "Edit"

          Dim pPkoEdit As New acGui.PromptKeywordOptions(vbCrLf & "DS> Edit: ")

          pPkoEdit.Keywords.Add("Remove")

          pPkoEdit.Keywords.Default = GenRegistry.RegGetValue("MapWorks", sKey, "EdtOpt", "Remove")

          Dim pPrrEdit As acGui.PromptResult = ActEdt.GetKeywords(pPkoEdit)

          If pPrrEdit.Status = acGui.PromptStatus.OK Or pPrrEdit.Status = acGui.PromptStatus.Keyword Then

            GenRegistry.RegPutValue("MapWorks", sKey, "EdtOpt", pPrrEdit.StringResult)

            Select Case pPrrEdit.StringResult
              Case "Remove"

                Dim tpvEdits As New List(Of acDbl.TypedValue)

                ' Filter: type arc, line or block reference, and xdata under either application;
                ' the <OR and OR> brackets make the two regapp tests alternatives.
                tpvEdits.Add(New acDbl.TypedValue(acDbl.DxfCode.Start, "ARC,LINE,INSERT"))
                tpvEdits.Add(New acDbl.TypedValue(acDbl.DxfCode.Operator, "<OR"))
                tpvEdits.Add(New acDbl.TypedValue(acDbl.DxfCode.ExtendedDataRegAppName, "DSCS_LNKGEOUPD"))
                tpvEdits.Add(New acDbl.TypedValue(acDbl.DxfCode.ExtendedDataRegAppName, "DSMW_UPDATE"))
                tpvEdits.Add(New acDbl.TypedValue(acDbl.DxfCode.Operator, "OR>"))

                Dim pSSf As New acGui.SelectionFilter(tpvEdits.ToArray)

                Dim pPrs As acGui.PromptSelectionResult = ActEdt.GetSelection(pSSf)

                If pPrs.Status = acGui.PromptStatus.OK Then

                  Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

                    Dim pEnt As acDbl.Entity

                    For Each oidEntInd As acDbl.ObjectId In pPrs.Value.GetObjectIds()

                      pEnt = oidEntInd.GetObject(acDbl.OpenMode.ForWrite)

                      ' A buffer that holds only the app name clears that application's xdata from
                      ' the entity. Because of the ElseIf, an entity that carries both
                      ' applications loses only DSCS_LNKGEOUPD in one pass.
                      If Not pEnt.GetXDataForApplication("DSCS_LNKGEOUPD") Is Nothing Then
                        pEnt.XData = New acDbl.ResultBuffer(New acDbl.TypedValue() _
                                                            {New acDbl.TypedValue(acDbl.DxfCode.ExtendedDataRegAppName,
                                                                "DSCS_LNKGEOUPD")})

                      ElseIf Not pEnt.GetXDataForApplication("DSMW_UPDATE") Is Nothing Then
                        pEnt.XData = New acDbl.ResultBuffer(New acDbl.TypedValue() _
                                                            {New acDbl.TypedValue(acDbl.DxfCode.ExtendedDataRegAppName,
                                                                "DSMW_UPDATE")})

                      End If

                    Next

                    pTrn.Commit()

                  End Using
                End If

            End Select
          End If

        Case "Update"

          Dim tpvLinArc As New List(Of acDbl.TypedValue)
          ' This matches arcs and lines that carry DSMW_UPDATE xdata, the ones tagged by Create
          ' then Existing.
          tpvLinArc.Add(New acDbl.TypedValue(acDbl.DxfCode.Start, "ARC,LINE"))
          tpvLinArc.Add(New acDbl.TypedValue(acDbl.DxfCode.ExtendedDataRegAppName, "DSMW_UPDATE"))

          Dim objSelFilt As New acGui.SelectionFilter(tpvLinArc.ToArray)

          Dim pPrs As acGui.PromptSelectionResult = ActEdt.GetSelection(objSelFilt)

          If pPrs.Status = acGui.PromptStatus.OK Then

            Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

              Dim oidUpdtLst As New List(Of acDbl.ObjectId)(pPrs.Value.GetObjectIds())

              ' The ids are handed to ObjectUpdate while this transaction is open, and the
              ' transaction is committed afterwards.
              AppCommand.ObjectUpdate(oidUpdtLst)

              pTrn.Commit()

            End Using
          End If

      End Select

    End If

  End Sub

  ''' <summary>
  ''' Creates polyline midway between the edge of two selected polylines.
  ''' </summary>
  Public Sub PolylineMidway()

    ActEdt.WriteMessage(vbLf & "DS> Select Two Polylines ...")

    Dim tpvCrvs As New List(Of acDbl.TypedValue)
    ' Only lightweight polylines can be picked, which matches the Polyline casts below.
    tpvCrvs.Add(New acDbl.TypedValue(acDbl.DxfCode.Start, "LWPOLYLINE"))

    Dim pSSf As New acGui.SelectionFilter(tpvCrvs.ToArray)

    Dim pPrs As acGui.PromptSelectionResult = ActEdt.GetSelection(pSSf)

    If pPrs.Status = acGui.PromptStatus.OK Then

      Dim oidPlyCrvs As New List(Of acDbl.ObjectId)(pPrs.Value.GetObjectIds())

      ' Exactly two polylines must be picked; any other count reports an error and stops.
      If oidPlyCrvs.Count = 2 Then
        Dim pPkoMeth As New acGui.PromptKeywordOptions(vbCrLf & "DS> Method ")

        pPkoMeth.Keywords.Add("Sampling")
        pPkoMeth.Keywords.Add("Triangulation")

        ' The method choice is remembered under its own DrwPlnMid key.
        pPkoMeth.Keywords.Default = GenRegistry.RegGetValue("MapWorks", "DrwPlnMid", "PriOpt", "Sampling")

        Dim pPrrMeth As acGui.PromptResult = ActEdt.GetKeywords(pPkoMeth)

        If pPrrMeth.Status = acGui.PromptStatus.OK Or pPrrMeth.Status = acGui.PromptStatus.Keyword Then

          GenRegistry.RegPutValue("MapWorks", "DrwPlnMid", "PriOpt", pPrrMeth.StringResult)

          Select Case pPrrMeth.StringResult
            Case "Sampling"

              Dim pPioNumDiv As New acGui.PromptIntegerOptions(vbCrLf & "DS> Number of Divisions:")

              pPioNumDiv.DefaultValue = 100

              Dim pPirNumDiv As acGui.PromptIntegerResult = ActEdt.GetInteger(pPioNumDiv)

              If pPirNumDiv.Status = acGui.PromptStatus.OK Then

                Dim inuNumDiv As Integer = pPirNumDiv.Value

                Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

                  Dim pBtr As acDbl.BlockTableRecord = ModelSpace(ActDbs, acDbl.OpenMode.ForWrite)

                  Dim pPln1 As acDbl.Polyline = oidPlyCrvs.Item(0).GetObject(acDbl.OpenMode.ForRead)
                  Dim pPln2 As acDbl.Polyline = oidPlyCrvs.Item(1).GetObject(acDbl.OpenMode.ForRead)

                  Dim dLen1 As Double = pPln1.Length
                  ' Each outline is split into the same number of equal length steps, so sample i
                  ' sits at the same fraction along both. Example: N=4 and length 10 give
                  ' distances 0, 2.5, 5, 7.5, 10.
                  Dim dInc1 As Double = dLen1 / GenInteger.ToDouble(inuNumDiv)
                  Dim doub1 As New List(Of Double)
                  doub1.Add(0)

                  For iSam1 As Integer = 1 To inuNumDiv - 1
                    doub1.Add(dInc1 * iSam1)
                  Next

                  ' The end distance is added as the exact length rather than dInc·N, so the last
                  ' sample falls on the end whatever the rounding.
                  doub1.Add(dLen1)

                  Dim p3dList1 As List(Of acGeo.Point3d) = PointsAtDist(pPln1, doub1)

                  Dim dLen2 As Double = pPln2.Length
                  Dim dInc2 As Double = dLen2 / GenInteger.ToDouble(inuNumDiv)
                  Dim doub2 As New List(Of Double)
                  doub2.Add(0)

                  For iSam2 As Integer = 1 To inuNumDiv - 1
                    doub2.Add(dInc2 * iSam2)
                  Next

                  doub2.Add(dLen2)

                  Dim p3dList2 As List(Of acGeo.Point3d) = PointsAtDist(pPln2, doub2)

                  ' If the second outline's start is farther from the first's start than its end
                  ' is, its samples are reversed so both lists run the same way; otherwise
                  ' midpoints would pair opposite ends and fold across.
                  If Distance(p3dList1.Item(0), p3dList2.Item(0), False) >
                    Distance(p3dList1.Item(0), p3dList2.Item(p3dList2.Count - 1), False) Then _
                                      p3dList2.Reverse()

                  Dim plstMidPnts As New List(Of acGeo.Point3d)

                  ' Samples are paired by index, so both lists must have the same count. Each has
                  ' numDiv+1 entries.
                  For inumVerInd As Integer = 0 To p3dList1.Count - 1
                    plstMidPnts.Add(HalfWayTo(p3dList1.Item(inumVerInd),
                                              p3dList2.Item(inumVerInd)))
                  Next

                  Dim pPlnMid As New acDbl.Polyline(plstMidPnts.Count)
                  pPlnMid.SetDatabaseDefaults()

                  For Each p3dAtVerLoc As acGeo.Point3d In plstMidPnts
                    ' Each vertex is added at the current vertex count, so the midpoints keep
                    ' their sample order.
                    pPlnMid.AddVertexAt(pPlnMid.NumberOfVertices, SupExtPoint3d.To2D(p3dAtVerLoc), 0, 0, 0)
                  Next

                  pBtr.AppendEntity(pPlnMid)
                  pTrn.AddNewlyCreatedDBObject(pPlnMid, True)

                  pTrn.Commit()
                End Using

              End If

            Case "Triangulation"

              Dim p3dSam As New List(Of acGeo.Point3d)

              Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

                Dim pBtr As acDbl.BlockTableRecord = ModelSpace(ActDbs, acDbl.OpenMode.ForWrite)

                Dim pPln1 As acDbl.Polyline = oidPlyCrvs.Item(0).GetObject(acDbl.OpenMode.ForRead)
                Dim pPln2 As acDbl.Polyline = oidPlyCrvs.Item(1).GetObject(acDbl.OpenMode.ForRead)

                ' The elevations are set on clones, so the picked polylines stay unchanged; the
                ' clones never enter the database and are disposed once their vertices are read.
                Using pPlyClo1 As acDbl.Polyline = pPln1.Clone
                  Using pPlyClo2 As acDbl.Polyline = pPln2.Clone

                    ' Putting one outline at −1 and the other at +1 makes level 0 lie halfway
                    ' between them, so the zero contour of a surface built from both vertex sets
                    ' follows the midline.
                    pPlyClo1.Elevation = -1
                    pPlyClo2.Elevation = 1

                    p3dSam.AddRange(SupExtEntity.Points(pPlyClo1, -1).ToArray)
                    p3dSam.AddRange(SupExtEntity.Points(pPlyClo2, -1).ToArray)

                  End Using
                End Using

                Dim pTin As New TinSurface()

                pTin.SetPoints(p3dSam)

                pTin.Build(False)

                Dim doub1 As New List(Of Double)(New Double() {0})

                ' A single contour level of 0 is requested.
                Dim plstO As List(Of List(Of acGeo.Point3d)) = pTin.Contours(doub1, Nothing)

                Dim pPlnRes As acDbl.Polyline

                ' Each contour piece becomes its own polyline, so the midline can come out as
                ' several polylines.
                For Each plstInd As List(Of acGeo.Point3d) In plstO

                  pPlnRes = New acDbl.Polyline(plstInd.Count)
                  pPlnRes.SetDatabaseDefaults()
                  For Each p3dAtVerLoc As acGeo.Point3d In plstInd
                    pPlnRes.AddVertexAt(pPlnRes.NumberOfVertices, SupExtPoint3d.To2D(p3dAtVerLoc), 0, 0, 0)
                  Next
                  pBtr.AppendEntity(pPlnRes)
                  pTrn.AddNewlyCreatedDBObject(pPlnRes, True)

                Next

                pTin = Nothing

                pTrn.Commit()
              End Using

          End Select

        End If

      Else

        EchoString(ActEdt, "Incorrect Number Selected!", True)

      End If

    End If
  End Sub

  ''' <summary>
  ''' Creates a Thiessen polygon for each point in a point group.
  ''' The design boundary polyline must be closed.
  ''' </summary>
  Public Sub ThiessenPolygons()

    DrawClear(ActEdt)

    Dim sKey As String = "DrwThePol"
    ' These defaults apply when no setting is stored: Polygons No, Extend Yes, Report No, Trim
    ' Yes.
    Const sDraPol As String = "No"
    Const sExtSeg As String = "Yes"
    Const sGenRep As String = "No"
    Const sTrmSeg As String = "Yes"

    Dim blsEnd As Boolean = False
    Dim oidBound As acDbl.ObjectId = acDbl.ObjectId.Null

    Dim sDraPolsTS As String = GenRegistry.RegGetValue("MapWorks", sKey, "DrwPol", sDraPol)
    Dim sDraExtSeg As String = GenRegistry.RegGetValue("MapWorks", sKey, "ExtSeg", sExtSeg)
    Dim sDraGenRep As String = GenRegistry.RegGetValue("MapWorks", sKey, "GenRep", sGenRep)
    Dim sDraTrmSeg As String = GenRegistry.RegGetValue("MapWorks", sKey, "TrmSeg", sTrmSeg)

    ' The prompt repeats until a polyline is picked or the user cancels. Each keyword flips its
    ' Yes/No setting and loops back, so the banner shows the new state; any other status also
    ' loops.
    Do While blsEnd = False

      EchoString(ActEdt, String.Format("DS> Extend [{0}], Polygons [{1}], Report [{2}], Trim [{3}]",
                                       sDraExtSeg, sDraPolsTS, sDraGenRep, sDraTrmSeg), True)

      Dim pPeoDefBndPln As New acGui.PromptEntityOptions(vbCrLf & "DS> Boundary Polyline: ")
      pPeoDefBndPln.Keywords.Add("Extend")
      pPeoDefBndPln.Keywords.Add("Polygons")
      pPeoDefBndPln.Keywords.Add("Report")
      pPeoDefBndPln.Keywords.Add("Trim")
      pPeoDefBndPln.SetRejectMessage(vbCrLf & "DS> Select a polyline.")
      ' True asks for an exact class match, so only lightweight polylines are accepted.
      pPeoDefBndPln.AddAllowedClass(GetType(acDbl.Polyline), True)

      Dim pPerDefBndPln As acGui.PromptEntityResult = ActEdt.GetEntity(pPeoDefBndPln)

      Select Case pPerDefBndPln.Status
        Case acGui.PromptStatus.Keyword

          Select Case pPerDefBndPln.StringResult
            Case "Extend"
              sDraExtSeg = IIf(sDraExtSeg = "Yes", "No", "Yes")
            Case "Polygons"
              sDraPolsTS = IIf(sDraPolsTS = "Yes", "No", "Yes")
            Case "Report"
              sDraGenRep = IIf(sDraGenRep = "Yes", "No", "Yes")
            Case "Trim"
              sDraTrmSeg = IIf(sDraTrmSeg = "Yes", "No", "Yes")
          End Select

        Case acGui.PromptStatus.OK
          oidBound = pPerDefBndPln.ObjectId
          blsEnd = True
        Case acGui.PromptStatus.Cancel
          blsEnd = True
      End Select

    Loop

    ' A cancel leaves the id null, so the command ends here without changes.
    If oidBound.IsValid Then

      Dim lstAllPnt As List(Of SurveyPoint) = Nothing

      Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

        lstAllPnt = Points.SelectPoints("")

        pTrn.Commit()

      End Using

      ' The toggles are saved only once a boundary was picked and survey points exist.
      If lstAllPnt.Count > 0 Then

        Dim dOriPolAre As Double = 0

        Dim lstBndVerLoc As New List(Of acGeo.Point3d)
        Dim oidIntPolCs As New List(Of acDbl.ObjectId)

        GenRegistry.RegPutValue("MapWorks", sKey, "DrwPol", sDraPolsTS)
        GenRegistry.RegPutValue("MapWorks", sKey, "ExtSeg", sDraExtSeg)
        GenRegistry.RegPutValue("MapWorks", sKey, "GenRep", sDraGenRep)
        GenRegistry.RegPutValue("MapWorks", sKey, "TrmSeg", sDraTrmSeg)

        Dim pSegLin As acDbl.Line
        Dim pSegVerLst As List(Of Segment) = Nothing

        Dim lstAllVerLoc As List(Of acGeo.Point3d) = Nothing
        Dim lstTriangles As List(Of Triangle) = Nothing
        Dim p3dPntLst As List(Of acGeo.Point3d) = PointList.Locations(lstAllPnt)

        Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

          Dim pBtr As acDbl.BlockTableRecord = ModelSpace(ActDbs, acDbl.OpenMode.ForWrite)

          Dim pOriPol As acDbl.Polyline = oidBound.GetObject(acDbl.OpenMode.ForRead)
          dOriPolAre = pOriPol.Area

          ' The points of the flattened curve form the boundary polygon used by every Encloses
          ' test below.
          Using pCrv As acDbl.Curve = SupExtCurve.Flattened(pOriPol)

            lstBndVerLoc = SupExtCurve.Points(pCrv)
            lstTriangles = Triangulation.Triangulate(p3dPntLst, False)

            pSegVerLst = New List(Of Segment)
            ' The edges of every triangle are gathered into pSegVerLst, which is used to draw the
            ' triangulation and later to find the edges that meet an outside point.
            For Each pTri As Triangle In lstTriangles
              SegmentList.CheckAdd(pSegVerLst, New Segment(pTri.PointA, pTri.PointB))
              SegmentList.CheckAdd(pSegVerLst, New Segment(pTri.PointB, pTri.PointC))
              SegmentList.CheckAdd(pSegVerLst, New Segment(pTri.PointC, pTri.PointA))
            Next

            For Each pSegInd As Segment In pSegVerLst
              ' The triangulation edges are drawn with colour index 8.
              DrawLine(ActEdt, pSegInd.BegPnt, pSegInd.EndPnt, 8)
            Next

            Dim pEdgSegVerLst As List(Of Segment) = TriangleList.Voronoi(lstTriangles, 4)

            ' Segments with only one end inside the boundary are flipped so the inside end is
            ' BegPnt; the clipping below measures from BegPnt and moves the end.
            For Each pSgd As Segment In pEdgSegVerLst
              If Not Encloses(lstBndVerLoc, pSgd.BegPnt) Then
                If Encloses(lstBndVerLoc, pSgd.EndPnt) Then
                  pSgd.Reverse()
                End If
              End If
            Next

            Dim pCrvCol As acGeo.Point3dCollection

            ' Only edges touching the interior are drawn; each becomes a real line whose end may
            ' be moved onto the boundary.
            For Each pSegInd As Segment In pEdgSegVerLst
              If Encloses(lstBndVerLoc, pSegInd.BegPnt) OrElse Encloses(lstBndVerLoc, pSegInd.EndPnt) Then
                pCrvCol = New acGeo.Point3dCollection()
                pSegLin = SupExtBlockRec.AddLine(pBtr, pSegInd.BegPnt, pSegInd.EndPnt).GetObject(acDbl.OpenMode.ForWrite)
                ' Segments with EndInd −1 are only lengthened to the boundary when Extend is Yes;
                ' the others are only cut back when Trim is Yes and they run from inside to
                ' outside.
                If pSegInd.EndInd = -1 Then
                  If sDraExtSeg = "Yes" Then
                    ' ExtendArgument extends the line, not the polyline, so crossings beyond the
                    ' line's current end are found.
                    pOriPol.IntersectWith(pSegLin, acDbl.Intersect.ExtendArgument, pCrvCol, IntPtr.Zero, IntPtr.Zero)
                  End If
                ElseIf (sDraTrmSeg = "Yes") Then
                  If Encloses(lstBndVerLoc, pSegInd.BegPnt) And Not Encloses(lstBndVerLoc, pSegInd.EndPnt) Then
                    ' ExtendThis extends the line itself against the flattened boundary curve.
                    pSegLin.IntersectWith(pCrv, acDbl.Intersect.ExtendThis, pCrvCol, IntPtr.Zero, IntPtr.Zero)
                  End If
                End If

                If pCrvCol.Count > 0 Then

                  lstAllVerLoc = SupExtPntCollection.ToList3D(pCrvCol)

                  ' Crossings are sorted by distance from the inside start, and the first one
                  ' lying in the segment's own direction, with azimuth equal within 1e-8, becomes
                  ' the new end. Example: start (0,0) heading east with crossings at (−3,0) and
                  ' (5,0); the first is 180 degrees off, so (5,0) is used.
                  SortByDist(lstAllVerLoc, pSegInd.BegPnt)

                  For Each p3dSegVerLoc As acGeo.Point3d In lstAllVerLoc

                    If GenDouble.FuzzEqual(Azimuth(pSegInd.BegPnt, p3dSegVerLoc),
                                           Azimuth(pSegInd.BegPnt, pSegInd.EndPnt),
                                           0.00000001) Then

                      pSegLin.EndPoint = p3dSegVerLoc
                      Exit For

                    End If

                  Next

                End If
                ' Every drawn line is recorded so it can be erased once the polygons are traced.
                oidIntPolCs.Add(pSegLin.ObjectId)
              End If
            Next

          End Using

          ' When Polygons is No, the command ends after this commit and the clipped lines stay as
          ' its output.
          pTrn.Commit()

        End Using

        'Plot all polygons.
        If sDraPolsTS = "Yes" Then

          Dim idsEdgePlyS As New List(Of acDbl.ObjectId)
          Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

            ' The survey points are hidden while BOUNDARY runs and made visible again afterwards.
            For Each pPntInd As SurveyPoint In lstAllPnt
              Dim pEnt As acDbl.Entity = pPntInd.ObjectId.GetObject(acDbl.OpenMode.ForWrite)
              pEnt.Visible = False
            Next

            pTrn.Commit()

          End Using

          Dim bloEnds As Boolean = False
          Dim plstOutPnts As New List(Of SurveyPoint)

          ' Points outside the boundary get no pick point inside the clipped diagram, so extra
          ' pick points are generated for them below.
          For Each pPntInd As SurveyPoint In lstAllPnt
            If Not Encloses(lstBndVerLoc, pPntInd.Location) Then
              plstOutPnts.Add(pPntInd)
              bloEnds = True
            End If
          Next

          Dim plstIds As New List(Of acGeo.Point3d)

          If bloEnds = True Then

            Dim dTan2pi As Double = 2.0

            ' This transaction is never committed, so the offset curves added in it are rolled
            ' back when it is disposed; only the points sampled into plstIds are kept.
            Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

              Dim pBtr As acDbl.BlockTableRecord = ModelSpace(ActDbs, acDbl.OpenMode.ForWrite)

              Dim pPlyIn As acDbl.Polyline = oidBound.GetObject(acDbl.OpenMode.ForRead)

              Dim dOffset As Double
              ' The sign of the 2.0 offset follows the boundary's winding. The result whose area
              ' is below the original's is the inward one, and if several qualify the last one
              ' wins.
              If SupExtPoint3d.Clockwise(lstBndVerLoc) Then
                dOffset = dTan2pi
              Else
                dOffset = GenDouble.Inverted(dTan2pi)
              End If

              Dim pDbCol As acDbl.DBObjectCollection
              pDbCol = pPlyIn.GetOffsetCurves(dOffset)

              Dim pEnt As acDbl.Entity

              For Each pDboInd As acDbl.DBObject In pDbCol

                pBtr.AppendEntity(pDboInd)
                pTrn.AddNewlyCreatedDBObject(pDboInd, True)
                pEnt = pDboInd.ObjectId.GetObject(acDbl.OpenMode.ForWrite)

                If TypeOf pEnt Is acDbl.Polyline Then

                  Dim pPlyInd As acDbl.Polyline = CType(pEnt, acDbl.Polyline)

                  If pPlyInd.Area < dOriPolAre Then
                    plstIds = SupExtEntity.Points(pPlyInd, dTan2pi)
                  End If

                End If

              Next

            End Using

          End If

          Dim pExtBnd As acDbl.Extents3d = SupExtPoint3d.Extents(lstBndVerLoc)

          ' The view is zoomed to the boundary extents before BOUNDARY is run with the pick
          ' points.
          ZoomWindow(ActEdt, pExtBnd.MinPoint, pExtBnd.MaxPoint, 0.05F)

          ' CMDECHO 0 and NOMUTT 1 silence the command's prompts and messages; afterwards they are
          ' set back to 1 and 0 as fixed values.
          acApp.SetSystemVariable("CMDECHO", 0)
          acApp.SetSystemVariable("NOMUTT", 1)

          Dim pPntSeltLst As New List(Of acGeo.Point3d)

          ' The picks are every survey point location plus the inward offset points.
          pPntSeltLst.AddRange(p3dPntLst.ToArray)
          pPntSeltLst.AddRange(plstIds.ToArray)

          Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

            ' The last id is recorded first so NewObjectIds can return only the entities that the
            ' command creates.
            Dim iLastId As acDbl.ObjectId = LastObjectId(ActDbs)

            Using rebSelEnts As New acDbl.ResultBuffer

              ' A 5005 entry carries a string and a 5009 entry a 3D point, so the buffer holds the
              ' command name, one pick per location and a closing string entry.
              rebSelEnts.Add(New acDbl.TypedValue(5005, "_-BOUNDARY"))

              For Each p3dAtVerLoc As acGeo.Point3d In pPntSeltLst
                rebSelEnts.Add(New acDbl.TypedValue(5009, p3dAtVerLoc))
              Next

              rebSelEnts.Add(New acDbl.TypedValue(5005, ""))

              RunCommand(rebSelEnts)

            End Using

            idsEdgePlyS = NewObjectIds(ActDbs, iLastId, Nothing)

            pTrn.Commit()

          End Using

          ZoomPrevious(ActEdt)

          acApp.SetSystemVariable("NOMUTT", 0)
          acApp.SetSystemVariable("CMDECHO", 1)

          Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

            For Each pPntInd As SurveyPoint In lstAllPnt
              Dim pEnt As acDbl.Entity = pPntInd.ObjectId.GetObject(acDbl.OpenMode.ForWrite)
              pEnt.Visible = True
            Next

            ' The clipped Voronoi lines are erased; the traced polylines replace them.
            ObjectErase(ActDbs, oidIntPolCs)

            pTrn.Commit()

          End Using

          Dim plstPolyIds As New List(Of acDbl.ObjectId)

          Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

            For Each oidEdgePlysInd As acDbl.ObjectId In idsEdgePlyS
              Dim pSvpSit As SurveyPoint = Nothing

              ' Each traced polyline is opened for write because the point data is attached to it.
              Dim pPoly As acDbl.Polyline = oidEdgePlysInd.GetObject(acDbl.OpenMode.ForWrite)
              Dim plstPloVerLoc As List(Of acGeo.Point3d) = SupExtCurve.Points(pPoly)

              ' A cell normally contains its own survey point; the first point found inside claims
              ' the cell.
              For Each pPntInd As SurveyPoint In lstAllPnt
                If Encloses(plstPloVerLoc, pPntInd.Location) Then
                  pSvpSit = pPntInd
                  Exit For
                End If
              Next

              ' A cell with no point inside belongs to a point outside the boundary. Voronoi cell
              ' edges lie on perpendicular bisectors of triangulation edges, so the cell belongs
              ' to the outside point whose edge meets a cell edge at that edge's midpoint.
              If pSvpSit Is Nothing Then

                Dim pSegEdg As Segment = Nothing

                For Each pPntAtVerInd As SurveyPoint In plstOutPnts

                  Dim pSegPntLst As New List(Of Segment)

                  ' The edges touching the point are gathered, reversed where needed so each
                  ' starts at the point.
                  For Each pSegInd As Segment In pSegVerLst
                    If FuzzEquals(pSegInd.BegPnt, pPntAtVerInd.Location, True) Then
                      pSegPntLst.Add(pSegInd)
                    ElseIf FuzzEquals(pSegInd.EndPnt, pPntAtVerInd.Location, True) Then
                      pSegPntLst.Add(pSegInd.Reversed())
                    End If
                  Next

                  Dim p3dCrossPnt As New acGeo.Point3d
                  Dim bloFound As Boolean = False

                  For Each pSegEdg In pSegPntLst
                    For inumCroInd As Integer = 0 To plstPloVerLoc.Count - 2
                      ' A positive return is taken as a crossing found, with its location in
                      ' p3dCrossPnt.
                      If PntIntDirDir(pSegEdg.BegPnt, pSegEdg.EndPnt,
                                      plstPloVerLoc.Item(inumCroInd),
                                      plstPloVerLoc.Item(inumCroInd + 1),
                                      p3dCrossPnt) > 0 Then
                        If FuzzEquals(p3dCrossPnt, HalfWayTo(pSegEdg.BegPnt, pSegEdg.EndPnt), True) Then
                          pSvpSit = pPntAtVerInd
                          bloFound = True
                          Exit For
                        End If

                      End If
                    Next
                    If bloFound = True Then
                      Exit For
                    End If
                  Next
                  If Not pSvpSit Is Nothing Then
                    Exit For
                  End If
                Next
              End If

              If Not pSvpSit Is Nothing Then
                Dim pDta As New Dictionary(Of String, String)

                ' Attached to the cell: the point's id, number, location to two decimals, raw
                ' description and each extended field.
                pDta.Add("ObjectId", AsString(pSvpSit.ObjectId))
                pDta.Add("PointNum", pSvpSit.Point)
                pDta.Add("Location", ToStringXYZ(pSvpSit.Location, "0.00"))
                pDta.Add("Describe", pSvpSit.RawDescription)

                For Each de As KeyValuePair(Of String, String) In pSvpSit.Extended
                  pDta.Add(de.Key, de.Value)
                Next

                ' The data goes under DSMW_XDATA, which the report reads back.
                SupExtEntity.SetExtended(pPoly, pDta, "DSMW_XDATA")

                plstPolyIds.Add(oidEdgePlysInd)
                ' A matched outside point is removed from the list so it cannot claim a second
                ' cell.
                If plstOutPnts.Contains(pSvpSit) Then
                  plstOutPnts.Remove(pSvpSit)
                End If

              End If
            Next

            pTrn.Commit()

          End Using

          If sDraGenRep = "Yes" Then

            Dim dPolArr As Double = 0.0

            Using pDtgRep As New DataGridView

              pDtgRep.AllowUserToAddRows = False
              pDtgRep.RowHeadersVisible = False
              pDtgRep.Columns.Add("COL000", "Point")
              pDtgRep.Columns.Add("COL001", "Area")
              pDtgRep.Columns.Add("COL002", "Percent")
              pDtgRep.Columns.Add("COL003", "Description")
              pDtgRep.Columns("COL000").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

              ' The Area and Percent columns show three decimals and are right aligned.
              For iCol As Integer = 1 To 2
                pDtgRep.Columns(iCol).DefaultCellStyle.Format = "N3"
                pDtgRep.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
              Next

              pDtgRep.Tag = "Thiessen Polygons Report"

              Using pTrn As acDbl.Transaction = ActDbs.TransactionManager.StartTransaction()

                For Each oidpolInd As acDbl.ObjectId In plstPolyIds

                  Dim pPlyInd As acDbl.Polyline = oidpolInd.GetObject(acDbl.OpenMode.ForRead)

                  Dim pDatSpn As Dictionary(Of String, String) = SupExtEntity.GetExtended(pPlyInd, "DSMW_XDATA")

                  Dim irow As Integer = pDtgRep.Rows.Add()

                  ' Numeric point numbers are stored as integers so they sort numerically, 2
                  ' before 10; the rest stay strings, and PointNumSortCompare puts them after the
                  ' numbers.
                  If IsNumeric(pDatSpn.Item("PointNum")) Then
                    pDtgRep.Item("COL000", irow).Value = GenStrings.ToInteger(pDatSpn.Item("PointNum"))
                  Else
                    pDtgRep.Item("COL000", irow).Value = pDatSpn.Item("PointNum")
                  End If

                  pDtgRep.Item("COL001", irow).Value = pPlyInd.Area
                  ' Percent is cell area over boundary area times 100; for example 250 over 1000
                  ' gives 25.
                  pDtgRep.Item("COL002", irow).Value = GenDouble.MultiplyBy(GenDouble.DivideBy(pPlyInd.Area, dOriPolAre), 100)
                  pDtgRep.Item("COL003", irow).Value = pDatSpn.Item("Describe")
                  dPolArr += pPlyInd.Area

                Next

              End Using

              ' Column 0 is sorted with the custom comparer, so mixed numbers and strings do not
              ' fail to compare.
              AddHandler pDtgRep.SortCompare, AddressOf PointNumSortCompare
              pDtgRep.Sort(pDtgRep.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
              ' The summary rows are added after sorting so they follow the point rows. The
              ' difference is total cell area minus boundary area; for example 1002.5 − 1000 =
              ' 2.5.
              pDtgRep.Rows.Add("", dPolArr, "", "Total of Rows")
              pDtgRep.Rows.Add("", dOriPolAre, "", "Polyline Area")
              pDtgRep.Rows.Add("", GenDouble.Subtract(dPolArr, dOriPolAre), "", "Area Difference")
              PromptOutput(pDtgRep)

            End Using

          End If

        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Orders point-number cells for the report. When both values are non-null and of different
  ''' types, the string sorts after the other one: 12 against "A7" puts 12 first. Otherwise
  ''' Comparer.Default decides, which places a null first and compares values of the same type
  ''' normally. Handled makes the grid use this result instead of its own comparison.
  ''' </summary>
  Private Sub PointNumSortCompare(sender As Object, e As DataGridViewSortCompareEventArgs)
    If e.CellValue1 IsNot Nothing AndAlso e.CellValue2 IsNot Nothing AndAlso
       e.CellValue1.GetType() IsNot e.CellValue2.GetType() Then
      e.SortResult = If(TypeOf e.CellValue1 Is String, 1, -1)
    Else
      e.SortResult = System.Collections.Comparer.Default.Compare(e.CellValue1, e.CellValue2)
    End If
    e.Handled = True
  End Sub

End Module
