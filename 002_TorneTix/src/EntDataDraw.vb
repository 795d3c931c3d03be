' Draws hatches, block inserts and MText in model space for picked lightweight polylines, driven
' by a grid of rules checked against each polyline's entity data. The rule grid is loaded from and
' saved to a ¦-delimited control file, and the last file path, delete option and text alignment
' are kept in the registry between sessions. ObjSel_Click fills OidLst and enables Accept, and
' Accept_Click then works through OidLst inside a single transaction. In that transaction it
' optionally removes output from a prior run, evaluates every checked grid row per polyline and
' creates the entities. It then tags each new entity with XData under AppNam so a later run can
' find it, and passes hatched polylines and new text to ModelFloat before committing.
#Region "Imports Statements"
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
#End Region

Public Class EntDataDraw
#Region "Class Wide Declarations"
    ''' <summary>
    ''' Caption restored by TblNew_Click; the file-name captions elsewhere build the same text by
    ''' hand.
    ''' </summary>
    Const FrmCap As String = "Object Data Draw"
    'VARIABLE DECLARATIONS
    Private CurFil As String = ""
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Polylines picked in ObjSel_Click; each successful pick replaces the whole list, and
    ''' Accept_Click iterates it once per run.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' XData application name used both to tag new output and, through the selection filter, to
    ''' find old output for removal.
    ''' </summary>
    Private AppNam As String = "DSMW_XDATADRAW"
    ''' <summary>
    ''' Registry subkey under "MapWorks" for saved settings, and the help topic key.
    ''' </summary>
    Private ObjKey As String = "EntDatDrw"
#End Region

