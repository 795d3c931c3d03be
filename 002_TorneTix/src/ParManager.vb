' Runs a parcel manager dialog inside AutoCAD, where a parcel is a named group of drawing entities
' held by the Parcels module. ParGrd lists each parcel with its object count and description.
' Selecting exactly one row loads that parcel's key/value data into PrpGrd. The buttons add or
' remove picked entities, create, rename and delete parcels, zoom to and highlight a parcel, audit
' its makeup and place a LOTPOINT pointer block. In a batch path, PlnSel stores picked polyline
' ids in PlnLst and PlnPrc turns each one into a parcel. The form hides while the user picks in
' the editor, and its settings are saved to the registry on close and restored on load.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class ParManager
    '
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Ids of the polylines picked by PlnSel, which PlnPrc reads and then clears; its count is
    ''' shown in PlnRes. ListUpdate declares a local list of names with the same name, which hides
    ''' this field inside that method.
    ''' </summary>
    Private PlnLst As New List(Of ObjectId)
    ''' <summary>
    ''' Registry subkey under "MapWorks" for this dialog's settings, also passed to ShowHelp as the
    ''' help topic.
    ''' </summary>
    Private ObjKey As String = "ParManDia"
    '
    Private Sub ListUpdate()
        '
        ParGrd.SuspendLayout()
        ' The grid is rebuilt from Parcels.List each time, so after any change it shows the stored
        ' state; SuspendLayout and ResumeLayout stop a redraw for every added row.
        ParGrd.Rows.Clear()
        '
        Using DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            Dim PlnNam As String
            Dim PlnInf As Parcels.ParcelInfo
            Dim PlnLst As List(Of String)
            '
            PlnLst = Parcels.List
            ' A null or empty parcel list leaves the grid with no rows.
            If PlnLst IsNot Nothing AndAlso PlnLst.Count > 0 Then
                For Each PlnNam In PlnLst
                    PlnInf = Parcels.GetData(PlnNam, False)
                    ' Column 0 holds the parcel name, which every other handler reads as the key;
                    ' column 1 holds the object count and column 2 the editable description.
                    ParGrd.Rows.Add(PlnNam, PlnInf.ObjCnt.ToString, PlnInf.DesVal)
                Next PlnNam
            End If
            DbsTrn.Commit()
            '
        End Using
        ParGrd.ResumeLayout()
        '
    End Sub
    ''' <summary>
    ''' Saves the splitter position, the name prefix and the four check boxes so MainForm_Load can
    ''' restore them next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '
        GenRegistry.RegPutValue("MapWorks", ObjKey, "HorSpl", HorSpl.SplitterDistance)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PlnPre", PlnPre.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PlnPad", PlnPad.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PlnLbl", PlnLbl.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PlnNum", PlnNum.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "PlnTxt", PlnTxt.Checked)
        '
    End Sub
    ''' <summary>
    ''' Escape reaches this handler even when a grid has focus, because MainForm_Load sets
    ''' KeyPreview.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
        '
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        If DarkTheme(ActEdt) Then
            GenForms.SetDark(Me, AppUseBlu)
        End If
        '
        If Not Debugger.IsAttached Then
            ' The "MapWorks" prefix is added to the title only when no debugger is attached.
            Me.Text = "MapWorks " & Me.Text
        End If
        '
        HorSpl.SplitterDistance = GenRegistry.RegGetValue("MapWorks", ObjKey, "HorSpl", HorSpl.Height * 0.5)
        PlnPre.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "PlnPre", "")
        PlnPad.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PlnPad", True)
        PlnLbl.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PlnLbl", True)
        PlnNum.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PlnNum", True)
        ' Numbering, zero padding and labels default to on and PlnTxt defaults to off when nothing
        ' is stored yet.
        PlnTxt.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PlnTxt", False)
        '
        ListUpdate()
        '
        ParGrd_CurrentCellChanged(Nothing, Nothing)
        '
        Me.KeyPreview = True
        '
    End Sub
    ''' <summary>
    ''' Needs exactly one selected row. Hides the form, lets the user pick entities, adds each
    ''' picked id to that parcel and then writes the new count from Parcels.GetData back into column
    ''' 1 of the row. If the pick is cancelled nothing changes, but the form is still shown again.
    ''' </summary>
    Private Sub ObjAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjAdd.Click
        '
        If ParGrd.SelectedRows.Count = 1 Then
            '
            FormHide(ActEdt, Me, False)
            '
            Dim CurNam As String
            Dim PrpFlt As SelectionFilter
            Dim PrpFltLst As New List(Of TypedValue)
            '
            PrpFltLst.Add(New TypedValue(0, "LINE,ARC,LWPOLYLINE,INSERT,MTEXT"))
            '
            CurNam = ParGrd.Item(0, ParGrd.CurrentCell.RowIndex).Value
            EchoString(ActEdt, "DS> Select Geometry to Add to [" & CurNam & "] ...", True)
            PrpFlt = New SelectionFilter(PrpFltLst.ToArray)
            Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(PrpFlt)
            If SelRes.Status = PromptStatus.OK Then
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim PrpObj As Integer
                    Dim PrpID As ObjectId
                    Dim GrpInf As Parcels.ParcelInfo
                    '
                    For PrpObj = 0 To SelRes.Value.GetObjectIds.Length - 1
                        PrpID = SelRes.Value.GetObjectIds(PrpObj)
                        Parcels.ObjectAdd(CurNam, PrpID)
                    Next PrpObj
                    GrpInf = Parcels.GetData(CurNam, False)
                    ' Only the count cell is updated rather than the whole grid, so the selection
                    ' and current cell stay where they are.
                    ParGrd.Item(1, ParGrd.CurrentCell.RowIndex).Value = GrpInf.ObjCnt
                    '
                    ActTrn.Commit()
                    '
                End Using
            End If
            '
            FormShow(ActEdt, Me, False)
            '
        Else
            MsgBox("Select Only One Parcel!", vbExclamation, Me.Text)
        End If
        '
    End Sub
    ''' <summary>
    ''' Same flow as ObjAdd, except that each picked id is passed to Parcels.ObjectRemove and the
    ''' count is refreshed afterwards.
    ''' </summary>
    Private Sub ObjRem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjRem.Click
        '
        If ParGrd.SelectedRows.Count = 1 Then
            '
            FormHide(ActEdt, Me, False)
            '
            Dim CurNam As String
            Dim PrpFlt As SelectionFilter
            Dim PrpFltLst As New List(Of TypedValue)
            '
            PrpFltLst.Add(New TypedValue(0, "LINE,ARC,LWPOLYLINE,INSERT,MTEXT"))
            '
            CurNam = ParGrd.Item(0, ParGrd.CurrentCell.RowIndex).Value
            EchoString(ActEdt, "DS> Select Geometry to Add to [" & CurNam & "] ...", True)
            PrpFlt = New SelectionFilter(PrpFltLst.ToArray)
            Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(PrpFlt)
            If SelRes.Status = PromptStatus.OK Then
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim PrpObj As Integer
                    Dim PrpID As ObjectId
                    Dim GrpInf As Parcels.ParcelInfo
                    '
                    For PrpObj = 0 To SelRes.Value.GetObjectIds.Length - 1
                        PrpID = SelRes.Value.GetObjectIds(PrpObj)
                        Parcels.ObjectRemove(CurNam, PrpID)
                    Next PrpObj
                    GrpInf = Parcels.GetData(CurNam, False)
                    ParGrd.Item(1, ParGrd.CurrentCell.RowIndex).Value = GrpInf.ObjCnt
                    '
                    ActTrn.Commit()
                    '
                End Using
            End If
            '
            FormShow(ActEdt, Me, False)
            '
        Else
            MsgBox("Select Only One Parcel!", vbExclamation, Me.Text)
        End If
        '
    End Sub
    ''' <summary>
    ''' Audits every selected parcel by counting the type names from Parcels.ObjectList. "ARC" and
    ''' "LINE" count as segments, "LOTPOINT" as a pointer and "POLYLINE" as a polyline, compared in
    ''' upper case; any other name is ignored. Only parcels with at least one issue print their
    ''' messages, followed by a separator line.
    ''' </summary>
    Private Sub ParAud_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParAud.Click
        '
        EchoString(ActEdt, StrDup(50, "-"), True)
        EchoString(ActEdt, "Problems Found:", True)
        EchoString(ActEdt, StrDup(50, "-"), True)
        Dim Row As Integer
        '
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            For Row = 0 To ParGrd.RowCount - 1
                '
                If ParGrd.Rows(Row).Selected Then
                    '
                    Dim PlnCnt As Integer = 0
                    Dim LoaCnt As Integer = 0
                    Dim SegCnt As Integer = 0
                    Dim HasPol As Boolean = False
                    Dim IssLst As New List(Of String)
                    Dim CurNam As String
                    '
                    CurNam = ParGrd.Item(0, Row).Value
                    Dim LstStr As List(Of String) = Parcels.ObjectList(CurNam)
                    '
                    For Each ObjNam As String In LstStr
                        '
                        Select Case ObjNam.ToUpper
                            '
                            Case "ARC", "LINE"
                                SegCnt += 1
                            Case "LOTPOINT"
                                LoaCnt += 1
                            Case "POLYLINE"
                                PlnCnt += 1
                            Case Else
                                '
                        End Select
                    Next ObjNam
                    ' A parcel with no polyline must have exactly one pointer and at least four
                    ' segments. For example, 3 lines and no pointer give two messages.
                    If PlnCnt = 0 Then
                        If LoaCnt <> 1 Then
                            IssLst.Add(CurNam & " has " & LoaCnt.ToString & " lot pointers in the group!")
                        End If
                        If SegCnt < 4 Then
                            IssLst.Add(CurNam & " has " & SegCnt.ToString & " only segments which could indicate a problem!")
                        End If
                    ElseIf PlnCnt = 1 Then
                        If SegCnt > 0 Then
                            IssLst.Add(CurNam & " has " & SegCnt.ToString & " undesireable line/arc segments with a polyline!")
                        End If
                    Else
                        ' Two or more polylines are always reported, whatever the other counts
                        ' are.
                        IssLst.Add(CurNam & " has " & PlnCnt.ToString & " polylines, only one allowed!")
                    End If
                    '
                    If IssLst.Count > 0 Then
                        For Each MsgStr As String In IssLst
                            EchoString(ActEdt, MsgStr, True)
                        Next
                        EchoString(ActEdt, StrDup(50, "-"), True)
                    End If
                    '
                End If
                '
            Next
            ActTrn.Commit()
        End Using
        '
    End Sub
    ''' <summary>
    ''' Offers a name from GenDateTime.DateTimeKey as the default; only a name accepted by
    ''' GenStrings.IsValid goes on.
    ''' </summary>
    Private Sub ParCre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParCre.Click
        '
        Dim ParNam As String = GenDateTime.DateTimeKey(Nothing)
        '
        ParNam = InputBox("Enter a name for the new parcel.", "Create Parcel", ParNam)
        '
        If GenStrings.IsValid(ParNam) Then
            '
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                '
                Dim PlnLst As List(Of String) = Parcels.List
                ' The duplicate check is an exact, case-sensitive List.Contains against the
                ' current parcel names.
                If Not PlnLst.Contains(ParNam) Then
                    If Parcels.AddByName(ParNam, "") Then
                        ListUpdate()
                        ' After the rebuild, only the new parcel's row is selected, and the
                        ' current cell moves to its description column so the user can type a
                        ' description straight away. Moving the current cell also raises
                        ' CurrentCellChanged, which loads the parcel's data into PrpGrd.
                        For Row = 0 To ParGrd.RowCount - 1
                            If ParGrd.Item(0, Row).Value.ToString = ParNam Then
                                ParGrd.Rows(Row).Selected = True
                                ParGrd.CurrentCell = ParGrd.Item(2, Row)
                            Else
                                ParGrd.Rows(Row).Selected = False
                            End If
                        Next
                    Else
                        MsgBox("Parcel Creation Failed!", vbExclamation, Me.Text)
                    End If
                Else
                    MsgBox("Parcel Name Already Exists!", vbExclamation, Me.Text)
                End If
                '
                ActTrn.Commit()
            End Using
            '
        End If
        '
    End Sub
    ''' <summary>
    ''' Yes or No sets the second argument of Parcels.Delete, and Cancel stops before any change.
    ''' Each selected parcel is deleted in a single transaction, failures are echoed by name, and
    ''' the grid is rebuilt after the commit.
    ''' </summary>
    Private Sub ParDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParDel.Click
        '
        Dim RsvDat As MsgBoxResult = MsgBox("Delete Parcel Objects?", MsgBoxStyle.YesNoCancel, Me.Text)
        '
        If RsvDat = MsgBoxResult.Cancel Then Exit Sub
        ' IIf returns an Object, which is converted to Boolean here.
        Dim Ospdat As Boolean = IIf(RsvDat = MsgBoxResult.Yes, True, False)
        '
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            Dim Row As Integer
            Dim ParNam As String
            '
            For Row = 0 To ParGrd.RowCount - 1
                If ParGrd.Rows(Row).Selected Then
                    ParNam = ParGrd.Item(0, Row).Value
                    If Not Parcels.Delete(ParNam, Ospdat) Then
                        EchoString(ActEdt, "DS> Error(s) Deleting Parcel [" & ParNam & "]", True)
                    End If
                End If
            Next Row
            '
            ActTrn.Commit()
        End Using
        '
        ListUpdate()
        '
    End Sub
    ''' <summary>
    ''' Whichever cell was edited, column 2 of the current row is written as the description of the
    ''' parcel named in column 0.
    ''' </summary>
    Private Sub ParGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ParGrd.CellEndEdit
        '
        Dim DesNam As String = ParGrd.Item(0, ParGrd.CurrentCell.RowIndex).Value
        Dim DesVal As String = ParGrd.Item(2, ParGrd.CurrentCell.RowIndex).Value
        '
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            Parcels.DescPut(DesNam, DesVal)
            '
            ActTrn.Commit()
        End Using
        '
    End Sub
    ''' <summary>
    ''' Fills PrpGrd only when exactly one row is selected. With zero or several rows selected,
    ''' PrpGrd keeps whatever it showed before.
    ''' </summary>
    Private Sub ParGrd_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParGrd.CurrentCellChanged
        '
        If ParGrd.SelectedRows.Count = 1 Then
            PrpGrd.Rows.Clear()
            Dim CurNam As String = ParGrd.Item(0, ParGrd.CurrentCell.RowIndex).Value
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ActMap As Dictionary(Of String, String) = Parcels.GetExtended(CurNam)
                Dim CurObj As KeyValuePair(Of String, String)
                For Each CurObj In ActMap
                    PrpGrd.Rows.Add(CurObj.Key, CurObj.Value)
                Next
                ActTrn.Commit()
            End Using
        End If
        '
    End Sub
    ''' <summary>
    ''' Commits a pending edit as soon as the cell becomes dirty instead of waiting for focus to
    ''' leave, so the grid value is current when other handlers read it.
    ''' </summary>
    Private Sub ParGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ParGrd.CurrentCellDirtyStateChanged
        '
        If ParGrd.IsCurrentCellDirty Then
            ParGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
        '
    End Sub
    ''' <summary>
    ''' Asks for a new name for each selected row in turn, and each rename runs in its own
    ''' transaction. The grid is rebuilt once at the end, so the names read in the loop are still
    ''' the old ones.
    ''' </summary>
    Private Sub ParRen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParRen.Click
        '
        Dim Row As Integer
        '
        For Row = 0 To ParGrd.RowCount - 1
            If ParGrd.Rows(Row).Selected Then
                Dim ParOld As String = ParGrd.Item(0, Row).Value
                Dim ParNew As String = InputBox("Enter a new name for this parcel.", "Rename Parcel", ParOld)
                If GenStrings.IsValid(ParNew) Then
                    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                        '
                        If Not Parcels.List.Contains(ParNew) Then
                            If Not Parcels.Rename(ParOld, ParNew) Then
                                MsgBox("Parcel Rename Failed!", vbExclamation, Me.Text)
                            End If
                        Else
                            MsgBox("Designated Name Already Exists!", vbExclamation, Me.Text)
                        End If
                        '
                        ActTrn.Commit()
                    End Using
                End If
            End If
        Next Row
        '
        ListUpdate()
        '
    End Sub
    Private Sub ParSho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParSho.Click
        '
        If ParGrd.SelectedRows.Count = 1 Then
            '
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                '
                Dim ActNam As String = ParGrd.Item(0, ParGrd.CurrentCell.RowIndex).Value
                ' A default Extents3d is the result compared against; when the extents equal it,
                ' there is nothing to zoom to and the form stays visible.
                Dim ActExt As Extents3d = Parcels.Extents(ActNam)
                Dim NulExt As New Extents3d
                '
                If Not ActExt.IsEqualTo(NulExt) Then
                    FormHide(ActEdt, Me, False)
                    ' Zooms to the parcel's extents with a 0.05 margin, highlights its objects and
                    ' waits at the prompt. Any reply or a cancel ends the wait, after which the
                    ' highlight is removed.
                    ZoomWindow(ActEdt, ActExt.MinPoint, ActExt.MaxPoint, 0.05F)
                    Parcels.HighLight(ActNam, True)
                    Dim PrpOpt As New PromptStringOptions(vbCrLf & "DS> Press ENTER to continue:")
                    Dim PrpRes As PromptResult = ActEdt.GetString(PrpOpt)
                    Parcels.HighLight(ActNam, False)
                    FormShow(ActEdt, Me, False)
                End If
                '
                ActTrn.Commit()
            End Using
        Else
            MsgBox("Select Only One Parcel!", vbExclamation, Me.Text)
        End If
        '
    End Sub
    ''' <summary>
    ''' Turns each stored polyline into a parcel. With numbering on, the name is the running number,
    ''' and the label is a new MText placed inside the shape. Otherwise the name is taken from the
    ''' first TEXT or MTEXT found inside the polygon, and that text entity becomes the label. PlnPre
    ''' is put in front of every name.
    ''' </summary>
    Private Sub PlnPrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlnPrc.Click
        '
        If PlnLst.Count > 0 Then
            ' Starting number for sequential names, read from PlnBeg; it goes up by one for each
            ' polyline, whether or not that polyline got a name.
            Dim Bgn As Integer = GenStrings.ToInteger(PlnBeg.Text)
            '
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim BtrMdl As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                For Each PlnID As ObjectId In PlnLst
                    '
                    Dim PlnNam As String = ""
                    Dim LblID As ObjectId = ObjectId.Null
                    Dim ActPln As Polyline = PlnID.GetObject(OpenMode.ForRead)
                    ' The vertex list drives the search polygon for text and the label centroid.
                    Dim LstPnt As List(Of Point3d) = SupExtEntity.Points(ActPln, -1)
                    '
                    If PlnNum.Checked Then
                        '
                        PlnNam = Format(Bgn, IIf(PlnPad.Checked, "0000", "0"))
                        '
                    Else
                        ' A polygon needs at least three points, so shapes with fewer vertices get
                        ' no text search and stay unnamed.
                        If LstPnt.Count > 2 Then
                            Dim PrpFlt As SelectionFilter
                            Dim PrpFltLst As New List(Of TypedValue)
                            PrpFltLst.Add(New TypedValue(0, "TEXT,MTEXT"))
                            PrpFlt = New SelectionFilter(PrpFltLst.ToArray)
                            Dim PrpNam As PromptSelectionResult = ActEdt.SelectWindowPolygon(SupExtPntCollection.ToCollection(LstPnt), PrpFlt)
                            If PrpNam.Status = PromptStatus.OK Then
                                ' When several texts fall inside, only the first selected id is
                                ' used.
                                Dim SelID As ObjectId = PrpNam.Value.GetObjectIds(0)
                                Dim SelEnt As Entity = SelID.GetObject(OpenMode.ForRead)
                                If TypeOf SelEnt Is MText Then
                                    Dim MtxObj As MText = CType(SelEnt, MText)
                                    ' MText.Text gives the text without its formatting codes,
                                    ' which Contents would include.
                                    PlnNam = MtxObj.Text
                                Else
                                    Dim TxtObj As DBText = CType(SelEnt, DBText)
                                    PlnNam = TxtObj.TextString
                                End If
                                LblID = SelID
                            End If
                            '
                        End If
                        '
                    End If
                    '
                    If GenStrings.IsValid(PlnNam) Then
                        PlnNam = PlnPre.Text & PlnNam
                        '
                        Parcels.AddByName(PlnNam, "")
                        Parcels.ObjectAdd(PlnNam, PlnID)
                        '
                        If PlnNum.Checked AndAlso PlnLbl.Checked Then
                            Dim NewMtx As New MText
                            NewMtx.SetDatabaseDefaults()
                            NewMtx.Attachment = AttachmentPoint.MiddleCenter
                            ' The centroid method named AlwaysInside is used to place the label in
                            ' the middle of the parcel.
                            NewMtx.Location = SupExtPoint3d.Centroid(LstPnt, SupExtPoint3d.CentroidMethod.AlwaysInside)
                            NewMtx.Contents = PlnNam
                            BtrMdl.AppendEntity(NewMtx)
                            ActTrn.AddNewlyCreatedDBObject(NewMtx, True)
                            LblID = NewMtx.ObjectId
                        End If
                        '
                        If LblID.IsValid Then
                            Parcels.ObjectAdd(PlnNam, LblID)
                        End If
                        '
                    Else
                        EchoString(ActEdt, "DS> Unnamed Polyline [" & PlnID.ToString & "] was not processed!", True)
                    End If
                    Bgn += 1
                Next
                '
                PlnLst.Clear()
                PlnRes.Text = "(0) Objects"
                ' The grid is refreshed before the commit, while this transaction is still open.
                ListUpdate()
                ActTrn.Commit()
            End Using
            '
        Else
            MsgBox("No Polylines Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
        '
    End Sub
    ''' <summary>
    ''' Only lightweight polylines can be picked, which matches the Polyline cast in PlnPrc. A
    ''' cancelled pick keeps the previous list and count.
    ''' </summary>
    Private Sub PlnSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlnSel.Click
        '
        FormHide(ActEdt, Me, False)
        Dim PrpFlt As SelectionFilter
        Dim PrpFltLst As New List(Of TypedValue)
        EchoString(ActEdt, "DS> Select Polylines ...", True)
        PrpFltLst.Add(New TypedValue(0, "LWPOLYLINE"))
        '
        PrpFlt = New SelectionFilter(PrpFltLst.ToArray)
        Dim ActRes As PromptSelectionResult = ActEdt.GetSelection(PrpFlt)
        '
        If ActRes.Status = PromptStatus.OK Then
            ' Replaces the stored list instead of adding to it.
            PlnLst = New List(Of ObjectId)(ActRes.Value.GetObjectIds)
            PlnRes.Text = "(" & PlnLst.Count & ") Objects"
        End If
        FormShow(ActEdt, Me, False)
        '
    End Sub
    Private Sub PrpAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpAdd.Click
        '
        GenDataGrid.RowAdd(PrpGrd)
        '
    End Sub
    Private Sub PrpCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpCpy.Click
        '
        GenDataGrid.SendToClipboard(PrpGrd)
        '
    End Sub
    Private Sub PrpFil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpFil.Click
        '
        GenDataGrid.SendToFile(PrpGrd)
        '
    End Sub
    Private Sub PrpDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpDel.Click
        '
        GenDataGrid.RowDelete(PrpGrd)
        '
    End Sub
    Private Sub PrpSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpSrt.Click
        '
        GenDataGrid.Sort(PrpGrd, 0, "A")
        '
    End Sub
    ''' <summary>
    ''' Commits the pending edit first so the last typed value is in the grid, then builds a map of
    ''' field names to values.
    ''' </summary>
    Private Sub PrpSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrpSav.Click
        '
        PrpGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        '
        Dim CurNam As String
        Dim ActMap As New Dictionary(Of String, String)
        '
        For Row As Integer = 0 To PrpGrd.RowCount - 2
            Dim FldNam As String = PrpGrd.Item(0, Row).Value
            Dim FldVal As String = PrpGrd.Item(1, Row).Value
            ' Dictionary.Add throws on a repeated field name and on an empty (Nothing) name cell.
            ActMap.Add(FldNam, FldVal)
        Next Row
        '
        CurNam = ParGrd.Item(0, ParGrd.CurrentCell.RowIndex).Value
        '
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            ActTrn.Commit()
        End Using
        '
    End Sub
    ''' <summary>
    ''' Places a LOTPOINT pointer for the selected parcel, but only when the parcel has none yet. If
    ''' needed it first builds the block definition, then asks for an origin point and a direction
    ''' point and inserts the block there. The new block is added to the parcel and the count cell
    ''' goes up by one.
    ''' </summary>
    Private Sub PtrAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PtrAdd.Click
        '
        If ParGrd.SelectedRows.Count = 1 Then
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim PlnCnt As Integer
                Dim LoaCnt As Integer
                Dim SegCnt As Integer
                Dim BlkTab As BlockTable
                Dim BtrMdl As BlockTableRecord
                Dim CurNam As String
                Dim LstStr As List(Of String)
                Dim BtrNam As String
                ' Get the block table and model space block
                BlkTab = ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                BtrMdl = ModelSpace(ActDbs, OpenMode.ForWrite)
                ' Get Parcel Information
                CurNam = ParGrd.Item(0, ParGrd.CurrentCell.RowIndex).Value
                LstStr = Parcels.ObjectList(CurNam)
                For Each ObjNam As String In LstStr
                    Select Case ObjNam.ToUpper
                        Case "ARC", "LINE"
                            SegCnt += 1
                        Case "LOTPOINT"
                            LoaCnt += 1
                        Case "POLYLINE"
                            PlnCnt += 1
                        Case Else
                    End Select
                Next ObjNam
                If LoaCnt = 0 Then
                    ' Get the block definition for the pointer
                    BtrNam = "LOTPOINT"
                    ' The definition is built only when the name is found neither by BlockList nor
                    ' in the block table.
                    If Not BlockList(ActDbs, False, False).Contains(BtrNam) AndAlso Not BlkTab.Has(BtrNam) Then
                        Using BtrDef As New BlockTableRecord
                            BtrDef.Name = BtrNam
                            BlkTab.Add(BtrDef)
                            ActTrn.AddNewlyCreatedDBObject(BtrDef, True)
                            Using CirGeo As New Circle
                                CirGeo.SetDatabaseDefaults()
                                ' The unit circle sits at the block origin. Both lines start at
                                ' (5,0) and end on the circle, since 0.2² + 0.9797959² ≈ 1. These
                                ' ends are the tangent points from (5,0), at x = 1/5, so the block
                                ' draws an arrow-like outline.
                                CirGeo.Radius = 1
                                CirGeo.LayerId = ActDbs.LayerZero
                                ' Colour index 256 is ByLayer and the layer is 0, so each
                                ' insertion takes its look from the layer it is placed on.
                                CirGeo.ColorIndex = 256
                                BtrDef.AppendEntity(CirGeo)
                                ActTrn.AddNewlyCreatedDBObject(CirGeo, True)
                            End Using
                            Using LinGeo1 As New Line
                                LinGeo1.SetDatabaseDefaults()
                                LinGeo1.StartPoint = New Point3d(5, 0, 0)
                                LinGeo1.EndPoint = New Point3d(0.2, 0.9797959, 0)
                                LinGeo1.LayerId = ActDbs.LayerZero
                                LinGeo1.ColorIndex = 256
                                BtrDef.AppendEntity(LinGeo1)
                                ActTrn.AddNewlyCreatedDBObject(LinGeo1, True)
                            End Using
                            Using LinGeo2 As New Line
                                LinGeo2.SetDatabaseDefaults()
                                LinGeo2.StartPoint = New Point3d(5, 0, 0)
                                LinGeo2.EndPoint = New Point3d(0.2, -0.9797959, 0)
                                LinGeo2.LayerId = ActDbs.LayerZero
                                LinGeo2.ColorIndex = 256
                                BtrDef.AppendEntity(LinGeo2)
                                ActTrn.AddNewlyCreatedDBObject(LinGeo2, True)
                            End Using
                        End Using
                    End If
                    ' Get user input point
                    FormHide(ActEdt, Me, False)
                    ' The user's OSMODE is saved first and restored after both picks, whether the
                    ' picks succeed or not.
                    Dim OsmVal As Integer = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("OSMODE")
                    ' OSMODE 1 snaps to endpoints for the origin pick; 513 adds nearest (512) to
                    ' endpoint for the direction pick.
                    Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", 1)
                    Dim BasOpt As New PromptPointOptions(vbCrLf & "DS> Pick Origin Point of Legal Description:")
                    Dim BasPnt As PromptPointResult = ActEdt.GetPoint(BasOpt)
                    If BasPnt.Status = PromptStatus.OK Then
                        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", 513)
                        Dim EndOpt As New PromptPointOptions(vbCrLf & "DS> Pick Second Point to Define Direction:")
                        EndOpt.UseBasePoint = True
                        EndOpt.BasePoint = BasPnt.Value
                        Dim EndPnt As PromptPointResult = ActEdt.GetPoint(EndOpt)
                        If EndPnt.Status = PromptStatus.OK Then
                            ' The insertion scale is 1 when the drawing units are meters and 2.5
                            ' for any other units.
                            Dim BtrSca As Double = IIf(ActDbs.Insunits = UnitsValue.Meters, 1.0#, 2.5)
                            ' Build the new block reference
                            Using BlkRef As New BlockReference(BasPnt.Value, BlkTab.Item(BtrNam))
                                BlkRef.SetDatabaseDefaults()
                                BlkRef.ScaleFactors = New Scale3d(BtrSca, BtrSca, BtrSca)
                                ' The rotation comes from the angle between the two picked points,
                                ' so the block points from the origin toward the second pick.
                                BlkRef.Rotation = SupExtMath.AngleMath(BasPnt.Value, EndPnt.Value)
                                BlkRef.LayerId = LayerAdd(ActDbs, "DEFPOINTS", -1)
                                BtrMdl.AppendEntity(BlkRef)
                                ActTrn.AddNewlyCreatedDBObject(BlkRef, True)
                                Parcels.ObjectAdd(CurNam, BlkRef.ObjectId)
                            End Using
                            ' The count cell is raised by one in place rather than by rebuilding
                            ' the grid.
                            ParGrd.Item(1, ParGrd.CurrentCell.RowIndex).Value += 1
                        End If
                    End If
                    Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", OsmVal)
                    FormShow(ActEdt, Me, False)
                Else
                    ' Any existing LOTPOINT entry blocks a second one; ParAud treats any count
                    ' other than one as an issue.
                    MsgBox("Selected Parcel Already Has Pointer", MsgBoxStyle.Exclamation, Me.Text)
                End If
                ' Commit then end
                ActTrn.Commit()
            End Using
        Else
            MsgBox("Select Only One Parcel!", MsgBoxStyle.Exclamation, Me.Text)
        End If
        '
    End Sub
    Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
        '
        Dim Row As Integer
        '
        For Row = 0 To ParGrd.RowCount - 1
            ParGrd.Rows(Row).Selected = True
        Next Row
        '
    End Sub
    Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
        '
        Dim Row As Integer
        '
        For Row = 0 To ParGrd.RowCount - 1
            ParGrd.Rows(Row).Selected = False
        Next Row
        '
    End Sub
    ''' <summary>
    ''' Replaces the selection with the rows whose count column equals 0, which are the parcels with
    ''' no objects.
    ''' </summary>
    Private Sub SelEmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelEmp.Click
        '
        Dim Row As Integer
        '
        For Row = 0 To ParGrd.RowCount - 1
            If ParGrd.Item(1, Row).Value = 0 Then
                ParGrd.Rows(Row).Selected = True
            Else
                ParGrd.Rows(Row).Selected = False
            End If
        Next Row
        '
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        '
        ShowHelp(ActEdt, ObjKey)
        '
    End Sub

End Class
