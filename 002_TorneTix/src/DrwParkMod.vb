' Runs an interactive AutoCAD command loop that lays out parking stall lines along a picked edge
' and reports on layouts already drawn. Stall angle, length, width, stripe width and the
' Single/Double method are read from the registry on entry, changed by keywords or the Params
' dialog while the loop runs, and written back when the loop ends. Each drawn layout is built in
' local coordinates around the origin, stored in a new anonymous block, inserted at the first
' picked point, and tagged with DSMW_XDATA values. The Report option later selects those tagged
' inserts and totals their stalls and area.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Public Module DrwParkMod
    '
    ' Parking Command for DrawParking - draw parking stalls
    '
    Public Sub Parking()
        ' Cancel is the only exit flag for the prompt loop; it is set only when the keyword prompt
        ' returns neither OK nor Keyword.
        Dim Cancel As Boolean, Msg As String
        Dim DrwEdg As String, DrwMth As String
        '
        ' Get application settings
        '
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' All six settings share this registry key under MapWorks, so the read defaults here and
        ' the writes at the end of the routine must use the same value names.
        Dim RegKey As String = "DrwPrkGeo"
        DrwEdg = GenRegistry.RegGetValue("MapWorks", RegKey, "DrwEdg", "On")
        DrwMth = GenRegistry.RegGetValue("MapWorks", RegKey, "DrwMth", "Single")
        ' Defaults apply only when no stored value exists: a 90 degree stall, 9.0 wide, 19.0 long,
        ' with zero-width stripes.
        Dim StaAng As Double = GenRegistry.RegGetValue("MapWorks", RegKey, "StaAng", 90)
        Dim StaWid As Double = GenRegistry.RegGetValue("MapWorks", RegKey, "StaWid", 9.0)
        Dim StaLen As Double = GenRegistry.RegGetValue("MapWorks", RegKey, "StaLen", 19.0)
        Dim StrWid As Double = GenRegistry.RegGetValue("MapWorks", RegKey, "StrWid", 0.0)
        '
        Cancel = False
        While Cancel = False
            '
            ' Display Mode
            '
            Msg = "DS> Angle:" & StaAng & "°"
            ' Length, width and stripe are shown to one decimal, while the angle is shown as
            ' stored, so the echoed line reflects the values the next layout will use.
            Msg = Msg & ", Length:" & StaLen.ToString("0.0")
            Msg = Msg & ", Width:" & StaWid.ToString("0.0")
            Msg = Msg & ", Stripe:" & StrWid.ToString("0.0")
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "", True)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, Msg, True)
            '
            ' Prompt
            '
            Dim ParkOpts As New PromptKeywordOptions(vbCrLf & "DS> Option ")
            ' Only these four keywords are offered at the prompt; Double and Single both fall
            ' through to the drawing branch in Case Else.
            ParkOpts.Keywords.Add("Double")
            ParkOpts.Keywords.Add("Params")
            ParkOpts.Keywords.Add("Report")
            ParkOpts.Keywords.Add("Single")
            ' The last drawing method used becomes the prompt default, so repeated layouts keep
            ' the same style.
            ParkOpts.Keywords.Default = DrwMth
            ParkOpts.AllowNone = True
            Dim ParkRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(ParkOpts)
            ' Any other status, such as a cancel, ends the loop and leads to saving the settings.
            If ParkRes.Status = PromptStatus.OK Or _
               ParkRes.Status = PromptStatus.Keyword Then
                '
                Select Case ParkRes.StringResult.ToUpper
                    '
                    Case "LENGTH"
                        '
                        Dim LenOpts As New PromptDoubleOptions(vbCrLf & "DS> Stall Length:")
                        ' Each single-value prompt offers the current value as its default and
                        ' changes the setting only on an OK result, so cancelling leaves it as it
                        ' was.
                        LenOpts.DefaultValue = StaLen
                        Dim LenRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(LenOpts)
                        If LenRes.Status = PromptStatus.OK Then
                            StaLen = LenRes.Value
                        End If
                        '
                        ' Parameters
                        '
                    Case "PARAMS"
                        ' The dialog is centred over the editor window: with a window top of 100,
                        ' height 800 and a dialog 300 high, Top becomes 100 + (800 - 300) / 2 =
                        ' 350.
                        Dim PrmRec As Rectangle = SupExtEditor.WindowsRect(SupExtEditor.ActEdt)
                        Dim PrmDia As New DrwParkCls
                        PrmDia.Top = PrmRec.Top + (PrmRec.Height - PrmDia.Height) / 2
                        PrmDia.Left = PrmRec.Left + (PrmRec.Width - PrmDia.Width) / 2
                        ' The angle goes to a text box as a whole number and is parsed back as an
                        ' integer, so only whole-degree angles survive a trip through the dialog.
                        PrmDia.StaAng.Text = GenDouble.ToInteger(StaAng)
                        PrmDia.StaLen.Value = StaLen
                        PrmDia.StaWid.Value = StaWid
                        PrmDia.StrWid.Value = StrWid
                        Application.ShowModalDialog(PrmDia)
                        ' Values are copied back only when the dialog closes with OK; any other
                        ' result keeps the previous settings.
                        If PrmDia.DialogResult = DialogResult.OK Then
                            StaAng = GenStrings.ToInteger(PrmDia.StaAng.Text)
                            StaLen = PrmDia.StaLen.Value
                            StaWid = PrmDia.StaWid.Value
                            StrWid = PrmDia.StrWid.Value
                        End If
                        ' The dialog is disposed here because it is shown modally and then read
                        ' after it closes.
                        PrmDia.Dispose()
                        PrmDia = Nothing
                        '
                        ' Report on Stalls
                        '
                    Case "REPORT"
                        Dim SetPrm As SelectionFilter
                        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Parking Blocks ...")
                        ' The filter joins all its conditions with AND: block inserts, an
                        ' anonymous-style block name, and DSMW_XDATA extended data, which matches
                        ' what the drawing branch writes.
                        Dim SetFlt As New List(Of TypedValue)
                        With SetFlt
                            .Add(New TypedValue(CInt(DxfCode.Operator), "<AND"))
                            .Add(New TypedValue(CInt(DxfCode.Start), "INSERT"))
                            ' The backquote escapes the asterisk in the AutoCAD wildcard, so this
                            ' matches block names that begin with a literal *U, the prefix used
                            ' for anonymous blocks.
                            .Add(New TypedValue(CInt(DxfCode.BlockName), "`*U*"))
                            .Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "DSMW_XDATA"))
                            .Add(New TypedValue(CInt(DxfCode.Operator), "AND>"))
                        End With
                        SetPrm = New SelectionFilter(SetFlt.ToArray)
                        Dim SetSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SetPrm)
                        If SetSel.Status = PromptStatus.OK Then
                            ' The transaction is needed to open the selected inserts for reading;
                            ' it is committed after the report, as nothing in it has been changed.
                            Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                                ' Each grid row is one layout with its stall count, style, length,
                                ' width and area, followed by a separator row and a totals row;
                                ' the Tag carries the report title.
                                Using DGV As New DataGridView
                                    DGV.AllowUserToAddRows = False
                                    DGV.RowHeadersVisible = False
                                    DGV.Columns.Add("COL000", "Stalls")
                                    DGV.Columns.Add("COL001", "Style")
                                    DGV.Columns.Add("COL002", "Length")
                                    DGV.Columns.Add("COL003", "Width")
                                    DGV.Columns.Add("COL004", "Area")
                                    DGV.Tag = "Parking Report"
                                    '
                                    Dim Area As Double
                                    Dim Stalls As Integer
                                    Dim TotArea As Double = 0.0
                                    Dim TotStalls As Integer = 0
                                    '
                                    ' Examine Blocks
                                    '
                                    Dim SetIds As ObjectId() = SetSel.Value.GetObjectIds
                                    For Each SetId As ObjectId In SetIds
                                        ' The filter guarantees each selected object is an insert,
                                        ' so the direct cast to BlockReference holds for every id.
                                        Dim SetBlk As BlockReference = DirectCast(SetId.GetObject(OpenMode.ForRead), BlockReference)
                                        Dim SetDic As Dictionary(Of String, String) = _
                                            SupExtEntity.GetExtended(SetBlk, "DSMW_XDATA")
                                        '
                                        For Each SetPair As KeyValuePair(Of String, String) In SetDic
                                            ' Keys are compared in upper case, so the AREA and
                                            ' STALLS values are found whatever case they were
                                            ' stored in.
                                            If SetPair.Key.ToUpper = "AREA" Then
                                                Area = GenStrings.ToDouble(SetPair.Value)
                                            ElseIf SetPair.Key.ToUpper = "STALLS" Then
                                                Stalls = GenStrings.ToInteger(SetPair.Value)
                                            End If
                                        Next
                                        '
                                        ' Accumulate
                                        '
                                        If Stalls > 0 And Area > 0.0 Then
                                            ' A row is added, and counted in the totals, only when
                                            ' both the stall count and the area are positive.
                                            DGV.Rows.Add(Stalls.ToString, SetDic("STYLE"), _
                                                         SetDic("LENGTH"), SetDic("WIDTH"), _
                                                         Area.ToString("0.000"))
                                            TotArea = TotArea + Area
                                            TotStalls = TotStalls + Stalls
                                        End If
                                    Next
                                    '
                                    ' Total Report
                                    '
                                    DGV.Rows.Add(StrDup(8, "-"), StrDup(8, "-"), _
                                                 StrDup(8, "-"), StrDup(8, "-"), StrDup(8, "-"))
                                    ' Totals sum only the rows that passed the positive check:
                                    ' blocks tagged with 8 and 4 stalls give a total of 12.
                                    DGV.Rows.Add(TotStalls.ToString, "", "", "", TotArea.ToString("0.000"))
                                    '
                                    ' DataGrid
                                    '
                                    SupExtDataGrid.PromptOutput(DGV)
                                End Using
                                Tx.Commit()
                            End Using
                        End If
                        '
                        ' Stripe
                        '
                    Case "STRIPE"
                        ' Stripe width is passed later as the polyline width of every stall line;
                        ' 0.0 gives plain thin lines.
                        Dim WidOpts As New PromptDoubleOptions(vbCrLf & "DS> Stripe Width:")
                        WidOpts.DefaultValue = StrWid
                        Dim WidRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(WidOpts)
                        If WidRes.Status = PromptStatus.OK Then
                            StrWid = WidRes.Value
                        End If
                        '
                        ' Width
                        '
                    Case "WIDTH"
                        Dim WidOpts As New PromptDoubleOptions(vbCrLf & "DS> Stall Width:")
                        WidOpts.DefaultValue = StaWid
                        Dim WidRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(WidOpts)
                        If WidRes.Status = PromptStatus.OK Then
                            StaWid = WidRes.Value
                        End If
                        '
                        ' Park with specified parameters
                        '
                    Case Else
                        ' Reaching here with Double or Single stores that method, which controls
                        ' the stall layout below and is saved on exit.
                        DrwMth = ParkRes.StringResult
                        Dim ParkBeg As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> First Point:")
                        ' The second point prompt uses the first as its base point, so the user
                        ' sees a rubber-band line along the edge being drawn.
                        Dim ParkBegPpr As PromptPointResult = SupExtEditor.ActEdt.GetPoint(ParkBeg)
                        If ParkBegPpr.Status = PromptStatus.OK Then
                            Dim ParkEnd As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Second Point:")
                            ParkEnd.UseBasePoint = True
                            ParkEnd.BasePoint = ParkBegPpr.Value
                            Dim ParkEndPpr As PromptPointResult = SupExtEditor.ActEdt.GetPoint(ParkEnd)
                            If ParkEndPpr.Status = PromptStatus.OK Then
                                ' ParkSeg holds the edge and every stall line, and ParkPts holds
                                ' one point where each stall line starts on the edge.
                                Dim ParkSeg As List(Of Segment), ParkPts As List(Of Point3d)
                                ParkPts = New List(Of Point3d)
                                ParkSeg = New List(Of Segment)
                                ' The edge direction and length come from the two picks, but all
                                ' geometry is built from the origin, since the finished block is
                                ' inserted at the first point.
                                Dim EdgAng As Double = SupExtMath.Azimuth(ParkBegPpr.Value, ParkEndPpr.Value)
                                Dim EdgLen As Double = SupExtMath.Distance(ParkBegPpr.Value, ParkEndPpr.Value, False)
                                Dim BrkPnt As Point3d = New Point3d
                                ' The first segment is the parking edge itself, from the origin
                                ' out along the edge direction for its full length.
                                Dim BrkAzm As Point3d = SupExtMath.PntPolar(BrkPnt, EdgAng, EdgLen, Double.MinValue)
                                ParkSeg.Add(New Segment(BrkPnt, BrkAzm))
                                '
                                ' parking line at an angle to the original line?
                                '
                                Dim LineInc As Double = StaWid
                                ' At 90 degrees the step along the edge is simply the stall width;
                                ' any other angle needs a longer step so the angled lines stay a
                                ' stall width apart.
                                If StaAng.Equals(90.0) = False Then
                                    Dim AngBeg As Point3d = New Point3d
                                    ' A stall line is built from the origin at the stall angle and
                                    ' then offset left by the stall width at both of its ends.
                                    Dim AngAzm As Point3d = SupExtMath.PntPolar(New Point3d, StaAng, StaLen, Double.MinValue)
                                    ' Left Projection of Edge a specified distance
                                    Dim LnePnt As Point3d = SupExtPoint3d.PointLeft(New Point3d, AngAzm, 0, StaWid)
                                    Dim LenPnt As Point3d = SupExtPoint3d.PointLeft(New Point3d, AngAzm, StaLen, StaWid)
                                    ' The offset line is intersected with the axis through the
                                    ' origin and (0, 100, 0); the Y value of AngBeg after the call
                                    ' is taken as the step along the edge.
                                    Dim LnePrj As Integer = SupExtMath.PntIntDirDir(New Point3d, New Point3d(0, 100.0, 0), LnePnt, LenPnt, AngBeg)
                                    LineInc = AngBeg.Y
                                End If
                                '
                                ' Step along the line to create the parking spaces
                                '
                                Dim StlInc As Point3d
                                Dim StlBeg As Point3d, StlEnd As Point3d
                                ' Stall lines start one step in from the first point and not at
                                ' the point itself; with width 9 and an edge of 40 they fall at 9,
                                ' 18, 27 and 36.
                                For ParkAlong As Double = StaWid To EdgLen Step LineInc
                                    ' A stall line within 0.1 of the edge end is skipped, so an
                                    ' edge of 36.05 with a step of 9 gets lines at 9, 18 and 27
                                    ' only.
                                    If GenDouble.FuzzEqual(ParkAlong, EdgLen, 0.1) = False Then
                                        StlInc = SupExtMath.PntPolar(BrkPnt, EdgAng, ParkAlong, Double.MinValue)
                                        ParkPts.Add(StlInc)
                                        ' Single draws one line per step, turned from the edge
                                        ' direction by the stall angle, so all stalls lie on one
                                        ' side of the edge.
                                        If DrwMth = "Single" Then
                                            StlEnd = SupExtMath.PntPolar(StlInc, EdgAng + StaAng, StaLen, Double.MinValue)
                                            ParkSeg.Add(New Segment(StlInc, StlEnd))
                                        ElseIf DrwMth = "Double" Then
                                            Dim StlRt1 As Point3d = New Point3d
                                            Dim StlRt2 As Point3d = New Point3d
                                            ' Double draws two opposite lines per step, one at the
                                            ' stall angle and one 180 degrees beyond it; the sign
                                            ' of the angle depends on whether the edge direction
                                            ' is below 180.
                                            If EdgAng < 180 Then
                                                StlRt1 = SupExtMath.PntPolar(StlInc, EdgAng + StaAng, StaLen, Double.MinValue)
                                                StlRt2 = SupExtMath.PntPolar(StlInc, EdgAng + StaAng + 180, StaLen, Double.MinValue)
                                            Else
                                                StlRt1 = SupExtMath.PntPolar(StlInc, EdgAng - StaAng, StaLen, Double.MinValue)
                                                StlRt2 = SupExtMath.PntPolar(StlInc, EdgAng - StaAng + 180, StaLen, Double.MinValue)
                                            End If
                                            ParkSeg.Add(New Segment(StlInc, StlRt1))
                                            ParkSeg.Add(New Segment(StlInc, StlRt2))
                                        End If
                                    End If
                                Next ParkAlong
                                '
                                ' Report
                                '
                                Dim PrkSpaces As Integer = CInt(Math.Floor(EdgLen / LineInc))
                                ' Stalls are the whole number of steps that fit in the edge, and
                                ' the area is the edge length times the stall depth measured
                                ' across the edge: a 40 edge at 90 degrees with length 19 gives 4
                                ' stalls and 760.0, and at 60 degrees about 658.2.
                                Dim PrkArea As Double = EdgLen * StaLen * Math.Sin(StaAng * Math.PI / 180.0)
                                ' Double puts stalls on both sides, so the count and area double:
                                ' 8 stalls and 1520.0 for the same 40 edge at 90 degrees.
                                If DrwMth = "Double" Then
                                    PrkSpaces = PrkSpaces * 2
                                    PrkArea = PrkArea * 2.0
                                End If
                                '
                                ' Draw
                                '
                                Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                                    '
                                    ' Initialize
                                    '
                                    Dim BlkRec As BlockTableRecord
                                    ' Model space is opened for write because the new insert is
                                    ' appended to it inside this transaction.
                                    Dim MdlSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                    Dim ParkBlk As BlockReference
                                    '
                                    ' Create Parking BlockTableRecord
                                    '
                                    BlkRec = SupExtDatabase.BlockAddAnon(SupExtDatabase.ActDbs)
                                    '
                                    ' Parking Segments
                                    '
                                    For Each CurLin As Segment In ParkSeg
                                        ' Every segment, the edge included, becomes a polyline
                                        ' with the stripe width in the new anonymous block.
                                        SupExtBlockRec.AddPolyline(BlkRec, CurLin.BegPnt, CurLin.EndPnt, StrWid)
                                    Next
                                    '
                                    ' Parking Points
                                    '
                                    For Each CurPnt As Point3d In ParkPts
                                        ' A point is placed where each stall line meets the edge,
                                        ' matching the positions stepped along above.
                                        SupExtBlockRec.AddPoint(BlkRec, CurPnt)
                                    Next
                                    '
                                    ' Insert Parking Block
                                    '
                                    ParkBlk = SupExtBlockRec.AddInsert(MdlSpc, BlkRec, ParkBegPpr.Value, 1.0, 0.0, Nothing)
                                    '
                                    ' Add XDATA
                                    '
                                    Dim ParkDic As New Dictionary(Of String, String)
                                    ' These five values are what Report reads back; Stalls and
                                    ' Area must be positive for a block to count in its totals.
                                    ParkDic.Add("Stalls", PrkSpaces.ToString)
                                    ParkDic.Add("Style", DrwMth)
                                    ParkDic.Add("Length", StaLen.ToString("0.0"))
                                    ParkDic.Add("Width", StaWid.ToString("0.0"))
                                    ParkDic.Add("Area", PrkArea.ToString("0.000"))
                                    ' The data is written under the DSMW_XDATA application name,
                                    ' which the Report selection filter requires, before the
                                    ' transaction commits.
                                    SupExtEntity.SetExtended(ParkBlk, ParkDic, "DSMW_XDATA")
                                    Tx.Commit()
                                End Using
                                ' The screen is refreshed so the new block shows before the next
                                ' prompt.
                                SupExtEditor.ActEdt.UpdateScreen()
                            End If
                        End If
                End Select
            Else
                ' Ending the loop here is the only way out of the command.
                Cancel = True
            End If
        End While
        ' Settings are saved only after the loop ends, so changes made during the command are kept
        ' for the next run.
        GenRegistry.RegPutValue("MapWorks", RegKey, "DrwEdg", DrwEdg)
        GenRegistry.RegPutValue("MapWorks", RegKey, "DrwMth", DrwMth)
        GenRegistry.RegPutValue("MapWorks", RegKey, "StaAng", StaAng)
        GenRegistry.RegPutValue("MapWorks", RegKey, "StaWid", StaWid)
        GenRegistry.RegPutValue("MapWorks", RegKey, "StaLen", StaLen)
        GenRegistry.RegPutValue("MapWorks", RegKey, "StrWid", StrWid)
    End Sub
End Module
