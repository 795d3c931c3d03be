' Two editor commands that share a module. Overrules is a toggle built around the shared
' AppOvrObj: when labels are off it loads the label settings from the registry into a dialog. On
' OK it writes them back, adds or removes the overrule for each curve class, copies the options
' and a slope-to-colour table onto AppOvrObj, and then enables overruling. When labels are on, it
' only clears the active flag. PointReport asks for curves, survey points, an offset range and a
' draw option. For each named figure it lists the points whose offset to the curve falls in range,
' showing station and closest point in an output grid, and can draw joining lines in model space.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Partial Module FigCmdUtils
    ''' <summary>
    ''' PrcActTog on AppOvrObj decides the branch, so calling the command twice turns labels on and
    ''' then off.
    ''' </summary>
    Public Sub Overrules()
        'Initialize
        Dim OptKey As String = "FigLabInf"
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        If Not AppOvrObj.PrcActTog Then
            Using LabOpt As New FigLabelOpt
                'Process Form
                LabOpt.LabArc.Checked = RegGetValue("MapWorks", OptKey, "LabArc", False)
                LabOpt.LabLin.Checked = RegGetValue("MapWorks", OptKey, "LabLin", False)
                LabOpt.LabFac.Checked = RegGetValue("MapWorks", OptKey, "LabFac", False)
                LabOpt.LabFea.Checked = RegGetValue("MapWorks", OptKey, "LabFea", True)
                LabOpt.LabPln.Checked = RegGetValue("MapWorks", OptKey, "LabPln", False)
                LabOpt.LabPl3.Checked = RegGetValue("MapWorks", OptKey, "LabPl3", True)
                LabOpt.DrwCol.Checked = RegGetValue("MapWorks", OptKey, "DrwCol", False)
                LabOpt.DrwSeg.Checked = RegGetValue("MapWorks", OptKey, "DrwSeg", True)
                LabOpt.DrwVtx.Checked = RegGetValue("MapWorks", OptKey, "DrwVtx", True)
                LabOpt.MinLen.Value = RegGetValue("MapWorks", OptKey, "MinLen", 0.0)
                LabOpt.RefObj.Checked = RegGetValue("MapWorks", OptKey, "RefObj", True)
                LabOpt.SegArr.Checked = RegGetValue("MapWorks", OptKey, "SegArr", True)
                LabOpt.SegGrd.Checked = RegGetValue("MapWorks", OptKey, "SegGrd", True)
                LabOpt.SegDis.Checked = RegGetValue("MapWorks", OptKey, "SegDis", True)
                LabOpt.VtxTic.Checked = RegGetValue("MapWorks", OptKey, "VtxTic", True)
                LabOpt.VtxSta.Checked = RegGetValue("MapWorks", OptKey, "VtxSta", True)
                LabOpt.VtxElv.Checked = RegGetValue("MapWorks", OptKey, "VtxElv", True)
                LabOpt.VtxLhl.Checked = RegGetValue("MapWorks", OptKey, "VtxLhl", False)
                LabOpt.VtxOhl.Checked = RegGetValue("MapWorks", OptKey, "VtxOhl", False)
                ' Colour rows are stored one per value named Col000, Col001 and so on, so a ColCnt
                ' of 3 reads Col000 through Col002.
                Dim ColCnt As Integer = RegGetValue("MapWorks", OptKey, "ColCnt", 0)
                If ColCnt > 0 Then
                    Dim I As Integer
                    For I = 0 To ColCnt - 1
                        Dim ColSet As String = RegGetValue("MapWorks", OptKey, "Col" & Format(I, "000"), "")
                        ' The saved string must split into at least four fields, slope then red,
                        ' green and blue, or ODatar(3) throws.
                        Dim ODatar As New List(Of String)(ColSet.Split("¦"c))
                        LabOpt.WrkGrd.Rows.Add(ODatar(0), ODatar(1), ODatar(2), ODatar(3))
                    Next
                    ' With saved rows, the form's GenSmp handler runs on the loaded grid; with
                    ' none, the range boxes get 0.0 to 1.0 by 0.1 with dark and light grey ends
                    ' and RngBld runs on those inputs.
                    LabOpt.GenSmp.PerformClick()
                Else
                    LabOpt.MinVal.Text = "0.0"
                    LabOpt.MaxVal.Text = "1.0"
                    LabOpt.IntVal.Text = "0.1"
                    LabOpt.RngMin.BackColor = System.Drawing.Color.FromArgb(96, 96, 96)
                    LabOpt.RngMax.BackColor = System.Drawing.Color.FromArgb(192, 192, 192)
                    LabOpt.RngBld.PerformClick()
                End If
                'Execute
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(LabOpt)
                ' Cancelling leaves the registry, the overrule registrations and AppOvrObj exactly
                ' as they were.
                If LabOpt.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    RegPutValue("MapWorks", OptKey, "LabArc", LabOpt.LabArc.Checked)
                    RegPutValue("MapWorks", OptKey, "LabLin", LabOpt.LabLin.Checked)
                    RegPutValue("MapWorks", OptKey, "LabFac", LabOpt.LabFac.Checked)
                    RegPutValue("MapWorks", OptKey, "LabFea", LabOpt.LabFea.Checked)
                    RegPutValue("MapWorks", OptKey, "LabPln", LabOpt.LabPln.Checked)
                    RegPutValue("MapWorks", OptKey, "LabPl3", LabOpt.LabPl3.Checked)
                    RegPutValue("MapWorks", OptKey, "DrwCol", LabOpt.DrwCol.Checked)
                    RegPutValue("MapWorks", OptKey, "DrwSeg", LabOpt.DrwSeg.Checked)
                    RegPutValue("MapWorks", OptKey, "DrwVtx", LabOpt.DrwVtx.Checked)
                    RegPutValue("MapWorks", OptKey, "MinLen", LabOpt.MinLen.Value)
                    RegPutValue("MapWorks", OptKey, "RefObj", LabOpt.RefObj.Checked)
                    RegPutValue("MapWorks", OptKey, "SegArr", LabOpt.SegArr.Checked)
                    RegPutValue("MapWorks", OptKey, "SegGrd", LabOpt.SegGrd.Checked)
                    RegPutValue("MapWorks", OptKey, "SegDis", LabOpt.SegDis.Checked)
                    RegPutValue("MapWorks", OptKey, "VtxTic", LabOpt.VtxTic.Checked)
                    RegPutValue("MapWorks", OptKey, "VtxSta", LabOpt.VtxSta.Checked)
                    RegPutValue("MapWorks", OptKey, "VtxElv", LabOpt.VtxElv.Checked)
                    RegPutValue("MapWorks", OptKey, "VtxLhl", LabOpt.VtxLhl.Checked)
                    RegPutValue("MapWorks", OptKey, "VtxOhl", LabOpt.VtxOhl.Checked)
                    ' Both the count and the loop below leave out the grid's last row: a grid with
                    ' 4 rows stores ColCnt 3 and keys Col000 to Col002.
                    RegPutValue("MapWorks", OptKey, "ColCnt", LabOpt.WrkGrd.RowCount - 1)
                    Dim I As Integer
                    For I = 0 To LabOpt.WrkGrd.RowCount - 2
                        Dim ColKey As String = "Col" & Format(I, "000")
                        ' The four cells are joined with the same broken bar that the load step
                        ' splits on.
                        Dim ColSet As String = LabOpt.WrkGrd.Item(0, I).Value & "¦" & LabOpt.WrkGrd.Item(1, I).Value & "¦" & LabOpt.WrkGrd.Item(2, I).Value & "¦" & LabOpt.WrkGrd.Item(3, I).Value
                        RegPutValue("MapWorks", OptKey, ColKey, ColSet)
                    Next
                    ' Each Prc flag still holds the previous run's choice here, so a class is
                    ' added only when newly checked and removed only when newly unchecked; the
                    ' flags must be updated after these five blocks, or these comparisons would
                    ' see the new state.
                    If LabOpt.LabArc.Checked And Not AppOvrObj.PrcArcObj Then
                        Overrule.AddOverrule(RXObject.GetClass(GetType(Arc)), AppOvrObj, True)
                    ElseIf Not LabOpt.LabArc.Checked And AppOvrObj.PrcArcObj Then
                        Overrule.RemoveOverrule(RXObject.GetClass(GetType(Arc)), AppOvrObj)
                    End If
                    If LabOpt.LabLin.Checked And Not AppOvrObj.PrcLinObj Then
                        Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), AppOvrObj, True)
                    ElseIf Not LabOpt.LabLin.Checked And AppOvrObj.PrcLinObj Then
                        Overrule.RemoveOverrule(RXObject.GetClass(GetType(Line)), AppOvrObj)
                    End If
                    If LabOpt.LabFac.Checked And Not AppOvrObj.PrcFacObj Then
                        Overrule.AddOverrule(RXObject.GetClass(GetType(Face)), AppOvrObj, True)
                    ElseIf Not LabOpt.LabFac.Checked And AppOvrObj.PrcFacObj Then
                        Overrule.RemoveOverrule(RXObject.GetClass(GetType(Face)), AppOvrObj)
                    End If
                    If LabOpt.LabPln.Checked And Not AppOvrObj.PrcPlnObj Then
                        Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline)), AppOvrObj, True)
                    ElseIf Not LabOpt.LabPln.Checked And AppOvrObj.PrcPlnObj Then
                        Overrule.RemoveOverrule(RXObject.GetClass(GetType(Polyline)), AppOvrObj)
                    End If
                    If LabOpt.LabPl3.Checked And Not AppOvrObj.PrcPl3Obj Then
                        Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline3d)), AppOvrObj, True)
                    ElseIf Not LabOpt.LabPl3.Checked And AppOvrObj.PrcPl3Obj Then
                        Overrule.RemoveOverrule(RXObject.GetClass(GetType(Polyline3d)), AppOvrObj)
                    End If
                    ' These drawing options are copied onto the shared object, which uses them
                    ' when the drawing is regenerated below.
                    AppOvrObj.DrwSegCol = LabOpt.DrwCol.Checked
                    AppOvrObj.DrwSegLbl = LabOpt.DrwSeg.Checked
                    AppOvrObj.DrwSegArr = LabOpt.SegArr.Checked
                    AppOvrObj.DrwSegGrd = LabOpt.SegGrd.Checked
                    AppOvrObj.DrwSegDis = LabOpt.SegDis.Checked
                    AppOvrObj.DrwVtxLbl = LabOpt.DrwVtx.Checked
                    AppOvrObj.DrwVtxTic = LabOpt.VtxTic.Checked
                    AppOvrObj.DrwVtxSta = LabOpt.VtxSta.Checked
                    AppOvrObj.DrwVtxElv = LabOpt.VtxElv.Checked
                    AppOvrObj.DrwVtxLhl = LabOpt.VtxLhl.Checked
                    AppOvrObj.PrmMinLen = LabOpt.MinLen.Value
                    AppOvrObj.PrcRefObj = LabOpt.RefObj.Checked
                    ' Recording what is now registered lets the next OK compare against it.
                    AppOvrObj.PrcArcObj = LabOpt.LabArc.Checked
                    AppOvrObj.PrcFacObj = LabOpt.LabFac.Checked
                    AppOvrObj.PrcLinObj = LabOpt.LabLin.Checked
                    AppOvrObj.PrcPlnObj = LabOpt.LabPln.Checked
                    AppOvrObj.PrcPl3Obj = LabOpt.LabPl3.Checked
                    ' Features get a flag only; no class is added or removed for them above.
                    AppOvrObj.PrcFeaObj = LabOpt.LabFea.Checked
                    ' Keyed by the slope in column 0, so two rows with the same slope make Add
                    ' throw, and a colour cell outside 0 to 255 fails when converted to Byte.
                    Dim SlpDic As New Dictionary(Of Double, System.Drawing.Color)
                    If LabOpt.WrkGrd.RowCount > 1 Then
                        Dim Rw As Integer
                        For Rw = 0 To LabOpt.WrkGrd.RowCount - 2
                            Dim Slp As Double = LabOpt.WrkGrd.Item(0, Rw).Value
                            Dim Red As Byte = LabOpt.WrkGrd.Item(1, Rw).Value
                            Dim Grn As Byte = LabOpt.WrkGrd.Item(2, Rw).Value
                            Dim Blu As Byte = LabOpt.WrkGrd.Item(3, Rw).Value
                            SlpDic.Add(Slp, System.Drawing.Color.FromArgb(Red, Grn, Blu))
                        Next
                    End If
                    ' The whole table is replaced, so rows deleted in the dialog no longer colour
                    ' anything.
                    AppOvrObj.DrwSlpDic = SlpDic
                    ' The active flag, global overruling and a regen are all needed before the new
                    ' labels appear.
                    AppOvrObj.PrcActTog = True
                    Overrule.Overruling = True
                    SupExtEditor.ActEdt.Regen()
                End If
            End Using
        Else
            ' Turning off only clears PrcActTog and regenerates; the class registrations and the
            ' global Overruling switch stay as they were.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Overrule Labels Turned Off", True)
            AppOvrObj.PrcActTog = False
            SupExtEditor.ActEdt.Regen()
        End If
    End Sub
    ''' <summary>
    ''' Each prompt stops the command quietly when it is cancelled, and nothing is saved to the
    ''' registry unless all of them succeed.
    ''' </summary>
    Public Sub PointReport()
        'Initialize
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        'Prompt Single Figure
        Dim FirSel As SelectionFilter
        Dim RefDat As New List(Of TypedValue)
        ' The DXF start filter takes a comma list of entity names, so only these types can be
        ' picked.
        RefDat.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        FirSel = New SelectionFilter(RefDat.ToArray)
        Dim FirRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(FirSel)
        If FirRes.Status = PromptStatus.OK Then

            'Prompt Points
            Dim PntLst As List(Of SurveyPoint) = Points.SelectPoints("")
            ' An empty point selection ends the command here.
            If PntLst.Count > 0 Then

                'Prompt Minimum
                Dim MinOpt As New PromptDistanceOptions(vbCrLf & "DS> Minimum Distance:")
                ' Minimum and maximum default to the last values used, or to 0.0 and 5.0 the first
                ' time.
                MinOpt.DefaultValue = RegGetValue("MapWorks", "FigPntRep", "MinDis", 0.0)
                Dim MinRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(MinOpt)
                If MinRes.Status = PromptStatus.OK Then

                    'Prompt Maximum
                    Dim MaxOpt As New PromptDistanceOptions(vbCrLf & "DS> Maximum Distance:")
                    MaxOpt.DefaultValue = RegGetValue("MapWorks", "FigPntRep", "MaxDis", 5.0)
                    Dim MaxRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(MaxOpt)
                    If MaxRes.Status = PromptStatus.OK Then

                        'Prompt Lines
                        Dim DrwOpt As New PromptKeywordOptions(vbCrLf & "DS> Draw Lines:")
                        DrwOpt.Keywords.Add("Yes")
                        DrwOpt.Keywords.Add("No")
                        DrwOpt.Keywords.Default = RegGetValue("MapWorks", "FigPntRep", "DrwLin", "No")
                        Dim DrwRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(DrwOpt)
                        ' Both statuses are accepted; StringResult holds Yes or No in either case
                        ' and is tested later for each point.
                        If DrwRes.Status = PromptStatus.OK Or DrwRes.Status = PromptStatus.Keyword Then
                            ' One transaction covers reading the figures and adding any lines, and
                            ' its commit follows the grid display.
                            Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                Dim BlkTab As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                Using OutGrd As New Windows.Forms.DataGridView
                                    OutGrd.AllowUserToAddRows = False
                                    OutGrd.RowHeadersVisible = False
                                    OutGrd.Columns.Add("COL001", "Name")
                                    OutGrd.Columns.Add("COL002", "Point")
                                    OutGrd.Columns.Add("COL003", "PntNorth")
                                    OutGrd.Columns.Add("COL004", "PntEast")
                                    OutGrd.Columns.Add("COL005", "PntElev")
                                    OutGrd.Columns.Add("COL006", "Distance")
                                    OutGrd.Columns.Add("COL007", "Offset")
                                    OutGrd.Columns.Add("COL008", "FigNorth")
                                    OutGrd.Columns.Add("COL009", "FigEast")
                                    OutGrd.Columns.Add("COL010", "Description")
                                    For Each FigId As ObjectId In FirRes.Value.GetObjectIds
                                        Dim FigEnt As Entity = FigId.GetObject(OpenMode.ForRead)
                                        If Not TypeOf FigEnt Is Curve Then Continue For
                                        ' The enlarged box is a cheap first test, so
                                        ' GetClosestPointTo runs only for points near the figure.
                                        Dim ExpExt As Extents3d = SupExtExtents3d.ExpandBy(FigEnt.GeometricExtents, 1.1)
                                        ' Figures without a valid name are skipped entirely and
                                        ' get no row.
                                        Dim FigNam As String = GenFigures.GetNameDesc(FigEnt).Item1
                                        If IsValid(FigNam) Then
                                            ' The name row acts as a header, and the point rows
                                            ' for that figure follow it with the name cell left
                                            ' blank.
                                            OutGrd.Rows.Add(FigNam, "", "", "", "", "", "", "", "", "")
                                            ' Multilines, which the selection filter lets
                                            ' through, are not curves and were passed over above.
                                            Dim FigCur As Curve = FigEnt
                                            For Each PntPnt As SurveyPoint In PntLst
                                                If SupExtExtents3d.Encloses(ExpExt, PntPnt.Location, True) Then
                                                    ' Passing False keeps the closest point on the curve
                                                    ' itself instead of on its extension past either
                                                    ' end.
                                                    Dim PntClo As Point3d = FigCur.GetClosestPointTo(PntPnt.Location, False)
                                                    Dim PntOff As Double = SupExtPoint3d.DistanceTo(PntPnt.Location, PntClo, False)
                                                    ' Only points whose offset lies in the range are
                                                    ' reported; with 0 and 5, an offset of 3.2 is listed
                                                    ' and 6.0 is not.
                                                    If Between(PntOff, MinRes.Value, MaxRes.Value) Then
                                                        Try
                                                            ' Going from point to parameter and back places the
                                                            ' point on the curve, and GetDistAtPoint then gives
                                                            ' the station measured along the curve from its
                                                            ' start.
                                                            Dim DmyPrm As Double = FigCur.GetParameterAtPoint(PntClo)
                                                            PntClo = FigCur.GetPointAtParameter(DmyPrm)
                                                            Dim DmyDis As Double = FigCur.GetDistAtPoint(PntClo)
                                                            ' Northing is taken from Y and Easting from X, for
                                                            ' the figure point and for the survey columns alike.
                                                            OutGrd.Rows.Add("", PntPnt.Point, PntPnt.Northing.ToString("0.000"), PntPnt.Easting.ToString("0.000"), PntPnt.Elevation.ToString("0.00"), DmyDis.ToString("0.000"), PntOff.ToString("0.000"), PntClo.Y.ToString("0.000"), PntClo.X.ToString("0.000"), PntPnt.RawDescription)
                                                            ' The line runs from the survey point to its closest
                                                            ' point on the curve and is added to the model space
                                                            ' opened for write above.
                                                            If DrwRes.StringResult = "Yes" Then SupExtBlockRec.AddLine(BlkTab, PntPnt.Location, PntClo)
                                                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                        End Try
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                    ' The grid is shown before the commit, so any drawn lines
                                    ' become part of the drawing only after the output step
                                    ' returns.
                                    SupExtDataGrid.PromptOutput(OutGrd)
                                    CurTrn.Commit()
                                End Using
                            End Using
                            ' The answers are saved only when the report has run, so the next run
                            ' offers them as defaults.
                            RegPutValue("MapWorks", "FigPntRep", "MinDis", MinRes.Value)
                            RegPutValue("MapWorks", "FigPntRep", "MaxDis", MaxRes.Value)
                            RegPutValue("MapWorks", "FigPntRep", "DrwLin", DrwRes.StringResult)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
End Module