#Region "Dialog Button Events"
    ''' <summary>
    ''' All database changes happen in one transaction that is committed only at the end; an
    ''' exception before Commit leaves the transaction disposed uncommitted, so nothing from the run
    ''' is kept.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AnoMs As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            'RESOURCE MATERIALS FOR CONTROL FILE PROCESSING
            '#############################################################################
            'MARK ENTITIES TO REMOVE
            If DelOld.Checked Then
                Dim TypLst As New List(Of TypedValue)
                TypLst.Add(New TypedValue(1001, AppNam))
                TypLst.Add(New TypedValue(1000, "*"))
                Dim LspFil As New SelectionFilter(TypLst.ToArray) 'CREATES LISP SELECTION FILTER FROM XTYPELIST ARRAY
                ' Selects across the whole drawing, not only the picked polylines: any entity
                ' whose XData has AppNam followed by a string matching "*".
                Dim SetRes As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(TypLst.ToArray))
                ' Value is Nothing when nothing in the drawing matches, so the removal step is
                ' skipped.
                If SetRes.Value IsNot Nothing Then
                    Dim FlaTim As DateTime = Now
                    EchoString(ActEdt, "DS> Removing Old Objects ... ", False)
                    GenSystem.DoEvents()
                    Dim DelLst As New List(Of ObjectId)(SetRes.Value.GetObjectIds)
                    For Each DoePtr As ObjectId In DelLst
                        Dim DoeEns As Entity = CType(DoePtr.GetObject(OpenMode.ForWrite), Entity)
                        ' Tagged polylines are kept but their XData is replaced by a buffer
                        ' holding only the application name, which strips that app's data. Every
                        ' other tagged entity (hatch, insert or text from an earlier run) is
                        ' erased.
                        If DoePtr.ObjectClass.Name = "AcDbPolyline" Then
                            If DoeEns.GetXDataForApplication(AppNam) IsNot Nothing Then
                                Using RioBuf As New ResultBuffer
                                    RioBuf.Add(New TypedValue(1001, AppNam))
                                    DoeEns.XData = RioBuf
                                End Using
                            End If
                        Else : DoeEns.Erase()
                        End If
                    Next : Call EchoString(ActEdt, "DS> Removing Old Objects ... " & (Now.Subtract(FlaTim).TotalSeconds.ToString("0.0000 Seconds")), True) : GenSystem.DoEvents()
                End If
            End If
            ' Every entity created in this run; each one gets the AppNam tag after rule
            ' processing.
            Dim NewIds As New List(Of ObjectId)
            ' Source polylines that received a hatch plus the new MText ids; it blocks a second
            ' hatch on the same polyline and feeds ModelFloat.
            Dim OpeIds As New List(Of ObjectId)
            ' Progress range equals the selection count; ProgressBump runs once per polyline,
            ' including those with no data.
            ProgressInit(ActEdt, "Processing: ", OidLst.Count)
            Dim FlaTme As DateTime = Now
            ' Only the first table name from this list is used below, so it must hold at least one
            ' entry.
            Dim RulLst As List(Of String) = EntityData.TableList(ObjectId.Null)
            Call EchoString(ActEdt, "DS> Evaluating Rules ... ", False)
            GenSystem.DoEvents()
            For Each ObjPtr As ObjectId In OidLst
                Dim AppEnt As Entity = CType(ObjPtr.GetObject(OpenMode.ForRead), Entity)
                ' Field-name to value pairs for this polyline; a polyline with no data is skipped
                ' entirely, so even rows with a blank rule draw nothing for it.
                Dim LkpDat As Dictionary(Of String, String) = EntityData.GetDataDict(ObjPtr, RulLst.Item(0))
                If LkpDat.Count > 0 Then
                    ' Each checked row is applied in grid order, so one polyline can produce
                    ' several outputs.
                    For I As Integer = 0 To PrcGrd.RowCount - 1
                        If PrcGrd.Item(0, I).Value = True Then
                            ' Column 1 holds the rule as "FIELD OP VALUE"; it is trimmed and
                            ' uppercased, and a blank rule makes the row apply unconditionally.
                            Dim EvnTru As Boolean = False, FldRul As String = PrcGrd.Item(1, I).Value : If FldRul Is Nothing Then FldRul = ""
                            FldRul = FldRul.ToString.Trim.ToUpper
                            If FldRul.Length > 0 Then
                                ' Tokens are split on single spaces, so the field, operator and
                                ' value must each be separated by exactly one space.
                                Dim DatLst As New List(Of String)(FldRul.Split(CChar(" ")))
                                ' Tokens after the third are rejoined so values may contain
                                ' spaces: "NAME CO MAIN ST" becomes NAME, CO, "MAIN ST".
                                If DatLst.Count > 3 Then
                                    For Itr As Integer = 3 To DatLst.Count - 1
                                        DatLst.Item(2) &= (" " & DatLst.Item(Itr))
                                    Next : DatLst.Item(2) = DatLst.Item(2).Trim : DatLst.RemoveRange(3, DatLst.Count - 3)
                                End If
                                ' The rule is tested against every field whose name matches token
                                ' 0 ignoring case. EvnTru is only ever set True, so one match is
                                ' enough, and a rule with fewer than three tokens never matches.
                                For Each KvpPtr In LkpDat
                                    Dim KeyStr As String = KvpPtr.Key, ValStr As String = KvpPtr.Value
                                    If DatLst.Count >= 3 AndAlso KeyStr.ToUpper = DatLst.Item(0).ToUpper Then
                                        Dim RLsStr As String()
                                        ' A comma splits the value into a list; only "><" reads
                                        ' the second item, as an exclusive range. For example,
                                        ' "ELEV >< 10,20" is true for 15 and false for 10 or 20.
                                        If DatLst.Item(2).Contains(",") Then
                                            RLsStr = DatLst.Item(2).Split(CChar(","))
                                        Else
                                            ReDim RLsStr(0) : RLsStr(0) = DatLst.Item(2)
                                        End If
                                        ' The numeric branch is used only when both the field
                                        ' value and the first rule value are numeric; otherwise
                                        ' both are compared as uppercased strings.
                                        If IsNumeric(ValStr) And IsNumeric(RLsStr(0)) Then
                                            ' CO, IS, EW and SW exist only in the string branch.
                                            ' "CODE CO 12" against the value "123" takes this
                                            ' numeric branch and can never match.
                                            Select Case DatLst.Item(1)
                                                Case "="
                                                    If GenStrings.ToDouble(ValStr) = GenStrings.ToDouble(RLsStr(0)) Then EvnTru = True
                                                Case "<"
                                                    If GenStrings.ToDouble(ValStr) < GenStrings.ToDouble(RLsStr(0)) Then EvnTru = True
                                                Case "<="
                                                    If GenStrings.ToDouble(ValStr) <= GenStrings.ToDouble(RLsStr(0)) Then EvnTru = True
                                                Case ">"
                                                    If GenStrings.ToDouble(ValStr) > GenStrings.ToDouble(RLsStr(0)) Then EvnTru = True
                                                Case ">="
                                                    If GenStrings.ToDouble(ValStr) >= GenStrings.ToDouble(RLsStr(0)) Then EvnTru = True
                                                Case "<>"
                                                    If GenStrings.ToDouble(ValStr) <> GenStrings.ToDouble(RLsStr(0)) Then EvnTru = True
                                                Case "><"
                                                    If RLsStr.Length > 1 AndAlso (GenStrings.ToDouble(ValStr) > GenStrings.ToDouble(RLsStr(0)) And GenStrings.ToDouble(ValStr) < GenStrings.ToDouble(RLsStr(1))) Then EvnTru = True
                                            End Select
                                        Else
                                            ' The relational operators here order the text with VB
                                            ' string comparison, so "ABC" < "B" is true.
                                            Select Case DatLst.Item(1)
                                                Case "=" : If ValStr.ToUpper = RLsStr(0).ToUpper Then EvnTru = True
                                                Case "<" : If ValStr.ToUpper < RLsStr(0).ToUpper Then EvnTru = True
                                                Case "<=" : If ValStr.ToUpper <= RLsStr(0).ToUpper Then EvnTru = True
                                                Case ">" : If ValStr.ToUpper > RLsStr(0).ToUpper Then EvnTru = True
                                                Case ">=" : If ValStr.ToUpper >= RLsStr(0).ToUpper Then EvnTru = True
                                                Case "<>" : If ValStr.ToUpper <> RLsStr(0).ToUpper Then EvnTru = True
                                                Case "><" : If RLsStr.Length > 1 AndAlso (ValStr.ToUpper > RLsStr(0).ToUpper And ValStr.ToUpper < RLsStr(1).ToUpper) Then EvnTru = True
                                                ' CO tests for containment, IS behaves like "=", EW
                                                ' tests the ending and SW tests the start of the
                                                ' field value.
                                                Case "CO" : If ValStr.ToUpper.Contains(RLsStr(0).ToUpper) Then EvnTru = True
                                                Case "IS" : If ValStr.ToUpper = RLsStr(0).ToUpper Then EvnTru = True
                                                Case "EW" : If ValStr.ToUpper.EndsWith(RLsStr(0).ToUpper) Then EvnTru = True
                                                Case "SW" : If ValStr.ToUpper.StartsWith(RLsStr(0).ToUpper) Then EvnTru = True
                                            End Select
                                        End If
                                    End If
                                Next
                            Else : EvnTru = True : End If
                            ' Columns 2 to 7 give the output type, name or text template, size,
                            ' rotation, layer and color.
                            If EvnTru Then
                                Dim DrwTyp As String = PrcGrd.Item(2, I).Value
                                Dim DrwNam As String = PrcGrd.Item(3, I).Value
                                Dim DrwScl As String = PrcGrd.Item(4, I).Value
                                Dim DrwRot As String = PrcGrd.Item(5, I).Value
                                Dim DrwLay As String = PrcGrd.Item(6, I).Value
                                Dim DrwCol As String = PrcGrd.Item(7, I).Value
                                Dim DrwLtp As String = PrcGrd.Item(8, I).Value

                                ' Vertex list of the source polyline, used below for the hatch
                                ' area test, the centroids and the {ANGLE} rotation.
                                Dim AppPts As List(Of Point3d) = SupExtEntity.Points(AppEnt, 0.0)

                                ' Rows whose column 3 fails IsValid draw nothing, and a type other
                                ' than HATCH, INSERT or MTEXT (matched ignoring case) also draws
                                ' nothing.
                                If DrwNam.IsValid Then
                                    Select Case DrwTyp.ToUpper
                                        Case "HATCH"
                                            ' A hatch needs a positive area from the vertices.
                                            ' Only the first matching hatch row per polyline draws
                                            ' one, because the polyline id then goes into OpeIds.
                                            If SupExtPoint3d.Area(AppPts) > 0.0 Then
                                                If Not OpeIds.Contains(ObjPtr) Then
                                                    Dim NewHid As ObjectId = AnoMs.AddHatch(ObjPtr, DrwNam.ToUpper, GenStrings.ToDouble(DrwScl), False)
                                                    If NewHid.IsValid Then
                                                        Dim NewHat As Hatch = CType(NewHid.GetObject(OpenMode.ForWrite), Hatch)
                                                        ' The hatch layer comes from LayerAdd for the name
                                                        ' in column 6; color is set only when column 7 is
                                                        ' valid.
                                                        NewHat.LayerId = LayerAdd(ActDbs, DrwLay, -1)
                                                        If DrwCol.IsValid Then CType(NewHat, Entity).ColorIndex = SupExtColor.String2Index(DrwCol)
                                                        NewIds.Add(NewHat.ObjectId) : OpeIds.Add(ObjPtr)
                                                    End If
                                                End If
                                            End If
                                        ' The block named in column 3 is looked up in the block
                                        ' table, and a missing name makes the indexer throw, which
                                        ' ends the run uncommitted.
                                        Case "INSERT"
                                            Dim BlkTab As BlockTable = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                                            ' The insert goes at the Standard centroid of the
                                            ' vertices, while text uses the AlwaysInside method.
                                            Using InsRef As New BlockReference(Centroid(AppPts, SupExtPoint3d.CentroidMethod.Standard), BlkTab(DrwNam))
                                                InsRef.SetDatabaseDefaults() : Dim TmpScl As Double = 1
                                                ' Scale defaults to 1. "[FIELD]" takes the value of
                                                ' that entity data field, with Mid stripping the
                                                ' brackets, so "[SIZE]" reads LkpDat("SIZE"); any
                                                ' other text is converted with CDbl.
                                                If DrwScl.IsValid Then
                                                    If DrwScl.Length > 2 And DrwScl.StartsWith("[") And DrwScl.EndsWith("]") Then
                                                        TmpScl = CType(LkpDat(Mid(DrwScl, 2, Len(DrwScl) - 2)), Double)
                                                    Else
                                                        TmpScl = CDbl(DrwScl)
                                                    End If
                                                End If
                                                InsRef.ScaleFactors = New Scale3d(TmpScl, TmpScl, TmpScl)
                                                ' "{ANGLE}" rotates to the direction from the first
                                                ' to the second vertex; any other text is taken as
                                                ' degrees, so "90" becomes π/2 radians.
                                                If DrwRot.Length > 0 Then
                                                    If DrwRot = "{ANGLE}" Then
                                                        If AppPts.Count >= 2 Then InsRef.Rotation = AngleMath(AppPts.Item(0), AppPts.Item(1))
                                                    Else
                                                        InsRef.Rotation = GenMath.Deg2Rad(GenStrings.ToDouble(DrwRot))
                                                    End If
                                                End If
                                                ' Color is always set from column 7, even when it is
                                                ' empty, and inserts are not added to OpeIds, so
                                                ' ModelFloat never receives them.
                                                InsRef.LayerId = LayerAdd(ActDbs, DrwLay, -1) : InsRef.ColorIndex = SupExtColor.String2Index(DrwCol) : AnoMs.AppendEntity(InsRef) : Tr.AddNewlyCreatedDBObject(InsRef, True) : NewIds.Add(InsRef.ObjectId)
                                            End Using
                                        ' Column 3 is a text template where each "[KEY]" is
                                        ' replaced by the field value. Keys are uppercased first
                                        ' and Replace is case-sensitive, so placeholders must be
                                        ' uppercase: "LOT [LOTNO]" with LOTNO=12 gives "LOT 12".
                                        Case "MTEXT"
                                            Dim DrwStr As String = DrwNam
                                            For Each KvpPtr In LkpDat
                                                Dim KeyStr As String = "[" & KvpPtr.Key.ToUpper & "]", ValStr As String = KvpPtr.Value
                                                DrwStr = DrwStr.Replace(KeyStr, ValStr)
                                            Next
                                            Dim TxtMtx As New MText
                                            ' Combo index 0–8 plus one maps onto AttachmentPoint
                                            ' 1–9; the stored default index 4 gives MiddleCenter.
                                            TxtMtx.Attachment = CType(MtxAli.SelectedIndex + 1, AttachmentPoint)
                                            TxtMtx.Location = Centroid(AppPts, SupExtPoint3d.CentroidMethod.AlwaysInside)
                                            ' Height defaults to 1.0 when column 4 is blank; a
                                            ' "[FIELD]" size reads the data value, as for inserts.
                                            TxtMtx.TextHeight = 1.0
                                            If DrwScl.IsValid Then
                                                If DrwScl.Length > 2 And DrwScl.StartsWith("[") And DrwScl.EndsWith("]") Then
                                                    TxtMtx.TextHeight = CType(LkpDat(Mid(DrwScl, 2, Len(DrwScl) - 2)), Double)
                                                Else
                                                    TxtMtx.TextHeight = GenStrings.ToDouble(DrwScl)
                                                End If
                                            End If
                                            If DrwRot.IsValid Then
                                                ' A bracketed rotation is used as radians straight
                                                ' from the data, while a literal is degrees. So
                                                ' "[ROT]" holding 90 gives 90 radians, but "90"
                                                ' gives π/2.
                                                If DrwRot = "{ANGLE}" Then
                                                    If AppPts.Count >= 2 Then TxtMtx.Rotation = AngleMath(AppPts.Item(0), AppPts.Item(1))
                                                ElseIf DrwRot.Length > 2 And DrwRot.StartsWith("[") And DrwRot.EndsWith("]") Then
                                                    TxtMtx.Rotation = CType(LkpDat(Mid(DrwRot, 2, Len(DrwRot) - 2)), Double)
                                                Else
                                                    TxtMtx.Rotation = GenMath.Deg2Rad(CDbl(DrwRot))
                                                End If
                                            End If
                                            TxtMtx.Contents = DrwStr
                                            If DrwLay.IsValid Then
                                                ' A bracketed layer sets the layer name directly
                                                ' from the data, without LayerAdd; a literal name
                                                ' goes through LayerAdd.
                                                If DrwLay.Length > 2 And DrwLay.StartsWith("[") And DrwLay.EndsWith("]") Then
                                                    TxtMtx.Layer = LkpDat(Mid(DrwLay, 2, Len(DrwLay) - 2))
                                                Else
                                                    TxtMtx.LayerId = LayerAdd(ActDbs, DrwLay, -1)
                                                End If
                                            End If
                                            ' An empty color gives 256, which is ByLayer.
                                            If DrwCol.Length > 0 Then TxtMtx.ColorIndex = SupExtColor.String2Index(DrwCol) Else TxtMtx.ColorIndex = 256
                                            AnoMs.AppendEntity(TxtMtx) : Tr.AddNewlyCreatedDBObject(TxtMtx, True) : NewIds.Add(TxtMtx.ObjectId) : OpeIds.Add(TxtMtx.ObjectId)
                                    End Select
                                End If
                            End If
                        End If
                    Next
                End If
                ' Bumped once per selected polyline whether or not any row drew.
                Call ProgressBump(ActEdt)
            Next : Call EchoString(ActEdt, "DS> Evaluating Rules ... " & (Now.Subtract(FlaTme).TotalSeconds.ToString("0.0000 Seconds")), True) : GenSystem.DoEvents()
            'DONE PROCESSING CONTROL FILE RULES
            '#############################################################################
            'START ENTITY DATA ATTACHMENT
            ProgressStop(ActEdt)
            Dim FlaDat As DateTime = Now
            EchoString(ActEdt, "DS> Marking New Objects ... ", False)
            GenSystem.DoEvents()
            ' The application name is registered before any XData under it is written, as AutoCAD
            ' requires.
            RegAppAdd(ActDbs, AppNam)
            Using RioBuf As New ResultBuffer
                ' The "2.0" string is the 1000 entry that the removal filter's "*" matches on the
                ' next run.
                RioBuf.Add(New TypedValue(1001, AppNam)) : RioBuf.Add(New TypedValue(1000, "2.0"))
                For Each ObjPtr As ObjectId In NewIds
                    Dim DrwEnt As Entity = CType(ObjPtr.GetObject(OpenMode.ForWrite), Entity) : DrwEnt.XData = RioBuf
                Next
            End Using
            Call EchoString(ActEdt, "DS> Marking New Objects ... " & (Now.Subtract(FlaDat).TotalSeconds.ToString("0.0000 Seconds")), True) : GenSystem.DoEvents()
            ' The float step runs only if some hatch or text was created.
            If OpeIds.Count > 0 Then
                Dim FlaFlt As DateTime = Now
                EchoString(ActEdt, "DS> Floating Appropriate Objects ... ", False)
                GenSystem.DoEvents()
                'START FLOAT SECTION
                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("SORTENTS", 127)
                SupExtObjectId.PurgeDups(OpeIds)
                ModelFloat(ActDbs, OpeIds)
                'END FLOAT SECTION
                Call EchoString(ActEdt, "DS> Floating Appropriate Objects ... " & (Now.Subtract(FlaFlt).TotalSeconds.ToString("0.0000 Seconds")), True) : GenSystem.DoEvents()
            End If
            'END FLOAT OBJECTS
            Tr.Commit()
        End Using
        ' Regen runs after the commit so the new objects display; the dialog closes after every
        ' run.
        ActEdt.Regen() : Me.Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Help topic is keyed by ObjKey.
        ShowHelp(ActEdt, ObjKey)
    End Sub
