' Interactive AutoCAD commands that edit the vertices of polyline figures. Most commands follow
' one pattern inside a transaction. They read the figure as a list of Vertex3d through
' GenFigures.GetData, change that list, and write it back with GenFigures.SetData. Where new
' vertices must fall in curve order, the list is rebuilt from a SortedDictionary keyed by distance
' along a plan-flattened copy of the curve. Temporary markers show the vertices and the picks and
' are cleared when the command ends. Commands that force endpoint snapping save OSMODE first and
' restore it afterwards, and the registry remembers the last option and distance values between
' runs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module FigCmdUtils

  ''' <summary>
  ''' Replaces each selected curve-fit or spline-fit heavy polyline with a plain polyline through
  ''' its fitted vertices, so the smoothed shape becomes real vertices. A Polyline2d becomes a
  ''' lightweight Polyline and a Polyline3d becomes a new Polyline3d. All changes are committed in
  ''' one transaction.
  ''' </summary>
  Public Sub VertexCommit()

    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

    Call SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

    Dim tvs As New List(Of TypedValue)
    ' The DXF name POLYLINE matches both heavy 2D and 3D polylines; lightweight polylines are
    ' LWPOLYLINE and are not picked by this filter.
    tvs.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE,POLYLINE"))
    Dim flt As New SelectionFilter(tvs.ToArray())
    Dim selRes As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(flt)

    If selRes.Status = PromptStatus.OK Then

      Dim commitIds As New List(Of ObjectId)

      Using oTrx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

        Dim oBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), openMode.ForWrite)

        For Each e As ObjectId In selRes.Value.GetObjectIds

          Dim eEnt As Entity = e.GetObject(openMode.ForWrite)

          ' Objects that are neither Polyline2d nor Polyline3d, such as feature lines, pass
          ' through unchanged.
          If TypeOf eEnt Is Polyline2d Then

            Dim eP2d As Polyline2d = eEnt

            ' Simple polylines already have only real vertices and are left as they are.
            If Not eP2d.PolyType = Poly2dType.SimplePoly Then

              Dim pts As New List(Of Point3d)
              For Each v As ObjectId In eP2d
                If Not v.IsErased Then
                  Dim vtx2d As Vertex2d = v.GetObject(openMode.ForRead)
                  ' Skipping the spline control vertices keeps the generated fit vertices, so the
                  ' new polyline follows the smoothed curve rather than the control frame.
                  If vtx2d.VertexType <> Vertex2dType.SplineControlVertex Then
                    pts.Add(vtx2d.Position)
                  End If
                End If
              Next

              Dim eP As Polyline = SupExtBlockRec.AddLwPolyline(SupExtEditor.ActSpc(), pts, Nothing)

              ' Swapping ids gives the new polyline the original's ObjectId, so anything referring
              ' to the figure now refers to the replacement. The erase below then removes the old
              ' geometry, which now holds the new object's id.
              eP.SwapIdWith(eP2d.ObjectId, True, True)
              eP.SetPropertiesFrom(eP2d)
              ' Only the points are passed to the constructor helper, so the closed state has to
              ' be copied explicitly.
              eP.Closed = eP2d.Closed

              eP.XData = eEnt.XData

              eP2d.Erase()

            End If

          ElseIf TypeOf eEnt Is Polyline3d Then

            Dim eP3d As Polyline3d = eEnt

            If Not eP3d.PolyType = Poly3dType.SimplePoly Then

              Dim vtxids As New List(Of Point3d)
              For Each v As ObjectId In eP3d
                If Not v.IsErased Then
                  Dim vtx3d As PolylineVertex3d = v.GetObject(openMode.ForRead)
                  ' As in the 2D case, control vertices are dropped so that only the fitted
                  ' vertices remain.
                  If vtx3d.VertexType <> Vertex3dType.ControlVertex Then
                    vtxids.Add(vtx3d.Position)
                  End If
                End If
              Next

              Dim PL3 As Polyline3d = SupExtBlockRec.Add3dPolyline(SupExtEditor.ActSpc(), vtxids)

              PL3.SwapIdWith(eP3d.ObjectId, True, True)
              PL3.SetPropertiesFrom(eP3d)
              PL3.Closed = eP3d.Closed

              PL3.XData = eEnt.XData

              eP3d.Erase()

            End If

          End If
        Next 'e

        oTrx.Commit()

      End Using 'oTrx

    End If 'selRes

  End Sub

  ''' <summary>
  ''' Only clears the command help; it prompts for nothing and changes nothing.
  ''' </summary>
  Public Sub VertexCopy()

    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

  End Sub

  ''' <summary>
  ''' Shows the vertices of one picked polyline, then removes the vertex nearest each further pick
  ''' until the user presses Enter or cancels. Each removal is committed in its own transaction, so
  ''' every pick persists even if a later one is cancelled.
  ''' </summary>
  Public Sub VertexDelete()

    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

    Dim peo As New PromptEntityOptions(vbLf & "DS> Select Figure:")
    Call peo.SetRejectMessage(vbLf & "DS> Selection Error !")
    Call peo.AddAllowedClass(GetType(Polyline), True)
    Call peo.AddAllowedClass(GetType(Polyline2d), True)
    Call peo.AddAllowedClass(GetType(Polyline3d), True)
    Dim per As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(peo)

    If per.Status = PromptStatus.OK Then

      ' mark the vertices, a pointer at the first one shows the direction of the figure
      Using oTrx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

        ' The pointer is aimed from the first vertex toward the second, which shows the figure's
        ' direction, so at least two vertices are needed here.
        Dim pts As List(Of Point3d) = Vertex3dList.Points(GenFigures.GetData(per.ObjectId.GetObject(OpenMode.ForRead)))

        Call SupExtEditor.DrawPointer(SupExtEditor.ActEdt(), pts(0), SupExtMath.Azimuth(pts(0), pts(1)), 8)

        For i As Integer = 1 To pts.Count - 1
          Call SupExtEditor.DrawDot(SupExtEditor.ActEdt(), pts(i), 8)
        Next

        Call oTrx.Commit()

      End Using 'oTrx

      ' each pick removes the vertex nearest it, until Enter or cancel
      Do

        Dim ppo As New PromptPointOptions(vbCrLf & "DS> Vertex to Delete: ")
        ' With AllowNone set, pressing Enter returns a non-OK status and ends the loop below.
        ppo.AllowNone = True
        Dim ppr As PromptPointResult = SupExtEditor.ActEdt().GetPoint(ppo)

        If ppr.Status <> PromptStatus.OK Then Exit Do

        Using oTrx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

          ' The entity is reopened on each pass because the previous pass's transaction has
          ' already been committed and closed.
          Dim eEnt As Entity = per.ObjectId.GetObject(OpenMode.ForWrite)
          Dim vrts As List(Of Vertex3d) = GenFigures.GetData(eEnt)

          ' a figure keeps at least two vertices
          If vrts.Count > 2 Then

            Dim iIdx As Integer = 0
            ' Distances are compared in plan with every Z set to 0, so the vertex elevations do
            ' not affect which vertex counts as nearest.
            Dim pPik As Point3d = SupExtPoint3d.Flattened(ppr.Value, 0.0)

            For i As Integer = 1 To vrts.Count - 1
              ' The strict less-than keeps the earlier index on a tie. For example, with vertices
              ' at (0,0), (10,0) and (20,0) and a pick at (9,1), the distances are about 9.06,
              ' 1.41 and 11.05, so index 1 is removed.
              If SupExtPoint3d.Flattened(vrts(i).Point, 0.0).DistanceTo(pPik) < SupExtPoint3d.Flattened(vrts(iIdx).Point, 0.0).DistanceTo(pPik) Then iIdx = i
            Next

            Call vrts.RemoveAt(iIdx)

            Call GenFigures.SetData(eEnt, vrts)

          End If

          Call oTrx.Commit()

        End Using 'oTrx

      Loop

      ' Removes the pointer and dots drawn when the figure was selected.
      Call SupExtEditor.DrawClear(SupExtEditor.ActEdt())

    End If 'per

  End Sub

  ''' <summary>
  ''' Adds vertices along each selected curve at roughly the target spacing while keeping the
  ''' existing vertices. Each figure is rebuilt from positions only, which is why arc segments are
  ''' lost.
  ''' </summary>
  Public Sub VertexDensify()

    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

    Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Warning: Removes arc segments in selected figures !!!", True)

    Call SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

    Dim tvs As New List(Of TypedValue)
    tvs.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim flt As New SelectionFilter(tvs.ToArray())
    Dim selRes As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(flt)

    If selRes.Status = PromptStatus.OK Then

      Dim pdo As New PromptDistanceOptions(vbCrLf & "DS> Target Distance:")
      ' The last distance used is stored in the registry and offered as the default next time,
      ' with 10.0 on first use.
      pdo.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "FigVtxDen", "MeaDis", 10.0R)

      Dim pdr As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(pdo)

      If pdr.Status = PromptStatus.OK Then

        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", "FigVtxDen", "MeaDis", pdr.Value)

        ' begin transaction
        Using oTrx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

          Dim oBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), openMode.ForWrite)

          For Each tmp As ObjectId In selRes.Value.GetObjectIds()

            Dim eC As Curve = TryCast(tmp.GetObject(openMode.ForRead), Curve)
            ' The selection filter can return objects that are not curves; those objects are
            ' skipped.
            If eC Is Nothing Then Continue For
            Dim eE As Entity = tmp.GetObject(openMode.ForWrite)

            ' Keying by distance along the curve keeps the merged vertices in curve order. Because
            ' keys are exact doubles, a second point only collides with an earlier one when their
            ' distances are exactly equal.
            Dim vrts As New SortedDictionary(Of Double, Vertex3d)()

            For Each v As Vertex3d In GenFigures.GetData(eE)

              Dim aPrm As Double = eC.GetParameterAtPoint(v.Point)

              ' Only vertices with a non-negative parameter on the curve are kept.
              If aPrm >= 0.0 Then

                Dim aDis As Double = eC.GetDistAtPoint(v.Point)

                If Not vrts.ContainsKey(aDis) Then
                  ' Only the position is copied into the new Vertex3d, so any other data the old
                  ' vertex held is not carried over.
                  vrts.Add(aDis, New Vertex3d(v.Point))
                End If

              End If

            Next 'v

            ' The existing vertices were added first, so a generated point at exactly the same
            ' distance as an existing vertex is ignored and the vertex is kept.
            Dim pts As List(Of Point3d) = SupExtEntity.Points(eE, pdr.Value)

            For Each p As Point3d In pts

              Dim aDis As Double = eC.GetDistAtPoint(p)

              If Not vrts.ContainsKey(aDis) Then
                vrts.Add(aDis, New Vertex3d(p))
              End If

            Next 'p

            Dim nVs As New List(Of Vertex3d)(vrts.Count)

            For Each kvp As KeyValuePair(Of Double, Vertex3d) In vrts
              Call nVs.Add(kvp.Value)
            Next

            Call GenFigures.SetData(eE, nVs)

          Next 'tmp

          oTrx.Commit()

        End Using

      End If 'pdr

    End If 'selRes

  End Sub

  ''' <summary>
  ''' Raises the vertices lying between two picked points on a figure by a vertical distance. The
  ''' points are picked with endpoint snapping on. The option keyword and the distance are
  ''' remembered in the registry.
  ''' </summary>
  Public Sub VertexEdit()

    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

    Dim peo As New PromptEntityOptions(vbCrLf & "DS> Select Figure:")

    Dim per As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(peo)

    If per.Status = PromptStatus.OK Then

      ' The user's snap setting is restored once the prompts end, whichever way they end.
      Dim osmode As Short = Application.GetSystemVariable("OSMODE")

      Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Osnap set to EndPoint ...", True)

      Call Application.SetSystemVariable("OSMODE", 1)

      Dim ppo1 As New PromptPointOptions(vbCrLf & "DS> Edit Start Point:")
      Dim ppr1 As PromptPointResult = SupExtEditor.ActEdt().GetPoint(ppo1)

      If ppr1.Status = PromptStatus.OK Then

        Call SupExtEditor.DrawTriangle(SupExtEditor.ActEdt(), ppr1.Value, 10)

        Dim ppo2 As New PromptPointOptions(vbCrLf & "DS> Edit End Point:")
        Dim ppr2 As PromptPointResult = SupExtEditor.ActEdt().GetPoint(ppo2)

        If ppr2.Status = PromptStatus.OK Then

          Call SupExtEditor.DrawTriangle(SupExtEditor.ActEdt(), ppr2.Value, 10)

          Dim pko As New PromptKeywordOptions(vbCrLf & "DS> Option:")
          pko.Keywords.Add("Vertical")
          ' Vertical is the only option offered; the default is the last option stored in the
          ' registry.
          pko.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "FigVtxEdt", "PriOpt", "Vertical")

          Dim pkr As PromptResult = SupExtEditor.ActEdt().GetKeywords(pko)

          If pkr.Status = PromptStatus.OK Or pkr.Status = PromptStatus.Keyword Then

            Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", "FigVtxEdt", "PriOpt", pkr.StringResult)

            Select Case pkr.StringResult
              Case "Vertical"

                Dim pdo As New PromptDoubleOptions(vbCrLf & "DS> Vertical Distance:")
                pdo.AllowNone = True
                pdo.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "FigVtxEdt", "VerDis", 0.0R)

                Dim pdr As PromptDoubleResult = SupExtEditor.ActEdt().GetDouble(pdo)

                If pdr.Status = PromptStatus.OK Then

                  Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", "FigVtxEdt", "VerDis", pdr.Value)

                  ' Only positive values change the figure; zero or a negative value just prints
                  ' the message below.
                  If pdr.Value > 0.0 Then

                    ' The vertices from the start pick to the end pick, by their horizontal
                    ' distance along the figure, are raised by the value.
                    Using oTrx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                      Dim eEnt As Entity = per.ObjectId.GetObject(OpenMode.ForWrite)
                      Dim vrts As List(Of Vertex3d) = GenFigures.GetData(eEnt)
                      ' Distances are measured along a plan-flattened copy, so the range is chosen
                      ' in plan regardless of the vertex elevations.
                      Dim eCur As Curve = SupExtCurve.Flattened(eEnt)
                      ' Each pick is projected onto the flattened curve first, so a pick slightly
                      ' off the figure still gives a distance.
                      Dim dis1 As Double = eCur.GetDistAtPoint(eCur.GetClosestPointTo(SupExtPoint3d.Flattened(ppr1.Value, 0.0), False))
                      Dim dis2 As Double = eCur.GetDistAtPoint(eCur.GetClosestPointTo(SupExtPoint3d.Flattened(ppr2.Value, 0.0), False))
                      For Each v As Vertex3d In vrts
                        Dim dis As Double = eCur.GetDistAtPoint(SupExtPoint3d.Flattened(v.Point, 0.0))
                        ' Min and Max make the pick order irrelevant, and the 0.001 tolerance
                        ' catches vertices that lie exactly on a pick. For example, with dis1 = 40
                        ' and dis2 = 15, a vertex at 30 is raised and one at 41 is not.
                        If dis >= Math.Min(dis1, dis2) - 0.001 And dis <= Math.Max(dis1, dis2) + 0.001 Then
                          v.Point = New Point3d(v.Point.X, v.Point.Y, v.Point.Z + pdr.Value)
                        End If
                      Next 'v
                      GenFigures.SetData(eEnt, vrts)
                      ' The flattened copy is only a measuring aid and is disposed rather than
                      ' added to the drawing.
                      eCur.Dispose()
                      Call oTrx.Commit()
                    End Using 'oTrx

                  Else
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Value Zero, Nothing to Do !!!", True)

                  End If
                End If
            End Select
          End If
        End If
        Call SupExtEditor.DrawClear(SupExtEditor.ActEdt())
      End If
      Call Application.SetSystemVariable("OSMODE", osmode)
    End If
  End Sub

  ''' <summary>
  ''' Inserts vertices into one picked polyline in one of three ways. Distance places each vertex at
  ''' an entered plan distance from the start. Picked inserts each picked point after a chosen
  ''' vertex. Relative places vertices at entered distances from one chosen vertex. Every insertion
  ''' is committed on its own, and the markers are cleared at the end.
  ''' </summary>
  Public Sub VertexInsert()

    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

    Dim peo As New PromptEntityOptions(vbLf & "DS> Select Figure:")
    Call peo.SetRejectMessage(vbLf & "DS> Selection Error !")
    Call peo.AddAllowedClass(GetType(Polyline), True)
    Call peo.AddAllowedClass(GetType(Polyline2d), True)
    Call peo.AddAllowedClass(GetType(Polyline3d), True)
    Dim per As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(peo)

    If per.Status = PromptStatus.OK Then

      Dim sCls As String = ""

      Using oTrx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

        Dim eEnt As Entity = per.ObjectId.GetObject(OpenMode.ForRead)

        Dim vtxs As List(Of Vertex3d) = GenFigures.GetData(eEnt)

        Dim pts As List(Of Point3d) = Vertex3dList.Points(vtxs)

        ' As in VertexDelete, the direction pointer needs at least two vertices.
        Call SupExtEditor.DrawPointer(SupExtEditor.ActEdt(), pts(0), SupExtMath.Azimuth(pts(0), pts(1)), 8)

        For i As Integer = 1 To pts.Count - 1
          Call SupExtEditor.DrawDot(SupExtEditor.ActEdt(), pts(i), 8)
        Next

        sCls = DotNetSupp.GenStrings.SplitLast(eEnt.GetType.ToString, "")

        Call oTrx.Commit()

      End Using 'oTrx

      ' choose insert option
      Dim pko As New PromptKeywordOptions(vbCrLf & "DS> Option:")
      Call pko.Keywords.Add("Distance")
      Call pko.Keywords.Add("Picked")
      Call pko.Keywords.Add("Relative")
      Dim pkr As PromptResult = SupExtEditor.ActEdt().GetKeywords(pko)

      If pkr.Status = PromptStatus.OK Or pkr.Status = PromptStatus.Keyword Then

        Select Case pkr.StringResult

          Case "Distance"

            Dim bDne As Boolean = False

            Do Until bDne

              Using oTrx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

                Dim eCur As Curve
                Dim eEnt As Entity
                Dim eCrv As Curve

                Dim vrts As List(Of Vertex3d)
                Dim vrts2d As SortedDictionary(Of Double, Vertex3d)

                ' adis ends as the largest plan distance of any vertex and is reported as the
                ' upper limit for input.
                Dim adis As Double = Double.MinValue

                eEnt = per.ObjectId.GetObject(OpenMode.ForWrite)

                vrts = GenFigures.GetData(eEnt)

                eCrv = eEnt

                eCur = SupExtCurve.Flattened(eCrv)

                Dim dis As Double

                vrts2d = New SortedDictionary(Of Double, Vertex3d)

                For Each v As Vertex3d In vrts

                  dis = eCur.GetDistAtPoint(SupExtPoint3d.Flattened(v.Point, 0.0))

                  ' Each vertex is keyed by its plan distance from the start, so vertices added
                  ' later sort into curve order.
                  vrts2d.Add(dis, v)

                  adis = Math.Max(adis, dis)

                Next 'v

                Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Acceptable Values 0.0 to " & adis.ToString("F2") & " ...", True)

                Dim pdo As New PromptDistanceOptions(vbCrLf & "DS> Vertex Distance:")
                pdo.AllowNone = True

                Dim pdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(pdo)

                If pdr.Status = PromptStatus.OK Then

                  Dim aPrm As Double = eCur.GetParameterAtDistance(pdr.Value)

                  ' The parameter is found on the flattened copy but the point is taken on the
                  ' original curve, so the new vertex gets the original's elevation at that place.
                  Dim v As New Vertex3d(eCrv.GetPointAtParameter(aPrm))

                  ' For example, with vertices at plan distances 0, 30 and 50, entering 12 sorts
                  ' the new vertex between the first and second. Entering exactly 30 adds nothing,
                  ' but the list is still rewritten.
                  If Not vrts2d.ContainsKey(pdr.Value) Then
                    vrts2d.Add(pdr.Value, v)
                  End If

                  ' check distance
                  Call SupExtEditor.DrawDot(SupExtEditor.ActEdt(), v.Point, 8)

                  ' The list is rebuilt from the dictionary so that SetData receives the vertices
                  ' in distance order.
                  Call vrts.Clear()

                  For Each kvp As KeyValuePair(Of Double, Vertex3d) In vrts2d

                    Call vrts.Add(kvp.Value)

                  Next 'kvp

                  GenFigures.SetData(eEnt, vrts)

                Else : bDne = True
                End If

                ' cleanup
                eCur.Dispose()

                ' Each pass commits, so every accepted distance is saved before the next prompt
                ' appears.
                Call oTrx.Commit()

              End Using 'oTrx

            Loop

          Case "Picked"

            Dim bDne As Boolean = False

            Do Until bDne

              ' The loop ends unless an insertion completes below, so Enter or cancel at either
              ' prompt stops it.
              bDne = True

              Dim ppo1 As New PromptPointOptions(vbCrLf & "DS> Point to Insert: ")
              ppo1.AllowNone = True
              Dim ppr1 As PromptPointResult = SupExtEditor.ActEdt().GetPoint(ppo1)

              If ppr1.Status = PromptStatus.OK Then

                ' Endpoint snapping is turned on only for the vertex pick and restored after each
                ' pair of picks.
                Dim osmode As Short = Application.GetSystemVariable("OSMODE")

                Call Application.SetSystemVariable("OSMODE", 1)

                Dim ppr2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> After Vertex: ")

                If ppr2.Status = PromptStatus.OK Then

                  Using oTrx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

                    Dim eEnt As Entity = per.ObjectId.GetObject(OpenMode.ForWrite)
                    Dim vrts As List(Of Vertex3d) = GenFigures.GetData(eEnt)

                    Dim iIdx As Integer = Vertex3dList.IndexOf(vrts, ppr2.Value)

                    ' The picked point goes in directly after the chosen vertex, with its own Z
                    ' unchanged.
                    Call vrts.Insert(iIdx + 1, New Vertex3d(ppr1.Value))

                    ' visualise
                    Call SupExtEditor.DrawDot(SupExtEditor.ActEdt(), ppr1.Value, 8)

                    Call GenFigures.SetData(eEnt, vrts)

                    Call oTrx.Commit()

                    bDne = False

                  End Using 'oTrx

                End If 'ppr2

                Call Application.SetSystemVariable("OSMODE", osmode)

              End If 'ppr1

            Loop

          ' The reference vertex is picked once, and each distance entered in the loop is measured
          ' from that same vertex.
          Case "Relative"

            ' alter OSMode system variable, set Osnap to endpoint
            Dim osmode As Short = Application.GetSystemVariable("OSMODE")

            Call Application.SetSystemVariable("OSMODE", 1)

            Dim ppr2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> After Vertex: ")

            ' restore the previous Osnap setting
            Call Application.SetSystemVariable("OSMODE", osmode)

            Dim bDne As Boolean = False

            Do Until bDne

              ' If the reference pick failed, or the user presses Enter or cancels at the distance
              ' prompt, bDne stays True and the loop ends.
              bDne = True

              If ppr2.Status = PromptStatus.OK Then

                ' get distance
                Dim pdo As New PromptDistanceOptions(vbCrLf & "DS> Vertex Distance:")
                pdo.AllowNone = True

                Dim pdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(pdo)

                If pdr.Status = PromptStatus.OK Then

                  ' find picked vertex position
                  Using oTrx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

                    Dim eEnt As Entity = per.ObjectId.GetObject(OpenMode.ForWrite)
                    Dim vrts As List(Of Vertex3d) = GenFigures.GetData(eEnt)
                    Dim eCur As Curve = eEnt
                    Dim eCrv As Curve = SupExtCurve.Flattened(eCur)

                    Dim vrts2d As New SortedDictionary(Of Double, Vertex3d)
                    For Each v As Vertex3d In vrts
                      Dim dis As Double = eCrv.GetDistAtPoint(SupExtPoint3d.Flattened(v.Point, 0.0))
                      vrts2d.Add(dis, v)
                    Next

                    Dim ptV As Point3d = eCrv.GetClosestPointTo(ppr2.Value, False)

                    Dim aD0 As Double = eCrv.GetDistAtPoint(ptV)
                    ' For example, if the reference vertex projects to a plan distance of 20 and
                    ' the user enters 7.5, the new vertex goes at 27.5. A negative entry places it
                    ' before the reference vertex.
                    Dim aDs As Double = aD0 + pdr.Value
                    ' As in the Distance option, the parameter found on the flattened copy is
                    ' applied to the original curve.
                    Dim pDe As Point3d = eCur.GetPointAtParameter(eCrv.GetParameterAtDistance(aDs))

                    Call SupExtEditor.DrawDot(SupExtEditor.ActEdt(), pDe, 8)

                    If Not vrts2d.ContainsKey(aDs) Then
                      Call vrts2d.Add(aDs, New Vertex3d(pDe))
                    End If

                    ' reset vertex values
                    Call vrts.Clear()

                    For Each kvp As KeyValuePair(Of Double, Vertex3d) In vrts2d
                      Call vrts.Add(kvp.Value)
                    Next 'kvp

                    Call GenFigures.SetData(eEnt, vrts)

                    ' cleanup
                    Call eCrv.Dispose()

                    Call oTrx.Commit()

                  End Using 'oTrx

                  ' update screen
                  Call SupExtEditor.ActEdt.UpdateScreen()

                  ' Only a completed insertion keeps the loop running for another distance.
                  bDne = False

                End If 'pdr

              End If

            Loop

        End Select

      End If 'pkr

      ' Clears the vertex markers and inserted-point dots whichever option ran.
      Call SupExtEditor.DrawClear(SupExtEditor.ActEdt())

    End If 'per
  End Sub

End Module
