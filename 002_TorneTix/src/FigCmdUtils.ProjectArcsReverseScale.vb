' Commands that edit selected drawing figures. They project sloped legs from a base curve toward a
' chosen surface, swap short straight runs and arcs, reverse vertex order, and scale a figure to a
' target area or length. Each command first prompts for its selection and values. Defaults come
' from the "MapWorks" registry key, and the accepted value is written back so it becomes the next
' default. Changes are made inside one transaction per command. Vertex data is read and written as
' Vertex3d lists through GenFigures.GetData and SetData, and temporary editor graphics mark what
' changed.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Module FigCmdUtils

#Region "FigCmdUtils: Bulk Gizmos"

  ''' <summary>
  ''' A valid surface must be chosen before the base curve and slope prompts. Each jig run that
  ''' returns OK appends a two-point 3D polyline from PrjRefPnt to PrjUsePnt and shows it as a
  ''' temporary vector. The first non-OK result ends the loop, and every leg drawn so far is kept
  ''' when the transaction commits.
  ''' </summary>
  Public Sub Project()

    '*************************************************************************************
    'Project base works selection to a surface
    '*************************************************************************************

    Dim ObjDbs As Database = SupExtDatabase.ActDbs()
    Dim ObjEdt As Editor = SupExtEditor.ActEdt()

    SupExtEditor.SetCommandHelp(ObjEdt, "")
    Dim ObjCol As New List(Of ObjectId)

    Using Tro As Transaction = ObjDbs.TransactionManager.StartTransaction()
      ' Model space is opened for write up front so each accepted jig result can be appended
      ' directly inside the same transaction.
      Dim Btr As BlockTableRecord = SupExtDatabase.ModelSpace(ObjDbs, OpenMode.ForWrite)
      Dim SurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect()

      If SurInf.ValRes Then

        Dim PeoBasOp As New PromptEntityOptions(ControlChars.Lf + "DS> Base Object: ")
        PeoBasOp.SetRejectMessage(ControlChars.Lf + "DS> Selection Error !")
        PeoBasOp.AddAllowedClass(GetType(Curve), False)

        Dim PerBasRe As PromptEntityResult = ObjEdt.GetEntity(PeoBasOp)
        If PerBasRe.Status = PromptStatus.OK Then

          Dim PdoUsePa As New PromptDoubleOptions(ControlChars.CrLf + "DS> Percent Slope:")
          ' The slope default is 10.0 when nothing is stored; the new value is only saved after
          ' the user accepts one.
          PdoUsePa.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", "FigPrjSur", "PerSlp", 10.0))
          Dim PdrUseRe As PromptDoubleResult = ObjEdt.GetDouble(PdoUsePa)
          If PdrUseRe.Status = PromptStatus.OK Then

            Dim ObjBas As Curve = PerBasRe.ObjectId.GetObject(OpenMode.ForRead)
            ' AUTOSNAP and OSMODE are saved and then zeroed, so object snaps cannot pull the jig's
            ' points while the user drags. They are put back once the loop ends.
            Dim IntSav As Integer = CInt(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("AUTOSNAP"))
            Dim OsmVal As Integer = CInt(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("OSMODE"))
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("AUTOSNAP", 0)
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", 0)
            GenRegistry.RegPutValue("MapWorks", "FigPrjSur", "PerSlp", PdrUseRe.Value)
            Dim BndDon As Boolean = False

            While Not BndDon
              ' A fresh line and jig are built on each pass. The flattened copy of the base curve
              ' is also rebuilt each time and disposed at the end of the pass.
              Dim ObjLin As New Line()
              Dim ObjJig As New ProjectJig(ObjLin)
              ObjJig.PrjCrvObj = ObjBas
              ObjJig.PrjCrvFlt = SupExtCurve.Flattened(ObjBas)
              ObjJig.PrjSurNam = SurInf.SurNam
              ObjJig.PrjUseSlp = PdrUseRe.Value

              ' Any status other than OK, including a cancel, ends the loop without appending
              ' anything for that pass.
              If ObjJig.Run() = PromptStatus.OK Then

                Dim PntCol As New List(Of Point3d)
                PntCol.Add(ObjJig.PrjRefPnt)
                PntCol.Add(ObjJig.PrjUsePnt)

                Using ObjPlI As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntCol), False)
                  ObjPlI.SetDatabaseDefaults()
                  Btr.AppendEntity(ObjPlI)
                  Tro.AddNewlyCreatedDBObject(ObjPlI, True)
                  ' The ObjectId is recorded while the wrapper is still in scope, before the Using
                  ' block disposes it.
                  ObjCol.Add(ObjPlI.ObjectId)
                  ' The vector uses the new polyline's colour and is cleared by DrawClear after
                  ' the transaction closes.
                  ObjEdt.DrawVector(ObjJig.PrjRefPnt, ObjJig.PrjUsePnt, ObjPlI.ColorIndex, False)
                End Using
              Else
                BndDon = True
              End If

              ObjJig.PrjCrvFlt.Dispose()
              ObjLin.Dispose()
            End While

            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("AUTOSNAP", IntSav)
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", OsmVal)
          End If
        End If
      Else
        SupExtEditor.EchoString(ObjEdt, "DS> No Surfaces or Invalid Surface Selected !!!", True)
      End If

      ' The commit runs whether or not a surface was valid or any leg was drawn; with no legs it
      ' changes nothing.
      Tro.Commit()
    End Using
    SupExtEditor.DrawClear(ObjEdt)
  End Sub

  ''' <summary>
  ''' Only figures whose vertex lists contain bulges are rewritten. Figures that are already all
  ''' straight are left untouched. The middle ordinate the user enters is passed to
  ''' Vertex3dList.RemoveArcs as its tolerance.
  ''' </summary>
  Public Sub RemoveArcs()

    '**********************************************************************************************************
    'Description: Replaces the arc segments of selected figures with straight segments within a
    'middle ordinate tolerance.
    '**********************************************************************************************************

    Dim ObjEdt As Editor = SupExtEditor.ActEdt()

    SupExtEditor.SetCommandHelp(ObjEdt, "")

    '*** SELECT OBJECTS TO SELECT
    ObjEdt.WriteMessage(ControlChars.Lf + "DS> Select Figures ...")

    Dim entTypes As New List(Of TypedValue)
    ' The DXF type filter limits the selection to these entity types before any figure data is
    ' read.
    entTypes.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim eselfilter As New SelectionFilter(entTypes.ToArray)
    Dim PmtSelRes As PromptSelectionResult = ObjEdt.GetSelection(eselfilter)

    If PmtSelRes.Status = PromptStatus.OK Then

      Dim PdoMinOrd As New PromptDoubleOptions(ControlChars.CrLf & "DS> Middle Ordinate:")
      ' The default middle ordinate is 0.25 when no value is stored.
      PdoMinOrd.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", "FigRemArc", "MidOrd", 0.25))
      Dim PdrMinOrd As PromptDoubleResult = ObjEdt.GetDouble(PdoMinOrd)
      If PdrMinOrd.Status = PromptStatus.OK Then

        GenRegistry.RegPutValue("MapWorks", "FigRemArc", "MidOrd", PdrMinOrd.Value)
        ' The transaction is disposed in the Finally block, so an exception inside the loop skips
        ' the commit and discards every change.
        Dim Tro As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

        Try

          For Each ObjId As ObjectId In PmtSelRes.Value.GetObjectIds
            Dim Ent As Entity = Tro.GetObject(ObjId, OpenMode.ForRead)
            Dim Ver As List(Of Vertex3d) = GenFigures.GetData(Ent)
            If Vertex3dList.HasBulges(Ver) Then
              Vertex3dList.RemoveArcs(Ver, PdrMinOrd.Value)
              GenFigures.SetData(Ent, Ver)
            End If
          Next
          Tro.Commit()
        Finally
          If Tro IsNot Nothing Then Tro.Dispose()
        End Try
      End If
    End If
  End Sub

  ''' <summary>
  ''' For each figure, the threshold is 1.75 times its shortest segment. In long figures, runs of
  ''' segments no longer than that threshold become point index ranges. Each range spanning at least
  ''' SegMin steps is tested against an arc through its first, middle and last points. If every
  ''' point fits, the range collapses to one bulged vertex. Changed figures are recoloured, and arcs
  ''' and figures are counted for the summary and markers.
  ''' </summary>
  Public Sub RestoreArcs()

    '***************************************************************************************************
    'Description: Restores arcs to selected arc figures
    '***************************************************************************************************

    Dim ObjEdt As Editor = SupExtEditor.ActEdt()

    '*** GET OBJECTS ***
    SupExtEditor.SetCommandHelp(ObjEdt, "")

    Dim AplNam As String = "FigResArc" 'Application name, current

    '*** SELECT OBJECTS TO SELECT
    ObjEdt.WriteMessage(ControlChars.Lf + "DS> Select Figures ...")

    Dim entTypes As New List(Of TypedValue)
    entTypes.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim eselfilter As New SelectionFilter(entTypes.ToArray)
    Dim PmtSelRes As PromptSelectionResult = ObjEdt.GetSelection(eselfilter)
    If PmtSelRes.Status = PromptStatus.OK Then

      Dim RpiCou As Integer = 0
      Dim EntCou As Integer = 0
      Dim RpiPer As Integer
      Dim PerPre As Integer
      ' A run must cover at least five point steps to be tried as an arc; the pair (4, 10) spans 6
      ' and qualifies, while (4, 8) spans 4 and stays straight.
      Dim SegMin As Integer = 5
      Dim RepPnts As New List(Of Point3d)
      Dim RepSegs As New List(Of Segment)
      ' Copying the ids into a list gives the total count used for the progress percentage.
      Dim ObjCol As New List(Of ObjectId)(PmtSelRes.Value.GetObjectIds)
      Dim Tro As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

      Try
        '*** LOOP THROUGH ALL KEY-IN FIGURES AND REPLACE STRAIGHT SEGMENTS WITH ARC SEGMENTS
        For Each ObjSel As ObjectId In ObjCol
          Dim EntSel As Entity = Tro.GetObject(ObjSel, OpenMode.ForRead)
          Dim VerArc As List(Of Vertex3d) = GenFigures.GetData(EntSel) 'Existing as segments
          Dim PtsArc As List(Of Point3d) = SupExtEntity.Points(EntSel, 0.0)   'Existing as points
          ' The length is taken before any extra point is appended, so the ratio test below uses
          ' the figure's own length.
          Dim EntLen As Double = SupExtPoint3d.Length(PtsArc, False)
          ' Closed figures get the point at index 1 appended, which also adds one more entry to
          ' the distance list.
          If SupExtEntity.IsClosed(EntSel) Then PtsArc.Add(PtsArc(1))

          Dim Dists As List(Of Double) = SupExtPoint3d.Distances(PtsArc)
          ' With a shortest segment of 2.0 the threshold is 3.5. The same value is the
          ' short-segment cutoff here and the fit tolerance for the arc test.
          Dim ArcLen As Double = GenDouble.Minimum(Dists) * 1.75
          Dim SkpRng As New List(Of GenInteger.IntegerPair)
          ' Only figures longer than ten thresholds are scanned. A length of 30 against 3.5 gives
          ' about 8.6 and is skipped, while 100 gives about 28.6 and is scanned.
          If EntLen / ArcLen > 10 Then
            Dim SkpLst As New List(Of Integer)
            For DstIdx = 0 To Dists.Count - 1
              If Dists.Item(DstIdx) <= ArcLen Then SkpLst.Add(DstIdx)
            Next
            ' Only entries with a dash become ranges; lone indices are dropped. Short segments 4 to
            ' 9 run through the points 4 to 10, so "4-9" gives the pair (4, 10).
            Dim SkpRngStr As String = Points.RangeString(SkpLst)
            Dim SkpSegs As New List(Of String)(SkpRngStr.Split(","c))
            For Each SkpSeg As String In SkpSegs
              If SkpSeg.Contains("-") Then
                Dim SkpPnts As New List(Of String)(SkpSeg.Split("-"c))
                Dim BegPntIdx As Integer = SkpPnts.Item(0) + 0 'Index in points
                Dim EndPntIdx As Integer = SkpPnts.Item(1) + 1 'Index in points
                SkpRng.Add(New GenInteger.IntegerPair(BegPntIdx, EndPntIdx))
              End If
            Next
          End If

          ' Figures with no qualifying range keep their geometry and colour but still count toward
          ' progress.
          If SkpRng.Count > 0 Then

            '*** LOOP THROUGH ALL VERTICES OF FIGURE SEARCHING FOR SEQUENTIAL SEGMENTS FOR ARCS
            Dim DidArc As Boolean = False
            ' SegArc holds the ranges already turned into arcs, so each range can produce at most
            ' one arc.
            Dim SegArc As New List(Of Integer)
            Dim VerSeg As New List(Of Vertex3d)
            Dim VerIdx As Integer = 0
            ' Each pass either emits a plain vertex and advances one point, or emits a bulged
            ' vertex and jumps to the end of its range. A range ends at most at the last short
            ' segment plus one, which is no higher than Count - 1, so a jump cannot overshoot the
            ' stop index.
            While VerIdx <> PtsArc.Count - 1
              Dim DoArc As Boolean = True
              ' A result of -1 means VerIdx lies in no range.
              Dim InxSkp As Integer = GenInteger.RangeOf(SkpRng, VerIdx)
              If InxSkp > -1 AndAlso Not SegArc.Contains(InxSkp) Then
                Dim IntPrs As GenInteger.IntegerPair = SkpRng.Item(InxSkp)
                If GenInteger.Subtract(IntPrs.Item2, IntPrs.Item1) >= SegMin Then
                  Dim IdxPnt1 As Integer = IntPrs.Item1
                  Dim IdxPnt2 As Integer = IntPrs.Item2
                  Dim BegPnt As Point3d = PtsArc.Item(IdxPnt1)
                  Dim EndPnt As Point3d = PtsArc.Item(IdxPnt2)
                  ' The middle point is taken at the integer midpoint index, e.g. (4, 10) uses
                  ' index 4 + 6 \ 2 = 7.
                  Dim MidPnt As Point3d = PtsArc.Item(IdxPnt1 + (IdxPnt2 - IdxPnt1) \ 2)
                  ' The test arc passes through the range's start point, its middle sample and its
                  ' end point.
                  Dim ObjArc As New CircularArc3d(BegPnt, MidPnt, EndPnt)

                  '*** CHECK TO SEE IF REST OF VERTICES FIT THIS ARC CREATED FROM BEGPNT AND ENDPNT
                  Dim DstPnts As New List(Of Boolean)
                  ' Every point in the range, both ends included, must lie within ArcLen of the
                  ' arc. A single outlier rejects the arc, and those points are then emitted as
                  ' straight vertices.
                  For VerIt = IdxPnt1 To IdxPnt2
                    Dim PntOnC3d As PointOnCurve3d = ObjArc.GetClosestPointTo(PtsArc.Item(VerIt))
                    Dim Distanc As Double = SupExtMath.Distance(PntOnC3d.Point, PtsArc.Item(VerIt), False)
                    DstPnts.Add(Distanc <= ArcLen)
                  Next

                  If GenBoolean.AllTrue(DstPnts) Then

                    '*** IT FITS --- ADD AS A BULGE POINT *** GET BULGE
                    Dim ObjBul As Double = ExtCircularArc.BulgeFactor(ObjArc)
                    Dim VerBul As New Vertex3d
                    VerBul.Bulge = ObjBul
                    VerBul.Point = PtsArc.Item(IdxPnt1)
                    VerSeg.Add(VerBul)
                    '*** Add segments so that center of arc can be drawn
                    RepSegs.Add(New Segment(ObjArc.Center, BegPnt, 0.0))
                    RepSegs.Add(New Segment(ObjArc.Center, EndPnt, 0.0))
                    RepPnts.Add(ObjArc.Center)
                    '*** Skip past this vertex for next check on arcs
                    For VerIt = IdxPnt1 To IdxPnt2
                      SupExtPoint3d.CheckAdd(RepPnts, PtsArc.Item(VerIt))
                    Next
                    '*** Increment Count
                    SegArc.Add(InxSkp)
                    ' The end point is not added here. The next pass emits it, either as a plain
                    ' vertex or as the start of another range.
                    VerIdx = IntPrs.Item2
                    DoArc = False
                    DidArc = True
                    RpiCou += 1
                  End If
                End If
              End If
              If DoArc Then
                VerSeg.Add(New Vertex3d(PtsArc.Item(VerIdx)))
                VerIdx += 1
              End If
            End While
            ' The walk stops short of the last point, which an open figure still ends on.
            If Not SupExtEntity.IsClosed(EntSel) Then VerSeg.Add(New Vertex3d(PtsArc.Item(PtsArc.Count - 1)))

            If DidArc Then
              GenFigures.SetData(EntSel, VerSeg)
              ' Colour index 1 marks each figure that received at least one arc.
              EntSel.ColorIndex = 1
            End If
          End If

          '*** REPORT PROGRESS
          EntCou += 1
          ' Three of eight figures gives CInt(37.5), which is 38. The status and DoEvents run only
          ' when the whole percentage changes, which keeps refreshes few on large selections.
          RpiPer = CInt((EntCou / ObjCol.Count) * 100)
          If RpiPer <> PerPre Then
            SupExtEditor.SetStatus(ObjEdt, CStr(RpiPer) + "% Complete")
            PerPre = RpiPer
            GenSystem.DoEvents()
          End If
        Next
        Tro.Commit()
      Finally
        If Tro IsNot Nothing Then Tro.Dispose()
      End Try
      SupExtEditor.SetStatus(ObjEdt, "")
      ' The figure count is the whole selection, including figures left unchanged.
      SupExtEditor.EchoString(ObjEdt, "DS> Restored (" & CStr(RpiCou) & ") Arcs on (" & CStr(ObjCol.Count) & ") Figures.", True)
      '*** INDICATE WHERE POINTS WERE REPLACED---TEMPORARY DRAWINGS
      If RpiCou > 0 AndAlso MapDefault.DisGlyTog Then
        For Each RepSeg As Segment In RepSegs
          SupExtEditor.DrawLine(ObjEdt, RepSeg.BegPnt, RepSeg.EndPnt, 4)
        Next
        For Each RepPnt As Point3d In RepPnts
          SupExtEditor.DrawDot(ObjEdt, RepPnt, 2)
        Next
        SupExtEditor.EchoString(ObjEdt, "DS> Use GMCLEAR to remove temporary markers !!!", True)
      End If
    End If

  End Sub

  ''' <summary>
  ''' The first point is captured before the reversal. For closed figures, FigOrigin then moves the
  ''' start back to that point, so only the direction changes. Open figures are simply reversed, so
  ''' their old end becomes the start.
  ''' </summary>
  Public Sub Reverse()

    '********************************************************************************
    'Reverse figure's vertex order; closed figures keep their origin
    '********************************************************************************

    Dim ObjEdt As Editor = SupExtEditor.ActEdt()

    SupExtEditor.SetCommandHelp(ObjEdt, "")

    '*** SELECT OBJECTS TO REVERSE
    ObjEdt.WriteMessage(ControlChars.Lf + "DS> Select Figures ...")

    Dim entTypes As New List(Of TypedValue)
    entTypes.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim eselfilter As New SelectionFilter(entTypes.ToArray)
    Dim PmtSelRes As PromptSelectionResult = ObjEdt.GetSelection(eselfilter)

    If PmtSelRes.Status = PromptStatus.OK Then

      Dim Tro As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
      Try
        For Each ObjId As ObjectId In PmtSelRes.Value.GetObjectIds()
          ' ObjectId.GetObject opens the entity through the transaction started above, which is
          ' still the top one.
          Dim Ent As Entity = ObjId.GetObject(OpenMode.ForWrite)

          ' The points are read before FigReverse runs, so Pts(0) is the original first vertex.
          Dim Pts As List(Of Point3d) = Vertex3dList.Points(GenFigures.GetData(Ent))
          GenFigures.FigReverse(ObjId)
          If SupExtEntity.IsClosed(Ent) Then
            GenFigures.FigOrigin(ObjId, Pts(0))
          End If
        Next

        Tro.Commit()
      Finally
        If Tro IsNot Nothing Then Tro.Dispose()
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Length mode applies the ratio directly, so 50 to 75 gives a factor of 1.5. Area mode searches
  ''' for the factor instead. It starts at target over current times 1.5, scales a copy and measures
  ''' its area. It then moves the factor by a tenth of the relative error until the area matches
  ''' within FuzzEqual's 0.001 tolerance. Only the factor it finds is applied to the entity.
  ''' </summary>
  Public Sub Scale()

    '********************************************************************************
    'Scales selected figure object to a target Area or Length
    '********************************************************************************

    Dim ObjEdt As Editor = SupExtEditor.ActEdt()

    SupExtEditor.SetCommandHelp(ObjEdt, "")

    '** SELECT OBJECT AND GET BASE POINT
    Dim PeoBasOp As New PromptEntityOptions(ControlChars.Lf + "DS> Select Figure:")
    PeoBasOp.SetRejectMessage(ControlChars.Lf + "DS> Selection Error !")
    PeoBasOp.AddAllowedClass(GetType(Line), True)
    PeoBasOp.AddAllowedClass(GetType(Polyline), True)
    PeoBasOp.AddAllowedClass(GetType(Polyline3d), True)
    Dim PerBasRe As PromptEntityResult = ObjEdt.GetEntity(PeoBasOp)
    If PerBasRe.Status = PromptStatus.OK Then

      '*** GET BASE POINT
      Dim PpoBasOp As New PromptPointOptions(ControlChars.CrLf + "DS> Base Point:")
      Dim PprBasRe As PromptPointResult = ObjEdt.GetPoint(PpoBasOp)

      If PprBasRe.Status = PromptStatus.OK Then

        Using Tro As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

          '** ACTIVATE OBJECT
          Dim Ent As Entity = Tro.GetObject(PerBasRe.ObjectId, OpenMode.ForWrite)
          Dim Ver As List(Of Vertex3d) = GenFigures.GetData(Ent)

          '** ACTIVATE OPTIONS
          Dim PkoMthOp As New PromptKeywordOptions(ControlChars.CrLf + "DS> Method:")
          PkoMthOp.Keywords.Add("Area")
          PkoMthOp.Keywords.Add("Length")
          ' The method default is "Area" when nothing is stored, and the chosen keyword is written
          ' back before any scaling.
          PkoMthOp.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", "FigSclOpt", "PrcMth", "Area"))
          Dim PkrMthRe As PromptResult = ObjEdt.GetKeywords(PkoMthOp)

          ' Both OK and Keyword are accepted as a chosen method.
          If PkrMthRe.Status = PromptStatus.OK Or PkrMthRe.Status = PromptStatus.Keyword Then

            GenRegistry.RegPutValue("MapWorks", "FigSclOpt", "PrcMth", PkrMthRe.StringResult)
            ' The triangle marks the base point and is cleared under the same toggle before the
            ' commit.
            If MapDefault.DisGlyTog Then SupExtEditor.DrawTriangle(ObjEdt, PprBasRe.Value, 10)

            Select Case PkrMthRe.StringResult
              Case "Area"
                Dim CurAre As Double = Vertex3dList.Area(Ver)
                Dim PdoUseOp As New PromptDoubleOptions(ControlChars.CrLf + "DS> Target Area:")
                PdoUseOp.DefaultValue = CurAre
                Dim PdrUseRe As PromptDoubleResult = ObjEdt.GetDouble(PdoUseOp)
                If PdrUseRe.Status = PromptStatus.OK Then

                  Dim UseArea As Double = PdrUseRe.Value
                  ' A target equal to the current area within 1e-8 leaves the entity untouched.
                  If GenDouble.FuzzEqual(UseArea, CurAre, 0.00000001) = False Then

                    Dim RpiCou As Integer = 0
                    Dim RpiPer As Double = 0.0
                    Dim BndDon As Boolean = False
                    ' For area 100 and target 200 the factor starts at 3.0, giving 900. That error
                    ' is 700/900/10, about 0.078, so the factor drops to about 2.922. Steps shrink
                    ' as the area nears 200, and the factor settles near 1.414.
                    Dim UseSca As Double = UseArea / CurAre * 1.5
                    SupExtEditor.EchoString(ObjEdt, "DS> Finding Scale Factor ... ", False)
                    GenSystem.DoEvents()

                    For RpiItr As Integer = 1 To 100000
                      ' Each trial scales a fresh clone, so Ver stays unchanged and every step
                      ' starts from the original vertices.
                      Dim TmpVer As List(Of Vertex3d) = Vertex3dList.Clone(Ver)
                      Vertex3dList.Scale(TmpVer, PprBasRe.Value, UseSca)
                      RpiPer = Vertex3dList.Area(TmpVer)
                      Dim VarDif As Double = RpiPer - UseArea
                      Dim VarInc As Double = VarDif / RpiPer / 10.0
                      If GenDouble.FuzzEqual(RpiPer, UseArea, 0.001) Then
                        BndDon = True
                        Exit For
                      Else
                        If RpiPer < UseArea Then
                          UseSca += Math.Abs(VarInc)
                        ElseIf RpiPer > UseArea Then
                          UseSca -= Math.Abs(VarInc)
                        End If
                      End If
                      RpiCou += 1
                    Next

                    If BndDon Then
                      SupExtEditor.EchoString(ObjEdt, "DS> Final Area " & RpiPer.ToString("0.0000") & " (" & GenDouble.Variance(RpiPer, UseArea).ToString("0.00") & "% Variance) in " & CStr(RpiCou) & " Iterations", True)
                      ' The factor is applied with Matrix3d.Scaling about the picked base point,
                      ' the same centre used in the trials.
                      Ent.TransformBy(Matrix3d.Scaling(UseSca, PprBasRe.Value))
                    Else
                      ' If all 100000 trials miss the tolerance, the entity is not transformed,
                      ' though the transaction still commits.
                      SupExtEditor.EchoString(ObjEdt, "DS> Scale By Area Failed!", True)
                    End If
                  End If
                End If

              Case "Length"
                Dim CurLen As Double = Vertex3dList.Length(Ver)
                Dim PdoUseOp As New PromptDoubleOptions(ControlChars.CrLf + "DS> Target Length:")
                PdoUseOp.DefaultValue = CurLen
                Dim PdrUseRe As PromptDoubleResult = ObjEdt.GetDouble(PdoUseOp)
                If PdrUseRe.Status = PromptStatus.OK Then

                  Dim UseLen As Double = PdrUseRe.Value
                  If GenDouble.FuzzEqual(UseLen, CurLen, 0.00000001) = False Then
                    Dim UseSca As Double = UseLen / CurLen
                    ' Length scales linearly, so no search is needed.
                    Ent.TransformBy(Matrix3d.Scaling(UseSca, PprBasRe.Value))
                  End If
                End If
            End Select
          End If

          If MapDefault.DisGlyTog Then SupExtEditor.DrawClear(ObjEdt)
          ' The commit also runs after a cancelled method or value prompt; in that case the entity
          ' was opened for write but not changed.
          Tro.Commit()
        End Using
      End If
    End If
  End Sub

#End Region

End Module
