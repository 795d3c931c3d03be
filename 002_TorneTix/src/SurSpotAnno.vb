' Collects point locations in three ways (polyline vertices, single picks, or a rectangular grid),
' marks each with a temporary dot, and on accept inserts one annotation block per point, linked to
' a chosen surface. Points build up in PntLst across any number of pick calls, and the accept
' handler uses them inside one transaction. It can first erase earlier annotations of the same
' block type and surface. Each insert gets DSMW_UPDATE xdata and DSMW_XDATA extended data, then
' goes to AppCommand.ObjectUpdate. Dialog settings are read from the registry on load and written
' back on close.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports GS = DotNetSupp.GenStrings
Imports SA = TorneTix.AppSupport
Imports SB = TorneTix.SupExtBlockRec
Imports SD = TorneTix.SupExtDatabase
Imports SDO = TorneTix.SupExtDictionary
Imports SE = TorneTix.SupExtEditor
Imports SEN = TorneTix.SupExtEntity
Imports SOI = TorneTix.SupExtObjectId
Imports SR = TorneTix.SupExtResultBuffer
Imports SP = TorneTix.SupExtPoint3d
Imports ST = TorneTix.SupExtTransform

''' <summary>
''' Dialog form whose pick handlers add to a shared point list and whose Accept handler turns that
''' list into block inserts.
''' </summary>
Public Class SurSpotAnno
    ''' <summary>
    ''' Shared across PikObj, PikRnd and PikGrd so points from different methods combine; each
    ''' addition goes through SP.CheckAdd, and the list is only read in Accept_Click.
    ''' </summary>
    Dim PntLst As List(Of Point3d) = New List(Of Point3d)
    ''' <summary>
    ''' Used both as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "SurSptAnn"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If PntLst.Count > 0 Then
            DrawClear(ActEdt)
            If PntLst.Count > 0 Then
                Dim BlkTyp As String = ""
                Dim SurTyp As String = ""
                ' Picks the block type tag and block definition together, e.g. with GenSpt checked
                ' the tag is "SE1" and the definition "SurSptElv" is loaded from GenDatFol.
                If GenSpt.Checked Then
                    BlkTyp = "SE1" : SurTyp = "SurSptElv"
                ElseIf GenSlp.Checked Then
                    BlkTyp = "SA1" : SurTyp = "SurSlpArr"
                End If
                Using tm As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' If the definition cannot be loaded, nothing is erased or inserted, but the
                    ' transaction still commits and the form still closes.
                    If SB.LoadFromPath(GenDatFol, SurTyp) Then
                        Dim SurIdn As ObjectId = Surfaces.GetObjectId(SurNam.Text)
                        If DelOld.Checked Then
                            Dim ObjLst As New List(Of ObjectId)
                            Dim SelFlt As SelectionFilter
                            Dim FltLst As New List(Of TypedValue)
                            ' Group code 1001 filters on the registered application name, so
                            ' SelectAll returns every entity carrying DSMW_UPDATE xdata.
                            FltLst.Add(New TypedValue(1001, "DSMW_UPDATE"))
                            SelFlt = New SelectionFilter(FltLst.ToArray)
                            Dim SltRes As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(FltLst.ToArray))
                            If Not SltRes.Value Is Nothing Then
                                For Each ObjIdn As ObjectId In SltRes.Value.GetObjectIds
                                    Dim TypFnd As Boolean = False
                                    Dim SurFnd As Boolean = False
                                    ' Only block references can be earlier annotations; anything
                                    ' else carrying the xdata is left alone.
                                    Dim BlkRef As BlockReference = TryCast(ObjIdn.GetObject(OpenMode.ForRead), BlockReference)
                                    If BlkRef Is Nothing Then Continue For
                                    Dim XBuf As ResultBuffer = BlkRef.GetXDataForApplication("DSMW_UPDATE")
                                    ' In the xdata, code 1000 holds the block type tag and code
                                    ' 1005 the surface handle, as written in the insert loop
                                    ' below.
                                    For Each TypVal As TypedValue In XBuf
                                        If TypVal.TypeCode = 1000 Then
                                            If TypVal.Value = BlkTyp Then TypFnd = True
                                        ElseIf TypVal.TypeCode = 1005 Then
                                            If SR.HandleEquals(TypVal, SurIdn) Then SurFnd = True
                                        End If
                                    Next
                                    ' A match needs the same type plus either the surface handle
                                    ' or, when no handle matches, the stored surface name compared
                                    ' case-insensitively, so "Ground" and "GROUND" count as the
                                    ' same surface.
                                    If TypFnd AndAlso SurFnd Then
                                        SOI.CheckAdd(ObjLst, ObjIdn)
                                    ElseIf TypFnd And Not SurFnd Then
                                        Dim ExtDat As Dictionary(Of String, String) = SEN.GetExtended(BlkRef, "DSMW_XDATA")
                                        If ExtDat.ContainsKey("SURNAM") Then
                                            If ExtDat("SURNAM").ToUpper = SurNam.Text.ToUpper Then
                                                SOI.CheckAdd(ObjLst, ObjIdn)
                                            End If
                                        End If
                                    End If
                                Next
                                ' Erasing happens once, after the scan, so objects are not erased
                                ' while the selection is still being walked.
                                SD.ObjectErase(ActDbs, ObjLst)
                            End If
                        End If
                        Dim BlkAtt As New Dictionary(Of String, String)
                        ' Every insert starts with the attribute text "????"; no elevation is
                        ' computed in this form.
                        BlkAtt.Add("ZVALUE", "????")
                        ' Built from the two color boxes around a fixed middle value, e.g. with
                        ' the defaults ColNeg "1" and ColPos "5" this gives "1,256,5".
                        Dim ColOpt As String = ColNeg.Text & ",256," & ColPos.Text
                        ' All inserts share one scale, taken from the editor text size, and one
                        ' rotation parsed from DrwRot.
                        Dim FntHit As Double = SE.TextSize(ActEdt)
                        Dim FntAng As Double = GS.ToDouble(DrwRot.Text)
                        SE.ProgressInit(ActEdt, "Generating: ", PntLst.Count)
                        Dim BlkTbl As BlockTableRecord = SD.ModelSpace(ActDbs, OpenMode.ForWrite)
                        Dim BlkRec As BlockTableRecord = SD.BlockRecByName(ActDbs, SurTyp, OpenMode.ForWrite)
                        For Each LocPnt In PntLst
                            Dim BlkRef As BlockReference = SB.AddInsert(BlkTbl, BlkRec, LocPnt, FntHit, FntAng, BlkAtt)
                            BlkRef.LayerId = SD.LayerAdd(ActDbs, DrwLay.Text, -1)
                            ' The application must be registered before XData naming DSMW_UPDATE
                            ' is assigned on the next lines.
                            SD.RegAppAdd(ActDbs, "DSMW_UPDATE")
                            Dim XBuf As New ResultBuffer
                            XBuf.Add(New TypedValue(1001, "DSMW_UPDATE"))
                            XBuf.Add(New TypedValue(1000, BlkTyp))
                            ' Without a valid surface, no handle is stored, and a later delete
                            ' pass can match these blocks only through SURNAM in the extended
                            ' data.
                            If SurIdn.IsValid Then XBuf.Add(New TypedValue(1005, SurIdn.Handle))
                            BlkRef.XData = XBuf
                            Dim MapDat As New Dictionary(Of String, String)
                            MapDat.Add("SURNAM", SurNam.Text)
                            ' Color options are stored only for the spot style, matching
                            ' DoGenGray, which disables the color boxes otherwise.
                            If GenSpt.Checked Then MapDat.Add("COLOPT", ColOpt)
                            SEN.SetExtended(BlkRef, MapDat, "DSMW_XDATA")
                            ' Each new block is handed on as a one-item list right after its data
                            ' is attached.
                            AppCommand.ObjectUpdate(BlkRef.ObjectId.ToList)
                            SE.ProgressBump(ActEdt)
                        Next
                        SE.ProgressStop(ActEdt)
                    End If
                    ' Commit runs whether or not the block definition loaded.
                    tm.Commit()
                End Using
                SE.Redraw(ActEdt, Nothing, 1)
                Close()
            End If
        Else
            ' Reached when no pick method has added any point yet.
            MsgBox("No Points Designated", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Removes the temporary dots before closing; the collected points are discarded with the
        ' form.
        DrawClear(ActEdt)
        Close()
    End Sub

    ''' <summary>
    ''' Rotation and both color inputs apply only to the spot style, so they are disabled when the
    ''' slope option is chosen.
    ''' </summary>
    Private Sub DoGenGray()
        DrwRot.Enabled = GenSpt.Checked
        ColPos.Enabled = GenSpt.Checked
        ColNeg.Enabled = GenSpt.Checked
    End Sub

    ''' <summary>
    ''' Enables only the pick button of the selected method; grid spacing boxes apply only to the
    ''' grid method.
    ''' </summary>
    Private Sub DoMthGray()
        PikObj.Enabled = MthObj.Checked
        PikRnd.Enabled = MthRnd.Checked
        PikGrd.Enabled = MthGrd.Checked
        GrdXin.Enabled = MthGrd.Checked : GrdYin.Enabled = MthGrd.Checked
    End Sub

    Private Sub GenSpt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenSpt.CheckedChanged
        DoGenGray()
    End Sub

    Private Sub GenSlp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenSlp.CheckedChanged
        DoGenGray()
    End Sub

    ''' <summary>
    ''' Runs on both Accept and Cancel because both call Close; MainForm_Load reads back the same
    ''' keys.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwLay", DrwLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwRot", DrwRot.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ColPos", ColPos.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ColNeg", ColNeg.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GenSlp", GenSlp.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GenSpt", GenSpt.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SE.DarkTheme(ActEdt) Then GenForms.SetDark(Me, SA.AppUseBlu)
        If Not Debugger.IsAttached Then Text = "MapWorks " & Text
        ' First-run defaults apply when no value is stored, e.g. layer "SPOTELEV", rotation
        ' "0.00", colors 5 and 1, spot style on.
        DrwLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwLay", "SPOTELEV")
        DrwRot.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwRot", "0.00")
        ColPos.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "ColPos", "5")
        ColNeg.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "ColNeg", "1")
        DelOld.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DelOld", False)
        GenSlp.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GenSlp", False)
        GenSpt.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GenSpt", True)
        Using tm As Transaction = ActDbs.TransactionManager.StartTransaction
            DrwLay.Items.AddRange(SD.LayerList(ActDbs, False).ToArray)
            ' Surface names come from the surface name dictionary, and the first one is
            ' preselected.
            Dim KeyLst As New List(Of String)(SDO.KeyArray(Surfaces.GetNameDict))
            If KeyLst.Count > 0 Then
                SurNam.Items.AddRange(KeyLst.ToArray)
                SurNam.Text = SurNam.Items(0)
                Opacity = 100
            End If
            tm.Commit()
        End Using
        DrwScl.Text = SE.TextSize(ActEdt).ToString("0.00")
        Dim SnapUnt As Point3d = SE.GetSnapUnit(ActEdt)
        ' Grid spacing is seeded from the snap unit only when both parts exceed 1, e.g. snap 10,5
        ' gives "10.0" and "5.0", while snap 0.5 keeps the stored text.
        If SnapUnt.X > 1 And SnapUnt.Y > 1 Then
            GrdXin.Text = Format(SnapUnt.X, "0.0") : GrdYin.Text = Format(SnapUnt.Y, "0.0")
        End If
        DoMthGray()
    End Sub

    Private Sub MthGrd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MthGrd.CheckedChanged
        DoMthGray()
    End Sub

    Private Sub MthObj_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MthObj.CheckedChanged
        DoMthGray()
    End Sub

    Private Sub MthRnd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MthRnd.CheckedChanged
        DoMthGray()
    End Sub

    Private Sub PikGrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikGrd.Click
        ' The form is hidden so the drawing can take input, and it is shown again at the end of
        ' every path.
        SE.FormHide(ActEdt, Me, False)
        Dim SnaUnt As Point3d = SE.GetSnapUnit(ActEdt)
        ' The current snap mode and unit are saved and the grid spacing is forced as snap, so both
        ' corners land on grid positions.
        Dim SnpVal As Short = Application.GetSystemVariable("SNAPMODE")
        Application.SetSystemVariable("SNAPMODE", "1")
        SE.SetSnapUnit(ActEdt, New Point3d(GS.ToDouble(GrdXin.Text), GS.ToDouble(GrdYin.Text), 0))
        If SnpVal = 0 Then SE.EchoString(ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
        Dim StrPnt As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbNewLine & "DS> First Corner"))
        If StrPnt.Status = PromptStatus.OK Then
            Dim EndPnt As PromptPointResult = ActEdt.GetCorner(New PromptCornerOptions(vbNewLine & _
                                                                                   "DS> Other Corner", StrPnt.Value))
            If EndPnt.Status = PromptStatus.OK Then
                ' Adding both corners to Extents3d gives a true min and max whatever order the
                ' corners were picked in.
                Dim RecLim As Extents3d = New Extents3d
                RecLim.AddPoint(StrPnt.Value) : RecLim.AddPoint(EndPnt.Value)
                Dim ObjCnt As Integer = PntLst.Count
                ' Rows run by Y and columns by X from the minimum corner, including the maximum
                ' when it falls on a step; e.g. corners (0,0) and (25,10) with spacing 10,5 give X
                ' 0,10,20 and Y 0,5,10, so nine points at Z 0.
                For YdxVal As Double = RecLim.MinPoint.Y To RecLim.MaxPoint.Y Step GS.ToDouble(GrdYin.Text)
                    For XdxVal As Double = RecLim.MinPoint.X To RecLim.MaxPoint.X Step GS.ToDouble(GrdXin.Text)
                        Dim LocPnt As New Point3d(XdxVal, YdxVal, 0)
                        SP.CheckAdd(PntLst, LocPnt)
                        DrawDot(ActEdt, LocPnt, 3)
                    Next XdxVal
                Next YdxVal
            End If
        End If
        ' Snap settings are restored on every path, including when either corner prompt is
        ' cancelled.
        SE.SetSnapUnit(ActEdt, SnaUnt)
        Application.SetSystemVariable("SNAPMODE", SnpVal.ToString)
        ' The count covers points from all methods used so far, not just this pick.
        MthFrm.Text = "Method (" & PntLst.Count.ToString & ") Points"
        SE.FormShow(ActEdt, Me, False)
    End Sub

    Private Sub PikObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikObj.Click
        SE.FormHide(ActEdt, Me, False)
        Dim FltLst As New List(Of TypedValue)
        ' DXF code 0 limits the selection to lightweight polylines, whose vertices become the
        ' points.
        FltLst.Add(New TypedValue(0, "LwPolyline"))
        Dim SelFlt As New SelectionFilter(FltLst.ToArray)
        Dim SltRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
        If SltRes.Status = PromptStatus.OK Then
            Using tm As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each ObjIdn As ObjectId In SltRes.Value.GetObjectIds
                    Dim SelEnt As Entity = ObjIdn.GetObject(OpenMode.ForRead)
                    Dim LinPts As List(Of Point3d) = ST.GetPoints(SelEnt.ObjectId)
                    For Each PntLoc As Point3d In LinPts
                        SP.CheckAdd(PntLst, PntLoc)
                        DrawDot(ActEdt, PntLoc, 3)
                    Next
                Next
                tm.Commit()
            End Using
        End If
        MthFrm.Text = "Method (" & PntLst.Count.ToString & ") Points"
        SE.FormShow(ActEdt, Me, False)
    End Sub

    Private Sub PikRnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikRnd.Click
        SE.FormHide(ActEdt, Me, False)
        Dim TrmFlg As Boolean = True
        Do While TrmFlg
            Dim PntOpt As New PromptPointOptions(vbNewLine & "DS> Pick Location (Enter to End):")
            ' AllowNone makes Enter return a non-OK status, which ends the loop; Escape ends it
            ' the same way.
            PntOpt.AllowNone = True
            Dim PntRes As PromptPointResult = ActEdt.GetPoint(PntOpt)
            If PntRes.Status = PromptStatus.OK Then
                SP.CheckAdd(PntLst, PntRes.Value) : DrawDot(ActEdt, PntRes.Value, 3)
            Else
                TrmFlg = False
            End If
        Loop
        MthFrm.Text = "Method (" & PntLst.Count.ToString & ") Points"
        SE.FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SE.ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
