' Builds new survey points from intersections of picked lines, directions and distances, or from
' left and right offsets along a baseline; it also lists selected points or chains aligned
' dimensions through them in nearest-first order. The intersection commands share one path: picks
' and prompts feed the geometry helpers, temporary graphics show the candidate result, optional
' elevation and description prompts fill a SurveyPoint, and Add stores it. Each prompt is nested,
' so a cancel at any step falls through to the transaction commit without creating a point.
' PntPmtElv and PntPmtDes are shared switches that decide whether the intersection commands ask
' for elevation and description.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp
Imports DotNetSupp.GenFormat
Partial Public Module PntCmdUtils
    ''' <summary>
    ''' Intersects the line through the first two picked points with the line through the second
    ''' two. Each line is drawn as temporary graphics once both of its ends are known, and a point
    ''' is created only when PntIntDirDir returns a positive count.
    ''' </summary>
    Public Sub Isect4Points()
        SetCommandHelp(ActEdt(), MapSystem.APPNAME & "Point Intersect of Four Points")
        ' The transaction wraps every prompt and is committed even after an early cancel, because
        ' a cancel just skips the nested blocks. DrawClear runs after the Using block closes and
        ' removes the temporary lines and dot.
        Using LocTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim PikVtx1 As PickPoint = SelectPoint("DS> Base Point One:", Nothing)
            If PikVtx1.ValPik Then
                Dim PikVtx2 As PickPoint = SelectPoint("DS> Ending Point One:", PikVtx1.PntLoc)
                If PikVtx2.ValPik Then
                    DrawLine(ActEdt(), PikVtx1.PntLoc, PikVtx2.PntLoc, 1)
                    Dim PikVtx3 As PickPoint = SelectPoint("DS> Base Point Two:", Nothing)
                    If PikVtx3.ValPik Then
                        Dim PikVtx4 As PickPoint = SelectPoint("DS> Ending Point Two:", PikVtx3.PntLoc)
                        If PikVtx4.ValPik Then
                            DrawLine(ActEdt(), PikVtx3.PntLoc, PikVtx4.PntLoc, 1)
                            Dim IscPnt As Point3d
                            ' IscPnt is filled through the ByRef argument. A result of zero or
                            ' less ends the command with no point and no message.
                            If PntIntDirDir(PikVtx1.PntLoc, PikVtx2.PntLoc, PikVtx3.PntLoc, PikVtx4.PntLoc, IscPnt) > 0 Then
                                DrawDot(ActEdt(), IscPnt, 10)
                                Dim ValPnt As New SurveyPoint
                                ' Elevation is asked only when the shared PntPmtElv switch is on.
                                ' A skipped or cancelled prompt leaves Elevation as New
                                ' SurveyPoint set it.
                                If PntPmtElv Then
                                    Dim OptPntElv As New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                                    Dim ResPntElv As PromptDoubleResult = ActEdt.GetDouble(OptPntElv)
                                    If ResPntElv.Status = PromptStatus.OK Then
                                        ValPnt.Elevation = ResPntElv.Value
                                    End If
                                End If
                                ' The description follows the same rule: PntPmtDes gates the
                                ' prompt, and only an OK result writes RawDescription.
                                If PntPmtDes Then
                                    Dim OptPntDes As New PromptStringOptions(vbCrLf & "DS> Point Description:")
                                    Dim ResPntDes As PromptResult = ActEdt.GetString(OptPntDes)
                                    If ResPntDes.Status = PromptStatus.OK Then
                                        ValPnt.RawDescription = ResPntDes.StringResult
                                    End If
                                End If
                                Dim ValLst As New List(Of SurveyPoint)
                                ' The point number comes from GetNext, and northing and easting
                                ' are the Y and X of the intersection. The intersection's Z is not
                                ' copied into the point.
                                ValPnt.Point = GetNext.ToString
                                ValPnt.Northing = IscPnt.Y
                                ValPnt.Easting = IscPnt.X
                                ValLst.Add(ValPnt)
                                ' Add receives a one-item list. A returned collection shorter than
                                ' the input means the point was not stored, and that is the only
                                ' failure reported here.
                                If Add(ValLst, True, "").Count < ValLst.Count Then
                                    EchoString(ActEdt(), "DS> Error Creating One or More Points !!!", True)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            'Close Transaction
            LocTrns.Commit()
        End Using
        DrawClear(ActEdt())
    End Sub
    ''' <summary>
    ''' Intersects two directions, each given as a base point plus an angle picked or typed from
    ''' that point. Both angles are converted with Math2Azimuth, so DrawArrow and PntPolar receive
    ''' the same kind of value that Azimuth returns elsewhere in the module.
    ''' </summary>
    Public Sub IsectBrgBrg()
        SetCommandHelp(ActEdt(), MapSystem.APPNAME & "Point Intersect of Bearing-Bearing")
        Using LocTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LocBas1 As PickPoint = SelectPoint("DS> Base Point One:", Nothing)
            If LocBas1.ValPik Then
                Dim DirLoc1 As New PromptAngleOptions(vbCrLf & "DS> Direction One:")
                DirLoc1.BasePoint = LocBas1.PntLoc
                ' With UseBasePoint set, the angle rubber-bands from the picked base. UseAngleBase
                ' False makes GetAngle return the angle without the drawing's ANGBASE applied,
                ' before Math2Azimuth converts it.
                DirLoc1.UseBasePoint = True
                DirLoc1.UseAngleBase = False
                Dim DirRes1 As PromptDoubleResult = ActEdt.GetAngle(DirLoc1)
                If DirRes1.Status = PromptStatus.OK Then
                    Dim AziDir1 As Double = GenMath.Math2Azimuth(DirRes1.Value)
                    DrawArrow(ActEdt(), LocBas1.PntLoc, AziDir1, 10)
                    Dim LocBas2 As PickPoint = SelectPoint("DS> Base Point Two:", Nothing)
                    If LocBas2.ValPik Then
                        Dim DirLoc2 As New PromptAngleOptions(vbCrLf & "DS> Direction Two:")
                        DirLoc2.BasePoint = LocBas2.PntLoc
                        DirLoc2.UseBasePoint = True
                        DirLoc2.UseAngleBase = False
                        Dim DirRes2 As PromptDoubleResult = ActEdt.GetAngle(DirLoc2)
                        If DirRes2.Status = PromptStatus.OK Then
                            Dim IscPnt As Point3d = Point3d.Origin
                            Dim AziDir2 As Double = GenMath.Math2Azimuth(DirRes2.Value)
                            DrawArrow(ActEdt(), LocBas2.PntLoc, AziDir2, 10)
                            ' Each direction becomes a second point 100 units out from its base,
                            ' so the same four-point PntIntDirDir used by Isect4Points can
                            ' intersect the two directions.
                            Dim EndLoc1 As Point3d = PntPolar(LocBas1.PntLoc, AziDir1, 100.0, Double.MinValue)
                            Dim EndLoc2 As Point3d = PntPolar(LocBas2.PntLoc, AziDir2, 100.0, Double.MinValue)
                            ' As in Isect4Points, a non-positive result ends the command silently.
                            If PntIntDirDir(LocBas1.PntLoc, EndLoc1, LocBas2.PntLoc, EndLoc2, IscPnt) > 0 Then
                                DrawDot(ActEdt(), IscPnt, 10)
                                Dim ValPnt As New SurveyPoint
                                If PntPmtElv Then
                                    Dim OptPntElv As New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                                    Dim ResPntElv As PromptDoubleResult = ActEdt.GetDouble(OptPntElv)
                                    If ResPntElv.Status = PromptStatus.OK Then
                                        ValPnt.Elevation = ResPntElv.Value
                                    End If
                                End If
                                If PntPmtDes Then
                                    Dim OptPntDes As New PromptStringOptions(vbCrLf & "DS> Point Description:")
                                    Dim ResPntDes As PromptResult = ActEdt.GetString(OptPntDes)
                                    If ResPntDes.Status = PromptStatus.OK Then
                                        ValPnt.RawDescription = ResPntDes.StringResult
                                    End If
                                End If
                                ' Point building and the Add check are the same as in
                                ' Isect4Points; only the source of IscPnt differs.
                                Dim ValLst As New List(Of SurveyPoint)
                                ValPnt.Point = GetNext.ToString
                                ValPnt.Northing = IscPnt.Y
                                ValPnt.Easting = IscPnt.X
                                ValLst.Add(ValPnt)
                                If Add(ValLst, True, "").Count < ValLst.Count Then
                                    EchoString(ActEdt(), "DS> Error Creating One or More Points !!!", True)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            'Close Transaction
            LocTrns.Commit()
        End Using
        DrawClear(ActEdt())
    End Sub
    ''' <summary>
    ''' Intersects a direction from one base point with a circle of given radius around a second
    ''' point, which can meet it in zero, one or two places. When there are two, the user picks near
    ''' the wanted one.
    ''' </summary>
    Public Sub IsectBrgDis()
        SetCommandHelp(ActEdt(), MapSystem.APPNAME & "Point Intersect of Bearing-Distance")
        Using LocTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LocBas1 As PickPoint = SelectPoint("DS> Base Point:", Nothing)
            If LocBas1.ValPik Then
                Dim DirLoc1 As New PromptAngleOptions(vbCrLf & "DS> Direction:")
                DirLoc1.BasePoint = LocBas1.PntLoc
                DirLoc1.UseBasePoint = True
                DirLoc1.UseAngleBase = False
                Dim DirRes1 As PromptDoubleResult = ActEdt.GetAngle(DirLoc1)
                If DirRes1.Status = PromptStatus.OK Then
                    Dim AziDir1 As Double = GenMath.Math2Azimuth(DirRes1.Value)
                    DrawArrow(ActEdt(), LocBas1.PntLoc, AziDir1, 10)
                    Dim LocRad2 As PickPoint = SelectPoint("DS> Radial Point:", Nothing)
                    If LocRad2.ValPik Then
                        Dim DisLoc2 As New PromptDistanceOptions(vbCrLf & "DS> Radial Distance:")
                        DisLoc2.UseBasePoint = True
                        DisLoc2.BasePoint = LocRad2.PntLoc
                        ' Because the radial point is the base, the radius can be typed or shown
                        ' by picking a second point.
                        Dim DisRes2 As PromptDoubleResult = ActEdt.GetDistance(DisLoc2)
                        If DisRes2.Status = PromptStatus.OK Then
                            Dim ValPnt As New SurveyPoint
                            ' NxtDid records that ValLoc holds a settled location. The point
                            ' prompts and Add run only when it is True.
                            Dim NxtDid As Boolean = False
                            DrawDot(ActEdt(), LocRad2.PntLoc, 10)
                            ' The direction is extended 32000 units to give PntIntDirDis its
                            ' second point.
                            Dim EndLoc1 As Point3d = PntPolar(LocBas1.PntLoc, AziDir1, 32000.0, Double.MinValue)
                            Dim IscNum As Integer
                            Dim IscPt1 As Point3d
                            Dim IscPt2 As Point3d
                            Dim ValLoc As Point3d
                            ' IscNum is the number of hits written into IscPt1 and IscPt2. Only 1
                            ' and 2 are handled; any other value is reported as no intersection.
                            IscNum = PntIntDirDis(LocBas1.PntLoc, EndLoc1, LocRad2.PntLoc, DisRes2.Value, IscPt1, IscPt2)
                            If IscNum = 1 Then
                                ' A single hit is accepted without a further prompt, and an arrow
                                ' from the radial point shows it.
                                DrawArrow(ActEdt(), LocRad2.PntLoc, Azimuth(LocRad2.PntLoc, IscPt1), 10)
                                ValLoc = IscPt1
                                NxtDid = True
                            ElseIf IscNum = 2 Then
                                ' Both candidates are marked and given an arrow from the radial
                                ' point, so the user can tell them apart before picking.
                                GrMarker(IscPt1, 1)
                                GrMarker(IscPt2, 1)
                                GrArrow(LocRad2.PntLoc, Azimuth(LocRad2.PntLoc, IscPt1), 1)
                                GrArrow(LocRad2.PntLoc, Azimuth(LocRad2.PntLoc, IscPt2), 1)
                                Dim PicPrv As New PromptPointOptions(vbCrLf & "DS> Pick Near Desired Point:")
                                Dim ResPrv As PromptPointResult = ActEdt.GetPoint(PicPrv)
                                If ResPrv.Status = PromptStatus.OK Then
                                    ' The candidate nearer to the pick wins, and an exact tie goes
                                    ' to IscPt1 because the test is <=. For example, a pick at
                                    ' (0,0) with candidates at (3,4) and (6,8) gives distances 5
                                    ' and 10 and selects IscPt1. A cancelled pick leaves NxtDid
                                    ' False, so nothing is created and no message appears.
                                    ValLoc = IIf(Distance(ResPrv.Value, IscPt1, False) <= Distance(ResPrv.Value, IscPt2, False), IscPt1, IscPt2)
                                    NxtDid = True
                                End If
                            Else
                                EchoString(ActEdt(), "DS> No Intersection Found !!!", True)
                            End If
                            ' From here the flow matches the other intersection commands, except
                            ' that the point is built from ValLoc.
                            If NxtDid Then
                                If PntPmtElv Then
                                    Dim OptPntElv As New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                                    Dim ResPntElv As PromptDoubleResult = ActEdt.GetDouble(OptPntElv)
                                    If ResPntElv.Status = PromptStatus.OK Then
                                        ValPnt.Elevation = ResPntElv.Value
                                    End If
                                End If
                                If PntPmtDes Then
                                    Dim OptPntDes As New PromptStringOptions(vbCrLf & "DS> Point Description:")
                                    Dim ResPntDes As PromptResult = ActEdt.GetString(OptPntDes)
                                    If ResPntDes.Status = PromptStatus.OK Then
                                        ValPnt.RawDescription = ResPntDes.StringResult
                                    End If
                                End If
                                Dim ValLst As New List(Of SurveyPoint)
                                ValPnt.Point = GetNext.ToString
                                ValPnt.Northing = ValLoc.Y
                                ValPnt.Easting = ValLoc.X
                                ValLst.Add(ValPnt)
                                If Add(ValLst, True, "").Count < ValLst.Count Then
                                    EchoString(ActEdt(), "DS> Error Creating Point !!!", True)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            'Close Transaction
            LocTrns.Commit()
        End Using
        DrawClear(ActEdt())
    End Sub
    ''' <summary>
    ''' Intersects two circles, each drawn around a base point with its own distance as the radius.
    ''' </summary>
    Public Sub IsectDisDis()
        SetCommandHelp(ActEdt(), MapSystem.APPNAME & "Point Intersect of Distance-Distance")
        Using LocTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LocBas1 As PickPoint = SelectPoint("DS> Base Point One:", Nothing)
            If LocBas1.ValPik Then
                Dim DisLoc1 As New PromptDistanceOptions(vbCrLf & "DS> Distance One:")
                DisLoc1.UseBasePoint = True
                DisLoc1.BasePoint = LocBas1.PntLoc
                Dim DisRes1 As PromptDoubleResult = ActEdt.GetDistance(DisLoc1)
                If DisRes1.Status = PromptStatus.OK Then
                    Dim LocBas2 As PickPoint = SelectPoint("DS> Base Point Two:", Nothing)
                    If LocBas2.ValPik Then
                        Dim DisLoc2 As New PromptDistanceOptions(vbCrLf & "DS> Distance Two:")
                        DisLoc2.UseBasePoint = True
                        DisLoc2.BasePoint = LocBas2.PntLoc
                        Dim DisRes2 As PromptDoubleResult = ActEdt.GetDistance(DisLoc2)
                        If DisRes2.Status = PromptStatus.OK Then
                            Dim IscAct As Boolean
                            Dim IscPt1 As Point3d
                            Dim IscPt2 As Point3d
                            ' IscAct False covers every case where PntIntDisDis reports no
                            ' solution. There is no single-hit branch as in IsectBrgDis, so the
                            ' user is always asked to pick when the call succeeds.
                            IscAct = PntIntDisDis(LocBas1.PntLoc, DisRes1.Value, LocBas2.PntLoc, DisRes2.Value, IscPt1, IscPt2)
                            If IscAct Then
                                GrMarker(IscPt1, 1)
                                GrMarker(IscPt2, 1)
                                ' Arrows run from each base point to each candidate, four in all,
                                ' so both radii are visible for both solutions.
                                GrArrow(LocBas1.PntLoc, Azimuth(LocBas1.PntLoc, IscPt1), 1)
                                GrArrow(LocBas1.PntLoc, Azimuth(LocBas1.PntLoc, IscPt2), 1)
                                GrArrow(LocBas2.PntLoc, Azimuth(LocBas2.PntLoc, IscPt1), 1)
                                GrArrow(LocBas2.PntLoc, Azimuth(LocBas2.PntLoc, IscPt2), 1)
                                Dim PicPrv As New PromptPointOptions(vbCrLf & "DS> Pick Near Desired Point:")
                                Dim ResPrv As PromptPointResult = ActEdt.GetPoint(PicPrv)
                                If ResPrv.Status = PromptStatus.OK Then
                                    Dim ValPnt As New SurveyPoint
                                    ' Uses the same nearest-to-pick rule as IsectBrgDis, with ties
                                    ' going to IscPt1. A cancelled pick creates nothing.
                                    Dim IscLoc As Point3d = IIf(Distance(ResPrv.Value, IscPt1, False) <= Distance(ResPrv.Value, IscPt2, False), IscPt1, IscPt2)
                                    If PntPmtElv Then
                                        Dim OptPntElv As New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                                        Dim ResPntElv As PromptDoubleResult = ActEdt.GetDouble(OptPntElv)
                                        If ResPntElv.Status = PromptStatus.OK Then
                                            ValPnt.Elevation = ResPntElv.Value
                                        End If
                                    End If
                                    If PntPmtDes Then
                                        Dim OptPntDes As New PromptStringOptions(vbCrLf & "DS> Point Description:")
                                        Dim ResPntDes As PromptResult = ActEdt.GetString(OptPntDes)
                                        If ResPntDes.Status = PromptStatus.OK Then
                                            ValPnt.RawDescription = ResPntDes.StringResult
                                        End If
                                    End If
                                    Dim ValLst As New List(Of SurveyPoint)
                                    ValPnt.Point = GetNext.ToString
                                    ValPnt.Northing = IscLoc.Y
                                    ValPnt.Easting = IscLoc.X
                                    ValLst.Add(ValPnt)
                                    If Add(ValLst, True, "").Count < ValLst.Count Then
                                        EchoString(ActEdt(), "DS> Error Creating Point !!!", True)
                                    End If
                                End If
                            Else
                                EchoString(ActEdt(), "DS> No Intersection Found !!!", True)
                            End If
                        End If
                    End If
                End If
            End If
            'Close Transaction
            LocTrns.Commit()
        End Using
        DrawClear(ActEdt())
    End Sub
    ''' <summary>
    ''' Orders the selected points into a path by stepping each time to the nearest unvisited point,
    ''' starting from a picked location. It then draws an aligned dimension between each consecutive
    ''' pair.
    ''' </summary>
    Public Sub LabelNear()
        SetCommandHelp(ActEdt(), "Label Points in Sort Order")
        ' Selection happens before any transaction is opened. An empty selection ends the command
        ' without further prompts.
        Dim ValPts As List(Of SurveyPoint) = SelectPoints("")
        If ValPts.Count > 0 Then
            Dim ValLoc As Point3d
            Dim OptPnt As New PromptPointOptions(vbCrLf & "DS> Pick Near Starting Point: ")
            Dim ResPnt As PromptPointResult = ActEdt.GetPoint(OptPnt)
            If ResPnt.Status = PromptStatus.OK Then
                Dim LocBeg As Point3d
                Dim StpBeg As Boolean
                Dim SrtLst As New List(Of Point3d)
                Dim StpInx As List(Of Integer)
                Dim PntInx As Integer
                Dim PntDis As Double
                Dim CtrDis As Double
                Dim CurPnt As SurveyPoint
                LocBeg = ResPnt.Value
                StpBeg = False
                ' StpInx holds the indices already placed in SrtLst, so each point is used once.
                ' The While loop stops on the first pass that finds no unused index.
                StpInx = New List(Of Integer)
                While Not StpBeg
                    PntInx = -1
                    PntDis = Double.MaxValue
                    ' Each pass is a linear search, so n points take about n squared distance
                    ' checks. The strict < keeps the lowest index when two points are equally
                    ' near. For example, starting near (0,0) with points at x = 5, 2 and 9 on the
                    ' X axis gives the order 2, 5, 9.
                    For I = 0 To ValPts.Count - 1
                        If Not StpInx.Contains(I) Then
                            CurPnt = ValPts(I)
                            ':Compare Distance
                            CtrDis = LocBeg.DistanceTo(CurPnt.Location, False)
                            If CtrDis < PntDis Then
                                ValLoc = CurPnt.Location
                                PntInx = I
                                PntDis = CtrDis
                            End If
                        End If
                    Next
                    If PntInx > -1 Then
                        StpInx.Add(PntInx)
                        SrtLst.Add(ValLoc)
                        ' The next search starts from the point just taken, not from the original
                        ' pick.
                        LocBeg = ValLoc
                    Else
                        StpBeg = True
                    End If
                End While
                ' A single point forms no pair, so no transaction is opened and no dimension is
                ' made.
                If SrtLst.Count > 1 Then
                    Using LocTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim LocBtr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        Dim LocDim As AlignedDimension
                        Dim Itm1 As Integer
                        Dim Itm2 As Integer
                        ' Only consecutive pairs are dimensioned, so n sorted points give n-1
                        ' dimensions and the chain never closes back to its start. The example
                        ' above yields dimensions 2 to 5 and 5 to 9.
                        For Itm1 = 0 To SrtLst.Count - 2
                            Itm2 = Itm1 + 1
                            LocDim = LocBtr.AddDimAli(SrtLst(Itm1), SrtLst(Itm2), "")
                            ' Dimse1 and Dimse2 suppress both extension lines. Turning off Dimtih
                            ' and Dimtoh aligns the text with the dimension line instead of
                            ' forcing it horizontal, whether the text sits inside or outside.
                            LocDim.Dimse1 = True
                            LocDim.Dimse2 = True
                            LocDim.Dimtih = False
                            LocDim.Dimtoh = False
                        Next
                        LocTrn.Commit()
                    End Using
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Prints one line per selected point, giving the number, northing, easting, elevation and full
    ''' description.
    ''' </summary>
    Public Sub List()
        SetCommandHelp(ActEdt(), MapSystem.APPNAME & "List Points")
        Using LocTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ValPts As List(Of SurveyPoint) = SelectPoints("")
            If ValPts.Count > 0 Then
                ' LUPREC is the drawing's linear units precision. FormatStr turns it into the
                ' format string used for all three coordinates.
                Dim NumFmt As String = FormatStr(CInt(ApplicationServices.Application.GetSystemVariable("LUPREC")), True)
                For Each ValPnt As SurveyPoint In ValPts
                    EchoString(ActEdt(), String.Format("{0}  {1}  {2}  {3}  {4}", ValPnt.Point, ValPnt.Northing.ToString(NumFmt), ValPnt.Easting.ToString(NumFmt), ValPnt.Elevation.ToString(NumFmt), ValPnt.FullDescription), True)
                Next
            End If
            'Close Transaction
            LocTrn.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Creates points at left and right perpendicular offsets from stations along the baseline
    ''' between two picked points. It keeps asking for stations until the station prompt is answered
    ''' with Enter or cancelled, then adds every collected point in one call.
    ''' </summary>
    Public Sub Offset()
        SetCommandHelp(ActEdt(), MapSystem.APPNAME & "Create Points By Offset From Baseline")
        Using LocTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim PikVtx1 As PickPoint = SelectPoint("DS> Begin Point:", Nothing)
            If PikVtx1.ValPik Then
                Dim PikVtx2 As PickPoint = SelectPoint("DS> Ending Point:", PikVtx1.PntLoc)
                If PikVtx2.ValPik Then
                    ' The azimuth and the three lengths are computed once. Only the azimuth is
                    ' used afterwards; the slope, horizontal and vertical values are only echoed,
                    ' and the slope and horizontal calls differ only in the last argument of
                    ' Distance.
                    Dim BasAzi As Double = Azimuth(PikVtx1.PntLoc, PikVtx2.PntLoc)
                    Dim BasSlp As Double = Distance(PikVtx1.PntLoc, PikVtx2.PntLoc, True)
                    Dim BasHrz As Double = Distance(PikVtx1.PntLoc, PikVtx2.PntLoc, False)
                    Dim BasVrt As Double = PikVtx2.PntLoc.Z - PikVtx1.PntLoc.Z
                    EchoString(ActEdt(), "(" & PikVtx1.PntNam & ">" & PikVtx2.PntNam & ")  S:" & BasSlp.ToString("0.000") & "  H:" & BasHrz.ToString("0.000") & "  V:" & BasVrt.ToString("0.000"), True)
                    Dim RtnVal As List(Of SurveyPoint) = New List(Of SurveyPoint)
                    ' ExtPar ends the Do loop. RtnVal collects offset points from every station,
                    ' so Add runs only once at the end.
                    Dim ExtPar As Boolean = False
                    'Loop Until Extract Point Complete
                    DrawClear(ActEdt())
                    Do
                        Dim OptDis As New PromptDistanceOptions(vbCrLf & "DS> Horizontal Distance:")
                        ' AllowNone lets Enter return PromptStatus.None, which, like a cancel,
                        ' reaches the Else branch and ends the loop.
                        OptDis.AllowNone = True
                        OptDis.UseBasePoint = True
                        OptDis.BasePoint = PikVtx1.PntLoc
                        Dim ResDis As PromptDoubleResult = ActEdt.GetDistance(OptDis)
                        If ResDis.Status = PromptStatus.OK Then
                            ':Get Point on Line
                            Dim CurLoc As Point3d = PntPolar(PikVtx1.PntLoc, BasAzi, ResDis.Value, Double.MinValue)
                            Dim CurAzi As Double
                            ' Temporary graphics drawn with color -1 come in matching pairs. The
                            ' baseline line, the marker and each side arrow are issued again after
                            ' their prompt, and the last GrDraw call in the loop repeats this one.
                            GrDraw(PikVtx1.PntLoc, CurLoc, -1, False)
                            ' CurAzi is the back azimuth. Adding 90 gives the left side and 270
                            ' gives the right, relative to travel from begin to end. For example,
                            ' BasAzi 30 gives CurAzi 210, left 300 and right 480, which points the
                            ' same way as 120.
                            CurAzi = BasAzi + 180.0
                            GrMarker(CurLoc, -1)
                            GrArrow(CurLoc, CurAzi + 90.0, -1)
                            Dim OptLft As New PromptDistanceOptions(vbCrLf & "DS> Left Offset:")
                            OptLft.AllowNone = True
                            OptLft.UseBasePoint = True
                            OptLft.BasePoint = CurLoc
                            Dim ResLft As PromptDoubleResult = ActEdt.GetDistance(OptLft)
                            ' Enter or cancel at either offset prompt skips only that side. The
                            ' loop still goes on to ask for the next station.
                            If ResLft.Status = PromptStatus.OK Then
                                Dim VtxLft As Point3d = PntPolar(CurLoc, CurAzi + 90.0, ResLft.Value, Double.MinValue)
                                Dim NewPnt As New SurveyPoint
                                ' Offset points carry the literal "<Auto>" as their number instead
                                ' of a GetNext value. Their elevation is taken from the station's
                                ' Z rather than from a prompt.
                                NewPnt.Point = "<Auto>"
                                NewPnt.Northing = VtxLft.Y
                                NewPnt.Easting = VtxLft.X
                                NewPnt.Elevation = CurLoc.Z
                                NewPnt.RawDescription = ""
                                DrawDot(ActEdt(), NewPnt.Location, 10)
                                RtnVal.Add(NewPnt)
                            End If
                            ' Repeats the left-side marker and arrow calls made before the left
                            ' prompt, then issues the right-side pair, which is repeated again
                            ' after the right prompt.
                            GrMarker(CurLoc, -1)
                            GrArrow(CurLoc, CurAzi + 90.0, -1)
                            GrMarker(CurLoc, -1)
                            GrArrow(CurLoc, CurAzi + 270.0, -1)
                            Dim OptRit As New PromptDistanceOptions(vbCrLf & "DS> Right Offset:")
                            OptRit.AllowNone = True
                            OptRit.UseBasePoint = True
                            OptRit.BasePoint = CurLoc
                            Dim ResRit As PromptDoubleResult = ActEdt.GetDistance(OptRit)
                            If ResRit.Status = PromptStatus.OK Then
                                Dim VtxRit As Point3d = PntPolar(CurLoc, CurAzi + 270.0, ResRit.Value, Double.MinValue)
                                Dim NewPnt As New SurveyPoint
                                NewPnt.Point = "<Auto>"
                                NewPnt.Northing = VtxRit.Y
                                NewPnt.Easting = VtxRit.X
                                NewPnt.Elevation = CurLoc.Z
                                NewPnt.RawDescription = ""
                                DrawDot(ActEdt(), NewPnt.Location, 10)
                                RtnVal.Add(NewPnt)
                            End If
                            GrMarker(CurLoc, -1)
                            GrArrow(CurLoc, CurAzi + 270.0, -1)
                            GrDraw(PikVtx1.PntLoc, CurLoc, -1, False)
                        Else
                            ExtPar = True
                        End If
                    Loop While Not ExtPar
                    ' Clears the DrawDot markers left at each created point before the points are
                    ' stored.
                    DrawClear(ActEdt())
                    ' One Add call covers all stations. If no offset was accepted, RtnVal is
                    ' empty, the counts match, and nothing is reported.
                    If Add(RtnVal, True, "").Count < RtnVal.Count Then
                        EchoString(ActEdt(), "DS> Error Creating One or More Points !!!", True)
                    End If
                End If
            End If
            'Close Transaction
            LocTrns.Commit()
        End Using
    End Sub
End Module
