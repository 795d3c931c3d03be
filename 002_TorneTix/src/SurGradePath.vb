' Traces a path across a terrain surface that holds a chosen percent grade and saves it as a 3D
' polyline, driven from a settings dialog. Accept_Click hides the form, takes a start point and
' walks it by one of two methods. The TIN method steps from triangle to neighbouring triangle
' through grade exit points. The polar method keeps projecting fixed-length steps along the
' azimuth whose slope best matches the grade. Both methods fill one shared point list, and the
' polyline is built from that list at the end. Load and FormClosing restore and save the dialog
' settings in the registry under ObjKey, and the change handlers keep the method options
' consistent with the chosen surface's type.
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports AcEd = Autodesk.AutoCAD.EditorInput
Imports AcGe = Autodesk.AutoCAD.Geometry

''' <summary>
''' Dialog class whose control values (grade, step, tolerance, maximum length, method) drive the
''' grading walk.
''' </summary>
Public Class SurGradePath
    Private Pass As Boolean
    Private TarGrd As Double
    Private HorDis As Double
    Private GrdTol As Double
    ''' <summary>
    ''' Used both as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SurGrdPth"
    ''' <summary>
    ''' Maps each surface name to its type text ("TIN" or "GRID" are checked); filled in
    ''' MainForm_Load and read when the surface selection changes.
    ''' </summary>
    Private SurDic As Dictionary(Of String, String)

    ''' <summary>
    ''' Runs the whole grading session: prompts for a start, walks the surface by the chosen method
    ''' while drawing temporary graphics, then writes the collected points as a 3D polyline.
    ''' Cancelling the first prompt skips straight to the final clean-up.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim pPtRes As AcEd.PromptPointResult
        Dim pPtOpt As AcEd.PromptPointOptions
        Dim pt3dStt, pt3dVec, pt3dNxt, pt3dExt As AcGe.Point3d
        Dim dblGrd, dblAzm, dblAxm, dblSlp, dblCur, dblMin, dblBaz, dblElv, dblAzu, dblHrz, dblTol, dblAzs, dblAzt, dblAzp, dblClo As Double
        Dim bolStp, bolNew, bolEnd As Boolean
        Dim dlbAzmLst, dblAzmTin, dblRng As List(Of Double)
        Dim lngIdx, lngPos, lngTrn As Integer
        Dim pt3dLst, pt3dNew, pt3dCnd As List(Of AcGe.Point3d)
        Dim lngUsd, lngCnd, lngNbr As List(Of Integer)
        Dim triCur, triNbr As Triangle
        Dim lngTri As Integer = -1
        Dim srfNam As String
        Dim pl3dId As AcDb.ObjectId
        Dim btrMod As AcDb.BlockTableRecord

        SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
        ' Closing the form here fires MainForm_FormClosing, which saves the current settings
        ' before any prompting begins; control values are still read further down.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False) : Me.Opacity = 0 : Me.Close() : DotNetSupp.GenSystem.DoEvents()

        pPtOpt = New AcEd.PromptPointOptions(vbCrLf & "DS> Starting Point:")
        pPtRes = SupExtEditor.ActEdt.GetPoint(pPtOpt)
        If pPtRes.Status = AcEd.PromptStatus.OK Then
            pt3dLst = New List(Of AcGe.Point3d)
            ' PerGrd is a percent grade, so it is compared against slopes multiplied by 100.
            dblGrd = PerGrd.Value

            pt3dStt = pPtRes.Value

            'begin grading routine
            Using tSet As AcDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                'initialize listing of interest
                Dim objtri As New List(Of Triangle)

                ' The TIN method needs a TIN surface; SurNam_SelectedIndexChanged forces the polar
                ' method for GRID surfaces.
                If MthTin.Checked = True Then

                    'open surface
                    srfNam = Surfaces.KeyName(SurNam.Text)

                    Dim tinSrf As New TinSurface
                    tinSrf.LoadTin(srfNam, False)
                    ' The triangles are extracted once and all later work uses this list by index,
                    ' so the surface object is no longer needed.
                    objtri = tinSrf.GetTrianglesIndexed

                    tinSrf = Nothing

                    ' Taken from the TinDec selection and passed to ExitPoints for neighbour
                    ' triangles; the first triangle uses a fixed 2 instead.
                    lngTri = TinDec.SelectedIndex + 1
                    ' A result of -1 means no triangle holds the picked point, which is handled in
                    ' the Else branch below.
                    lngIdx = TriangleList.FindTriangleAt(objtri, pt3dStt)

                    If lngIdx > -1 Then

                        triCur = objtri(lngIdx)
                        ' Replaces the picked Z with the elevation of the containing triangle at
                        ' that XY, so the path starts on the surface.
                        dblElv = triCur.ElevationAt(pt3dStt)
                        SupExtPoint3d.SetElevAbsolute(pt3dStt, dblElv)
                        pt3dLst.Add(pt3dStt)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Beginning Point: " & SupExtPoint3d.ToStringXYZ(pt3dStt, "0.00"), True)

                        'find exit points at design grade
                        dblAzmTin = New List(Of Double)
                        ' Each returned point is where a line at the design grade from the start
                        ' leaves this triangle; an empty list means the grade cannot be held here.
                        pt3dNew = triCur.ExitPoints(pt3dStt, dblGrd, 2)

                        If pt3dNew.Count > 0 Then

                            'draw starting directions
                            For Each pt3dExt In pt3dNew
                                ' Azimuths are added in the same order as pt3dNew, so an index
                                ' into dblAzmTin also selects the matching exit point.
                                dblAzt = SupExtMath.Azimuth(pt3dStt, pt3dExt)
                                SupExtEditor.DrawLine(SupExtEditor.ActEdt, pt3dStt, pt3dExt, 4)
                                SupExtEditor.DrawArrow(SupExtEditor.ActEdt, pt3dExt, dblAzt, 10)
                                dblAzmTin.Add(dblAzt)
                            Next

                            SupExtEditor.DrawDot(SupExtEditor.ActEdt, pt3dStt, 10)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & CStr(pt3dNew.Count) & ") Starting Directions !!!", True)
                            SupExtEditor.SetStatus(SupExtEditor.ActEdt, "Current Elevation: " & pt3dStt.Z.ToString("F2"))

                            'add pick point for direction
                            pPtOpt = New AcEd.PromptPointOptions(vbCrLf & "DS> Pick Direction: ")
                            pPtOpt.BasePoint = pt3dStt
                            pPtOpt.UseBasePoint = True
                            pPtOpt.AllowNone = False
                            pPtRes = SupExtEditor.ActEdt.GetPoint(pPtOpt)

                            If pPtRes.Status = AcEd.PromptStatus.OK Then

                                'set first exit point
                                dblAzu = SupExtMath.Azimuth(pt3dStt, pPtRes.Value)
                                ' Snaps the user's pick to the nearest available exit direction;
                                ' IndexOf then returns the first entry with that azimuth.
                                dblClo = DotNetSupp.GenDouble.Closest(dblAzmTin, dblAzu, False)
                                lngPos = dblAzmTin.IndexOf(dblClo)
                                pt3dStt = pt3dNew(lngPos)
                                pt3dLst.Add(pt3dStt)

                                SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                                SupExtEditor.ActEdt.UpdateScreen()

                                ' pt3dLst(Count - 2) is the starting point, so dblAzp is the
                                ' heading of the first segment and steers the choice of the next
                                ' exit.
                                dblAzp = SupExtMath.Azimuth(pt3dLst(pt3dLst.Count - 2), pt3dStt)
                                ' Triangles recorded here are never re-entered, which stops the
                                ' walk from doubling back and guarantees it ends.
                                lngUsd = New List(Of Integer)(New Integer() {lngIdx})
                                bolEnd = False

                                'walk through neighboring triangles
                                Do Until bolEnd = True

                                    ' dblAzmTin, pt3dCnd and lngCnd are parallel lists, so the
                                    ' same index gives one candidate's azimuth, exit point and
                                    ' triangle.
                                    dblAzmTin.Clear()
                                    pt3dCnd = New List(Of AcGe.Point3d)
                                    lngCnd = New List(Of Integer)
                                    lngNbr = TriangleList.FindNeighbors(objtri, lngIdx)

                                    For Each lngTrn In lngNbr
                                        If Not lngUsd.Contains(lngTrn) Then
                                            triNbr = objtri(lngTrn)
                                            pt3dNew = triNbr.ExitPoints(pt3dStt, dblGrd, lngTri)
                                            For Each pt3dExt In pt3dNew
                                                dblAzmTin.Add(SupExtMath.Azimuth(pt3dStt, pt3dExt))
                                                pt3dCnd.Add(pt3dExt)
                                                lngCnd.Add(lngTrn)
                                            Next
                                        End If
                                    Next

                                    ' The candidate whose azimuth is closest to the previous
                                    ' heading wins, keeping the path as straight as the grade
                                    ' allows; with no candidates left the walk stops.
                                    If pt3dCnd.Count > 0 Then
                                        dblClo = DotNetSupp.GenDouble.Closest(dblAzmTin, dblAzp, True)
                                        lngPos = dblAzmTin.IndexOf(dblClo)
                                        pt3dStt = pt3dCnd(lngPos)
                                        lngIdx = lngCnd(lngPos)
                                        pt3dLst.Add(pt3dStt)
                                        lngUsd.Add(lngIdx)
                                        ' The chosen azimuth becomes the reference heading for the
                                        ' next triangle.
                                        dblAzp = dblClo
                                    Else
                                        bolEnd = True
                                        Exit Do
                                    End If

                                    SupExtEditor.SetStatus(SupExtEditor.ActEdt, "Current Elevation: " & pt3dStt.Z.ToString("F2"))
                                    SupExtEditor.ActEdt.UpdateScreen()

                                Loop

                            End If

                        Else

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to find " & dblGrd.ToString & " grade at this point!", True)
                            ' GradeRange returns the low and high grades reachable from this
                            ' point, shown so the user can choose a feasible grade.
                            dblRng = triCur.GradeRange(pt3dStt, dblGrd)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Grade range at this point is " & dblRng(0).ToString("F2") & " to " & dblRng(1).ToString("F2"), True)

                        End If

                    Else

                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable To Locate Beginning Triangle !!!", True)

                    End If

                ElseIf MthPol.Checked = True Then

                    'open surface
                    Surfaces.Activate(SurNam.Text)

                    ' Elevations of -32000 or less are treated throughout as points off the
                    ' surface.
                    dblElv = Surfaces.ElevAtPoint(pt3dStt, SurNam.Text)

                    If dblElv > -32000 Then

                        SupExtPoint3d.SetElevAbsolute(pt3dStt, dblElv)
                        pt3dLst.Add(pt3dStt)

                        'assign surface tolerance variables
                        bolStp = False
                        ' dblHrz is the step length of each projected segment and dblTol is the
                        ' allowed difference in percent between the measured slope and the grade.
                        dblHrz = HorVal.Value
                        dblTol = TolVal.Value
                        dblAxm = 0
                        bolNew = True

                        ' Alternates between two modes: when bolNew is True it asks the user for a
                        ' direction, otherwise it advances one step. The loop runs until bolStp is
                        ' set.
                        Do

                            'rubber band vectors from starting point
                            If bolNew = True Then

                                'ensure viewpoint in window
                                If PanSwp.Checked = True Then
                                    ' Recentres the view on the current point when it has left the
                                    ' visible extents, so the direction arrows can be seen.
                                    If SupExtExtents3d.Encloses(SupExtEditor.Extents(SupExtEditor.ActEdt), pt3dStt, True) = False Then SupExtEditor.ZoomCenter(SupExtEditor.ActEdt, pt3dStt, 0)
                                End If

                                'initialize azimuth list
                                dlbAzmLst = New List(Of Double)

                                ' Samples whole-degree azimuths from 0 through 360 (361 samples)
                                ' at a distance of 1 unit and keeps those whose slope is within
                                ' tolerance of the grade.
                                dblAzm = 0
                                Do
                                    pt3dVec = SupExtMath.PntPolar(pt3dStt, dblAzm, 1, Double.MinValue)
                                    dblElv = Surfaces.ElevAtPoint(pt3dVec, SurNam.Text)
                                    If dblElv > -32000 Then
                                        SupExtPoint3d.SetElevAbsolute(pt3dVec, dblElv)
                                        dblSlp = SupExtPoint3d.SlopeTo(pt3dStt, pt3dVec) * 100
                                        ' With grade 10 and tolerance 0.99, slopes from 9.01 to
                                        ' 10.99 pass; a slope of 10.5 differs by 0.5 and its
                                        ' azimuth is kept.
                                        If Math.Abs(dblSlp - dblGrd) < dblTol Then
                                            dlbAzmLst.Add(dblAzm)
                                        End If
                                    End If
                                    dblAzm += 1
                                Loop Until dblAzm > 360

                                ' Between 2 and 98 matching azimuths are required to offer a
                                ' choice; fewer or more ends the session.
                                If dlbAzmLst.Count > 1 And dlbAzmLst.Count < 99 Then

                                    'draw clear
                                    SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)
                                    SupExtEditor.GrMarker(pt3dStt, 1)

                                    'draw rubber band vectors
                                    For Each dblAzs In dlbAzmLst
                                        SupExtEditor.GrArrow(pt3dStt, dblAzs, 1)
                                    Next

                                    'add pick point for direction
                                    pPtOpt = New AcEd.PromptPointOptions(vbCrLf & "DS> Pick Direction (Enter to End): ")
                                    pPtOpt.BasePoint = pt3dStt
                                    pPtOpt.UseBasePoint = True
                                    pPtOpt.AllowNone = True
                                    pPtRes = SupExtEditor.ActEdt.GetPoint(pPtOpt)

                                    'set new direction
                                    If pPtRes.Status = AcEd.PromptStatus.OK Then
                                        pt3dVec = pPtRes.Value
                                        dblAzu = SupExtMath.Azimuth(pt3dStt, pt3dVec)
                                        ' The picked direction is snapped to the nearest
                                        ' qualifying azimuth, and that azimuth becomes the heading
                                        ' for the stepping mode.
                                        dblAxm = DotNetSupp.GenDouble.Closest(dlbAzmLst, dblAzu, False)
                                        bolNew = False
                                    Else
                                        bolStp = True
                                    End If

                                Else

                                    'too few or too many directions
                                    bolStp = True

                                End If

                            Else

                                'initialize current direction
                                dblCur = -1

                                'add small to large list (Azimuth List)
                                dlbAzmLst = New List(Of Double)
                                ' Builds the candidate headings around the current heading: steps
                                ' of 0.05 within 2.5 degrees, 0.1 out to 5, 0.25 out to 15 and 0.5
                                ' out to 90. For a heading of 45 this spans -45 to 135, so one
                                ' step never turns more than 90 degrees.
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm - 2.5, dblAxm + 2.5, 0.05)
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm - 5, dblAxm - 2.5, 0.1)
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm + 2.5, dblAxm + 5, 0.1)
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm - 10, dblAxm - 5, 0.25)
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm + 5, dblAxm + 10, 0.25)
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm - 15, dblAxm - 10, 0.25)
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm + 10, dblAxm + 15, 0.25)
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm - 45, dblAxm - 15, 0.5)
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm + 15, dblAxm + 45, 0.5)
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm - 90, dblAxm - 45, 0.5)
                                DotNetSupp.GenDouble.AddRange(dlbAzmLst, dblAxm + 45, dblAxm + 90, 0.5)

                                'initialize smallest difference
                                dblMin = Double.MaxValue

                                'loop through the available options
                                For Each dblAzs In dlbAzmLst

                                    'project with fairly exact vector
                                    pt3dVec = SupExtMath.PntPolar(pt3dStt, dblAzs, dblHrz, Double.MinValue)

                                    'determine if in database
                                    dblElv = Surfaces.ElevAtPoint(pt3dVec, SurNam.Text)
                                    If dblElv > -32000 Then

                                        'set elevation
                                        SupExtPoint3d.SetElevAbsolute(pt3dVec, dblElv)

                                        'check current grade to see if within tolerance
                                        dblSlp = SupExtPoint3d.SlopeTo(pt3dStt, pt3dVec) * 100
                                        ' dblBaz is how far this heading's slope over one full
                                        ' step misses the grade; the smallest miss within
                                        ' tolerance is kept.
                                        dblBaz = Math.Abs(dblSlp - dblGrd)

                                        'check if slope is still within the tolerance
                                        If dblBaz < dblTol Then

                                            ' The strict comparison keeps the first of equally
                                            ' good headings, and the finer bands near the current
                                            ' heading are listed first.
                                            If dblBaz < dblMin Then
                                                dblMin = dblBaz
                                                dblCur = dblAzs
                                            End If

                                        End If

                                    End If

                                Next

                                'check if grade was found
                                If dblMin < Double.MaxValue Then

                                    ' The winning heading becomes the centre of the next fan, so
                                    ' the path bends gradually with the terrain.
                                    dblAxm = dblCur

                                    'set new point
                                    pt3dNxt = SupExtMath.PntPolar(pt3dStt, dblAxm, dblHrz, -9999)

                                    ' The elevation is sampled again at the chosen point, and the
                                    ' status line shows it even when the point falls off the
                                    ' surface.
                                    dblElv = Surfaces.ElevAtPoint(pt3dNxt, SurNam.Text)
                                    SupExtEditor.SetStatus(SupExtEditor.ActEdt, "Current Elevation: " & dblElv.ToString("F2"))

                                    'set elevation
                                    SupExtPoint3d.SetElevAbsolute(pt3dNxt, dblElv)

                                    If dblElv > -32000 Then

                                        'draw from start to new point
                                        SupExtEditor.GrDraw(pt3dStt, pt3dNxt, 1, False)

                                        'store grade point
                                        pt3dLst.Add(pt3dNxt)

                                        'test to see if within range
                                        If System.Convert.ToDouble(MaxVal.Value) > 0 Then

                                            'check on length
                                            If SupExtPoint3d.Length(pt3dLst, False) > System.Convert.ToDouble(MaxVal.Value) Then

                                                bolStp = True

                                            End If

                                        End If

                                        ' The new point becomes the origin of the next step;
                                        ' DoEvents keeps the editor's display responsive during
                                        ' long walks.
                                        pt3dStt = pt3dNxt
                                        DotNetSupp.GenSystem.DoEvents()

                                    Else

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Projected Point is Outside Surface Limits", True)
                                        bolStp = True

                                    End If

                                Else

                                    'ask for a new direction
                                    bolNew = True

                                End If

                                DotNetSupp.GenSystem.DoEvents()

                            End If

                        Loop Until bolStp = True

                    Else

                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Obtaining Starting Elevation !!!", True)

                    End If

                    'close surface
                    Surfaces.Deactivate()

                End If

                ' Prints blank lines to separate this session's messages from later output.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf & vbCrLf, True)

                'create 3d polyline
                If pt3dLst.Count > 1 Then

                    ' A polyline is written only when at least two points were collected; one
                    ' point alone (for example when no grade was found) writes nothing.
                    pl3dId = AcDb.ObjectId.Null

                    Using trnSet As AcDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                        btrMod = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, AcDb.OpenMode.ForWrite)

                        ' Builds an open simple 3D polyline through every collected point in walk
                        ' order.
                        Using pl3dObj As New AcDb.Polyline3d(AcDb.Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(pt3dLst), False)
                            pl3dObj.SetDatabaseDefaults()
                            btrMod.AppendEntity(pl3dObj)
                            ' Registering the new entity with the transaction is what makes it
                            ' persist when trnSet commits.
                            trnSet.AddNewlyCreatedDBObject(pl3dObj, True)
                            pl3dId = pl3dObj.ObjectId
                        End Using

                        trnSet.Commit()

                    End Using

                End If

                ' Commits the outer transaction that has wrapped the whole session.
                tSet.Commit()

            End Using
        End If

        ' Runs on every path, including cancelling the first prompt, so no temporary arrows or
        ' status text remain.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt) : SupExtEditor.ActEdt.UpdateScreen()
        SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Closing fires MainForm_FormClosing, so the settings are saved on cancel too.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lets the user measure the step length in the drawing with the form hidden.
    ''' </summary>
    Private Sub HorPik_Click(sender As Object, e As EventArgs) Handles HorPik.Click
        Dim dblDis As AcEd.PromptDoubleResult
        Dim dblOpt As AcEd.PromptDistanceOptions

        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        dblOpt = New AcEd.PromptDistanceOptions(vbCrLf & "DS> Distance:")
        dblOpt.AllowZero = False : dblOpt.AllowNegative = False
        dblDis = SupExtEditor.ActEdt.GetDistance(dblOpt)

        ' A picked distance outside HorVal's Minimum to Maximum range is ignored and the previous
        ' value stays.
        If dblDis.Status = AcEd.PromptStatus.OK AndAlso dblDis.Value >= HorVal.Minimum AndAlso dblDis.Value <= HorVal.Maximum Then
            HorVal.Value = dblDis.Value
        End If

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Persists every dialog setting under the MapWorks registry key and ObjKey so the next Load
    ''' restores them.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "PerGrd", PerGrd.Value)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "HorDis", HorVal.Value)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "TolVal", TolVal.Value)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "MaxVal", MaxVal.Value)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "PanSwp", PanSwp.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "MthPol", MthPol.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "MthTin", MthTin.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "TinDec", TinDec.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Applies the dark form styling only when the editor is using its dark theme.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If System.Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If

        ' Defaults on first use: 10 percent grade, step 5, tolerance 0.99, no maximum length,
        ' polar method selected.
        PerGrd.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "PerGrd", 10)
        HorVal.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "HorDis", 5)
        TolVal.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "TolVal", 0.99)
        MaxVal.Value = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "MaxVal", 0)
        PanSwp.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "PanSwp", True)
        MthPol.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "MthPol", True)
        MthTin.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "MthTin", False)
        TinDec.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "TinDec", "0.00")

        ' Reads the surface names inside a transaction; the dictionary also supplies each
        ' surface's type for SurNam_SelectedIndexChanged.
        Using aTrns As AcDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            'add surfaces to name box
            SurDic = Surfaces.GetNameDict
            SurNam.Items.AddRange(SupExtDictionary.KeyArray(SurDic))

            'add existing surface if any
            If SurNam.Items.Count > 0 Then
                ' Selecting the first surface fires SurNam_SelectedIndexChanged, which sets the
                ' type label and the allowed method.
                SurNam.Text = SurNam.Items.Item(0)
            Else
                ' With no surfaces there is nothing to grade against, so Accept stays disabled.
                Me.Accept.Enabled = False
            End If

        End Using
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub SurNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SurNam.SelectedIndexChanged
        ' A TIN surface enables and selects the TIN method, while a GRID surface forces the polar
        ' method and disables TIN; any other type leaves the options unchanged.
        SurTyp.Text = SurDic.Item(SurNam.Text)
        If SurTyp.Text = "TIN" Then
            MthTin.Enabled = True
            MthTin.Checked = True
        ElseIf SurTyp.Text = "GRID" Then
            MthPol.Checked = True
            MthTin.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handles both radio buttons so that only the inputs for the active method stay editable:
    ''' step, tolerance and pan options for polar, and the TinDec choice for TIN.
    ''' </summary>
    Private Sub MthTin_CheckedChanged(sender As Object, e As EventArgs) Handles MthTin.CheckedChanged, MthPol.CheckedChanged
        Me.HorLbl.Enabled = MthPol.Checked
        Me.HorVal.Enabled = MthPol.Checked
        Me.HorPik.Enabled = MthPol.Checked
        Me.PolLbl.Enabled = MthPol.Checked
        Me.TolVal.Enabled = MthPol.Checked
        Me.TolPer.Enabled = MthPol.Checked
        Me.PanSwp.Enabled = MthPol.Checked
        Me.TinLbl.Enabled = MthTin.Checked
        Me.TinDec.Enabled = MthTin.Checked
    End Sub
End Class
