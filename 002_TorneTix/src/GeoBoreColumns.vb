' Builds borehole core-column drawings in AutoCAD from boreholes already placed in the drawing,
' from a dialog where the user lists cores in a sequence grid. On load, the dialog maps core names
' to borehole block references (WrkDic) and restores its settings from the registry. Choosing
' cores fills the field list with their data columns, and adding them writes name, offset and
' field rows into the grid. Accept works inside one transaction: it draws one block per grid row
' (hatched strata, outlines, labels and an optional elevation bar), recording an insertion basis
' in InsDic, then inserts every block into model space. The grid can be saved to and loaded from a
' .ccs text file.
Imports System.Collections.Generic
Imports System.Data
Imports System.Diagnostics
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Public Class GeoBoreColumns

#Region " - Private Declarations "

    ''' <summary>
    ''' Set by the select-all and select-none handlers while they change many list selections, so
    ''' SelectedIndexChanged does not rebuild the field list once per item; each handler runs
    ''' FieldsUpdate once at the end instead.
    ''' </summary>
    Private IsInit As Boolean = False
    ''' <summary>
    ''' Used both as the registry section for this dialog's settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "GeoBorCol"
    ''' <summary>
    ''' Set only by picking a polyline in AliPik; CorAdd checks it, and while it is valid, newly
    ''' added rows get an empty offset instead of a computed one.
    ''' </summary>
    Private AliOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Core name to borehole block reference id, filled on load. Accept and FieldsUpdate index it
    ''' with names from the list or grid, so every such name must be a key, or the indexer throws
    ''' KeyNotFoundException.
    ''' </summary>
    Private WrkDic As Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' Filled during Accept's assembly phase and read in its insertion phase. Add throws on a
    ''' repeated block name, so each core name may appear only once in the grid; CorAdd's duplicate
    ''' check ensures this for rows it adds.
    ''' </summary>
    Private InsDic As New Dictionary(Of String, Point3d)

#End Region
#Region " - Local Event Methods "

    ''' <summary>
    ''' Runs two phases in one transaction: first it builds or rebuilds a block definition per grid
    ''' row with all geometry in elevation coordinates, then it inserts each block into model space.
    ''' Nothing is written unless the final Commit is reached.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim p1 As Double
        Dim p2 As Double
        Dim pm1 As Double
        Dim pm2 As Point3d
        Dim ptv As Point3d
        Dim GelElv As Double

        ' The code treats the grid's last row as the empty new-entry row (loops stop at RowCount -
        ' 2), so more than one row means at least one real entry.
        If SeqGrd.RowCount > 1 Then

            ' Parsed numbers are kept in the controls' Tag properties and used late-bound in the
            ' arithmetic below, so each text box is parsed only once per run.
            CorWid.Tag = GenStrings.ToDouble(CorWid.Text)
            ElvSiz.Tag = GenStrings.ToDouble(ElvSiz.Text)
            LabMin.Tag = GenStrings.ToDouble(LabMin.Text)
            LblSiz.Tag = GenStrings.ToDouble(LblSiz.Text)
            SclFac.Tag = GenStrings.ToDouble(SclFac.Text)

            ' Becomes the highest borehole top among the rows in offset mode; the insertion phase
            ' measures every block's drop from it. In borehole-position mode it stays unused.
            GelElv = Double.MinValue

            ' ============================================================
            ' get core width ' set 0.0 as median point of core box
            ' ------------------------------------------------------------

            p1 = 0.0 - CorWid.Tag / 2
            ' The core box spans p1 to p2, centred on x = 0; a width of 10 gives p1 = -5 and p2 =
            ' 5.
            p2 = 0.0 + CorWid.Tag / 2

            ' ============================================================
            ' get strata table and construct symbols ...
            ' ------------------------------------------------------------

            Dim StrDat As System.Data.DataTable = GeoBoreSupport.StrataTableGet(MapDefault.GeoCstFil)

            ' ============================================================
            ' Assembly Phase
            ' ------------------------------------------------------------

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Assembling: ", SeqGrd.RowCount)

            ' If anything throws before Commit, disposing the transaction discards every block
            ' change and insert made in this run.
            Using MyTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' ============================================================
                ' get model space to output
                ' ------------------------------------------------------------
                Dim MspRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                ' ============================================================
                ' cycle through core drilling listbox ...
                ' ------------------------------------------------------------

                Dim BtrTab As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)

                Dim BreName As String
                Dim BrgFld As String
                Dim IntFld As String
                Dim IntLst As List(Of String)

                Dim BrgRef As BlockReference
                Dim HolHdr As Dictionary(Of String, String)
                Dim HolDat As System.Data.DataTable

                Dim LabFnt As String
                Dim BlkNam As String
                Dim BlkId As ObjectId
                Dim BlkRec As BlockTableRecord
                Dim BorElv As Double
                Dim prtMtx As MText

                Dim MtxPnt As Point3d
                Dim MtxStr As String

                Dim pts As Point3d

                ' Stops one row short of RowCount to skip the new-entry row.
                For i As Integer = 0 To SeqGrd.RowCount - 2

                    ' ============================================================
                    ' get borehole name, coordinate, offset, fields ...
                    ' ------------------------------------------------------------

                    BreName = SeqGrd.Item(0, i).Value
                    ' Column 1 holds the horizontal offset as text, and column 2 holds the
                    ' comma-separated field names used for interval labels.
                    BrgFld = SeqGrd.Item(1, i).Value
                    IntFld = SeqGrd.Item(2, i).Value

                    ' ============================================================
                    ' create interval list of field names
                    ' ------------------------------------------------------------

                    IntLst = New List(Of String)
                    ' An empty field column leaves IntLst empty, which later suppresses all
                    ' interval labels for this hole.
                    If GenStrings.IsValid(IntFld) Then
                        IntLst.AddRange(IntFld.Split(","))
                    End If

                    ' ============================================================
                    ' get borehole header and data
                    ' ------------------------------------------------------------
                    BrgRef = WrkDic(BreName).GetObject(OpenMode.ForRead)
                    HolHdr = GeoBoreSupport.GetBoreHead(WrkDic(BreName))
                    HolDat = GeoBoreSupport.GetBoreData(WrkDic(BreName))

                    ' ============================================================
                    ' generate solid lines of core header and intervals ...
                    ' ------------------------------------------------------------

                    LabFnt = IIf(LblFnt.Text.Length > 0, "\f" & LblFnt.Text & ";", "")
                    ' One block per core name; running Accept again for the same core redefines
                    ' the same block instead of creating a second one.
                    BlkNam = "BORE_" & BreName

                    ' ============================================================
                    ' get z value from active citing coordinate and check existence of block
                    ' ------------------------------------------------------------

                    BorElv = BrgRef.Position.Z

                    BlkId = ObjectId.Null
                    BlkRec = Nothing
                    ' An existing definition is emptied and refilled rather than replaced, so
                    ' references already in the drawing show the new geometry.
                    If BtrTab.Has(BlkNam) = True Then
                        BlkId = BtrTab(BlkNam)
                        BlkRec = BlkId.GetObject(OpenMode.ForWrite)
                        SupExtBlockRec.EmptyContents(BlkRec, Nothing)
                    Else
                        BlkId = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, BlkNam)
                        BlkRec = BlkId.GetObject(OpenMode.ForWrite)
                    End If

                    ' With the origin at (0, top elevation), local y values equal real elevations.
                    ' The borehole top lands on the insertion point; for a top at 120, strata are
                    ' drawn downward from y = 120.
                    BlkRec.Origin = New Point3d(0.0, BorElv, 0.0)

                    ' The title sits 0.75 label heights above the top and is anchored
                    ' bottom-centre, so it grows upward away from the column.
                    MtxPnt = New Point3d(0.0, BorElv + LblSiz.Tag * 0.75, 0.0)

                    ' MText codes: \f sets the font when one is given, \H…x changes the height
                    ' factor, and \P starts a new line. The result is the core name at double
                    ' height over the top elevation with two decimals, e.g. "120.00".
                    MtxStr = LabFnt & "\H2.0x;" & _
                        BreName & "\P\H0.5x;" & _
                        BorElv.ToString("F2")

                    BlkId = SupExtBlockRec.AddMtext(BlkRec, MtxPnt, 0.0, AttachmentPoint.BottomCenter, MtxStr)
                    prtMtx = BlkId.GetObject(OpenMode.ForWrite)
                    ' The text height is applied after creation, so the \H factors above scale
                    ' relative to the label size.
                    prtMtx.TextHeight = LblSiz.Tag

                    ' pm1 tracks the top of the current stratum, starting at the borehole top and
                    ' dropping by each stratum's thickness. Rows are therefore drawn in table
                    ' order from the top down.
                    pm1 = BorElv
                    For j As Integer = 0 To HolDat.Rows.Count - 1

                        Dim LayStr As String = ""
                        Dim HatStr As String = "0"
                        Dim HatScl As Single = 1.0
                        Dim HatAng As Single = 0.0
                        Dim ColInd As Integer = 7
                        Dim Corcod As String = HolDat.Rows(j).Item("Code")
                        ' Linear search of the strata table by code; the first match wins. With no
                        ' match, the defaults stay, LayStr remains empty and the stratum gets no
                        ' hatch.
                        For k As Integer = 0 To StrDat.Rows.Count - 1
                            Dim GelCod As String = StrDat.Rows(k).Item("Code")
                            If GelCod = Corcod Then

                                LayStr = StrDat.Rows(k).Item("Fill")

                                ' A null Scale keeps 1.0. A null or empty Angle keeps 0; otherwise
                                ' the value is in degrees and is converted to radians for the
                                ' hatch.
                                If IsDBNull(StrDat.Rows(k).Item("Scale")) = False Then
                                    HatScl = StrDat.Rows(k).Item("Scale")
                                End If

                                If IsDBNull(StrDat.Rows(k).Item("Angle")) = False AndAlso GenStrings.IsValid(StrDat.Rows(k).Item("Angle").ToString) Then
                                    HatAng = GenMath.Deg2Rad(StrDat.Rows(k).Item("Angle"))
                                End If

                                ColInd = SupExtColor.String2Index(StrDat.Rows(k).Item("Color"))

                                ' The Layer column names the hatch layer; a null value keeps layer
                                ' "0".
                                If IsDBNull(StrDat.Rows(k).Item("Layer")) = False Then
                                    HatStr = StrDat.Rows(k).Item("Layer")
                                End If
                                Exit For
                            End If
                        Next

                        ' ============================================================
                        ' and now add layer, color and hatch ...
                        ' ------------------------------------------------------------

                        Dim ElvThk As Double = HolDat.Rows(j).Item("Thick")
                        ' Only strata whose matched Fill entry is a valid string are hatched.
                        If GenStrings.IsValid(LayStr) Then

                            ' Rectangle corners, anticlockwise from top-left. With p1 = -5, p2 =
                            ' 5, top 120 and thickness 2.5, they are (-5,120), (-5,117.5),
                            ' (5,117.5), (5,120).
                            Dim PtcLst As New List(Of Point3d)
                            PtcLst.Add(New Point3d(p1, pm1, 0.0))
                            PtcLst.Add(New Point3d(p1, pm1 - ElvThk, 0.0))
                            PtcLst.Add(New Point3d(p2, pm1 - ElvThk, 0.0))
                            PtcLst.Add(New Point3d(p2, pm1, 0.0))

                            Dim CHatch As Hatch

                            CHatch = SupExtBlockRec.AddHatch(BlkRec, PtcLst, LayStr, HatScl, HatAng, False, False)
                            ' The hatch goes on the layer named by the strata row, via LayerAdd on
                            ' the active database.
                            CHatch.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, HatStr, -1)
                            CHatch.ColorIndex = ColInd

                        End If
                        ' The depth advances whether or not the stratum was hatched, so later
                        ' strata stay at their true elevations.
                        pm1 = pm1 - ElvThk

                    Next

                    ' Second pass over the same rows: pm1 is reset to the top to draw the stratum
                    ' boundary lines and labels independently of the hatching pass.
                    pm1 = BorElv
                    pm2 = New Point3d(p1, BorElv, 0.0)
                    ptv = New Point3d(p2, BorElv, 0.0)

                    ' Horizontal line across the top of the core box at the borehole elevation.
                    Dim CorBot As ObjectId = SupExtBlockRec.AddLine(BlkRec, pm2, ptv)
                    Dim BotLin As Line = CorBot.GetObject(OpenMode.ForWrite)

                    ' After this loop, pm1 equals the bottom of the hole, which the side lines
                    ' below use.
                    For j As Integer = 0 To HolDat.Rows.Count - 1

                        Dim ElvThk As Double = HolDat.Rows(j).Item("Thick")
                        pm1 = pm1 - ElvThk

                        ' Labels are written only for strata at least LabMin thick and only when
                        ' fields were chosen; thinner strata still get their boundary line.
                        If ElvThk >= LabMin.Tag AndAlso IntLst.Count > 0 Then
                            Dim MtxLab As String = ""
                            For Each IntStr As String In IntLst
                                ' Field names that are not columns of this hole's data are
                                ' skipped. FieldsUpdate offers the union of columns over all
                                ' selected holes, so a field may be missing from some of them.
                                If HolDat.Columns.Contains(IntStr) Then MtxLab &= IIf(MtxLab.Length > 0, "  ", "") : MtxLab &= HolDat.Rows(j).Item(IntStr)
                            Next
                            ' The label sits 1.5 label heights right of the box, at mid-stratum.
                            ' With p2 = 5 and size 0.8, x = 6.2; a stratum from 120 to 117.5 gives
                            ' y = 118.75.
                            Dim MtxX As Double = p2 + LblSiz.Tag * 1.5
                            Dim MtxPt As New Point3d(MtxX, pm1 + (ElvThk / 2), 0.0)
                            Dim PrtTxt As ObjectId = SupExtBlockRec.AddMtext(BlkRec, MtxPt, 0.0, AttachmentPoint.MiddleLeft, LabFnt & MtxLab)
                            Dim LabMtx As MText = PrtTxt.GetObject(OpenMode.ForWrite)
                            LabMtx.TextHeight = LblSiz.Tag
                        End If

                        ' Bottom boundary of the current stratum, drawn at its new lower
                        ' elevation.
                        pm2 = New Point3d(p1, pm1, 0.0)
                        ptv = New Point3d(p2, pm1, 0.0)

                        Dim CorLin As ObjectId = SupExtBlockRec.AddLine(BlkRec, pm2, ptv)
                        Dim XLine As Line = CorLin.GetObject(OpenMode.ForWrite)

                    Next

                    ' Left and right sides run from the top to the final pm1. A hole with no data
                    ' rows gives zero-length sides at the top elevation.
                    pm2 = New Point3d(p1, BorElv, 0.0)
                    ptv = New Point3d(p1, pm1, 0.0)

                    Dim LinLef As ObjectId = SupExtBlockRec.AddLine(BlkRec, pm2, ptv)
                    Dim BorLef As Line = LinLef.GetObject(OpenMode.ForWrite)

                    pm2 = New Point3d(p2, BorElv, 0.0)
                    ptv = New Point3d(p2, pm1, 0.0)

                    Dim LinRig As ObjectId = SupExtBlockRec.AddLine(BlkRec, pm2, ptv)
                    Dim BorRig As Line = LinRig.GetObject(OpenMode.ForWrite)

                    ' ============================================================
                    ' generate elevation bar ...
                    ' ------------------------------------------------------------

                    If ElvBar.Checked = True Then

                        ' The interval is parsed here only, since it is needed only when the bar
                        ' is drawn.
                        ElvInt.Tag = GenStrings.ToDouble(ElvInt.Text)

                        ' All bar positions are left of the box in label-height units. With p1 =
                        ' -5 and size 0.8: label right edge -7.8, tick start -7.4, bar line -6.6.
                        Dim elvLeft As Double = p1 - LblSiz.Tag * 3.5
                        Dim elvText As Double = p1 - LblSiz.Tag * 3.0
                        Dim elvLine As Double = p1 - LblSiz.Tag * 2.0

                        Dim p3 As Double

                        ' Top and bottom are passed to RoundBy with the interval of opposite sign;
                        ' the vertical bar runs between the two results.
                        Dim elvTemp As Double = GenDouble.RoundBy(BorElv, 0 + ElvInt.Tag)
                        p3 = GenDouble.RoundBy(pm1, 0 - ElvInt.Tag)
                        SupExtBlockRec.AddLine(BlkRec, elvLine, elvTemp, elvLine, p3)

                        ' One tick and one whole-number label per interval step from p3 upward to
                        ' elvTemp; labels use F0, so decimals are dropped.
                        For pmi As Double = p3 To elvTemp Step ElvInt.Tag

                            SupExtBlockRec.AddLine(BlkRec, elvText, pmi, elvLine, pmi)

                            Dim p1e As Point3d = New Point3d(elvLeft, pmi, 0.0)
                            Dim TxtId As ObjectId = SupExtBlockRec.AddMtext(BlkRec, p1e, 0.0, AttachmentPoint.MiddleRight, pmi.ToString("F0"))
                            Dim ElvMtx As MText = TxtId.GetObject(OpenMode.ForWrite)
                            ' Tick labels use their own size setting, separate from the stratum
                            ' labels.
                            ElvMtx.TextHeight = ElvSiz.Tag

                        Next

                    End If

                    ' ============================================================
                    ' which insertion point should be used ?
                    ' ------------------------------------------------------------

                    If InsBor.Checked = False Then
                        ' Offset mode stores (offset, top elevation) and tracks the highest top;
                        ' the actual placement is computed later, once GelElv is known for all
                        ' rows. The other branch stores the borehole's own drawing position.
                        InsDic.Add(BlkNam, New Point3d(GenStrings.ToDouble(BrgFld), BorElv, 0.0))
                        GelElv = Math.Max(GelElv, BorElv)
                    Else
                        ' ============================================================
                        ' use active coordinate from side lock
                        ' ------------------------------------------------------------
                        InsDic.Add(BlkNam, BrgRef.Position)
                    End If

                    ' One progress step per grid row, matching the count passed to ProgressInit.
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                Next

                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                ' Read from the two insertion text boxes: the base point in offset mode, or an
                ' added offset in borehole-position mode.
                Dim PtfIns As New Point3d(GenStrings.ToDouble(Me.InsHor.Text), GenStrings.ToDouble(Me.InsVer.Text), 0.0)

                ' ============================================================
                ' Insertion Phase
                ' ------------------------------------------------------------

                Dim PtcIns As Point3d
                Dim MtcIns As String
                Dim InsRec As BlockTableRecord
                Dim BlkRef As BlockReference

                ' Uses the grid's row count as the total, while the loop steps once per InsDic
                ' entry.
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Inserting: ", SeqGrd.RowCount)

                For Each MyDict As KeyValuePair(Of String, Point3d) In InsDic

                    MtcIns = MyDict.Key
                    PtcIns = MyDict.Value

                    If InsBor.Checked = False Then
                        ' Offset mode scales offsets and elevation drops by SclFac from the base
                        ' point. Base (1000,500), offset 50, scale 10, highest top 120 and this
                        ' top 115 give (1500, 450), so the highest top sits level with the base.
                        p1 = CType(PtfIns.X + PtcIns.X * SclFac.Tag, Double)
                        p2 = CType(PtfIns.Y - (GelElv - PtcIns.Y) * SclFac.Tag, Double)
                    Else
                        ' Borehole-position mode places each block at the borehole's position
                        ' shifted by the typed offset, without scaling the position.
                        p1 = PtcIns.X + PtfIns.X
                        p2 = PtcIns.Y + PtfIns.Y
                    End If

                    InsRec = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, MtcIns, OpenMode.ForRead)
                    pts = New Point3d(p1, p2, 0.0)
                    ' The block itself is scaled by SclFac, so core width, text sizes and bar
                    ' spacing are multiplied by it in model space.
                    BlkRef = SupExtBlockRec.AddInsert(MspRec, InsRec, pts, SclFac.Tag, 0.0, Nothing)
                    ' Every inserted reference goes on the layer typed or chosen in LayNam,
                    ' through LayerAdd.
                    BlkRef.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayNam.Text, -1)
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                Next

                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                MyTrx.Commit()

            End Using

            ' The dialog closes only after a successful commit; the "Nothing to Do" branch keeps
            ' it open.
            Me.Close()

        Else
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Hides the dialog so the user can pick in the drawing. Only polylines are accepted (exact
    ''' class match), and the dialog is shown again whether or not the pick succeeds.
    ''' </summary>
    Private Sub AliPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliPik.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim Pro As New PromptEntityOptions(vbLf & "DS> Alignment Polyline:")
        Pro.SetRejectMessage(vbLf & "DS> Selection Error !")
        Pro.AddAllowedClass(GetType(Polyline), True)
        Dim Res As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Pro)
        If Res.Status = PromptStatus.OK Then
            Me.AliOid = Res.ObjectId
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Adds each selected core not already in the grid. Its field list is the selected field names
    ''' joined by commas, in list order, so reordering fields changes label order.
    ''' </summary>
    Private Sub CorAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CorAdd.Click
        If CorLst.SelectedItems.Count > 0 Then
            For Each CorNam As String In CorLst.SelectedItems
                Dim Cohit As Boolean = False
                For i As Integer = 0 To SeqGrd.RowCount - 2
                    If SeqGrd.Item(0, i).Value = CorNam Then
                        Cohit = True : Exit For
                    End If
                Next
                If Cohit = False Then
                    Dim CorFld As String = ""
                    For Each FldNam As String In FldLst.SelectedItems
                        CorFld &= IIf(CorFld.Length > 0, ",", "")
                        CorFld &= FldNam
                    Next
                    Dim CorBor As String = ""
                    If AliOid.IsValid = False Then
                        ' RowCount still includes the new-entry row and grows as rows are added,
                        ' so offsets step by DefOfs. One data row and DefOfs 50 gives "50.00" for
                        ' the next row.
                        CorBor = Format((SeqGrd.RowCount - 1) * GenStrings.ToDouble(DefOfs.Text), "0.00")
                    End If
                    SeqGrd.Rows.Add(CorNam, CorBor, CorFld)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Selects every listed core, suppressing per-item updates, then rebuilds the field list once.
    ''' </summary>
    Private Sub CorAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CorAll.Click
        Me.IsInit = True
        For i As Integer = 0 To CorLst.Items.Count - 1
            Me.CorLst.SetSelected(i, True)
        Next
        FieldsUpdate()
        Me.IsInit = False
    End Sub

    Private Sub CorLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CorLst.SelectedIndexChanged
        ' Skipped while a bulk select is running; CorAll and CorNon run their own single
        ' FieldsUpdate.
        If Not IsInit Then FieldsUpdate()
    End Sub

    Private Sub CorNon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CorNon.Click
        Me.IsInit = True
        For i As Integer = 0 To CorLst.Items.Count - 1
            Me.CorLst.SetSelected(i, False)
        Next
        FieldsUpdate()
        Me.IsInit = False
    End Sub

    ''' <summary>
    ''' Hides the dialog, lets the user select borehole inserts, and selects the matching cores in
    ''' the list.
    ''' </summary>
    Private Sub CorSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CorSel.Click

        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        Dim Flt As SelectionFilter
        Dim Lst As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Boreholes Process ...", True)
        ' Filters on entity type INSERT with extended data registered under
        ' GeoBoreSupport.GeoDatNam, so only borehole blocks carrying that application's data are
        ' selectable.
        Lst.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "INSERT"))
        Lst.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, GeoBoreSupport.GeoDatNam))
        Flt = New SelectionFilter(Lst.ToArray)

        Dim Res As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Flt)
        If Res.Status = PromptStatus.OK Then

            Dim Ols As New List(Of ObjectId)(Res.Value.GetObjectIds)
            Using MyTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each MyOid As ObjectId In Ols
                    Dim BrgRef As BlockReference = MyOid.GetObject(OpenMode.ForRead)
                    Dim BrgXda As Array = BrgRef.GetXDataForApplication(GeoBoreSupport.GeoDatNam).AsArray
                    ' Takes the second extended-data value as a string and keeps the part after
                    ' its last "¦" as the core name; it must equal a list entry once uppercased to
                    ' be selected.
                    Dim BrgCor As String = GenStrings.SplitLast(CType(BrgXda(1), Autodesk.AutoCAD.DatabaseServices.TypedValue).Value.ToString, "¦")
                    For i As Integer = 0 To CorLst.Items.Count - 1
                        If CorLst.Items(i) = BrgCor.ToUpper Then
                            ' Each selection fires SelectedIndexChanged, and IsInit is false here,
                            ' so the field list is rebuilt once per matched core.
                            Me.CorLst.SetSelected(i, True)
                        End If
                    Next
                Next
                MyTrx.Commit()
            End Using

        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the field list as the sorted union of data column names over all selected cores;
    ''' earlier field selections and manual ordering are discarded. The local FldLst shadows the
    ''' control, which is reached through Me.FldLst.
    ''' </summary>
    Private Sub FieldsUpdate()
        Me.FldLst.Items.Clear()
        Dim FldLst As New List(Of String)
        For Each CorNam As String In Me.CorLst.SelectedItems
            Dim BorDat As System.Data.DataTable = GeoBoreSupport.GetBoreData(WrkDic(CorNam))
            For Each MtcCol As System.Data.DataColumn In BorDat.Columns
                If FldLst.Contains(MtcCol.ColumnName) = False Then
                    FldLst.Add(MtcCol.ColumnName)
                End If
            Next
        Next
        FldLst.Sort()
        Me.FldLst.Items.AddRange(FldLst.ToArray)
    End Sub

    Private Sub FldAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FldAll.Click
        For i As Integer = 0 To FldLst.Items.Count - 1
            Me.FldLst.SetSelected(i, True)
        Next
    End Sub

    Private Sub FldDnn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FldDnn.Click
        ' Moves the selected field down one place by inserting a copy of the next item at the
        ' selected index and then removing the old copy after it.
        If Me.FldLst.SelectedIndex >= 0 AndAlso Me.FldLst.SelectedIndex < Me.FldLst.Items.Count - 1 Then
            Me.FldLst.Items.Insert(Me.FldLst.SelectedIndex, Me.FldLst.Items(Me.FldLst.SelectedIndex + 1))
            Me.FldLst.Items.RemoveAt(Me.FldLst.SelectedIndex + 1)
        End If
    End Sub

    Private Sub FldNon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FldNon.Click
        For i As Integer = 0 To FldLst.Items.Count - 1
            Me.FldLst.SetSelected(i, False)
        Next
    End Sub

    Private Sub FldUpp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FldUpp.Click
        ' Moves the selected field up one place. With [A,B,C] and B selected, inserting A at index
        ' 2 gives [A,B,A,C], and removing index 0 leaves [B,A,C].
        If Me.FldLst.SelectedIndex > 0 Then
            Me.FldLst.Items.Insert(Me.FldLst.SelectedIndex + 1, Me.FldLst.Items(Me.FldLst.SelectedIndex - 1))
            Me.FldLst.Items.RemoveAt(Me.FldLst.SelectedIndex - 1)
        End If
    End Sub

    ''' <summary>
    ''' In borehole-position mode, alignment and point picking are disabled, the offset column is
    ''' hidden, and the two insertion boxes are relabelled as offsets.
    ''' </summary>
    Private Sub InsCor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsBor.CheckedChanged

        Me.AliPik.Enabled = Not Me.InsBor.Checked
        Me.InsPik.Enabled = Not Me.InsBor.Checked
        Me.HolOfs.Visible = Not Me.InsBor.Checked

        If Me.InsBor.Checked = False Then
            Me.InsLb1.Text = "Insertion N:"
            Me.InsLb2.Text = "E:"
        Else
            Me.InsLb1.Text = "Offset Y:"
            Me.InsLb2.Text = "X:"
        End If

    End Sub

    ''' <summary>
    ''' Writes the picked point into the insertion boxes with three decimals; a cancelled pick
    ''' leaves them unchanged.
    ''' </summary>
    Private Sub InsPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsPik.Click
        Dim ptOptObj As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Initial Point (Upper Left Corner):")
        Dim ptResObj As PromptPointResult = SupExtEditor.ActEdt.GetPoint(ptOptObj)
        If Not (ptResObj.Status = PromptStatus.OK) Then Exit Sub
        Me.InsHor.Text = Format(ptResObj.Value.X, "F3")
        Me.InsVer.Text = Format(ptResObj.Value.Y, "F3")
    End Sub

    ''' <summary>
    ''' Saves every setting under the dialog's key on close, whether the dialog ends through Accept
    ''' or Cancel.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "InsBor", Me.InsBor.Checked)
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "CorWid", Me.CorWid.Text)
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "DefOfs", Me.DefOfs.Text)
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "ElvBar", Me.ElvBar.Checked)
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "ElvInt", Me.ElvInt.Text)
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "ElvSiz", Me.ElvSiz.Text)
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "LabMin", Me.LabMin.Text)
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "LblSiz", Me.LblSiz.Text)
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "LayNam", Me.LayNam.Text)
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "LblFnt", Me.LblFnt.Text)
        GenRegistry.RegPutValue("MapWorks", Me.ObjKey, "SclFac", Me.SclFac.Text)
    End Sub

    ''' <summary>
    ''' Applies the theme, restores settings (the layer defaults to the current layer from CLAYER),
    ''' then lists layers and boreholes and selects all boreholes.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        If Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If

        Me.InsBor.Checked = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "InsBor", False)
        Me.CorWid.Text = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "CorWid", "10.0")
        Me.DefOfs.Text = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "DefOfs", "50.0")
        Me.ElvBar.Checked = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "ElvBar", True)
        Me.ElvInt.Text = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "ElvInt", "10.0")
        Me.ElvSiz.Text = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "ElvSiz", "1.00")
        Me.LabMin.Text = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "LabMin", "1.00")
        Me.LblSiz.Text = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "LblSiz", "0.80")
        Me.LayNam.Text = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "LayNam", Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("CLAYER"))
        Me.LblFnt.Text = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "LblFnt", "")
        Me.SclFac.Text = GenRegistry.RegGetValue("MapWorks", Me.ObjKey, "SclFac", "10.0")

        ' ============================================================
        ' load and skip off layers as designed ...
        ' ------------------------------------------------------------

        Using MyTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Me.LayNam.Items.AddRange(SupExtDatabase.LayerList(SupExtDatabase.ActDbs, False).ToArray)
            Me.WrkDic = GeoBoreSupport.CoresInDrawing()
            If Me.WrkDic.Count > 0 Then
                For Each MyDic As KeyValuePair(Of String, ObjectId) In Me.WrkDic
                    Me.CorLst.Items.Add(MyDic.Key)
                Next
                ' Sorting is switched on once all names are added, which orders them
                ' alphabetically, and is switched off again after loading.
                Me.CorLst.Sorted = True
                ' Selecting all cores here also fills the field list, inside the same transaction
                ' that read the boreholes.
                CorAll_Click(Nothing, Nothing)
            End If
            MyTrx.Commit()
        End Using

        Me.CorLst.Sorted = False

    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' With no boreholes found, Accept is disabled, since the assembly phase needs WrkDic
        ' entries.
        If Me.WrkDic.Count = 0 Then
            MsgBox("No Boreholes Defined in Drawing", MsgBoxStyle.Exclamation, Me.Text)
            Me.Accept.Enabled = False
        End If
    End Sub

    Private Sub RowDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowDel.Click
        GenDataGrid.RowDelete(Me.SeqGrd)
    End Sub

    Private Sub RowUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowUp.Click
        GenDataGrid.MoveRowsUp(Me.SeqGrd)
    End Sub

    Private Sub RowDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowDown.Click
        GenDataGrid.MoveRowsDown(Me.SeqGrd)
    End Sub

    ''' <summary>
    ''' Clears all rows; the grid keeps its new-entry row.
    ''' </summary>
    Private Sub SeqNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SeqNew.Click
        Me.SeqGrd.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Reads a .ccs file: a header line (not checked), a row count, then that many lines of three
    ''' "¦"-separated values for name, offset and fields.
    ''' </summary>
    Private Sub SeqLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SeqLod.Click
        Using Dialogue As New OpenFileDialog
            With Dialogue
                .Filter = "Core Column Sequence (*.ccs)|*.ccs"
                .InitialDirectory = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
                .Title = "Load Data File"
                If .ShowDialog() = DialogResult.OK Then
                    Using ReadBuffer As New StreamReader(.FileName, System.Text.Encoding.Default)
                        Dim HedLin As String
                        Dim LinTot As Integer
                        Dim LinBuf As String
                        Dim ValBuf() As String
                        HedLin = ReadBuffer.ReadLine
                        ' The count line is converted implicitly from text to Integer, and
                        ' Rows.Add(count) creates that many empty rows before they are filled.
                        LinTot = ReadBuffer.ReadLine
                        Me.SeqGrd.Rows.Clear()
                        Me.SeqGrd.Rows.Add(LinTot)
                        For LinCnt As Short = 0 To LinTot - 1
                            LinBuf = ReadBuffer.ReadLine
                            ValBuf = LinBuf.Split("¦")
                            For ColInd As Short = 0 To 2
                                Me.SeqGrd.Item(ColInd, LinCnt).Value = ValBuf(ColInd)
                            Next
                        Next
                        ReadBuffer.Close()
                    End Using
                End If
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Writes the format that SeqLod reads: header, count of data rows (excluding the new-entry
    ''' row), then one "¦"-joined line per row.
    ''' </summary>
    Private Sub SeqSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SeqSav.Click
        Dim Dialogue As New SaveFileDialog
        With Dialogue
            .Filter = "Core Column Sequence (*.ccs)|*.ccs"
            .Title = "Create Data File"
            If .ShowDialog() = DialogResult.OK Then
                ' Uses the system default encoding, the same encoding SeqLod reads with, so names
                ' with non-ASCII characters survive a round trip on the same system.
                Using WriteBuffer As New StreamWriter(.FileName, False, System.Text.Encoding.Default)
                    WriteBuffer.WriteLine("Core Column Sequence 3.0")
                    WriteBuffer.WriteLine(Me.SeqGrd.RowCount - 1)
                    For LinCnt As Short = 0 To Me.SeqGrd.RowCount - 2
                        WriteBuffer.WriteLine(String.Format("{0}¦{1}¦{2}", _
                                                            Me.SeqGrd.Item(0, LinCnt).Value, _
                                                            Me.SeqGrd.Item(1, LinCnt).Value, _
                                                            Me.SeqGrd.Item(2, LinCnt).Value))
                    Next
                    WriteBuffer.Close()
                End Using
            End If
        End With
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        ' Opens help using the same key as the registry settings.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub SrtAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrtAsc.Click
        ' Sorts the grid ascending by core name, which also sets the order of rows with computed
        ' offsets in the drawing.
        GenDataGrid.Sort(Me.SeqGrd, 0, "A")
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(Me.SeqGrd, False)
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(Me.SeqGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(Me.SeqGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(Me.SeqGrd, False)
    End Sub

#End Region

End Class
