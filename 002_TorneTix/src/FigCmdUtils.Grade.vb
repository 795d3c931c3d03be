' Sets new Z values on the vertices of a picked 3D polyline, line, polyline or spline, or reports
' its profile, all from one command. After the figure and a method are chosen, every vertex is
' marked and numbered. Elevations, Grade, Plane and proJect then ask for a start and an end
' vertex, compute elevations only for the vertices between them, and write the whole list back
' through GenFigures.SetElevList inside one transaction. Report instead builds a station and
' elevation table in a grid. The chosen method is saved in the registry as the next default, and
' OSMODE and OSNAPZ are changed during picking and restored afterwards.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports system.IO
Partial Module FigCmdUtils

  <CommandMethod("DS_FIGSRFGRADE", CommandFlags.UsePickSet + CommandFlags.Redraw + CommandFlags.Modal)> _
  Public Sub Grade()

    SetCommandHelp(ActEdt, "")

    '# Prompt user to select 3d figure ...
    Dim opts As New PromptEntityOptions(vbLf & "DS> Select Figure: ")
    ' The reject message is set before the allowed classes are added, as AutoCAD requires. Only
    ' the four types below can be picked, and any other entity shows the message and repeats the
    ' prompt.
    opts.SetRejectMessage(vbLf & "DS> Selection Error !")

    opts.AddAllowedClass(GetType(Polyline3d), True)
    opts.AddAllowedClass(GetType(Line), True)
    opts.AddAllowedClass(GetType(Polyline), True)
    opts.AddAllowedClass(GetType(Spline), True)
    Dim res As PromptEntityResult = ActEdt.GetEntity(opts)
    If res.Status <> PromptStatus.OK Then Return
    Dim idFig As ObjectId = res.ObjectId

    '# Prompt for calculation method....
    Dim keyOpts As New PromptKeywordOptions(vbCrLf & "DS> Method ")
    keyOpts.Keywords.Add("Elevations")
    keyOpts.Keywords.Add("Grade")
    keyOpts.Keywords.Add("Plane")
    keyOpts.Keywords.Add("proJect")
    keyOpts.Keywords.Add("Report")
    Dim defValue As String
    ' The last method used is read from the registry and offered as the Enter default, with
    ' Elevations used when nothing has been stored yet.
    defValue = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", "FigGrdElv", "PrcMth", "Elevations"))
    keyOpts.Keywords.Default = defValue

    '# Prompt ...
    Dim keyRes As PromptResult = ActEdt.GetKeywords(keyOpts)
    ' Enter (None) is accepted as taking the default. Any other non-OK status, such as Escape,
    ' ends the command before anything is drawn or changed.
    If keyRes.Status <> PromptStatus.OK And keyRes.Status <> PromptStatus.None Then Return
    DotNetSupp.GenRegistry.RegPutValue("MapWorks", "FigGrdElv", "PrcMth", keyRes.StringResult)

    Dim Db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using tr As Transaction = Db.TransactionManager.StartTransaction

      ' The figure is opened for write because the elevation methods change it, and the commit at
      ' the end stores those changes.
      Dim objFig As Entity = DirectCast(tr.GetObject(idFig, OpenMode.ForWrite), Entity)

      Dim verts As List(Of Vertex3d) = GenFigures.GetData(objFig)
      Dim iCol As Integer = 0
      Dim sz As Double = ActEdt.TextSize * 0.75

      ' Each vertex gets a cross and its zero-based list index, offset up and right by the label
      ' size, so the user can see which vertices the start and end picks will hit.
      For Each vert As Vertex3d In verts
        DrawPlus(ActEdt, vert.Point, 8)
        DrawText(ActEdt, vert.Point.North(sz).East(sz), iCol.ToString, sz, 0, 4)
        iCol += 1
      Next

      If keyRes.StringResult.ToUpper <> "REPORT" Then
        ' The current snap mode is saved and replaced by Endpoint (1) so the start and end picks
        ' land exactly on vertices. It is restored after whichever method runs.
        Dim idMode As Short = CType(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("OSMODE"), Short)
        EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", 1)

        Dim ptsOpts As New PromptPointOptions(vbCrLf & "DS> Figure Start Point (Enter for Beginning): ")
        ptsOpts.AllowNone = True
        Dim ptStart As Point3d
        Dim ptsRes As PromptPointResult = ActEdt.GetPoint(ptsOpts)
        ' Enter falls back to the first vertex, and the end prompt below falls back to the last,
        ' so pressing Enter twice works on the whole figure.
        If ptsRes.Status = PromptStatus.OK Then
          ptStart = ptsRes.Value
        Else
          ptStart = verts.Item(0).Point
        End If

        If ptStart.IsValid Then
          DrawTriangle(ActEdt, ptStart, 10)
          ptsOpts = New PromptPointOptions(vbCrLf & "DS> Figure Ending Point (Enter for Last): ")
          ptsOpts.AllowNone = True
          Dim ptEnd As Point3d
          ptsRes = ActEdt.GetPoint(ptsOpts)
          If ptsRes.Status = PromptStatus.OK Then
            ptEnd = ptsRes.Value
          Else
            ptEnd = verts(verts.Count - 1).Point
          End If

          If ptEnd.IsValid Then
            DrawTriangle(ActEdt, ptEnd, 10)

            ' IndexOf returns -1 for a point that is not a vertex, which is checked below. The two
            ' indices may come in either order.
            Dim iStart As Integer = Vertex3dList.IndexOf(verts, ptStart)
            Dim iEnd As Integer = Vertex3dList.IndexOf(verts, ptEnd)
            EchoString(ActEdt, String.Format("DS> Begin Index: {0}, Ending Index: {1}", iStart, iEnd), True)

            '# Check for valid indices....
            If iStart > -1 AndAlso iEnd > -1 Then

              Select Case keyRes.StringResult.ToUpper
                Case "ELEVATIONS", "PROJECT"
                  ' Elevations and proJect share these two prompts, each defaulting to the Z of
                  ' the picked point. Escape at either one leaves the figure unchanged.
                  Dim dblOpts As New PromptDoubleOptions(vbCrLf & "DS> Starting Elevation:")
                  dblOpts.AllowNone = True
                  dblOpts.DefaultValue = ptStart.Z
                  Dim dblRes As PromptDoubleResult = ActEdt.GetDouble(dblOpts)
                  If dblRes.Status = PromptStatus.OK Then
                    dblOpts = New PromptDoubleOptions(vbCrLf & "DS> Ending Elevation:")
                    dblOpts.AllowNone = True
                    dblOpts.DefaultValue = ptEnd.Z
                    Dim dblRes2 As PromptDoubleResult = ActEdt.GetDouble(dblOpts)

                    If dblRes2.Status = PromptStatus.OK Then
                      ptStart.SetElevAbsolute(dblRes.Value)
                      ptEnd.SetElevAbsolute(dblRes2.Value)
                      ' Points and indices are swapped together so both calculations can walk
                      ' forward from iStart to iEnd, whichever end was picked first.
                      If iStart > iEnd Then
                        DotNetSupp.GenSystem.SwapWith(ptStart, ptEnd)
                        DotNetSupp.GenSystem.SwapWith(iStart, iEnd)
                      End If

                      '# Calculate elevations ...
                      If keyRes.StringResult.ToUpper = "ELEVATIONS" Then
                        ' Both ends get their entered elevations first. The loop below stops one
                        ' vertex short of iEnd, so this is where the last vertex is set.
                        verts(iStart).Point.SetElevAbsolute(ptStart.Z)
                        verts(iEnd).Point.SetElevAbsolute(ptEnd.Z)
                        Dim lenGnd As Double = ptEnd.Z - ptStart.Z
                        Dim lenFig As Double = 0
                        For i As Integer = iStart To iEnd - 1
                          lenFig += Distance(verts.Item(i).Point, verts.Item(i + 1).Point, verts.Item(i).Bulge)
                        Next
                        Dim lenIdx As Double = 0
                        ' Each vertex is interpolated by its distance along the figure. With a
                        ' start of 100, an end of 104 and vertices at 0, 10, 30 and 40 units, the
                        ' ratios 0, 0.25 and 0.75 give 100, 101 and 103, and the last vertex keeps
                        ' 104.
                        For i As Integer = iStart To iEnd - 1
                          Dim ratIdx As Double = lenIdx / lenFig
                          Dim lenElv As Double = lenGnd * ratIdx
                          Dim elv As Double = ptStart.Z + lenElv

                          verts(i).Point.SetElevAbsolute(elv)
                          lenIdx += Distance(verts(i).Point, verts(i + 1).Point, verts.Item(i).Bulge)
                        Next
                      ElseIf keyRes.StringResult.ToUpper = "PROJECT" Then
                        ' A temporary line between the two graded ends gives a straight 3D grade,
                        ' and each vertex in range takes the Z of the point SnapPoint returns on
                        ' it. The Using block disposes the line because it is never added to the
                        ' drawing.
                        Using lnGrade As New Line(ptStart, ptEnd)
                          For i As Integer = iStart To iEnd
                            Dim ptNew As Point3d = lnGrade.SnapPoint(verts(i).Point)
                            verts.Item(i).Point.SetElevAbsolute(ptNew.Z)
                          Next
                        End Using
                      End If
                      ' The full elevation list is written back, including vertices outside the
                      ' range, which keep their values.
                      GenFigures.SetElevList(objFig, Vertex3dList.Elevations(verts))
                    End If
                  End If

                Case "GRADE"
                  Dim dblOpts As New PromptDoubleOptions(vbCrLf & "DS> Starting Elevation:")
                  dblOpts.AllowNone = True
                  dblOpts.DefaultValue = ptStart.Z
                  Dim dblRes As PromptDoubleResult = ActEdt.GetDouble(dblOpts)
                  If dblRes.Status = PromptStatus.OK Then
                    ' The default slope is the straight rise over run between the two picks,
                    ' ignoring arcs. Picks 50 apart horizontally and 1 unit higher give a default
                    ' of 2.
                    Dim lenX As Double = Distance(ptStart, ptEnd, False)
                    Dim lenZ As Double = ptEnd.Z - ptStart.Z
                    Dim dblOpts2 As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                    dblOpts2.DefaultValue = (lenZ / lenX) * 100
                    Dim dblRes2 As PromptDoubleResult = ActEdt.GetDouble(dblOpts2)
                    If dblRes2.Status = PromptStatus.OK Then
                      Dim slope As Double = dblRes2.Value
                      Dim elevStart As Double = dblRes.Value
                      ' Elevation is carried from the start pick toward the end pick by adding
                      ' segment length times slope/100. For example, a start of 100 at 2% with
                      ' segments of 10 and 15 gives 100, 100.2 and 100.5. A negative slope
                      ' descends.
                      If iStart < iEnd Then
                        For imbr As Integer = iStart To iEnd
                          verts.Item(imbr).Point.SetElevAbsolute(elevStart)
                          If imbr < iEnd Then
                            Dim lenFig As Double = Distance(verts(imbr).Point, _
                                                            verts(imbr + 1).Point, _
                                                            verts(imbr).Bulge)
                            elevStart += lenFig * (slope / 100)
                          End If
                        Next
                      Else
                        ' Walking backward, the segment from imbr-1 to imbr is measured with the
                        ' bulge of vertex imbr-1, because a bulge belongs to the segment that
                        ' starts at its vertex.
                        For imbr As Integer = iStart To iEnd Step -1
                          verts.Item(imbr).Point.SetElevAbsolute(elevStart)
                          If imbr > iEnd Then
                            Dim lenFig As Double = Distance(verts(imbr).Point, _
                                                            verts(imbr - 1).Point, _
                                                            verts(imbr - 1).Bulge)
                            elevStart += lenFig * (slope / 100)
                          End If
                        Next
                      End If
                      GenFigures.SetElevList(objFig, Vertex3dList.Elevations(verts))
                    End If
                  End If

                Case "PLANE"
                  ' With OSNAPZ at 1, snapped points are flattened onto the current elevation. It
                  ' is set to 0 so the plane picks keep their real Z, and the saved value is
                  ' restored at the end of this branch whatever the outcome.
                  Dim tmpOSNAPZ As Short = CType(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("OSNAPZ"), Short)
                  If tmpOSNAPZ = 1 Then
                    EchoString(ActEdt, "DS> OSNAPZ set to 0 (Use Z-value of picked point) ...", True)
                    Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSNAPZ", 0)
                  End If

                  '# Get starting point....
                  ptsOpts = New PromptPointOptions(vbCrLf & "DS> Plane Start: ")
                  ptsRes = ActEdt.GetPoint(ptsOpts)

                  If ptsRes.Status = PromptStatus.OK Then
                    DrawSquare(ActEdt, ptsRes.Value, 10)
                    EchoString(ActEdt, "", True)
                    EchoString(ActEdt, "DS> Plane Start Elevation: " + ptsRes.Value.Z.ToString("0.000"), True)

                    Dim ptStart2, ptEnd2 As Point3d
                    Dim dirOpts As New PromptPointOptions(vbCrLf & "DS> Plane Direction: ")
                    dirOpts.UseBasePoint = True
                    dirOpts.BasePoint = ptsRes.Value
                    Dim dirRes As PromptPointResult = ActEdt.GetPoint(dirOpts)
                    If dirRes.Status = PromptStatus.OK Then
                      DrawSquare(ActEdt, dirRes.Value, 10)
                      ptStart2 = ptsRes.Value
                      ptEnd2 = dirRes.Value
                      Dim lenXw As Double = Distance(ptStart2, ptEnd2, False)
                      Dim lenZw As Double = ptEnd2.Z - ptStart2.Z
                      Dim dblOpts2 As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                      dblOpts2.DefaultValue = (lenZw / lenXw) * 100
                      Dim dblRes2 As PromptDoubleResult = ActEdt.GetDouble(dblOpts2)
                      If dblRes2.Status = PromptStatus.OK Then
                        Dim slope As Double = dblRes2.Value
                        ' The direction point is re-leveled to match the entered slope. With a
                        ' start Z of 100, a run of 50 and 2%, its Z becomes 101.
                        ptEnd2.SetElevAbsolute(ptStart2.Z + lenXw * (slope / 100))

                        ' The plane passes through the start point and through two points half the
                        ' run to either side of the direction point. Those two points lie
                        ' perpendicular to the direction and at its new Z, so the plane tilts only
                        ' along the picked direction and is level across it.
                        Dim azimuth As Double = SupExtMath.Azimuth(ptStart2, ptEnd2)
                        Dim ptsPlane(2) As Point3d
                        ptsPlane(0) = ptStart2
                        ptsPlane(1) = SupExtMath.PntPolar(ptEnd2, azimuth + 270, lenXw * 0.5, ptEnd2.Z)
                        ptsPlane(2) = SupExtMath.PntPolar(ptEnd2, azimuth + 90, lenXw * 0.5, ptEnd2.Z)

                        If iStart > iEnd Then
                          DotNetSupp.GenSystem.SwapWith(ptStart, ptEnd)
                          DotNetSupp.GenSystem.SwapWith(iStart, iEnd)
                        End If
                        ' Each vertex in range keeps its XY and takes the Z where a vertical line
                        ' through it meets the plane. RayPlaneIntersect finds that point from two
                        ' points at the vertex's XY with different Z values and returns it in
                        ' ptRay.
                        For imbr As Integer = iStart To iEnd
                          Dim ptRay As Point3d = verts(imbr).Point
                          Dim ptRay2 As New Point3d(ptRay.X, ptRay.Y, 32000)
                          Dim ptRay1 As New Point3d(ptRay.X, ptRay.Y, 30000)

                          SupExtMath.RayPlaneIntersect(ptRay2, ptRay1, ptsPlane(0), ptsPlane(1), ptsPlane(2), ptRay)
                          verts(imbr).Point.SetElevAbsolute(ptRay.Z)
                        Next
                        GenFigures.SetElevList(objFig, Vertex3dList.Elevations(verts))
                      End If
                    End If
                  End If
                  Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSNAPZ", tmpOSNAPZ)

              End Select
            Else
              ' Nothing is changed when either pick is not a vertex of the figure.
              EchoString(ActEdt, "DS> One or more picked points are not vertices of selected figure !!!", True)
            End If
          End If
        End If

        ' This line is reached on every non-Report path, including cancelled prompts, because no
        ' branch returns early.
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", idMode)

      Else
        EchoString(ActEdt, "DS> Collecting Points ... ", False)
        ' Survey points are gathered once so each vertex can be matched by position and labeled
        ' with its point name and description.
        Dim pnts As List(Of SurveyPoint) = Points.GetAll
        EchoString(ActEdt, "DS> Collecting Points ... Done.", True)

        ' The grid gets one row per vertex plus one interval row between each pair of neighbouring
        ' vertices, so n vertices give 2n-1 rows. The Finally block disposes the grid after
        ' PromptOutput has shown it.
        Dim dg As New DataGridView
        Try
          dg.AllowUserToAddRows = False
          dg.RowHeadersVisible = False

          dg.Columns.Add("COL001", "Station")
          dg.Columns.Add("COL002", "Elevation")
          dg.Columns.Add("COL003", "Grade")
          dg.Columns.Add("COL004", "Slope")
          dg.Columns.Add("COL005", "Ratio")
          dg.Columns.Add("COL006", "H-Dist")
          dg.Columns.Add("COL007", "V-Dist")
          dg.Columns.Add("COL008", "S-Dist")
          dg.Columns.Add("COL009", "Comment")

          Dim iRow As Integer = 0
          ' These hold the previous vertex's station and elevation for the interval row.
          Dim sta0, elv0 As Double
          For imbr As Integer = 0 To verts.Count - 1
            '# Have to check if empty
            Dim descPnt As String = ""
            If pnts.Count > 0 Then
              Dim idxPnt As Integer = PointList.IndexOf(pnts, verts(imbr).Point)
              If idxPnt > -1 Then
                Dim sPnt As SurveyPoint = pnts.Item(idxPnt)
                descPnt = sPnt.Point
                If DotNetSupp.GenStrings.IsValid(sPnt.RawDescription) Then
                  descPnt += " (" + sPnt.RawDescription + ")"
                End If
              End If
            End If

            ' Declared without an initializer inside the loop, sta keeps its value from the
            ' previous pass in VB. It therefore accumulates the station along the figure, starting
            ' at 0 on the first vertex.
            Dim sta As Double
            Dim elv As Double = verts(imbr).Point.Z
            ' iRow always equals imbr, so every vertex except the first is preceded by an interval
            ' row.
            If iRow > 0 Then
              sta += Distance(verts(imbr - 1).Point, verts(imbr).Point, verts(imbr - 1).Bulge)
              Dim lenX As Double = sta - sta0
              Dim lenZ As Double = elv - elv0
              Dim lenS As Double = Math.Sqrt((lenX ^ 2) + (lenZ ^ 2))
              ' IIf evaluates both branches, but Double division by zero gives infinity or NaN
              ' rather than throwing, so the conditions only choose the value. For example, a run
              ' of 20 and a rise of 1 give 5.0%, 2.86°, 20:1 and a slope distance of 20.025.
              Dim gre As Double = CType(IIf(lenX > 0, (lenZ / lenX) * 100, 0), Double)
              Dim slp As Double = CType(IIf(lenX > 0, DotNetSupp.GenConvert.Rad2Deg(Math.Atan((lenZ / lenX))), 0), Double)
              Dim rat As Double = CType(IIf(lenZ <> 0, Math.Abs(lenX) / Math.Abs(lenZ), 0), Double)

              ' The percent value lands in the Grade column and the degree value in the Slope
              ' column, because the Add call below places sSlope third and sGrade fourth.
              Dim sSlope As String = Format(gre, "0.0") + "%"
              Dim sGrade As String = Format(slp, "0.00") + "°"
              ' Ratios of 9999 and above are shown as INF:1.
              Dim sRatio As String = CType(IIf(rat < 9999, Format(rat, "0") + ":1", "INF:1"), String)
              Dim sHDist As String = Format(lenX, "0.00")
              Dim sVDist As String = Format(lenZ, "0.00")
              Dim sSDist As String = Format(lenS, "0.000")

              dg.Rows.Add("", "", sSlope, sGrade, sRatio, sHDist, sVDist, sSDist, "")
              ' Interval rows grey out the station, elevation and comment cells, while vertex rows
              ' grey out columns 2 to 7, so each row type shows only its own cells.
              dg.Item(0, dg.Rows.Count - 1).Style.BackColor = Color.Gainsboro
              dg.Item(1, dg.Rows.Count - 1).Style.BackColor = Color.Gainsboro
              dg.Item(8, dg.Rows.Count - 1).Style.BackColor = Color.Gainsboro
            End If

            Dim sSta As String = Format(sta, "0.00")
            Dim sElv As String = Format(elv, "##,###.000")
            dg.Rows.Add(sSta, sElv, "", "", "", "", "", "", descPnt)
            For c As Integer = 2 To 7
              dg.Item(c, dg.Rows.Count - 1).Style.BackColor = Color.Gainsboro
            Next

            sta0 = sta
            elv0 = elv
            iRow += 1
          Next

          SupExtDataGrid.PromptOutput(dg)
        Finally
          If Not dg Is Nothing Then dg.Dispose()
        End Try

      End If

      ' This runs on every path after all prompts are finished. The commit then stores any
      ' elevations written by SetElevList, and in Report mode the figure is left unchanged.
      DrawClear(ActEdt)
      tr.Commit()
    End Using

  End Sub

End Module