#End Region

#Region "Dialog Special Events"
    ''' <summary>
    ''' Saves the control file path, delete flag and alignment index; MainForm_Load reads them back.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("MapWorks", ObjKey, "CurFil", CurFil)
        RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
        RegPutValue("MapWorks", ObjKey, "MtxAli", MtxAli.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Restores saved settings, with DelOld defaulting to True and alignment to index 4, and
    ''' reloads the last control file if its path is valid. Accept stays disabled until polylines
    ''' are picked.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        ' The "MapWorks" caption prefix is added only when no debugger is attached.
        If System.Diagnostics.Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text
        'SET DEFAULT VALUES
        CurFil = CStr(RegGetValue("MapWorks", ObjKey, "CurFil", ""))
        DelOld.Checked = CBool(RegGetValue("MapWorks", ObjKey, "DelOld", True))
        MtxAli.SelectedIndex = CType(RegGetValue("MapWorks", ObjKey, "MtxAli", 4), Integer)
        'DONE SETTING DEFAULT VALUES
        IsInit = False
        If CurFil.IsValid Then LoadControl()
        Accept.Enabled = False
        Me.ObjSel.Focus()
    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.ObjSel.Focus()
    End Sub
    ''' <summary>
    ''' The DXF type filter limits picking to LWPOLYLINE; a cancelled prompt leaves the earlier
    ''' OidLst in place.
    ''' </summary>
    Private Sub ObjSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjSel.Click
        Dim TypLst As New List(Of TypedValue)
        TypLst.Add(New TypedValue(0, "LWPOLYLINE"))
        Dim LspFil As New SelectionFilter(TypLst.ToArray) 'CREATES LISP SELECTION FILTER FROM XTYPELIST ARRAY
        Dim SetRes As PromptSelectionResult = ActEdt.GetSelection(LspFil)
        If SetRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(SetRes.Value.GetObjectIds) : Me.ObjRes.Text = "(" & Format(OidLst.Count, "") & ") Objects Selected"
            Accept.Enabled = True : Accept.Focus()
        End If
    End Sub
#End Region

#Region "Toolbar Clipboard Buttons"
    Private Sub ClpCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClpCut.Click
        GenDataGrid.Cut(PrcGrd)
    End Sub
    Private Sub ClpCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClpCpy.Click
        GenDataGrid.Copy(PrcGrd)
    End Sub
    Private Sub ClpPst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClpPst.Click
        GenDataGrid.Paste(PrcGrd)
    End Sub
#End Region

#Region "Toolbar Export Buttons"
    Private Sub ExpTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpTbl.Click
        SendToTable(PrcGrd)
    End Sub
    Private Sub ExpWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpWrd.Click
        GenDataGrid.SendToWord(PrcGrd, False)
    End Sub
    Private Sub ExpExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpExl.Click
        GenDataGrid.SendToExcel(PrcGrd, False)
    End Sub
#End Region

#Region "Toolbar Input Table Buttons"
    Private Sub PrtDat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrtDat.Click
        SendToBrowser(PrcGrd)
    End Sub
    ''' <summary>
    ''' Commits checkbox edits at once so Accept_Click and TblSav_Click read the new state without
    ''' the user leaving the cell.
    ''' </summary>
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        If Me.PrcGrd.IsCurrentCellDirty Then Me.PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    ''' <summary>
    ''' New rows start enabled with empty strings so later reads never hit Nothing; the names follow
    ''' the column order used by Accept_Click and the header TblSav_Click writes.
    ''' </summary>
    Private Sub PrcGrd_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles PrcGrd.DefaultValuesNeeded
        With e.Row
            .Cells("PrcTog").Value = True : .Cells("PrcRul").Value = "" : .Cells("PrcDrw").Value = "" : .Cells("PrcOpt").Value = "" : .Cells("PrcSiz").Value = ""
            .Cells("PrcRot").Value = "" : .Cells("PrcLay").Value = "" : .Cells("PrcCol").Value = "" : .Cells("PrcLtp").Value = "" : .Cells("PrcDes").Value = ""
        End With
    End Sub
    ''' <summary>
    ''' Mirrors the DefaultValuesNeeded defaults for a row added from the toolbar: enabled, all
    ''' other cells empty.
    ''' </summary>
    Private Sub RowAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RowAdd.Click
        GenDataGrid.RowAdd(PrcGrd)
        PrcGrd.Item(0, PrcGrd.RowCount - 1).Value = True
        For I As Integer = 1 To PrcGrd.Columns.Count - 1
            PrcGrd.Item(I, PrcGrd.RowCount - 1).Value = ""
        Next
    End Sub
    Private Sub RowIns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RowIns.Click
        GenDataGrid.RowInsert(PrcGrd)
    End Sub
    Private Sub RowDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RowDel.Click
        GenDataGrid.RowDelete(PrcGrd)
    End Sub
    Private Sub RowUpp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RowUpp.Click
        GenDataGrid.MoveRowsUp(PrcGrd)
    End Sub
    Private Sub RowDwn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RowDwn.Click
        GenDataGrid.MoveRowsDown(PrcGrd)
    End Sub
#End Region

#Region "Toolbar Input Binary Buttons"
    ''' <summary>
    ''' Clearing the path means the empty value is saved on close, so nothing auto-loads next time.
    ''' </summary>
    Private Sub TblNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblNew.Click
        PrcGrd.Rows.Clear() : Me.Text = FrmCap : CurFil = ""
    End Sub
    Private Sub TblOpn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblOpn.Click
        Dim IptGrd As New OpenFileDialog : IptGrd.Filter = "XData Control File (*.xdc)|*.xdc" : IptGrd.Title = "Select Data File"
        If IptGrd.ShowDialog = DialogResult.OK Then CurFil = IptGrd.FileName : Call LoadControl() : Me.Focus()
    End Sub
    ''' <summary>
    ''' Writes "AlreMex XDC 2.0", the row count and a header line, then one line per row. Each row
    ''' holds Y/N followed by the trimmed cells joined by ¦, for example "Y¦ELEV &gt;
    ''' 10¦MTEXT¦[ELEV]¦2¦¦TEXT¦1¦¦note". OverwritePrompt is off, and append is False, so an
    ''' existing file is replaced without asking.
    ''' </summary>
    Private Sub TblSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblSav.Click
        If PrcGrd.RowCount > 0 Then
            Dim OutFil As New SaveFileDialog
            OutFil.Filter = "XData Control File (*.xdc)|*.xdc"
            OutFil.Title = "Specify Output File" : OutFil.OverwritePrompt = False
            If OutFil.ShowDialog() = DialogResult.OK Then
                CurFil = OutFil.FileName
                Using OutDat As New System.IO.StreamWriter(CurFil, False, System.Text.Encoding.Default)
                    OutDat.WriteLine("AlreMex XDC 2.0") : OutDat.WriteLine(PrcGrd.RowCount.ToString) : OutDat.WriteLine("*¦Rule¦Draw¦Option¦Size¦Rotate¦Layer¦Color¦Linetype¦Description")
                    For I As Integer = 0 To PrcGrd.RowCount - 1
                        For J As Integer = 0 To PrcGrd.ColumnCount - 1
                            If J = 0 Then
                                OutDat.Write(IIf(PrcGrd.Item(J, I).Value = True, "Y", "N"))
                            Else
                                Dim CelStr As String = PrcGrd(J, I).Value : If CelStr Is Nothing Then CelStr = ""
                                OutDat.Write(CelStr.Trim)
                            End If : OutDat.Write(IIf(J < PrcGrd.ColumnCount - 1, "¦", ""))
                        Next : OutDat.WriteLine()
                    Next : OutDat.Close()
                End Using : Me.Text = "Object Data Draw - [" & CurFil & "]"
            End If
        Else : EchoString(ActEdt, "DS> Input Grid Contains No Records", True)
        End If
    End Sub
#End Region

#Region "Control Table Load Control File"
    ''' <summary>
    ''' The first line must start with "AlreMex XDC", otherwise the grid is left empty. The second
    ''' line gives the row count and the third, the header, is read and discarded before the rows.
    ''' </summary>
    Private Sub LoadControl()
        If CurFil.Length > 0 AndAlso System.IO.File.Exists(CurFil) Then
            PrcGrd.Rows.Clear() : PrcGrd.SuspendLayout()
            Using InpDat As New System.IO.StreamReader(CurFil, System.Text.Encoding.Default)
                Dim RadTxt As String = InpDat.ReadLine()
                If RadTxt.StartsWith("AlreMex XDC") Then
                    Dim RecNum As Integer = GenStrings.ToInteger(InpDat.ReadLine())
                    If RecNum > 0 Then
                        PrcGrd.Rows.Add(RecNum) : Dim DatTxt As String = InpDat.ReadLine()
                        For I As Integer = 0 To RecNum - 1
                            DatTxt = InpDat.ReadLine()
                            Dim DatLst As New List(Of String)(DatTxt.Split(CChar("¦")))
                            For LopCnt As Integer = 0 To DatLst.Count - 1
                                If LopCnt = 0 Then
                                    PrcGrd.Item(LopCnt, I).Value = IIf(DatLst.Item(0) = "Y", True, False)
                                Else
                                    PrcGrd.Item(LopCnt, I).Value = ""
                                    ' A "1.0" file has no rotation field, so fields from index 5
                                    ' move one column right and column 5 stays empty. For example,
                                    ' a 1.0 layer value at index 5 lands in column 6.
                                    If RadTxt.EndsWith("1.0") Then
                                        If LopCnt < 5 Then
                                            PrcGrd.Item(LopCnt, I).Value = DatLst.Item(LopCnt).Trim
                                        Else : PrcGrd.Item(LopCnt + 1, I).Value = DatLst.Item(LopCnt).Trim
                                        End If
                                    Else : PrcGrd.Item(LopCnt, I).Value = DatLst.Item(LopCnt).Trim
                                    End If
                                End If
                            Next
                        Next
                    Else : EchoString(ActEdt, "DS> Control File Contains No Records", True)
                    End If
                End If
                InpDat.Close()
            End Using
            PrcGrd.ResumeLayout() 'FINISHED LOADING CONTROL DATA
            ' Column widths are set after loading; columns 7 and 9 size to their content.
            PrcGrd.Columns.Item(0).Width = 24
            PrcGrd.Columns.Item(7).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            PrcGrd.Columns.Item(9).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            PrcGrd.CurrentCell = Nothing : Me.Text = "Object Data Draw - [" & CurFil & "]"
            GenSystem.DoEvents()
        End If
    End Sub

#End Region

End Class
