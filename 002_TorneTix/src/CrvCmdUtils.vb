' Interactive drawing commands that each prompt the user, build one circular arc (or, in one
' command, a line or arc continuing from a segment's end) and add it to model space. All of them
' share the same flow. They clear command help, collect points, distances, angles or entities
' through chained prompts, and stop quietly at the first prompt that does not return OK. Picks are
' marked with temporary dots and lines that DrawClear removes afterwards. Where three points or a
' chord and radius define the curve, an ExtCurveX solves it, and its CrvSol flag gates the write.
' Geometry works in azimuth degrees, and the result is converted to math angles only when an Arc's
' StartAngle and EndAngle are set.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenMath

''' <summary>
''' Every command follows one rule: an entity is written only inside a committed transaction, after
''' every prompt has succeeded.
''' </summary>
Public Module CrvCmdUtils
  ''' <summary>
  ''' Adds the other part of a picked arc's circle. The clone keeps the source arc's center, radius
  ''' and properties, and the source arc is left as it is. Because an AutoCAD arc always runs
  ''' counterclockwise from StartAngle to EndAngle, swapping the two angles covers the rest of the
  ''' circle. For example, an arc from 0 to 90 degrees yields one from 90 around to 0, a 270 degree
  ''' sweep.
  ''' </summary>
  Public Sub Complement()
    SetCommandHelp(ActEdt, "")
    Dim objOpts As New PromptEntityOptions(vbLf + "DS> Select Existing Arc: ")
    objOpts.SetRejectMessage(vbLf + "DS> Selection Error !")
    ' The True argument limits the pick to Arc objects exactly, and other picks show the reject
    ' message.
    objOpts.AddAllowedClass(GetType(Arc), True)
    Dim objResult As PromptEntityResult = ActEdt.GetEntity(objOpts)
    If objResult.Status = PromptStatus.OK Then
      Using objTrans As Transaction = ActDbs.TransactionManager.StartTransaction
        Dim curBlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
        Dim arcInp As Arc = CType(objResult.ObjectId.GetObject(OpenMode.ForRead), Arc)
        Dim arcOut As Arc = CType(arcInp.Clone, Arc)
        SwapWith(arcOut.StartAngle, arcOut.EndAngle)
        curBlkRec.AppendEntity(arcOut)
        objTrans.AddNewlyCreatedDBObject(arcOut, True)
        objTrans.Commit()
      End Using
    End If
  End Sub

  ''' <summary>
  ''' Draws an arc that starts at the end of a picked segment, curves left or right, and has the
  ''' given radius and arc length. The center is offset perpendicular to the segment from its end
  ''' point, and the arc starts there.
  ''' </summary>
  Public Sub DirRadLen()
    SetCommandHelp(ActEdt, "")
    ' The current object snap mode is saved here and restored at the end. Every path through the
    ' prompts reaches that restore, including a cancelled first pick.
    Dim intOsm As Int16 = CType(Application.GetSystemVariable("OSMODE"), Int16)
    EchoString(ActEdt, "DS> Osnap Temporarily Set to EndPoint ...", True)
    Application.SetSystemVariable("OSMODE", 1)
    Dim pPltOpts As New PromptPointOptions(vbCrLf + "DS> Segment Begin Point:")
    Dim pPltRes As PromptPointResult = ActEdt.GetPoint(pPltOpts)
    If pPltRes.Status = PromptStatus.OK Then
      DrawDot(ActEdt, pPltRes.Value, 8)
      Dim pPedOpts As New PromptPointOptions(vbCrLf + "DS> Segment Ending Point:")
      pPedOpts.UseBasePoint = True
      pPedOpts.BasePoint = pPltRes.Value
      Dim pPedRes As PromptPointResult = ActEdt.GetPoint(pPedOpts)
      If pPedRes.Status = PromptStatus.OK Then
        DrawDot(ActEdt, pPedRes.Value, 8)
        DrawLine(ActEdt, pPltRes.Value, pPedRes.Value, 4)
        Dim pKwdOpts As New PromptKeywordOptions(vbCrLf + "DS> Curve Direction")
        pKwdOpts.Keywords.Add("Left")
        pKwdOpts.Keywords.Add("Right")
        Dim pKwdRes As PromptResult = ActEdt.GetKeywords(pKwdOpts)
        If pKwdRes.Status = PromptStatus.OK Then
          Dim pDisOpts As New PromptDistanceOptions(vbCrLf + "DS> Radius Distance:")
          Dim pDisRes As PromptDoubleResult = ActEdt.GetDistance(pDisOpts)
          If pDisRes.Status = PromptStatus.OK Then
            Dim pLenOpts As New PromptDistanceOptions(vbCrLf + "DS> Arc Length:")
            Dim pLenRes As PromptDoubleResult = ActEdt.GetDistance(pLenOpts)
            If pLenRes.Status = PromptStatus.OK Then
              ' Arc length divided by radius gives the central angle in radians, which is then
              ' turned into degrees to match the azimuth arithmetic. For example, a length of 50
              ' on a radius of 100 gives 0.5 rad, about 28.65 degrees.
              Dim dblAng As Double = pLenRes.Value / pDisRes.Value
              Dim dblDeg As Double = dblAng * (180 / Math.PI)
              Dim pntRad As Point3d
              Dim dblAzi, dblAz1, dblAz2 As Double
              ' Right puts the center 90 degrees from the segment's azimuth and sweeps by adding
              ' degrees. Left uses 270 and subtracts, so the arc bends to the chosen side of the
              ' travel direction.
              If pKwdRes.StringResult = "Right" Then
                ' Because the center sits square to the segment at its end point, the arc leaves
                ' that point along the segment's own direction.
                pntRad = PntPolar(pPedRes.Value, Azimuth(pPltRes.Value, pPedRes.Value) + 90, pDisRes.Value, Double.MinValue)
                dblAzi = Azimuth(pntRad, pPedRes.Value)
                dblAz2 = dblAzi + dblDeg / 2
                dblAz1 = dblAzi + dblDeg
              ElseIf pKwdRes.StringResult = "Left" Then
                pntRad = PntPolar(pPedRes.Value, Azimuth(pPltRes.Value, pPedRes.Value) + 270, pDisRes.Value, Double.MinValue)
                dblAzi = Azimuth(pntRad, pPedRes.Value)
                dblAz2 = dblAzi - dblDeg / 2
                dblAz1 = dblAzi - dblDeg
              End If
              ' The three points fed to ExtCurveX are the segment end, the point at half the sweep
              ' and the point at the full sweep. All three lie at the radius from pntRad, so they
              ' fix the arc.
              Dim pntE90 As Point3d = pPedRes.Value
              Dim pntMID As Point3d = PntPolar(pntRad, dblAz2, pDisRes.Value, Double.MinValue)
              Dim pntE01 As Point3d = PntPolar(pntRad, dblAz1, pDisRes.Value, Double.MinValue)
              Using crvArc As New ExtCurveX(pntE90, pntMID, pntE01)
                If crvArc.CrvSol Then
                  Using objTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim curBlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Dim curArc As New Arc
                    curArc.SetDatabaseDefaults()
                    curArc.Center = crvArc.CenPnt
                    ' For a clockwise solution the end and begin azimuths are swapped, so the
                    ' counterclockwise AutoCAD arc spans the same curve.
                    If crvArc.ClkWis Then
                      curArc.StartAngle = Azimuth2Math(crvArc.EndAzi)
                      curArc.EndAngle = Azimuth2Math(crvArc.BegAzi)
                    Else
                      curArc.StartAngle = Azimuth2Math(crvArc.BegAzi)
                      curArc.EndAngle = Azimuth2Math(crvArc.EndAzi)
                    End If
                    curArc.Radius = crvArc.Radius
                    curBlkRec.AppendEntity(curArc)
                    objTrans.AddNewlyCreatedDBObject(curArc, True)
                    objTrans.Commit()
                  End Using
                End If
              End Using
            End If
          End If
        End If
      End If
      DrawClear(ActEdt)
    End If
    Application.SetSystemVariable("OSMODE", intOsm)
  End Sub

  ''' <summary>
  ''' Continues from one end of a picked line or arc with a new tangent arc or line. It first
  ''' redraws a copy of the picked segment toward the end nearest the pick, erases that copy, and
  ''' then runs the chosen ARC or LINE command with an empty first answer, so AutoCAD continues from
  ''' the last drawn segment.
  ''' </summary>
  Public Sub DrawTangent()
    SetCommandHelp(ActEdt, "")
    Dim pKwdOpts As New PromptKeywordOptions(vbCrLf + "DS> Draw Tangent:")
    pKwdOpts.Keywords.Add("Arc")
    pKwdOpts.Keywords.Add("Line")
    ' The last chosen keyword is read from and written back to the registry, so it becomes the
    ' default next time.
    pKwdOpts.Keywords.Default = CStr(RegGetValue("MapWorks", "CrvDrwTan", "PriOpt", "Arc"))
    Dim pKwdRes As PromptResult = ActEdt.GetKeywords(pKwdOpts)
    If pKwdRes.Status = PromptStatus.OK Then
      RegPutValue("MapWorks", "CrvDrwTan", "PriOpt", pKwdRes.StringResult)
      Dim pEntOpts As New PromptEntityOptions(vbCrLf + "DS> Pick Segment Near Desired End:")
      Dim pEntRes As PromptEntityResult = ActEdt.GetEntity(pEntOpts)
      If pEntRes.Status = PromptStatus.OK Then
        Dim strEnty As String = ""
        Dim pntBegP As Point3d, pntCenP As Point3d, pntEndP As Point3d, pntMidP As Point3d
        Using objTrans As Transaction = ActDbs.TransactionManager.StartTransaction
          Dim entOld As Entity = pEntRes.ObjectId.GetObject(OpenMode.ForRead)
          ' Only Arc and Line picks fill the points. For any other type, strEnty matches neither
          ' branch below, so no command runs and intRet stays at -1.
          strEnty = SplitLast(entOld.GetType.ToString, "")
          Select Case strEnty
            Case "Arc"
              Dim arcOld As Arc = CType(entOld, Arc)
              pntBegP = arcOld.StartPoint
              pntCenP = arcOld.Center
              pntEndP = arcOld.EndPoint
              pntMidP = SupExtArc.MidPoint(arcOld)
            Case "Line"
              Dim linOld As Line = CType(entOld, Line)
              pntBegP = linOld.StartPoint
              pntEndP = linOld.EndPoint
          End Select
          objTrans.Commit()
        End Using
        If pntBegP.IsValid And pntEndP.IsValid Then
          ' After this swap, pntEndP is the end closer to the picked point. The temporary segment
          ' is then drawn ending there, which sets the point and direction the final command
          ' continues from.
          If DistanceTo(pEntRes.PickedPoint, pntEndP, False) > DistanceTo(pEntRes.PickedPoint, pntBegP, False) Then
            SwapWith(pntBegP, pntEndP)
          End If
          Dim intRet As Integer = -1
          ' CMDECHO is turned off only around the temporary draw and erase, so the user sees the
          ' final interactive command.
          Application.SetSystemVariable("CMDECHO", 0)
          If strEnty = "Arc" Then
            Using rbSegl As New ResultBuffer
              ' Entries of type 5005 carry the command strings and the empty Enter, while entries
              ' of type 5009 carry the 3D points.
              rbSegl.Add(New TypedValue(5005, "_.ARC"))
              rbSegl.Add(New TypedValue(5009, pntBegP))
              rbSegl.Add(New TypedValue(5009, pntMidP))
              rbSegl.Add(New TypedValue(5009, pntEndP))
              rbSegl.Add(New TypedValue(5005, ""))
              intRet = RunCommand(rbSegl)
            End Using
          ElseIf strEnty = "Line" Then
            Using rbSegl As New ResultBuffer
              rbSegl.Add(New TypedValue(5005, "_.LINE"))
              rbSegl.Add(New TypedValue(5009, pntBegP))
              rbSegl.Add(New TypedValue(5009, pntEndP))
              rbSegl.Add(New TypedValue(5005, ""))
              intRet = RunCommand(rbSegl)
            End Using
          End If
          Application.SetSystemVariable("CMDECHO", 1)
          ' The erase and the final command run only when the temporary redraw succeeded.
          If intRet = PromptStatus.OK Then
            Application.SetSystemVariable("CMDECHO", 0)
            Using rbDele As New ResultBuffer
              rbDele.Add(New TypedValue(5005, "_.ERASE"))
              ' The "_L" option of ERASE selects the last entity drawn, which is the temporary
              ' copy just made.
              rbDele.Add(New TypedValue(5005, "_L"))
              rbDele.Add(New TypedValue(5005, ""))
              intRet = RunCommand(rbDele)
            End Using
            Application.SetSystemVariable("CMDECHO", 1)
            Using rbArch As New ResultBuffer
              ' The chosen keyword becomes the command name. The empty string that follows answers
              ' its first prompt with Enter, which starts the new segment tangent at the last
              ' segment's end.
              rbArch.Add(New TypedValue(5005, "_." + pKwdRes.StringResult.ToUpper))
              rbArch.Add(New TypedValue(5005, ""))
              intRet = RunCommand(rbArch)
            End Using
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Fits an arc through any number of picked points, each given a weight of 1. Pressing Enter ends
  ''' picking; a cancel or other status clears the markers and leaves without drawing.
  ''' </summary>
  Public Sub QuickFit()
    SetCommandHelp(ActEdt, "")
    Dim lstPnts As New List(Of Point3d)
    Dim lstWgts As New List(Of Double)
    EchoString(ActEdt, "DS> Pick points along curve in either direction ...", True)
    While True
      Dim pntOpts As New PromptPointOptions(vbCrLf & "DS> Point on Curve:")
      ' AllowNone lets a bare Enter return PromptStatus.None, which ends the loop normally.
      pntOpts.AllowNone = True
      Dim pntRes As PromptPointResult = ActEdt.GetPoint(pntOpts)
      If pntRes.Status = PromptStatus.OK Then
        DrawDot(ActEdt, pntRes.Value, 8)
        lstPnts.Add(pntRes.Value)
        lstWgts.Add(1)
      ElseIf pntRes.Status = PromptStatus.None Then
        Exit While
      Else
        DrawClear(ActEdt)
        Exit Sub
      End If
    End While
    DrawClear(ActEdt)
    ' At least three points are required. With two or fewer, only a message is shown.
    If lstPnts.Count > 2 Then
      Using objTrans As Transaction = ActDbs.TransactionManager.StartTransaction
        Dim curBlkRec As BlockTableRecord
        curBlkRec = ModelSpace(ActDbs, OpenMode.ForWrite)
        Dim curCirArc As New CircularArc3d
        ExtCircularArc.SetWeighted(curCirArc, lstPnts, lstWgts)
        Dim objArc As Arc = AddArc(curBlkRec, curCirArc)
        objTrans.Commit()
      End Using
    Else
      EchoString(ActEdt, "DS> Insufficient Points Picked !!!", True)
    End If
  End Sub

  ''' <summary>
  ''' Draws the arc through a begin, an intermediate and an end point picked in that order. Each
  ''' prompt rubber-bands from the previous point, and ExtCurveX solves the center, radius and
  ''' azimuths.
  ''' </summary>
  Public Sub PntPntPnt()
    SetCommandHelp(ActEdt, "")
    Dim pPltOpts As New PromptPointOptions(vbCrLf + "DS> Beginning Point:")
    Dim pPltRes As PromptPointResult = ActEdt.GetPoint(pPltOpts)
    If pPltRes.Status = PromptStatus.OK Then
      DrawDot(ActEdt, pPltRes.Value, 8)
      Dim pPktOpts As New PromptPointOptions(vbCrLf + "DS> Intermediate Point:")
      pPktOpts.UseBasePoint = True
      pPktOpts.BasePoint = pPltRes.Value
      Dim pPktRes As PromptPointResult = ActEdt.GetPoint(pPktOpts)
      If pPktRes.Status = PromptStatus.OK Then
        DrawDot(ActEdt, pPktRes.Value, 8)
        DrawLine(ActEdt, pPltRes.Value, pPktRes.Value, 4)
        Dim pPedOpts As New PromptPointOptions(vbCrLf + "DS> Ending Point:")
        pPedOpts.UseBasePoint = True
        pPedOpts.BasePoint = pPktRes.Value
        Dim pPedRes As PromptPointResult = ActEdt.GetPoint(pPedOpts)
        If pPedRes.Status = PromptStatus.OK Then
          DrawDot(ActEdt, pPedRes.Value, 8)
          Using curTmp As New ExtCurveX(pPltRes.Value, pPktRes.Value, pPedRes.Value)
            If curTmp.CrvSol Then
              Using objTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim curBlkRec As BlockTableRecord
                curBlkRec = ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim curArc As New Arc
                curArc.SetDatabaseDefaults()
                curArc.Center = curTmp.CenPnt
                ' A clockwise solution has its azimuths swapped so the counterclockwise AutoCAD
                ' arc covers the same span.
                If curTmp.ClkWis Then
                  curArc.StartAngle = Azimuth2Math(curTmp.EndAzi)
                  curArc.EndAngle = Azimuth2Math(curTmp.BegAzi)
                Else
                  curArc.StartAngle = Azimuth2Math(curTmp.BegAzi)
                  curArc.EndAngle = Azimuth2Math(curTmp.EndAzi)
                End If
                curArc.Radius = curTmp.Radius
                curBlkRec.AppendEntity(curArc)
                objTrans.AddNewlyCreatedDBObject(curArc, True)
                objTrans.Commit()
              End Using
            End If
          End Using
        End If
      End If
      DrawClear(ActEdt)
    End If
  End Sub

  ''' <summary>
  ''' Draws an arc through a picked point and tangent to two picked segments. It finds the line on
  ''' which the center must lie, then uses a trial circle centered on that line and scales it
  ''' through the picked point. Two candidate circles result, and the one whose tangent point on the
  ''' first segment lies nearer the first pick is kept.
  ''' </summary>
  Public Sub PntTanTan()
    Dim pPltOpts As PromptPointOptions, pPltRes As PromptPointResult
    Dim pEn1Opts As PromptEntityOptions, pEn1Res As PromptEntityResult
    Dim pEn2Opts As PromptEntityOptions, pEn2Res As PromptEntityResult
    SetCommandHelp(ActEdt, "")
    pPltOpts = New PromptPointOptions(vbCrLf + "DS> Pass Through Point:")
    pPltRes = ActEdt.GetPoint(pPltOpts)
    If pPltRes.Status = PromptStatus.OK Then
      DrawDot(ActEdt, pPltRes.Value, 8)
      DoEvents()
      pEn1Opts = New PromptEntityOptions(vbLf + "DS> 1st Segment Near Tangent: ")
      pEn1Opts.SetRejectMessage(vbLf + "DS> Selection Error !")
      pEn1Res = ActEdt.GetEntity(pEn1Opts)
      If pEn1Res.Status = PromptStatus.OK Then
        DrawTriangle(ActEdt, pEn1Res.PickedPoint, 8)
        DoEvents()
        pEn2Opts = New PromptEntityOptions(vbLf + "DS> 2nd Segment Near Tangent: ")
        pEn2Opts.SetRejectMessage(vbLf + "DS> Selection Error !")
        pEn2Res = ActEdt.GetEntity(pEn2Opts)
        If pEn2Res.Status = PromptStatus.OK Then
          DrawTriangle(ActEdt, pEn2Res.PickedPoint, 8)
          DoEvents()
          Dim pPnt3d As Point3d, pMin1 As Point3d, pMin2 As Point3d
          Dim pTry2 As Point3d, pMax1 As Point3d, pMax2 As Point3d
          Dim Pnt1_1 As Point3d, Pnt1_2 As Point3d, Pnt2_1 As Point3d, Pnt2_2 As Point3d
          Dim pPerp As Point3d, pSol1 As Point3d, pSol2 As Point3d
          Dim Cen1 As Point3d, Cen2 As Point3d, Tng1_2 As Point3d, Tng2_2 As Point3d
          Dim dblAng As Double, lstPnts As List(Of Point3d)
          pPnt3d = pPltRes.Value
          pMin1 = GetOsnap(ActEdt, pEn1Res.PickedPoint, "_nea", True)
          pMin2 = GetOsnap(ActEdt, pEn2Res.PickedPoint, "_nea", True)
          pTry2 = GetOsnap(ActEdt, pMin1, "_mid", True)
          pMax1 = GetOsnap(ActEdt, pMin1, "_end", True)
          ' An end point reflected through the midpoint gives the segment's opposite end. For
          ' example, an end at (0,0) and a midpoint at (5,0) give (10,0).
          Pnt1_1 = PntPolar(pMax1, Azimuth(pMax1, pTry2), Distance(pMax1, pTry2, False) * 2, Double.MinValue)
          pTry2 = GetOsnap(ActEdt, pMin2, "_mid", True)
          pMax2 = GetOsnap(ActEdt, pMin2, "_end", True)
          Pnt2_1 = PntPolar(pMax2, Azimuth(pMax2, pTry2), Distance(pMax2, pTry2, False) * 2, Double.MinValue)
          Dim intRet As Integer = PntIntDirDir(pMax1, Pnt1_1, pMax2, Pnt2_1, Pnt1_2)
          ' A return of 0 from PntIntDirDir is treated as the two segment lines having no
          ' intersection. The center line is then the midline between them, through the halfway
          ' points of matching ends, once both segments point the same way within one degree.
          If intRet = 0 Then
            If Math.Abs(Azimuth(pMax1, Pnt1_1) - Azimuth(pMax2, Pnt2_1)) > 1 Then
              SwapWith(pMax2, Pnt2_1)
            End If
            Pnt1_2 = Pnt1_1.HalfWayTo(Pnt2_1)
            Pnt2_2 = pMax1.HalfWayTo(pMax2)
          Else
            ' Each segment is flipped where needed, so that its direction from pMax matches the
            ' direction from pMax to the intersection Pnt1_2.
            If Math.Abs(Azimuth(pMax1, Pnt1_1) - Azimuth(pMax1, Pnt1_2)) > 1 Then
              SwapWith(pMax1, Pnt1_1)
            End If
            If Math.Abs(Azimuth(pMax2, Pnt2_1) - Azimuth(pMax2, Pnt1_2)) > 1 Then
              SwapWith(pMax2, Pnt2_1)
            End If
            dblAng = AngleInt(Pnt1_2, pMax1, pMax2)
            lstPnts = New List(Of Point3d)({Pnt1_2, pMax1, pMax2})
            ' The three points are put in a fixed clockwise order, which swaps the roles of the
            ' two segments together with their picks. This lets the bisector step below always
            ' turn from pMax1 by half the included angle.
            If Not SupExtPoint3d.Clockwise(lstPnts) Then
              SwapWith(pMax1, pMax2)
              SwapWith(Pnt1_1, Pnt2_1)
              SwapWith(pMin1, pMin2)
            End If
            ' The point is placed on the angle bisector at one sixth of the
            ' intersection-to-pass-point distance. Any point on that line would serve, and this
            ' one seeds the trial circle.
            Pnt2_2 = PntPolar(Pnt1_2, Azimuth(Pnt1_2, pMax1) + dblAng / 2, Distance(Pnt1_2, pPnt3d, False) / 6, Double.MinValue)
          End If
          ' pPerp is the foot of the perpendicular from Pnt2_2 to the second segment's line. A
          ' circle centered at Pnt2_2 with that radius is therefore tangent to the second line.
          pTry2 = PntPolar(Pnt2_2, Azimuth(Pnt1_2, pMax2) - 90, 4.99, Double.MinValue)
          PntIntDirDir(pMax2, Pnt1_2, Pnt2_2, pTry2, pPerp)
          ' The line from Pnt1_2 through the pass point is intersected with the trial circle. Both
          ' hits are needed, one for each candidate, so any other count ends with a message.
          intRet = PntIntDirDis(Pnt1_2, pPnt3d, Pnt2_2, Distance(Pnt2_2, pPerp, False), pSol1, pSol2)
          If intRet = 2 Then
            ' A line through the pass point, parallel to the direction from a hit to the trial
            ' center, meets the center line at a candidate center. This is the trial circle scaled
            ' about Pnt1_2 until it passes through the pass point.
            pTry2 = PntPolar(pPnt3d, Azimuth(pSol1, Pnt2_2), 4.99, Double.MinValue)
            PntIntDirDir(pPnt3d, pTry2, Pnt1_2, Pnt2_2, Cen1)
            pTry2 = PntPolar(Cen1, Azimuth(Pnt2_2, pPerp), 4.99, Double.MinValue)
            PntIntDirDir(Cen1, pTry2, pMax2, Pnt2_1, Tng1_2)
            ' The tangent point on the first line is found by turning from the center line by the
            ' angle between the second tangent point and Pnt1_2, at the same radius. The
            ' construction is symmetric about that line.
            Dim Tng1_1 As Point3d = PntPolar(Cen1, Azimuth(Pnt2_2, Pnt1_2) + AngleInt(Cen1, Tng1_2, Pnt1_2), Distance(Cen1, Tng1_2, False), Double.MinValue)
            pTry2 = PntPolar(pPnt3d, Azimuth(pSol2, Pnt2_2), 4.99, Double.MinValue)
            PntIntDirDir(pPnt3d, pTry2, Pnt1_2, Pnt2_2, Cen2)
            pTry2 = PntPolar(Cen2, Azimuth(Pnt2_2, pPerp), 4.99, Double.MinValue)
            PntIntDirDir(Cen2, pTry2, pMax2, Pnt2_1, Tng2_2)
            Dim Tng2_1 As Point3d = PntPolar(Cen2, Azimuth(Pnt2_2, Pnt1_2) + AngleInt(Cen2, Tng2_2, Pnt1_2), Distance(Cen2, Tng2_2, False), Double.MinValue)
            Dim pCen As Point3d, pRad As Double, pBeg As Point3d, pEnd As Point3d
            pRad = 0
            ' The candidate whose first-line tangent point lies nearer the first segment's snapped
            ' pick point is chosen. Its start and end points are then ordered for the
            ' counterclockwise arc.
            If Distance(pMin1, Tng1_1, False) < Distance(pMin1, Tng2_1, False) Then
              pCen = Cen1
              pBeg = Tng1_2
              pEnd = Tng1_1
              pRad = Distance(Cen1, Tng1_2, False)
            Else
              pCen = Cen2
              pBeg = Tng2_1
              pEnd = Tng2_2
              pRad = Distance(Cen2, Tng2_2, False)
            End If
            Using objTrans As Transaction = ActDbs.TransactionManager.StartTransaction
              Dim curBlkRec As BlockTableRecord
              curBlkRec = ModelSpace(ActDbs, OpenMode.ForWrite)
              Using objArc As New Arc
                objArc.SetDatabaseDefaults()
                objArc.Center = pCen
                objArc.StartAngle = AngleMath(pCen, pBeg)
                objArc.EndAngle = AngleMath(pCen, pEnd)
                objArc.Radius = pRad
                curBlkRec.AppendEntity(objArc)
                objTrans.AddNewlyCreatedDBObject(objArc, True)
              End Using
              objTrans.Commit()
            End Using
          Else
            EchoString(ActEdt, "DS> Insufficient Circle Intersections!", True)
          End If
        End If
      End If
      DrawClear(ActEdt)
    End If
  End Sub

  ''' <summary>
  ''' Draws an arc from a begin point, given the radius and two directions. The first direction goes
  ''' from the begin point to the center. The second goes from the center to the end point, which
  ''' also lies at the radius.
  ''' </summary>
  Public Sub RadDirDir()
    SetCommandHelp(ActEdt, "")
    Dim pPltOpts As New PromptPointOptions(vbCrLf + "DS> Beginning Point:")
    Dim pPltRes As PromptPointResult = ActEdt.GetPoint(pPltOpts)
    If pPltRes.Status = PromptStatus.OK Then
      DrawDot(ActEdt, pPltRes.Value, 8)
      Dim pDisOpts As New PromptDistanceOptions(vbCrLf + "DS> Radius Distance:")
      pDisOpts.UseBasePoint = True
      pDisOpts.BasePoint = pPltRes.Value
      Dim pDisRes As PromptDoubleResult = ActEdt.GetDistance(pDisOpts)
      If pDisRes.Status = PromptStatus.OK Then
        Dim pInOpts As New PromptAngleOptions(vbCrLf + "DS> Direction In to Radius Point:")
        pInOpts.UseBasePoint = True
        pInOpts.BasePoint = pPltRes.Value
        Dim pInRes As PromptDoubleResult = ActEdt.GetAngle(pInOpts)
        If pInRes.Status = PromptStatus.OK Then
          Dim pntB90 As Point3d = pPltRes.Value
          ' GetAngle returns a math angle in radians. It is converted to an azimuth before the
          ' point is placed.
          Dim pntMID As Point3d = PntPolar(pntB90, Math2Azimuth(pInRes.Value), pDisRes.Value, Double.MinValue)
          DrawDot(ActEdt, pntMID, 8)
          DrawLine(ActEdt, pntB90, pntMID, 4)
          Dim pOutOpts As New PromptAngleOptions(vbCrLf + "DS> Direction Out to End Point:")
          pOutOpts.UseBasePoint = True
          pOutOpts.BasePoint = pntMID
          Dim pOutRes As PromptDoubleResult = ActEdt.GetAngle(pOutOpts)
          If pOutRes.Status = PromptStatus.OK Then
            Dim pntE90 As Point3d = PntPolar(pntMID, Math2Azimuth(pOutRes.Value), pDisRes.Value, Double.MinValue)
            Using objTrans As Transaction = ActDbs.TransactionManager.StartTransaction
              Dim curBlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
              Using curArc As New Arc
                curArc.SetDatabaseDefaults()
                curArc.Center = pntMID
                Dim lstPnts As List(Of Point3d) = New List(Of Point3d)({pntB90, pntE90, pntMID})
                ' The winding of begin point, end point and center decides which point becomes
                ' StartAngle. The arc then runs counterclockwise between them.
                If Not SupExtPoint3d.Clockwise(lstPnts) Then
                  curArc.StartAngle = AngleMath(pntMID, pntB90)
                  curArc.EndAngle = AngleMath(pntMID, pntE90)
                Else
                  curArc.StartAngle = AngleMath(pntMID, pntE90)
                  curArc.EndAngle = AngleMath(pntMID, pntB90)
                End If
                curArc.Radius = pDisRes.Value
                curBlkRec.AppendEntity(curArc)
                objTrans.AddNewlyCreatedDBObject(curArc, True)
              End Using
              objTrans.Commit()
            End Using
          End If
        End If
      End If
      DrawClear(ActEdt)
    End If
  End Sub

  ''' <summary>
  ''' Draws an arc of a given radius between two picked endpoints, with left and right taken as seen
  ''' from the center looking at the curve. ExtCurveX is first solved from the chord length and the
  ''' radius, and then placed on the actual points.
  ''' </summary>
  Public Sub RadPntPnt()
    SetCommandHelp(ActEdt, "")
    EchoString(ActEdt, "DS> Looking at the curve from the radius point ...", True)
    Dim pPltOpts As New PromptPointOptions(vbCrLf + "DS> Leftmost EndPoint:")
    Dim pPltRes As PromptPointResult = ActEdt.GetPoint(pPltOpts)
    If pPltRes.Status = PromptStatus.OK Then
      DrawDot(ActEdt, pPltRes.Value, 8)
      Dim pPedOpts As New PromptPointOptions(vbCrLf + "DS> Rightmost EndPoint:")
      Dim pPedRes As PromptPointResult = ActEdt.GetPoint(pPedOpts)
      If pPedRes.Status = PromptStatus.OK Then
        DrawDot(ActEdt, pPedRes.Value, 8)
        Dim pDisOpts As New PromptDistanceOptions(vbCrLf + "DS> Radius Distance:")
        pDisOpts.UseBasePoint = True
        pDisOpts.BasePoint = pPedRes.Value
        Dim pDisRes As PromptDoubleResult = ActEdt.GetDistance(pDisOpts)
        If pDisRes.Status = PromptStatus.OK Then
          Dim dblLen As Double = Distance(pPedRes.Value, pPltRes.Value, False)
          ' The chord is the straight distance between the picks. For example, picks 60 apart with
          ' a radius of 50 give a chord of 60 for the CR solve.
          Using crvArc As New ExtCurveX("CR", dblLen, pDisRes.Value)
            If crvArc.CrvSol Then
              ' The right pick becomes the begin point and the left pick the end point. Seen from
              ' the center, that order runs counterclockwise, so BegAzi and EndAzi can be used
              ' directly as start and end angles.
              crvArc.BegPnt = pPedRes.Value
              crvArc.EndPnt = pPltRes.Value
              crvArc.SolvePoints()
              Using objTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim curBlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Using curArc As New Arc
                  curArc.SetDatabaseDefaults()
                  curArc.Center = crvArc.CenPnt
                  curArc.StartAngle = Azimuth2Math(crvArc.BegAzi)
                  curArc.EndAngle = Azimuth2Math(crvArc.EndAzi)
                  curArc.Radius = pDisRes.Value
                  curBlkRec.AppendEntity(curArc)
                  objTrans.AddNewlyCreatedDBObject(curArc, True)
                End Using
                objTrans.Commit()
              End Using
            End If
          End Using
        End If
      End If
      DrawClear(ActEdt)
    End If
  End Sub


End Module
