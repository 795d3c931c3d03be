' Draws station labels along a chosen alignment curve as block references, and erases the labels
' left by an earlier run. On Load the form reads its saved settings and the alignment list.
' Choosing an alignment from the list, or picking one in the drawing, fills AliInf and the
' property grid. Accept_Click then uses AliInf and the form settings inside one transaction to
' erase old labels, insert tick and station blocks, and tag every new entity with xdata. That
' xdata, the app name plus the alignment curve's handle, is what the erase step matches on a later
' run; settings go to RegPutValue on close and come back from RegGetValue on load.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

Public Class AliStation


    ''' <summary>
    ''' Holds the alignment the labels are built for. AliLst_SelectedIndexChanged or AliPik_Click
    ''' sets it, and Accept_Click reads its curve id, name, start and end stations and total length.
    ''' </summary>
    Private AliInf As New Alignments.AlignInfo

    ''' <summary>
    ''' Registered xdata application name written onto every label; it is also the selection filter
    ''' used when old labels are erased.
    ''' </summary>
    Private Const AppNam As String = "DSMW_CENLABEL"
    ''' <summary>
    ''' Registry subkey for this form's saved settings, and the help topic passed to ShowHelp.
    ''' </summary>
    Private Const ObjKey As String = "AliStaCen"

    ''' <summary>
    ''' Builds all labels in one transaction: an optional erase of earlier labels, ticks at each
    ''' minor step, station labels at chosen geometry points, then xdata tagging and commit.
    ''' Stations are handled as a distance along the curve plus AliInf.BegSta. If anything throws
    ''' before Commit, disposing the transaction aborts it and the drawing is left unchanged.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        'VARIABLES
        Dim AliMajMrk As String = IIf(CenAli.Checked, "AliMajCen", "AliMajOfs")
        Dim AliMinMrk As String = "AliMinMrk"
        Dim AliStaLin As String = "AliStaLin"
        Dim AliStaOfs As String = "AliStaOfs"

        ' The minor interval sets the tick spacing, and the major interval decides which ticks get
        ' station text. The scale is applied to every inserted block on all three axes.
        Dim MinStp As Double = ToDouble(MinInt.Text)
        Dim MajStp As Double = ToDouble(MajInt.Text)
        Dim SclFac As Double = ToDouble(DrwScl.Text)

        ' The start and end stations are passed through RoundBy with the minor step, the end with
        ' the step negated. The regular tick loop runs between these two values; the true ends are
        ' added on their own.
        Dim MajBeg As Double = RoundBy(AliInf.BegSta, MinStp)
        Dim MajEnd As Double = RoundBy(AliInf.EndSta, 0 - MinStp)

        Using ModTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
            Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim AliCrv As Curve
            Dim BrkInf As List(Of Vertex3d)

            ' Old labels are first found by the xdata application name. They are then kept for
            ' erasing only if an xdata value names this alignment: an ASCII string equal to the
            ' upper-cased alignment name, or a handle equal to the alignment curve's. Labels of
            ' other alignments stay in the drawing.
            If DelOld.Checked Then
                'Old Label Data

                Dim OldSet As New List(Of ObjectId)

                Dim DelFlt As New List(Of TypedValue)
                DelFlt.Add(New TypedValue(1001, AppNam))
                Dim DelSfl As New SelectionFilter(DelFlt.ToArray)

                ' SelectAll with a 1001 filter returns only entities that carry xdata for AppNam.
                ' Value is Nothing when none match, and then the erase is skipped.
                Dim DelRes As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(DelFlt.ToArray))
                If Not DelRes.Value Is Nothing Then
                    Dim DelOid As ObjectId
                    Dim DelEnt As Entity
                    Dim DelTyp As ResultBuffer
                    For Each DelOid In DelRes.Value.GetObjectIds
                        DelEnt = DelOid.GetObject(OpenMode.ForRead)
                        DelTyp = DelEnt.GetXDataForApplication(AppNam)
                        For Each DelTvl As TypedValue In DelTyp
                            If DelTvl.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                If DelTvl.Value = AliInf.AliNam.ToUpper Then
                                    ' CheckAdd is used in both branches, because one entity can
                                    ' match on the name and also on the handle.
                                    CheckAdd(OldSet, DelOid)
                                End If
                            ElseIf DelTvl.TypeCode = DxfCode.ExtendedDataHandle Then
                                If HandleEquals(DelTvl, AliInf.HorOid) Then
                                    CheckAdd(OldSet, DelOid)
                                End If
                            End If
                        Next

                    Next

                    ' The erase happens inside this transaction, so it is rolled back with
                    ' everything else if the command fails before Commit.
                    ObjectErase(ActDbs, OldSet)
                End If

            End If

            'New Major/Minor Labels

            Dim GeoOid As New List(Of ObjectId)
            ' BrkInf is the vertex list of the alignment curve from GenFigures.GetData; the PI and
            ' vertex labels below walk through it.
            AliCrv = AliInf.HorOid.GetObject(OpenMode.ForRead)
            BrkInf = GenFigures.GetData(AliCrv)


            If LoadFromPath(MapDefault.GenDatFol, AliMajMrk) And _
                LoadFromPath(MapDefault.GenDatFol, AliMinMrk) Then
                Dim BrkLst As New List(Of Double)

                ' Station list: the exact start station, each minor step from MajBeg through
                ' MajEnd, then the exact end station. This way the curve ends always get a tick
                ' even when they are off the step. If a rounded value equals an end station, that
                ' station is listed twice and gets two blocks.
                BrkLst.Add(AliInf.BegSta)
                For WrkSta As Double = MajBeg To MajEnd Step MinStp
                    BrkLst.Add(WrkSta)
                Next
                BrkLst.Add(AliInf.EndSta)

                For Each WrkSta As Double In BrkLst
                    ' Any entry equal to the last one, the end station, is replaced by BegSta plus
                    ' the measured curve length. The distance handed to GetPointAtDist then
                    ' matches the curve's real length rather than the stored end station.
                    If WrkSta = BrkLst(BrkLst.Count - 1) Then
                        WrkSta = AliInf.TotLen + AliInf.BegSta
                    End If

                    ' Stations become curve distances by subtracting the start station. For
                    ' example, BegSta 1000 and station 1250 give a distance of 250 along the
                    ' curve.
                    Dim WrkDis As Double = WrkSta - AliInf.BegSta
                    Dim WrkPnt As Point3d = AliCrv.GetPointAtDist(WrkDis)
                    Dim WrkDir As Double = 0
                    ' Direction comes from a second point 0.1 units away on the curve. At the
                    ' start nothing lies behind, so the point ahead is used. In both branches the
                    ' first AngleMath argument is the point farther along, so the angle keeps the
                    ' same sense.
                    If WrkDis = 0 Then
                        WrkDir = AngleMath(SupExtCurve.PointAtDist(AliCrv, WrkDis + 0.1, True), WrkPnt)
                    Else
                        WrkDir = AngleMath(WrkPnt, SupExtCurve.PointAtDist(AliCrv, WrkDis - 0.1, True))
                    End If
                    Dim WrkBlk As String = ""

                    Dim StaTxt As New Dictionary(Of String, String)
                    ' Mod picks the major ticks. With MajStp 100, 1200 Mod 100 = 0 gives a major
                    ' label, while 1250 gives a minor one. Minor ticks get no attribute text.
                    If WrkSta Mod MajStp = 0 Then
                        WrkBlk = AliMajMrk
                        ' Centered labels turn 90 degrees from the curve and split the station
                        ' text. Format 0+00 turns 1250 into 12+50, so MAJOR gets 12 and MINOR gets
                        ' 50. Offset labels turn half a turn and show the whole 12+50 in STATION.
                        If CenAli.Checked Then
                            WrkDir += Math.PI * 1 / 2
                            Dim StaSts() As String = WrkSta.ToString("0+00").Split("+")
                            StaTxt.Add("MAJOR", StaSts(0))
                            StaTxt.Add("MINOR", StaSts(1))
                        Else
                            WrkDir += Math.PI
                            StaTxt.Add("STATION", WrkSta.ToString("0+00"))
                        End If
                    Else
                        WrkBlk = AliMinMrk
                    End If

                    ' When MapDefault.LblTxtOri is set and the azimuth from GenMath.Math2Azimuth
                    ' is over 180 degrees, the rotation turns a further half turn. This flips the
                    ' label to the opposite reading direction.
                    If MapDefault.LblTxtOri AndAlso GenMath.Math2Azimuth(WrkDir) > 180 Then
                        WrkDir += Math.PI
                    End If

                    ' The block definition is opened so its attribute definitions can be copied.
                    ' The reference is appended to model space before its attributes are added,
                    ' because AppendAttribute works on a reference that is already in the
                    ' database.
                    Dim WrkRec As BlockTableRecord = BlkTbl(WrkBlk).GetObject(OpenMode.ForRead, False)
                    Dim WrkRef As New BlockReference(WrkPnt, BlkTbl(WrkBlk))
                    Using (WrkRef)
                        WrkRef.SetDatabaseDefaults()
                        ' Every inserted object gets the form's scale, the DrwLay layer and
                        ' ByBlock color; the PI and station blocks below repeat these settings.
                        WrkRef.ScaleFactors = New Scale3d(SclFac, SclFac, SclFac)
                        WrkRef.LayerId = SupExtDatabase.LayerAdd(ActDbs, DrwLay.Text, -1)
                        WrkRef.ColorIndex = SupExtColor.ColorByBlock
                        WrkRef.Rotation = WrkDir

                        ModSpc.AppendEntity(WrkRef)
                        ModTrn.AddNewlyCreatedDBObject(WrkRef, True)

                        ' Each attribute definition in the block becomes an AttributeReference
                        ' placed through the reference's BlockTransform. Its text is replaced only
                        ' when the tag is a key in StaTxt; otherwise the definition's default text
                        ' stays.
                        If WrkRec.HasAttributeDefinitions Then
                            For Each BlkId As ObjectId In WrkRec
                                Dim WrkObj As Entity = ModTrn.GetObject(BlkId, OpenMode.ForWrite)
                                If TypeOf WrkObj Is AttributeDefinition Then
                                    Using WrkDef As AttributeDefinition = WrkObj
                                        Using WrkAtr As New AttributeReference

                                            WrkAtr.SetDatabaseDefaults()
                                            WrkAtr.SetAttributeFromBlock(WrkDef, WrkRef.BlockTransform)
                                            If StaTxt.ContainsKey(WrkAtr.Tag) Then
                                                WrkAtr.TextString = StaTxt(WrkAtr.Tag)
                                            End If
                                            WrkRef.AttributeCollection.AppendAttribute(WrkAtr)
                                            ModTrn.AddNewlyCreatedDBObject(WrkAtr, True)

                                        End Using
                                    End Using
                                End If
                            Next

                        End If

                        ' Collected ids receive the alignment xdata at the end, and that xdata is
                        ' what lets the erase step find them on the next run.
                        GeoOid.Add(WrkRef.ObjectId)

                    End Using

                Next

            End If

            Dim BasSta As Double = AliInf.BegSta

            ' Station labels need the AliStaLin block. The AliStaOfs block is optional and only
            ' gates the PI offset blocks and the tangent lines. StaInf pairs a curve distance, not
            ' a station, with one of the codes BP, EP, PC, PT, PI or PP.
            If LoadFromPath(MapDefault.GenDatFol, AliStaLin) Then

                Dim StaLinOk As Boolean = LoadFromPath(MapDefault.GenDatFol, AliStaOfs)

                Dim StaInf As New List(Of KeyValuePair(Of Double, String))
                ' Begin and end labels sit at distance 0 and at the curve's total length.
                If LabBen.Checked Then
                    StaInf.Add(New KeyValuePair(Of Double, String)(0, "BP"))
                    StaInf.Add(New KeyValuePair(Of Double, String)(AliInf.TotLen, "EP"))
                End If

                If LabPct.Checked Then
                    For Each WrkCit As KeyValuePair(Of Double, String) In CurveInfo(AliCrv)
                        ' CurveInfo codes are mapped so that BC becomes PC and every other code
                        ' becomes PT.
                        StaInf.Add(New KeyValuePair(Of Double, String)(WrkCit.Key, IIf(WrkCit.Value = "BC", "PC", "PT")))
                    Next
                End If

                If LabPis.Checked Or LabPip.Checked Or LabVtx.Checked Then

                    ' Each vertex is visited for both the PI and the PP checks. A nonzero bulge
                    ' converts to True, so only vertices that start an arc go through the PI
                    ' branch.
                    For BrkVtx As Integer = 0 To BrkInf.Count - 1

                        'PI LABELS
                        If BrkInf(BrkVtx).Bulge Then

                            ' ExtCurveX is built from the arc's start vertex, the next vertex and
                            ' the bulge, and CrvSol gates any use of its results. The PI station
                            ' is measured at ArcMid's distance along the alignment.
                            Using WrkCrv As New ExtCurveX(BrkInf(BrkVtx).Point, _
                                BrkInf(BrkVtx + 1).Point, BrkInf(BrkVtx).Bulge)
                                If WrkCrv.CrvSol Then
                                    Dim WrkDis As Double = AliCrv.GetDistAtPoint(WrkCrv.ArcMid)
                                    If LabPis.Checked Then
                                        Dim WrkPrs As Boolean = False
                                        For Each WrkSta As KeyValuePair(Of Double, String) In StaInf
                                            ' A distance within 1e-8 of one already listed is
                                            ' skipped, so the code added first wins. BP, EP, PC
                                            ' and PT are all added before any PI or PP.
                                            If FuzzEqual(WrkSta.Key, WrkDis, 0.00000001) Then
                                                WrkPrs = True
                                                Exit For
                                            End If
                                        Next
                                        If WrkPrs = False Then
                                            StaInf.Add(New KeyValuePair(Of Double, String)(WrkDis, "PI"))
                                        End If

                                    End If

                                    ' The offset block is placed at IntPnt with no rotation. Its
                                    ' STATION attribute shows the arc midpoint's station and
                                    ' OFFSET shows ExtDis to two decimals; other tags keep their
                                    ' defaults. Tags are compared upper-cased here, unlike the
                                    ' major tick attributes.
                                    If LabPip.Checked And StaLinOk Then
                                        Dim IntBlk As BlockTableRecord = BlkTbl(AliStaOfs).GetObject(OpenMode.ForRead, False)
                                        Dim IntRef As New BlockReference(WrkCrv.IntPnt, BlkTbl(AliStaOfs))
                                        Using (IntRef)
                                            IntRef.SetDatabaseDefaults()
                                            IntRef.ScaleFactors = New Scale3d(SclFac, SclFac, SclFac)
                                            IntRef.LayerId = SupExtDatabase.LayerAdd(ActDbs, DrwLay.Text, -1)
                                            IntRef.ColorIndex = SupExtColor.ColorByBlock

                                            ModSpc.AppendEntity(IntRef)
                                            ModTrn.AddNewlyCreatedDBObject(IntRef, True)

                                            If IntBlk.HasAttributeDefinitions Then
                                                For Each BlkId As ObjectId In IntBlk
                                                    Dim WrkObj As Entity = ModTrn.GetObject(BlkId, OpenMode.ForWrite)
                                                    If TypeOf WrkObj Is AttributeDefinition Then
                                                        Using WrkDef As AttributeDefinition = WrkObj
                                                            Using WrkAtr As New AttributeReference

                                                                WrkAtr.SetDatabaseDefaults()
                                                                WrkAtr.SetAttributeFromBlock(WrkDef, IntRef.BlockTransform)
                                                                If WrkAtr.Tag.ToUpper = "STATION" Then
                                                                    WrkAtr.TextString = Format(WrkDis + AliInf.BegSta, MapDefault.AliStaFmt)
                                                                ElseIf WrkAtr.Tag.ToUpper = "OFFSET" Then
                                                                    WrkAtr.TextString = WrkCrv.ExtDis.ToString("0.00")
                                                                End If
                                                                IntRef.AttributeCollection.AppendAttribute(WrkAtr)
                                                                ModTrn.AddNewlyCreatedDBObject(WrkAtr, True)

                                                            End Using
                                                        End Using
                                                    End If
                                                Next

                                            End If

                                            GeoOid.Add(IntRef.ObjectId)

                                        End Using

                                        ' Two lines run from the arc's begin and end points to
                                        ' IntPnt, drawing the tangents that meet at the PI. They
                                        ' go into GeoOid, so they are tagged and later erased
                                        ' together with the labels.
                                        Dim BegLin As New Line(WrkCrv.BegPnt, WrkCrv.IntPnt)
                                        BegLin.SetDatabaseDefaults()
                                        BegLin.LayerId = SupExtDatabase.LayerAdd(ActDbs, DrwLay.Text, -1)
                                        BegLin.ColorIndex = SupExtColor.ColorByBlock
                                        ModSpc.AppendEntity(BegLin)
                                        ModTrn.AddNewlyCreatedDBObject(BegLin, True)
                                        GeoOid.Add(BegLin.ObjectId)

                                        Dim EndLin As New Line(WrkCrv.EndPnt, WrkCrv.IntPnt)
                                        EndLin.SetDatabaseDefaults()
                                        EndLin.LayerId = SupExtDatabase.LayerAdd(ActDbs, DrwLay.Text, -1)
                                        EndLin.ColorIndex = SupExtColor.ColorByBlock
                                        ModSpc.AppendEntity(EndLin)
                                        ModTrn.AddNewlyCreatedDBObject(EndLin, True)
                                        GeoOid.Add(EndLin.ObjectId)

                                    End If


                                End If

                            End Using

                        End If

                        If LabVtx.Checked Then

                            ' Every vertex, arc or not, can get a PP label. For example, when
                            ' begin and end labels are on, a vertex at distance 0 already has BP,
                            ' so no PP is added there.
                            Dim WrkDis As Double = AliCrv.GetDistAtPoint(BrkInf(BrkVtx).Point)
                            Dim WrkPrs As Boolean = False
                            For Each WrkSta As KeyValuePair(Of Double, String) In StaInf
                                If FuzzEqual(WrkSta.Key, WrkDis, 0.00000001) Then
                                    WrkPrs = True
                                    Exit For
                                End If
                            Next
                            If WrkPrs = False Then
                                StaInf.Add(New KeyValuePair(Of Double, String)(WrkDis, "PP"))
                            End If

                        End If

                    Next


                End If

                ' Only non-negative distances are labelled. PI and PP have no template and keep
                ' the bare <Sta>, so they show just the station.
                For Each WrkStn As KeyValuePair(Of Double, String) In StaInf
                    Dim WrkSta As Double = WrkStn.Key
                    If WrkSta >= 0 Then
                        Dim WrkTxt As String = "<Sta>"
                        Select Case WrkStn.Value
                            Case "BP"
                                WrkTxt = TplBeg.Text
                            Case "EP"
                                WrkTxt = TplEnd.Text
                            Case "PC"
                                WrkTxt = TplCub.Text
                            Case "PT"
                                WrkTxt = TplCue.Text
                        End Select

                        Dim WrkPnt As Point3d = SupExtCurve.PointAtDist(AliCrv, WrkSta, True)

                        Dim WrkBlk As BlockTableRecord = BlkTbl(AliStaLin).GetObject(OpenMode.ForRead, False)
                        Dim WrkRef As New BlockReference(WrkPnt, BlkTbl(AliStaLin))

                        Using (WrkRef)
                            WrkRef.SetDatabaseDefaults()
                            WrkRef.ScaleFactors = New Scale3d(SclFac, SclFac, SclFac)
                            WrkRef.LayerId = SupExtDatabase.LayerAdd(ActDbs, DrwLay.Text, -1)
                            WrkRef.ColorIndex = SupExtColor.ColorByBlock
                            ' Rotation uses the same 0.1 probe as the ticks: normally the point
                            ' behind, and at distance 0 the point ahead plus a half turn to keep
                            ' the same sense. A final quarter turn then stands the label across
                            ' the curve.
                            WrkRef.Rotation = SupExtMath.AngleMath(WrkPnt, SupExtCurve.PointAtDist(AliCrv, IIf(WrkSta = 0, WrkSta + 0.1, WrkSta - 0.1), True))
                            If WrkSta = 0 Then
                                WrkRef.Rotation += Math.PI
                            End If
                            WrkRef.Rotation += +Math.PI * 1 / 2

                            ModSpc.AppendEntity(WrkRef)
                            ModTrn.AddNewlyCreatedDBObject(WrkRef, True)

                            If WrkBlk.HasAttributeDefinitions Then
                                For Each BlkId As ObjectId In WrkBlk
                                    Dim WrkObj As Entity = ModTrn.GetObject(BlkId, OpenMode.ForWrite)
                                    If TypeOf WrkObj Is AttributeDefinition Then
                                        Using WrkDef As AttributeDefinition = WrkObj
                                            Using WrkAtr As New AttributeReference

                                                WrkAtr.SetDatabaseDefaults()
                                                WrkAtr.SetAttributeFromBlock(WrkDef, WrkRef.BlockTransform)
                                                ' Every attribute of the station block receives the
                                                ' same text. With BegSta 1000 and a PC at distance
                                                ' 250, the template PC:<Sta> becomes PC: followed by
                                                ' 1250 in MapDefault.AliStaFmt.
                                                WrkAtr.TextString = WrkTxt.Replace("<Sta>", Format(WrkSta + AliInf.BegSta, MapDefault.AliStaFmt))
                                                WrkRef.AttributeCollection.AppendAttribute(WrkAtr)
                                                ModTrn.AddNewlyCreatedDBObject(WrkAtr, True)

                                            End Using
                                        End Using
                                    End If
                                Next

                            End If

                            GeoOid.Add(WrkRef.ObjectId)

                        End Using

                    End If

                Next

            End If

            'Tag Xdata

            RegAppAdd(ActDbs, AppNam)

            ' The app name is registered before any xdata that uses it is written. One buffer,
            ' holding the app name and the curve's handle as code 1005, is assigned to every
            ' collected entity. A later run's erase step matches these entities by that handle.
            Using DatRes As New ResultBuffer
                DatRes.Add(New TypedValue(1001, AppNam))
                DatRes.Add(New TypedValue(1005, AliInf.HorOid.Handle))

                Dim OidEnt As Entity
                For Each OidTmp As ObjectId In GeoOid
                    OidEnt = OidTmp.GetObject(OpenMode.ForWrite)
                    OidEnt.XData = DatRes
                Next

            End Using

            ' Commit makes the erase and all inserts permanent together. The form closes
            ' afterwards even when no blocks could be loaded.
            ModTrn.Commit()

        End Using

        Me.Close()

    End Sub

    ''' <summary>
    ''' Reloads AliInf by the listed name and fills the start and end boxes and the property grid.
    ''' It also enables Accept, which is how Accept becomes usable after Load selects the first
    ''' entry. The transaction is needed because HorOid.GetObject requires one to be open.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged

        Using ModTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            AliInf = Alignments.GetInfo(AliLst.Text)
            Dim AliCrv As Entity = AliInf.HorOid.GetObject(OpenMode.ForRead)

            BegSta.Text = Format(AliInf.BegSta, "0.00")
            EndSta.Text = Format(AliInf.EndSta, "0.00")

            WrkGrd.Rows.Clear()
            WrkGrd.Rows.Add(New Object() {"Name:", AliInf.AliNam})
            WrkGrd.Rows.Add(New Object() {"BegSta:", AliInf.BegSta.ToString(MapDefault.AliStaFmt)})
            WrkGrd.Rows.Add(New Object() {"EndSta:", AliInf.EndSta.ToString(MapDefault.AliStaFmt)})
            WrkGrd.Rows.Add(New Object() {"Points:", AliInf.NumPts})
            WrkGrd.Rows.Add(New Object() {"Length:", AliInf.TotLen.ToString("0.00")})
            ' The elevation, northing and easting ranges come from the Z, Y and X of the
            ' alignment's extents box.
            WrkGrd.Rows.Add(New Object() {"ElvMin:", AliInf.ExtBox.MinPoint.Z.ToString("0.00")})
            WrkGrd.Rows.Add(New Object() {"ElvMax:", AliInf.ExtBox.MaxPoint.Z.ToString("0.00")})
            WrkGrd.Rows.Add(New Object() {"NorMin:", AliInf.ExtBox.MinPoint.Y.ToString("0.00")})
            WrkGrd.Rows.Add(New Object() {"NorMax:", AliInf.ExtBox.MaxPoint.Y.ToString("0.00")})
            WrkGrd.Rows.Add(New Object() {"EasMin:", AliInf.ExtBox.MinPoint.X.ToString("0.00")})
            WrkGrd.Rows.Add(New Object() {"EasMax:", AliInf.ExtBox.MaxPoint.X.ToString("0.00")})
            ' Clearing CurrentCell leaves no grid cell highlighted.
            WrkGrd.CurrentCell = Nothing

            Accept.Enabled = True

        End Using

    End Sub

    ''' <summary>
    ''' Lets the user pick an alignment in the drawing; AliInf changes only if the pick gives a
    ''' valid curve id. Setting AliLst.Text to a listed name can change the selection and so rerun
    ''' AliLst_SelectedIndexChanged, which reloads by name and refreshes the grid.
    ''' </summary>
    Private Sub AliPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliPik.Click

        Dim PntOpt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        PntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim PntRes As PromptEntityResult = ActEdt.GetEntity(PntOpt)
        If PntRes.Status = PromptStatus.OK Then
            Dim AliOid As ObjectId = PntRes.ObjectId
            Using ModTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim PikInf As Alignments.AlignInfo = Alignments.GetInfo(AliOid)
                If PikInf.HorOid.IsValid Then
                    AliInf = PikInf
                    AliLst.Text = AliInf.AliNam
                    EchoString(ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)
                End If
            End Using

        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Saves the form settings on every close, including Cancel and after Accept. MainForm_Load
    ''' reads them back under the same keys.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        RegPutValue("MapWorks", ObjKey, "MajInt", MajInt.Text)
        RegPutValue("MapWorks", ObjKey, "MinInt", MinInt.Text)
        RegPutValue("MapWorks", ObjKey, "DrwLay", DrwLay.Text)
        RegPutValue("MapWorks", ObjKey, "CenAli", CenAli.Checked)
        RegPutValue("MapWorks", ObjKey, "OfsPar", OfsPar.Checked)
        RegPutValue("MapWorks", ObjKey, "LabBen", LabBen.Checked)
        RegPutValue("MapWorks", ObjKey, "LabPct", LabPct.Checked)
        RegPutValue("MapWorks", ObjKey, "LabPis", LabPis.Checked)
        RegPutValue("MapWorks", ObjKey, "LabPip", LabPip.Checked)
        RegPutValue("MapWorks", ObjKey, "LabVtx", LabVtx.Checked)
        RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
        RegPutValue("MapWorks", ObjKey, "DrwScl", DrwScl.Text)
        RegPutValue("MapWorks", ObjKey, "TplBeg", TplBeg.Text)
        RegPutValue("MapWorks", ObjKey, "TplEnd", TplEnd.Text)
        RegPutValue("MapWorks", ObjKey, "TplCub", TplCub.Text)
        RegPutValue("MapWorks", ObjKey, "TplCue", TplCue.Text)

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        ' Each setting falls back to the default given here when no saved value exists. The scale
        ' default is the current TEXTSIZE.
        MajInt.Text = RegGetValue("MapWorks", ObjKey, "MajInt", "100.0")
        MinInt.Text = RegGetValue("MapWorks", ObjKey, "MinInt", "50.0")
        DrwLay.Text = RegGetValue("MapWorks", ObjKey, "DrwLay", "Alignment")
        DrwScl.Text = RegGetValue("MapWorks", ObjKey, "DrwScl", Format(GetSystemVariable("TEXTSIZE"), "0.00"))
        CenAli.Checked = RegGetValue("MapWorks", ObjKey, "CenAli", True)
        OfsPar.Checked = RegGetValue("MapWorks", ObjKey, "OfsPar", False)
        LabBen.Checked = RegGetValue("MapWorks", ObjKey, "LabBen", True)
        LabPct.Checked = RegGetValue("MapWorks", ObjKey, "LabPct", True)
        LabPis.Checked = RegGetValue("MapWorks", ObjKey, "LabPis", False)
        LabPip.Checked = RegGetValue("MapWorks", ObjKey, "LabPip", False)
        LabVtx.Checked = RegGetValue("MapWorks", ObjKey, "LabVtx", False)
        DelOld.Checked = RegGetValue("MapWorks", ObjKey, "DelOld", True)

        TplBeg.Text = RegGetValue("MapWorks", ObjKey, "TplBeg", "BP:<Sta>")
        TplEnd.Text = RegGetValue("MapWorks", ObjKey, "TplEnd", "EP:<Sta>")
        TplCub.Text = RegGetValue("MapWorks", ObjKey, "TplCub", "PC:<Sta>")
        TplCue.Text = RegGetValue("MapWorks", ObjKey, "TplCue", "PT:<Sta>")

        Using ModTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            ' Setting SelectedIndex to 0 raises AliLst_SelectedIndexChanged, so AliInf is loaded
            ' and Accept enabled before the user can click it. With no alignments, Accept stays
            ' disabled.
            Dim AliLst As List(Of String) = Alignments.GetList
            If AliLst.Count > 0 Then
                Me.AliLst.Items.AddRange(AliLst.ToArray)
                Me.AliLst.SelectedIndex = 0
            Else
                Accept.Enabled = False
            End If

            ' DrwLay lists the drawing's layers, but any typed name is also passed as is to
            ' LayerAdd during Accept.
            DrwLay.Items.AddRange(LayerList(ActDbs, False).ToArray)

        End Using

    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' This warning runs in Shown so it appears over the visible form.
        If AliLst.Items.Count = 0 Then
            MsgBox("No Alignments Defined!", vbExclamation + vbOKOnly, Me.Text)
            Accept.Enabled = False
        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' These toolbar handlers pass the property grid to export helpers: clipboard, spreadsheet,
    ''' browser print, word processor and a drawing table.
    ''' </summary>
    Private Sub TblCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        GenDataGrid.SendToClipboard(WrkGrd)
    End Sub

    Private Sub TblExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    Private Sub TblPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TblWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(WrkGrd, False)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SendToTable(WrkGrd)
    End Sub
End Class
