' Implements three figure commands that share the active editor and database, plus per-command
' registry defaults: Difference measures a primary figure against a second figure or a surface,
' DivideNumber gathers a figure's area and a line's direction, and Elevations rewrites the vertex
' elevations of selected figures. Each command prompts in sequence and stops at the first prompt
' that does not succeed. Keyword and count answers are read from the registry as defaults and
' written back once accepted, so the next run offers the last choice. Figures are changed by
' reading vertices with GenFigures.GetData, editing them in memory and writing them back with
' SetElevList inside one transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms
Imports DotNetSupp

Partial Module FigCmdUtils
#Region "Difference"

  ''' <summary>
  ''' Compares the primary figure with either a secondary figure, reporting deviation, elevation and
  ''' vertical-difference statistics, or with a surface, listing per-vertex elevation differences in
  ''' a table.
  ''' </summary>
  Sub Difference()

    ' Runs before any DrawLine or DrawDot call below, so the markers from this run are drawn
    ' fresh.
    Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
    Call SetCommandHelp(ActEdt, "")

    Const sKey As String = "FigDifCmd"

    Dim opt1 As New PromptEntityOptions(ControlChars.CrLf & "DS> Select Primary Figure:")
    opt1.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
    ' With exactMatch False, any class derived from Curve is accepted, such as lines, arcs,
    ' polylines and splines.
    opt1.AddAllowedClass(GetType(Curve), False)
    Dim fil1 As New List(Of TypedValue)
    fil1.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim res1 As PromptEntityResult = ActEdt.GetEntity(opt1)

    If res1.Status = PromptStatus.OK Then

      Dim opt2 As New PromptKeywordOptions(ControlChars.CrLf & "DS> Compare To:")
      opt2.Keywords.Add("Figure")
      opt2.Keywords.Add("Surface")
      opt2.Keywords.Default =
          GenRegistry.RegGetValue("MapWorks", sKey, "PrcMth", "Figure")
      Dim res2 As PromptResult = ActEdt.GetKeywords(opt2)

      If (res2.Status = PromptStatus.OK) Or (res2.Status = PromptStatus.Keyword) Then

        ' The choice is stored before branching, so it persists even if a later prompt is
        ' cancelled.
        GenRegistry.RegPutValue(
            "MapWorks", sKey, "PrcMth", res2.StringResult)

        Select Case res2.StringResult

          Case "Figure"

            Dim opt3 As New PromptEntityOptions(ControlChars.CrLf & "DS> Select Secondary Figure:")
            opt3.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
            opt3.AddAllowedClass(GetType(Curve), False)
            Dim fil3 As New List(Of TypedValue)
            fil3.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
            Dim res3 As PromptEntityResult = ActEdt.GetEntity(opt3)

            If res3.Status = PromptStatus.OK Then

              ' The two difference lists get one entry per primary vertex, while vctElvAry gets
              ' two, so its statistics cover both figures.
              Dim dblDifAry As New List(Of Double)
              Dim dblDifVph As New List(Of Double)
              Dim vctElvAry As New List(Of Double)

              Using Trans As Transaction =
                  ActDbs.TransactionManager.StartTransaction

                Dim obj2 As Curve = DirectCast(res1.ObjectId.GetObject(OpenMode.ForWrite), Curve)
                Dim obj3 As Curve = DirectCast(res3.ObjectId.GetObject(OpenMode.ForWrite), Curve)

                ' Matching uses ply3, the flattened copy of the secondary figure, so the nearest
                ' point is found in plan view rather than in 3D.
                Dim ply2 As Curve = SupExtCurve.Flattened(obj2)
                Dim ply3 As Curve = SupExtCurve.Flattened(obj3)

                Dim lstPts1 As List(Of Point3d) = SupExtCurve.Points(obj2)

                For Each ptDif As Point3d In lstPts1

                  ' The vertex is dropped to Z 0 to match the flattened curve, and False keeps the
                  ' search on the curve itself without extending it.
                  Dim ptClose As Point3d = ply3.GetClosestPointTo(SupExtPoint3d.Flattened(ptDif, 0.0), False)
                  ' The parameter from the flattened copy is reused on the original 3D curve, so
                  ' ptMatch is the secondary figure's point at the plan-nearest location, carrying
                  ' its real elevation.
                  Dim dblPar2 As Double = ply3.GetParameterAtPoint(ptClose)
                  Dim ptMatch As Point3d = obj3.GetPointAtParameter(dblPar2)

                  Dim dblDist As Double = SupExtMath.Distance(ptDif, ptMatch, False)
                  dblDifAry.Add(dblDist)

                  ' For example, a primary vertex at Z 10.0 matched at Z 9.5 adds 0.5 here, and
                  ' adds both 10.0 and 9.5 to vctElvAry.
                  Dim dblVert As Double = Math.Abs(ptDif.Z - ptMatch.Z)
                  dblDifVph.Add(dblVert)

                  vctElvAry.Add(ptDif.Z)
                  vctElvAry.Add(ptMatch.Z)

                  SupExtEditor.DrawLine(ActEdt, ptDif, ptMatch, 1)
                  SupExtEditor.DrawDot(ActEdt, ptDif, 5)
                  SupExtEditor.DrawDot(ActEdt, ptMatch, 5)

                Next

                ' The flattened copies are not added to the database, so they are disposed here
                ' rather than by the transaction.
                ply2.Dispose()
                ply3.Dispose()

                Trans.Commit()

              End Using

              Call SupExtEditor.EchoString(ActEdt, ControlChars.CrLf & "DS> Difference Results:", True)

              ' Each report is skipped when the primary figure yields no points, because the lists
              ' would then be empty.
              If dblDifAry.Count > 0 Then
                Call SupExtEditor.EchoString(ActEdt,
                     String.Format("DS> Deviation {0} Minimum, {1} Maximum, {2} Average, {3} Median",
                     GenDouble.Minimum(dblDifAry).ToString("0.000"),
                     GenDouble.Maximum(dblDifAry).ToString("0.000"),
                     GenDouble.Average(dblDifAry).ToString("0.000"),
                     GenDouble.Median(dblDifAry).ToString("0.000")), True)
              End If

              If vctElvAry.Count > 0 Then
                Call SupExtEditor.EchoString(ActEdt,
                     String.Format("DS> Elevation {0} Minimum, {1} Maximum, {2} Average, {3} Median",
                     GenDouble.Minimum(vctElvAry).ToString("0.000"),
                     GenDouble.Maximum(vctElvAry).ToString("0.000"),
                     GenDouble.Average(vctElvAry).ToString("0.000"),
                     GenDouble.Median(vctElvAry).ToString("0.000")), True)
              End If

              If dblDifVph.Count > 0 Then
                Call SupExtEditor.EchoString(ActEdt,
                     String.Format("DS> VertDiffs {0} Minimum, {1} Maximum, {2} Average, {3} Median",
                     GenDouble.Minimum(dblDifVph).ToString("0.000"),
                     GenDouble.Maximum(dblDifVph).ToString("0.000"),
                     GenDouble.Average(dblDifVph).ToString("0.000"),
                     GenDouble.Median(dblDifVph).ToString("0.000")), True)
              End If

            End If

          Case "Surface"

            ' If the surface selection fails, the Using block ends without Commit, so the
            ' transaction is abandoned.
            Using Trans As Transaction =
                ActDbs.TransactionManager.StartTransaction

              Dim infSur As Surfaces.SurfaceInfo = Surfaces.EditorSelect
              If infSur.ValRes = True Then

                Dim obj As Curve = DirectCast(res1.ObjectId.GetObject(OpenMode.ForWrite), Curve)
                Dim lstPts As List(Of Point3d) = SupExtCurve.Points(obj)

                ' The grid serves only as a table container handed to PromptOutput, and it is
                ' disposed when the block ends.
                Using datGrd As New DataGridView

                  With datGrd
                    ' Turning off user-added rows removes the blank new-row line, so only data
                    ' rows are output.
                    .AllowUserToAddRows = False
                    .RowHeadersVisible = False
                    .Columns.Add("COL000", "Station")
                    .Columns.Add("COL001", "Northing")
                    .Columns.Add("COL002", "Easting")
                    .Columns.Add("COL003", "Figure")
                    .Columns.Add("COL004", "Surface")
                    .Columns.Add("COL005", "Difference")
                  End With

                  For Each pt As Point3d In lstPts

                    ' Station is the distance along the primary figure to the vertex, and Northing
                    ' and Easting are taken from Y and X.
                    Dim dblSta As Double = obj.GetDistAtPoint(pt)
                    Dim dblElv As Double = Surfaces.ElevAtPoint(pt, infSur.SurNam)

                    ' Station, coordinates and surface elevation are shown to two decimals, while
                    ' figure elevation and difference are shown to three.
                    datGrd.Rows.Add(dblSta.ToString("0.00"), pt.Y.ToString("0.00"), pt.X.ToString("0.00"),
                      pt.Z.ToString("0.000"), dblElv.ToString("0.00"), GenDouble.Subtract(pt.Z, dblElv).ToString("0.000"))

                  Next

                  Call SupExtDataGrid.PromptOutput(datGrd)

                End Using

                Trans.Commit()

              End If
            End Using

        End Select
      End If
    End If
  End Sub
#End Region

#Region "DivideNumber"

  ''' <summary>
  ''' Prompts for a figure, a line and a subdivision count, then computes the figure's plan area per
  ''' part and the two azimuths perpendicular to the line.
  ''' </summary>
  Sub DivideNumber()

    Call SetCommandHelp(ActEdt, "")

    Const sKey As String = "FigDivAre"

    Dim opt1 As New PromptEntityOptions(ControlChars.CrLf & "DS> Select Figure: ")
    Dim fil1 As New List(Of TypedValue)
    fil1.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim res1 As PromptEntityResult = ActEdt.GetEntity(opt1)

    If res1.Status = PromptStatus.OK Then

      Dim opt2 As New PromptEntityOptions(ControlChars.Lf & "DS> Select Line: ")
      opt2.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
      ' With exactMatch True, only Line entities are accepted here.
      opt2.AddAllowedClass(GetType(Line), True)
      Dim res2 As PromptEntityResult = ActEdt.GetEntity(opt2)

      If res2.Status = PromptStatus.OK Then

        Dim opt3 As New PromptIntegerOptions(ControlChars.CrLf & "DS> Subdivide Count:")
        ' Falls back to 5 parts when no count has been stored under this key.
        opt3.DefaultValue =
            GenRegistry.RegGetValue("MapWorks", sKey, "DivCnt", 5)
        Dim res3 As PromptIntegerResult = ActEdt.GetInteger(opt3)

        If res3.Status = PromptStatus.OK Then

          GenRegistry.RegPutValue(
              "MapWorks", sKey, "DivCnt", res3.Value)

          Dim oid1 As ObjectId = res1.ObjectId
          Dim oid2 As ObjectId = res2.ObjectId

          Using Trans As Transaction =
              ActDbs.TransactionManager.StartTransaction

            Dim ent1 As Entity =
                DirectCast(oid1.GetObject(OpenMode.ForRead), Entity)
            Dim lstPts As List(Of Point3d) =
                SupExtEntity.Points(ent1, 0)

            Dim pt2 As Point3d
            Dim dblAre1 As Double = SupExtEntity.Area2D(ent1)

            ' For example, an area of 1000 with a count of 5 gives 200 per part.
            Dim dblDiv2 As Double = GenDouble.DivideBy(dblAre1, GenInteger.ToDouble(res3.Value))

            Dim lin1 As Line = DirectCast(oid2.GetObject(OpenMode.ForWrite), Line)
            Dim dblAze1 As Double = SupExtMath.Azimuth(lin1.StartPoint, lin1.EndPoint)

            ' Adding 270 and 90 gives the two directions square to the line: a line at azimuth 30
            ' yields 300 for the upper side and 120 for the lower side.
            Dim dblAzeUpr As Double = dblAze1 + 270
            dblAzeUpr = GenMath.AzimuthNormal(dblAzeUpr)

            Dim dblAzeLwr As Double = dblAze1 + 90
            dblAzeLwr = GenMath.AzimuthNormal(dblAzeLwr)

            If SupExtPoint3d.WhichSide(pt2, lin1.StartPoint, lin1.EndPoint) = -1 Then
            End If

            Trans.Commit()

          End Using
        End If
      End If
    End If
  End Sub
#End Region

#Region "Elevations"

  ''' <summary>
  ''' Sets the elevations of the selected figures from survey points, a surface, or a typed value
  ''' that flattens, lowers or raises them.
  ''' </summary>
  Sub Elevations()

    Call SetCommandHelp(ActEdt, "")

    ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

    Dim filSel1 As New List(Of TypedValue)
    filSel1.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    ' The DXF type filter limits the selection to curve-like entities before any method is chosen.
    Dim fil1 As New SelectionFilter(filSel1.ToArray)
    Dim psr As PromptSelectionResult = ActEdt.GetSelection(fil1)

    If psr.Status = PromptStatus.OK Then

      Dim opt1 As New PromptKeywordOptions(ControlChars.CrLf & "DS> Method:")
      opt1.Keywords.Add("Flatten")
      opt1.Keywords.Add("Lower")
      opt1.Keywords.Add("Points")
      opt1.Keywords.Add("Raise")
      opt1.Keywords.Add("Surface")
      ' The method choice is stored under FigElvOpt, separately from the Difference command's key.
      opt1.Keywords.Default =
          GenRegistry.RegGetValue("MapWorks", "FigElvOpt", "PrcMth", "Flatten")
      Dim res1 As PromptResult = ActEdt.GetKeywords(opt1)

      If (res1.Status = PromptStatus.OK) Or (res1.Status = PromptStatus.Keyword) Then

        GenRegistry.RegPutValue("MapWorks", "FigElvOpt", "PrcMth", res1.StringResult)

        Select Case res1.StringResult

          Case "Points"

            Using Trans As Transaction =
                ActDbs.TransactionManager.StartTransaction

              SupExtEditor.EchoString(ActEdt, "DS> Collecting Points ... ", False)
              ' All survey points are loaded once and then scanned for every vertex of every
              ' figure, so the cost grows with vertices times points.
              Dim lstRefPts As List(Of SurveyPoint) = Points.GetAll
              SupExtEditor.EchoString(ActEdt, "DS> Collecting Points ... Done.", True)

              For Each oid As ObjectId In psr.Value.GetObjectIds

                ' Tracks whether any vertex matched, so figures with no matching point are not
                ' rewritten.
                Dim chkChg As Boolean = False
                Dim ent As Entity = DirectCast(Trans.GetObject(oid, OpenMode.ForWrite), Entity)
                Dim lstVtxs As List(Of Vertex3d) =
                    GenFigures.GetData(ent)

                For Each vtx As Vertex3d In lstVtxs

                  For Each rpt As SurveyPoint In lstRefPts

                    ' Both coordinates must agree to the point decimal tolerance (AppPntDec
                    ' places), so the end vertices, which GetData reads a hair inside the figure,
                    ' match their points too. If several points share the location, the last
                    ' one in the list decides the elevation. Vertices with no matching point keep
                    ' their Z.
                    If GenDouble.FuzzEqual(rpt.Easting, vtx.Point.X, 10 ^ -AppPntDec) Then
                      If GenDouble.FuzzEqual(rpt.Northing, vtx.Point.Y, 10 ^ -AppPntDec) Then
                        vtx.Point = New Point3d(vtx.Point.X, vtx.Point.Y, rpt.Elevation)
                        chkChg = True
                      End If
                    End If

                  Next

                Next

                ' Elevations collects the updated Z values in vertex order for SetElevList to
                ' apply to the entity.
                If chkChg = True Then GenFigures.SetElevList(ent, Vertex3dList.Elevations(lstVtxs))

              Next

              Trans.Commit()

            End Using

          Case "Surface"

            Using Trans As Transaction =
                ActDbs.TransactionManager.StartTransaction

              ' Surface selection happens inside the transaction, and if it fails nothing is
              ' committed.
              Dim infSur As Surfaces.SurfaceInfo = Surfaces.EditorSelect
              If infSur.ValRes = True Then

                Dim opt2 As New PromptKeywordOptions(ControlChars.CrLf & "DS> Elevation From:")
                opt2.Keywords.Add("Average")
                opt2.Keywords.Add("Centroid")
                opt2.Keywords.Add("Vertices")
                ' Centroid is offered as the default when no earlier choice has been stored.
                opt2.Keywords.Default =
                    GenRegistry.RegGetValue("MapWorks", "FigElvOpt", "SurOpt", "Centroid")
                Dim res2 As PromptResult = ActEdt.GetKeywords(opt2)

                If (res2.Status = PromptStatus.OK) Or (res2.Status = PromptStatus.Keyword) Then

                  GenRegistry.RegPutValue("MapWorks", "FigElvOpt", "SurOpt", res2.StringResult)

                  For Each oid As ObjectId In psr.Value.GetObjectIds

                    Dim ent As Entity =
                        DirectCast(Trans.GetObject(oid, OpenMode.ForWrite), Entity)
                    Dim lstVtxs As List(Of Vertex3d) =
                        GenFigures.GetData(ent)
                    ' Every choice below reduces the figure to one elevation, which is then
                    ' applied to all its vertices.
                    Dim dblElv As Double = 0.0

                    Select Case res2.StringResult
                      Case Is = "Average"

                        Dim lstElsPts As New List(Of Double)
                        Dim lstFigPts As New List(Of Point3d)(Vertex3dList.Points(lstVtxs))

                        ' The surface points are first limited to the figure's bounding box, then
                        ' kept only if they fall inside the figure's vertex polygon.
                        For Each ptMtx As Point3d In Surfaces.GetPoints(infSur.SurNam, ent.GeometricExtents)
                          If SupExtPoint3d.Encloses(lstFigPts, ptMtx) Then
                            lstElsPts.Add(ptMtx.Z)
                          End If
                        Next

                        ' Continue For advances the outer loop over figures, so a figure that
                        ' encloses no surface point keeps its existing elevations.
                        If lstElsPts.Count = 0 Then Continue For
                        dblElv = GenDouble.Average(lstElsPts)

                      Case Is = "Centroid"

                        ' The AlwaysInside method requests a centroid within the figure, so the
                        ' surface is sampled under the figure itself.
                        Dim ptCnt As Point3d =
                            SupExtPoint3d.Centroid(Vertex3dList.Points(lstVtxs), SupExtPoint3d.CentroidMethod.AlwaysInside)
                        dblElv = Surfaces.ElevAtPoint(ptCnt, infSur.SurNam)

                      Case Is = "Vertices"

                        Dim lstElvAry As New List(Of Double)
                        For Each vtx As Vertex3d In lstVtxs
                          Dim dblElvAdd As Double =
                              Surfaces.ElevAtPoint(vtx.Point, infSur.SurNam)
                          lstElvAry.Add(dblElvAdd)
                        Next

                        ' For example, surface elevations of 100, 102 and 104 at three vertices
                        ' give 102 for the whole figure.
                        dblElv = GenDouble.Average(lstElvAry)

                    End Select

                    ' All vertices get the same Z, so the figure ends up flat at the chosen
                    ' elevation.
                    For Each vtx As Vertex3d In lstVtxs
                      vtx.Point = New Point3d(vtx.Point.X, vtx.Point.Y, dblElv)
                    Next

                    GenFigures.SetElevList(ent, Vertex3dList.Elevations(lstVtxs))

                  Next
                End If
              End If

              Trans.Commit()

            End Using

          Case Else

            ' Zero and negative values are allowed, so Lower and Raise can take any signed amount
            ' and Flatten can set any level.
            Dim opt2 As New PromptDoubleOptions(ControlChars.CrLf & "DS> Value:")
            opt2.AllowZero = True
            opt2.AllowNegative = True
            opt2.AllowNone = True
            opt2.DefaultValue = 0.0
            Dim res2 As PromptDoubleResult = ActEdt.GetDouble(opt2)

            If res2.Status = PromptStatus.OK Then

              Using Trans As Transaction =
                  ActDbs.TransactionManager.StartTransaction

                For Each oid As ObjectId In psr.Value.GetObjectIds

                  Dim ent As Entity =
                      CType(Trans.GetObject(oid, OpenMode.ForWrite), Entity)
                  Dim lstVtxs As List(Of Vertex3d) =
                      GenFigures.GetData(ent)

                  For Each vtx As Vertex3d In lstVtxs

                    Dim dblElv As Double = vtx.Point.Z

                    ' res1 still holds the method, since Points and Surface were handled above.
                    ' For a vertex at Z 50 and a value of 2, Flatten gives 2, Lower gives 48 and
                    ' Raise gives 52.
                    Select Case res1.StringResult
                      Case Is = "Flatten" : dblElv = res2.Value
                      Case Is = "Lower" : dblElv -= res2.Value
                      Case Is = "Raise" : dblElv += res2.Value
                      Case Else : ' Never happens
                    End Select

                    vtx.Point = New Point3d(vtx.Point.X, vtx.Point.Y, dblElv)

                  Next

                  ' The changed elevations are written back for every selected figure, even when
                  ' the value is zero.
                  GenFigures.SetElevList(ent, Vertex3dList.Elevations(lstVtxs))

                Next

                Trans.Commit()

              End Using
            End If
        End Select
      End If
    End If
  End Sub
#End Region

End Module
