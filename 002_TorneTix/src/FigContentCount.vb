' Lets the user choose a set of figure entities and a set of content entities, then builds a grid
' counting, for each figure key value, how many content entities of each content field value
' Encloses accepts against that figure's points. Figures and content are held as ObjectId lists in
' FigCol and ConCol. The layer, pick and table handlers each replace one list outright, so the
' last action on each side wins. GenRep_Click joins both lists to their data tables by hex handle
' and fills WrkGrd, which the toolbar handlers then export. IsInit keeps the layer handlers idle
' until Load has filled the combo boxes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Public Class FigContentCount

#Region "Declarations..."

    ''' <summary>
    ''' Stays True while MainForm_Load sets the layer combos to "*", so those programmatic changes
    ''' do not fire a SelectAll on the whole drawing.
    ''' </summary>
    Private IsInit As Boolean = True

    ''' <summary>
    ''' Each handler replaces these lists rather than appending to them, and GenRep_Click needs both
    ''' to be non-empty.
    ''' </summary>
    Private FigCol As New List(Of ObjectId)
    Private ConCol As New List(Of ObjectId)

    ''' <summary>
    ''' Key passed to ShowHelp to open this form's help topic.
    ''' </summary>
    Private ObjKey As String = "FigConCnt"

#End Region

#Region "Events..."

    ''' <summary>
    ''' After load, picking a content layer replaces ConCol with every entity on that layer, and "*"
    ''' matches any layer. If SelectAll does not return OK, for example when nothing is on the
    ''' layer, ConCol and its label keep their earlier values.
    ''' </summary>
    Private Sub ConLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConLay.SelectedIndexChanged

        If Not IsInit Then

            Dim LayFil As New List(Of TypedValue)
            ' A Start (entity type) wildcard of "*" admits every type, so only the layer test
            ' narrows the set.
            LayFil.Add(New TypedValue(DxfCode.Start, "*"))
            LayFil.Add(New TypedValue(DxfCode.LayerName, ConLay.Text))

            Dim SelFil As New SelectionFilter(LayFil.ToArray)

            Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)

            If SelRes.Status = PromptStatus.OK Then

                ConCol = New List(Of ObjectId)(SelRes.Value.GetObjectIds)

                ConLab.Text = "(" & ConCol.Count & ") Selected"

            End If

        End If

    End Sub

    ''' <summary>
    ''' Hides the form so the user can pick in the drawing, limited by the same layer filter. A
    ''' cancelled pick leaves ConCol unchanged, and the form is shown again in either case.
    ''' </summary>
    Private Sub ConSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConSel.Click

        FormHide(ActEdt, Me, False)

        Dim LayFil As New List(Of TypedValue)
        LayFil.Add(New TypedValue(DxfCode.Start, "*"))
        LayFil.Add(New TypedValue(DxfCode.LayerName, ConLay.Text))

        EchoString(ActEdt, "DS> Select Content Objects ...", True)

        Dim SelFil As New SelectionFilter(LayFil.ToArray)

        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)

        If SelRes.Status = PromptStatus.OK Then

            ConCol = New List(Of ObjectId)(SelRes.Value.GetObjectIds)

            ConLab.Text = "(" & ConCol.Count & ") Selected"

        End If

        FormShow(ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' Lists the chosen table's columns in ConFld and replaces ConCol with the ObjectIds
    ''' GetObjectIds returns for that table. Names are upper-cased, and the later lookups by
    ''' ConFld.Text still work because DataTable column lookup by name ignores case when names are
    ''' unique.
    ''' </summary>
    Private Sub ConTbl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConLst.SelectedIndexChanged

        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            ConFld.Items.Clear()

            Dim FldLst As List(Of System.Data.DataColumn) = EntityData.FieldList(ConLst.Text)

            For Each ObjCol As System.Data.DataColumn In FldLst

                ConFld.Items.Add(ObjCol.ColumnName.ToUpper)

            Next

            Dim CurTim As DateTime = Now

            EchoString(ActEdt, "DS> Obtaining Relative ObjectIds ... ", False)
            ' DoEvents lets the partial echo appear before the potentially slow GetObjectIds call,
            ' and the second echo reports the elapsed seconds.
            GenSystem.DoEvents()

            ConCol = GetObjectIds(ConLst.Text)

            EchoString(ActEdt, "DS> Obtaining Relative ObjectIds ... " & Now.Subtract(CurTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()

            ActTrn.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Mirrors the content layer handler, but fills FigCol and FigLab.
    ''' </summary>
    Private Sub FigLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FigLay.SelectedIndexChanged

        If Not IsInit Then

            Dim LayFil As New List(Of TypedValue)
            LayFil.Add(New TypedValue(DxfCode.Start, "*"))
            LayFil.Add(New TypedValue(DxfCode.LayerName, FigLay.Text))

            Dim SelFil As New SelectionFilter(LayFil.ToArray)

            Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)

            If SelRes.Status = PromptStatus.OK Then

                FigCol = New List(Of ObjectId)(SelRes.Value.GetObjectIds)

                FigLab.Text = "(" & FigCol.Count & ") Selected"

            End If

        End If

    End Sub

    ''' <summary>
    ''' Mirrors ConSel_Click for figures.
    ''' </summary>
    Private Sub FigSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FigSel.Click

        FormHide(ActEdt, Me, False)

        Dim LayFil As New List(Of TypedValue)
        LayFil.Add(New TypedValue(DxfCode.Start, "*"))
        LayFil.Add(New TypedValue(DxfCode.LayerName, FigLay.Text))

        EchoString(ActEdt, "DS> Select Figures ...", True)

        Dim SelFil As New SelectionFilter(LayFil.ToArray)

        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)

        If SelRes.Status = PromptStatus.OK Then

            FigCol = New List(Of ObjectId)(SelRes.Value.GetObjectIds)

            FigLab.Text = "(" & FigCol.Count & ") Selected"

        End If

        FormShow(ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' Mirrors the content table handler, filling FigFld and FigCol.
    ''' </summary>
    Private Sub FigTbl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FigLst.SelectedIndexChanged

        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            FigFld.Items.Clear()

            Dim FldLst As List(Of System.Data.DataColumn) = EntityData.FieldList(FigLst.Text)

            For Each ObjCol As System.Data.DataColumn In FldLst

                FigFld.Items.Add(ObjCol.ColumnName.ToUpper)

            Next

            Dim CurTim As DateTime = Now

            EchoString(ActEdt, "DS> Obtaining Relative ObjectIds ... ", False)
            GenSystem.DoEvents()

            FigCol = GetObjectIds(FigLst.Text)

            EchoString(ActEdt, "DS> Obtaining Relative ObjectIds ... " & Now.Subtract(CurTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()

            ActTrn.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Every figure is tested against every content entity, so the work is figures × contents. For
    ''' example, 200 figures and 5,000 contents make 1,000,000 Encloses calls.
    ''' </summary>
    Private Sub GenRep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GenRep.Click

        If FigCol.Count > 0 AndAlso ConCol.Count > 0 Then

            Dim CurTim As DateTime = Now

            EchoString(ActEdt, "DS> Collecting & Grouping Results ... ", False)
            GenSystem.DoEvents()

            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                Dim FigTbl As System.Data.DataTable = GetDataTable(FigLst.Text, FigCol, False)
                Dim ConTbl As System.Data.DataTable = GetDataTable(ConLst.Text, ConCol, False)

                Dim ColLst As New List(Of String)
                Dim FigSum As New SortedDictionary(Of String, SortedDictionary(Of String, Integer))
                Dim FigHnd As String
                Dim ConHnd As String

                ProgressInit(ActEdt, "Evaluating:", FigCol.Count)

                For Each FigObj As ObjectId In FigCol

                    ' "X" gives upper-case hex with no leading zeros, and this must match the
                    ' Handle column text for the Select filter to find the row.
                    FigHnd = FigObj.Handle.Value.ToString("X")

                    Dim FigEnt As Entity = FigObj.GetObject(OpenMode.ForRead)

                    Dim FigLop As List(Of Point3d) = SupExtEntity.Points(FigEnt, -1)
                    Dim FigLrw() As DataRow = FigTbl.Select("Handle = '" & FigHnd & "'")

                    ' A figure with no table row is skipped, but it still bumps progress so the
                    ' bar keeps pace with FigCol.
                    If FigLrw.Length = 0 Then
                        ProgressBump(ActEdt)
                        Continue For
                    End If

                    ' Figures sharing the same key value merge into one report row, and their
                    ' counts are added together.
                    Dim FigKey As String = FigLrw(0).Item(FigFld.Text)

                    For Each ConObj As ObjectId In ConCol

                        ConHnd = ConObj.Handle.Value.ToString("X")

                        Dim ConEnt As Entity = ConObj.GetObject(OpenMode.ForRead)
                        ' Only the first point returned for each content entity is tested.
                        Dim ConPt3 As Point3d = SupExtEntity.Points(ConEnt, 0)(0)

                        If Encloses(FigLop, ConPt3, True) Then

                            Dim ConLrw() As DataRow = ConTbl.Select("Handle = '" & ConHnd & "'")

                            ' Content with no matching row, or with more than one, is not counted.
                            If ConLrw.Length = 1 Then

                                Dim ConKey As String = ConLrw(0).Item(ConFld.Text)
                                ' For example, with field TYPE, two contents of value A and one of
                                ' value B inside figure F1 give FigSum("F1") = {TYPE_A: 2, TYPE_B:
                                ' 1}.
                                Dim ColNam As String = ConFld.Text & "_" & ConKey

                                If Not FigSum.ContainsKey(FigKey) Then

                                    Dim ConSum As New SortedDictionary(Of String, Integer)
                                    ConSum.Add(ColNam, 1)

                                    FigSum.Add(FigKey, ConSum)

                                Else

                                    Dim ConSum As SortedDictionary(Of String, Integer) = FigSum(FigKey)

                                    If Not ConSum.ContainsKey(ColNam) Then
                                        ConSum.Add(ColNam, 1)
                                    Else
                                        ConSum(ColNam) += 1

                                    End If

                                End If

                                ' ColLst gathers every column name seen across all figures, so the
                                ' grid has a column for each one. A figure lacking a value leaves
                                ' that cell empty, not zero.
                                If Not ColLst.Contains(ColNam) Then
                                    ColLst.Add(ColNam)
                                End If

                            End If

                        End If

                    Next

                    ProgressBump(ActEdt)

                Next

                ProgressStop(ActEdt)

                ' Columns come out alphabetical, and because FigSum is a SortedDictionary, rows
                ' come out ordered by figure key.
                ColLst.Sort()

                WrkGrd.Rows.Clear()

                ' The loop runs backward so RemoveAt does not shift indexes not yet visited. It
                ' drops the previous report's columns and keeps only FigNam.
                For ColIdx As Integer = WrkGrd.Columns.Count - 1 To 0 Step -1
                    If WrkGrd.Columns(ColIdx).Name <> "FigNam" Then WrkGrd.Columns.RemoveAt(ColIdx)
                Next

                For Each ColNam In ColLst

                    WrkGrd.Columns.Add(ColNam, ColNam)

                Next

                ProgressInit(ActEdt, "Evaluating:", FigCol.Count)

                For Each ColKey As KeyValuePair(Of String, SortedDictionary(Of String, Integer)) In FigSum

                    Dim CurRow As Integer = WrkGrd.Rows.Add

                    WrkGrd.Item("FigNam", CurRow).Value = ColKey.Key

                    For Each SumKey As KeyValuePair(Of String, Integer) In ColKey.Value

                        WrkGrd.Item(SumKey.Key, CurRow).Value = SumKey.Value

                    Next

                    ProgressBump(ActEdt)

                Next

                ProgressStop(ActEdt)

                ' Clearing CurrentCell leaves no cell selected in the finished grid.
                WrkGrd.CurrentCell = Nothing

                WrkGrd.AutoResizeColumns()

                ActTrn.Commit()

            End Using

            EchoString(ActEdt, "DS> Collecting & Grouping Results ... " & Now.Subtract(CurTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()

        Else

            ' Shown when either FigCol or ConCol is empty.
            MsgBox("No Objects Selected")

        End If

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

    ''' <summary>
    ''' Fires for the whole form because Load sets KeyPreview.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Both layer combos get "*" first, then the drawing's layers, and both table combos get the
    ''' table list. IsInit is cleared only at the end, so the layer-change events raised here do
    ''' nothing.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then
            ' The prefix is added only outside the debugger.
            Me.Text = "MapWorks " & Me.Text
        End If

        FigLay.Items.Add("*")
        FigLay.Text = "*"

        ConLay.Items.Add("*")
        ConLay.Text = "*"

        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim LayLst As List(Of String) = LayerList(ActDbs, False)

            FigLay.Items.AddRange(LayLst.ToArray)
            ConLay.Items.AddRange(LayLst.ToArray)

            Dim TblLst As List(Of String) = TableList(ObjectId.Null)

            FigLst.Items.AddRange(TblLst.ToArray)
            ConLst.Items.AddRange(TblLst.ToArray)

            ActTrn.Commit()

        End Using

        Me.KeyPreview = True
        IsInit = False

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' These toolbar handlers hand WrkGrd to export routines as it currently stands. They run
    ''' whether or not GenRep_Click has built a report.
    ''' </summary>
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click

        GenDataGrid.SendToClipboard(WrkGrd)

    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        GenDataGrid.SendToExcel(WrkGrd, False)

    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click

        SupExtDataGrid.SendToBrowser(WrkGrd)

    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click

        GenDataGrid.SendToFile(WrkGrd)

    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click

        SupExtDataGrid.SendToTable(WrkGrd)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        GenDataGrid.SendToWord(WrkGrd, False)

    End Sub

#End Region

End Class
