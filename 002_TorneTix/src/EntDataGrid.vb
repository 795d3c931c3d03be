' Shows the entity data attached to drawing objects in an editable grid and writes changed cells
' back when the user accepts. Load opens one transaction and fills OidLst with model-space objects
' on layers that are thawed, on and unlocked. Choosing a table name rebuilds WrkTbl from
' EntityData and binds it to WrkGrd, with column 0 holding each object's handle. Every kind of
' edit marks a changed cell with a red fore color and flags its row by putting "*" in the Tag of
' the row's first cell, and Accept_Click writes only what carries those marks. The transaction
' must end through Accept (commit) or Cancel (abort), and it is disposed when the form closes.
Imports System.Data
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp
Imports TorneTix.SupExtDataGrid

Public Class EntDataGrid

#Region " ------ Module Variables ------ "

  ''' <summary>
  ''' True from construction until Load finishes, and again while TblNam_SelectedIndexChanged
  ''' refills and sets DatTyp.
  ''' </summary>
  Dim IsInit As Boolean = True
  ''' <summary>
  ''' True while FldLst_SelectedIndexChanged moves the current cell.
  ''' </summary>
  Dim InFld As Boolean = False
  ''' <summary>
  ''' Key under which layout settings are stored in the registry and looked up for help.
  ''' </summary>
  Dim ObjKey As String = "EntDatMan"
  ''' <summary>
  ''' Name of the handle column. Grid lookups use it by name, and the code also reaches the same
  ''' column as index 0.
  ''' </summary>
  Dim HndStr As String = "Handle"

  ''' <summary>
  ''' Filled once in Load and passed to EntityData when tables and fields are built, deleted or
  ''' renamed. Rows added later by DatIni_Click are not appended to it.
  ''' </summary>
  Dim OidLst As New List(Of ObjectId)
  ''' <summary>
  ''' Replaced on each table selection and used as the grid's data source, so grid edits land in
  ''' this table.
  ''' </summary>
  Dim WrkTbl As New DataTable
  ''' <summary>
  ''' Opened in Load. Every GetObject call in this form runs while it is open.
  ''' </summary>
  Dim TrnAct As Transaction = Nothing
  ''' <summary>
  ''' Back color for the handle column cells; Load changes it under the dark theme.
  ''' </summary>
  Dim NulCol As Color = Color.LightGray
  Dim PrpDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

#End Region

#Region " ------ Editor Event Handlers ------ "

  ''' <summary>
  ''' For each visible row flagged "*", collects the red cells into a field-to-text dictionary and
  ''' writes it with SetDataDict. Rows hidden by the DatTyp filter are skipped, so their edits are
  ''' not written. The transaction is committed even when the table name fails IsValid.
  ''' </summary>
  Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
    If IsValid(TblNam.Text) Then
      For Row As Integer = 0 To WrkGrd.RowCount - 1
        If WrkGrd(0, Row).Tag = "*" AndAlso WrkGrd.Rows(Row).Visible Then
          Dim Oid As ObjectId = ObjMix2Oid(WrkGrd(HndStr, Row).Value)
          Dim Dic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
          For Each Col As String In FldLst.Items
            ' Red fore color is the per-cell change marker set by CellEndEdit, DatImp_Click and
            ' PrpAdd_Click. Field names come from FldLst, so only listed columns are considered.
            If WrkGrd.Rows(Row).Cells(Col).Style.ForeColor = Color.Red Then
              Dim Dat As Object = WrkGrd.Rows(Row).Cells(Col).Value
              ' A DBNull cell becomes an empty string so every dictionary value is text.
              Dat = IIf(IsDBNull(Dat), "", Dat)
              Dic.Add(Col, CType(Dat, String))
            End If
          Next
          If Dic.Count > 0 Then
            Call EntityData.SetDataDict(Oid, TblNam.Text, Dic)
          End If
        End If
      Next
    End If
    TrnAct.Commit()
    Me.Close()
  End Sub

  ''' <summary>
  ''' Relabels and resets the two parameter boxes to suit the chosen action. Suffix tests run before
  ''' the exact names, so every action ending in "Value" shares one layout with Round defaulting to
  ''' 8. Actions that match nothing, such as those ending in "Case", disable both boxes.
  ''' </summary>
  Private Sub ActLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActLst.SelectedIndexChanged
    If ActLst.Text.EndsWith("Value") Then
      LabOne.Enabled = True
      ValOne.Enabled = True
      LabOne.Text = "Value:"
      ValOne.Text = ""
      LabTwo.Enabled = True
      ValTwo.Enabled = True
      LabTwo.Text = "Round:"
      ValTwo.Text = "8"
    ElseIf ActLst.Text.EndsWith("Range") Then
      LabOne.Enabled = True
      ValOne.Enabled = True
      LabOne.Text = "Begin:"
      ValOne.Text = ""
      LabTwo.Enabled = True
      ValTwo.Enabled = True
      LabTwo.Text = "End:"
      ValTwo.Text = ""
    ElseIf ActLst.Text.EndsWith("Set String") Then
      LabOne.Enabled = True
      ValOne.Enabled = True
      LabOne.Text = "Value:"
      ValOne.Text = ""
      LabTwo.Enabled = False
      ValTwo.Enabled = False
      LabTwo.Text = "Value:"
      ValTwo.Text = ""
    ElseIf ActLst.Text = "Prefix/Suffix" Then
      LabOne.Enabled = True
      ValOne.Enabled = True
      LabOne.Text = "Prefix:"
      ValOne.Text = ""
      LabTwo.Enabled = True
      ValTwo.Enabled = True
      LabTwo.Text = "Suffix:"
      ValTwo.Text = ""
    ElseIf ActLst.Text = "Find/Replace" Then
      LabOne.Enabled = True
      ValOne.Enabled = True
      LabOne.Text = "Find:"
      ValOne.Text = ""
      LabTwo.Enabled = True
      ValTwo.Enabled = True
      LabTwo.Text = "Replace:"
      ValTwo.Text = ""
    ElseIf ActLst.Text = "Find Fragment" Then
      LabOne.Enabled = True
      ValOne.Enabled = True
      LabOne.Text = "Find:"
      ValOne.Text = ""
      LabTwo.Enabled = False
      ValTwo.Enabled = False
      LabTwo.Text = ""
      ValTwo.Text = ""
    ElseIf ActLst.Text = "Select Content" Then
      LabOne.Enabled = True
      ValOne.Enabled = True
      LabOne.Text = "Find:"
      ValOne.Text = ""
      LabTwo.Enabled = False
      ValTwo.Enabled = False
      ValTwo.Text = ""
    Else
      LabOne.Enabled = False
      ValOne.Enabled = False
      ValOne.Text = ""
      LabTwo.Enabled = False
      ValTwo.Enabled = False
      ValTwo.Text = ""
    End If
  End Sub

  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
    ' Aborts the form's transaction before closing. The Escape key also routes here.
    TrnAct.Abort()
    Me.Close()
  End Sub

  ''' <summary>
  ''' Applies the action chosen in ActLst to the selected cells. "Case" actions are tested first,
  ''' then the exact names, and the generic "Value" branch comes last so "Round Value" reaches its
  ''' own branch before the arithmetic one.
  ''' </summary>
  Private Sub CmdBeg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdBeg.Click
    Dim Cnt As Integer = WrkGrd.GetCellCount(DataGridViewElementStates.Selected)
    Dim Row, Col As Integer
    If Cnt > 0 Then
      If ActLst.Text.EndsWith("Case") Then
        Dim Mth As Integer = 0
        ' The leading part of the action name, in upper case, picks a CaseMethod number. A word
        ' that is not listed leaves Mth at 0.
        Select Case GenStrings.SplitFirst(ActLst.Text, "").ToUpper
          Case "UPPER"
            Mth = 1
          Case "LOWER"
            Mth = 2
          Case "SENTENCE"
            Mth = 3
          Case "TITLE"
            Mth = 4
        End Select
        For Idx As Integer = 0 To Cnt - 1
          Row = WrkGrd.SelectedCells(Idx).RowIndex
          Col = WrkGrd.SelectedCells(Idx).ColumnIndex
          Dim Txt As String = WrkGrd(Col, Row).Value.ToString
          WrkGrd(Col, Row).Value = GenStrings.ToCase(Txt, CType(Mth, GenStrings.CaseMethod))
        Next
      ElseIf ActLst.Text.Equals("Find/Replace") Then
        For Idx As Integer = 0 To Cnt - 1
          Row = WrkGrd.SelectedCells(Idx).RowIndex
          Col = WrkGrd.SelectedCells(Idx).ColumnIndex
          Dim Src As String = System.Convert.ToString(WrkGrd(Col, Row).Value)
          ' Replace is case sensitive and changes every occurrence. For example, "A-1-B" with Find
          ' "-" and Replace "_" gives "A_1_B".
          Dim Res As String = Src.Replace(ValOne.Text, ValTwo.Text)
          WrkGrd(Col, Row).Value = Res
        Next
      ElseIf ActLst.Text.Equals("Find Fragment") Then
        For Idx As Integer = 0 To Cnt - 1
          Row = WrkGrd.SelectedCells(Idx).RowIndex
          Col = WrkGrd.SelectedCells(Idx).ColumnIndex
          ' Matches case-insensitively and stops at the first hit, so only one row is scrolled
          ' into view.
          If WrkGrd(Col, Row).Value.ToString.ToUpper.Contains(ValOne.Text.ToUpper) Then
            WrkGrd.FirstDisplayedScrollingRowIndex = Row
            Exit For
          End If
        Next
      ElseIf ActLst.Text.Equals("Prefix/Suffix") Then
        For Idx As Integer = 0 To Cnt - 1
          Row = WrkGrd.SelectedCells(Idx).RowIndex
          Col = WrkGrd.SelectedCells(Idx).ColumnIndex
          Dim Src As String = System.Convert.ToString(WrkGrd(Col, Row).Value)
          ' For example, Prefix "P-" and Suffix "A" turn "12" into "P-12A".
          Dim Res As String = ValOne.Text & Src & ValTwo.Text
          WrkGrd(Col, Row).Value = Res
        Next
      ElseIf ActLst.Text.Equals("Round Value") Then
        For Idx As Integer = 0 To Cnt - 1
          Row = WrkGrd.SelectedCells(Idx).RowIndex
          Col = WrkGrd.SelectedCells(Idx).ColumnIndex
          Dim Src As String = CStr(WrkGrd(Col, Row).Value)
          ' ValTwo is the digit count, and the rounded number is stored back as text.
          Dim Res As String = CStr(GenDouble.RoundTo(GenStrings.ToDouble(Src), CInt(ValTwo.Text)))
          WrkGrd(Col, Row).Value = Res
        Next
      ElseIf ActLst.Text.Equals("Select Content") Then
        ' Cell positions are copied first because setting Selected below changes SelectedCells
        ' while it is being walked. Each Point holds the row in X and the column in Y.
        Dim Hnds As New List(Of String)
        Dim Pts As New List(Of Point)
        For Idx As Integer = 0 To Cnt - 1
          Pts.Add(New Point(WrkGrd.SelectedCells(Idx).RowIndex, WrkGrd.SelectedCells(Idx).ColumnIndex))
        Next
        For Each Pnt As Point In Pts
          Row = Pnt.X
          Col = Pnt.Y
          Dim Txt As String = System.Convert.ToString(WrkGrd(Col, Row).Value)
          ' Keeps selected only the cells whose whole text equals ValOne, ignoring case. The
          ' handles of matching rows are then selected and highlighted in the editor. A row with
          ' several matching cells adds its handle more than once.
          If ValOne.Text.ToUpper.Equals(Txt.ToUpper) Then
            WrkGrd(Col, Row).Selected = True
            Hnds.Add(CStr(WrkGrd(0, Row).Value))
          Else
            WrkGrd(Col, Row).Selected = False
          End If
        Next
        If Hnds.Count > 0 Then
          Dim Oids As New List(Of ObjectId)
          For Each Hnd As String In Hnds
            Oids.Add(ObjMix2Oid(Hnd))
          Next
          Call ActEdt.SetSelection(Oids)
          Call ActEdt.Highlight(Oids)
        End If
      ElseIf ActLst.Text.Equals("Select Range") Then
        ' Uses the same position snapshot as Select Content. Numeric cells are tested against
        ' inclusive double bounds: with Begin 10 and End 20, "15" stays selected and "25" is
        ' deselected. Other text is compared to the bounds as strings.
        Dim Pts As New List(Of Point)
        For Idx As Integer = 0 To Cnt - 1
          Row = WrkGrd.SelectedCells(Idx).RowIndex
          Col = WrkGrd.SelectedCells(Idx).ColumnIndex
          Pts.Add(New Point(Row, Col))
        Next
        For Each Pnt As Point In Pts
          Row = Pnt.X
          Col = Pnt.Y
          Dim Txt As String = System.Convert.ToString(WrkGrd(Col, Row).Value)
          If IsNumeric(Txt) Then
            Dim Num As Double = GenStrings.ToDouble(Txt)
            If Num >= GenStrings.ToDouble(ValOne.Text) AndAlso Num <= GenStrings.ToDouble(ValTwo.Text) Then
              WrkGrd(Col, Row).Selected = True
            Else
              WrkGrd(Col, Row).Selected = False
            End If
          ElseIf Txt >= ValOne.Text AndAlso Txt <= ValTwo.Text Then
            WrkGrd(Col, Row).Selected = True
          Else
            WrkGrd(Col, Row).Selected = False
          End If
        Next
      ElseIf ActLst.Text.Equals("Set String") Then
        For Idx As Integer = 0 To Cnt - 1
          Row = WrkGrd.SelectedCells(Idx).RowIndex
          Col = WrkGrd.SelectedCells(Idx).ColumnIndex
          WrkGrd(Col, Row).Value = ValOne.Text
        Next
      ElseIf ActLst.Text.EndsWith("Value") Then
        ' The leading word of the action selects the operator. Each cell is read with CDbl and
        ' rounded to the ValTwo digit count. For example, Multiply by 2.5 turns 3.333 into 8.3325
        ' before RoundTo. INVERT ignores Amt, and an unknown word leaves the value unchanged apart
        ' from rounding.
        Dim Opr As String = GenStrings.SplitFirst(ActLst.Text, "").ToUpper
        Dim Amt As Double = GenStrings.ToDouble(ValOne.Text)
        Dim Dig As Double = GenStrings.ToInteger(ValTwo.Text)
        For Idx As Integer = 0 To Cnt - 1
          Row = WrkGrd.SelectedCells(Idx).RowIndex
          Col = WrkGrd.SelectedCells(Idx).ColumnIndex
          Dim Org As Double = CDbl(WrkGrd(Col, Row).Value)
          Dim Res As Double = Org
          Select Case Opr
            Case "ADD"
              Res += Amt
            Case "SUBTRACT"
              Res -= Amt
            Case "MULTIPLY"
              Res *= Amt
            Case "DIVIDE"
              Res /= Amt
            Case "INVERT"
              Res = GenDouble.Inverted(Res)
          End Select
          WrkGrd(Col, Row).Value = GenDouble.RoundTo(Res, CInt(Dig))
        Next
      End If
    Else
      MsgBox("No Cells Selected", MsgBoxStyle.Exclamation)
    End If
  End Sub

  ''' <summary>
  ''' Exports WrkTbl, not the grid, so columns keep table order rather than display order. The
  ''' suggested file name is the drawing path with an .xlsx extension.
  ''' </summary>
  Private Sub DatExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatExp.Click
    Using sfdXLSx As New SaveFileDialog
      sfdXLSx.Filter = "Microsoft Excel OpenXML (*.xlsx)|*.xlsx"
      sfdXLSx.Title = "Specify Output File"
      sfdXLSx.FileName = IO.Path.ChangeExtension(ActEdt.FullName, ".xlsx")
      If sfdXLSx.ShowDialog() = DialogResult.OK Then
        If Not FileInUse(sfdXLSx.FileName) Then
          Using MySet As New DataSet()
            MySet.DataSetName = IO.Path.GetFileName(sfdXLSx.FileName)
            MySet.Tables.Add(WrkTbl.Copy)
            ' Drops the first three characters of the table name. For example, "XD¦DSMW_XDATA"
            ' becomes "DSMW_XDATA".
            MySet.Tables(0).TableName = TblNam.Text.Substring(3)
            SaveXLSx(MySet, sfdXLSx.FileName, True)
          End Using
        Else
          MsgBox("File Appears Open (In Excel)", MsgBoxStyle.Exclamation)
        End If
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Reads the first sheet of a workbook, which must have a Handle column. Each grid row takes
  ''' values from the single sheet row with the same handle, and rows with no match or with
  ''' duplicate matches are skipped. Every copied value is marked red and its row flagged, so Accept
  ''' writes it.
  ''' </summary>
  Private Sub DatImp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatImp.Click
    Using ofdXLSx As New OpenFileDialog
      ofdXLSx.Filter = "Microsoft Excel OpenXML (*.xlsx)|*.xlsx"
      ofdXLSx.Title = "Specify Source File"
      If ofdXLSx.ShowDialog() = DialogResult.OK Then
        If Not FileInUse(ofdXLSx.FileName) Then
          Using MySet As New DataSet()
            LoadXLSx(MySet, ofdXLSx.FileName)
            If MySet.Tables.Count > 0 Then
              If MySet.Tables(0).Columns.Contains(HndStr) Then
                For Rdx As Integer = 0 To WrkGrd.RowCount - 1
                  Dim Hnd As String = WrkGrd(HndStr, Rdx).Value
                  Dim Dar() As DataRow = MySet.Tables(0).Select("Handle = '" & Hnd & "'")
                  If Dar.Length = 1 Then
                    ' Starts at 1 so the handle column itself is never overwritten. Sheet columns
                    ' the grid lacks and empty sheet cells are ignored.
                    For Cdx As Integer = 1 To WrkGrd.ColumnCount - 1
                      Dim Cln As String = WrkGrd.Columns(Cdx).Name
                      If MySet.Tables(0).Columns.Contains(Cln) AndAlso Not IsDBNull(Dar(0)(Cln)) Then
                        Dim Dat As String = Dar(0)(Cln)
                        WrkGrd(Cln, Rdx).Value = Dat
                        WrkGrd(Cln, Rdx).Style.ForeColor = Color.Red
                        WrkGrd(0, Rdx).Tag = "*"
                      End If
                    Next
                  End If
                Next
              Else
                MsgBox("Data Content Missing Handle Column", MsgBoxStyle.Exclamation)
              End If
            Else
              MsgBox("Error Reading File Content", MsgBoxStyle.Exclamation)
            End If
          End Using
        Else
          MsgBox("File Appears Open (In Excel)", MsgBoxStyle.Exclamation)
        End If
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Hides the form and prompts for objects of the DXF type in DatTyp (group code 0). A "*" filter
  ''' accepts any type. Objects already in the grid are dropped. Each remaining object gets a row
  ''' only if EntityData.Initialize succeeds for the current table. The form is shown again whatever
  ''' the prompt returns.
  ''' </summary>
  Private Sub DatIni_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatIni.Click
    Call FormHide(ActEdt, Me, False)
    Call ActEdt.WriteMessage(vbLf & "DS> Select " & DatTyp.Text & " Objects ...")
    Dim Tvs As New List(Of TypedValue)
    Tvs.Add(New TypedValue(0, DatTyp.Text))
    Dim Slt As SelectionFilter = New SelectionFilter(Tvs.ToArray)
    Dim Psr As PromptSelectionResult = ActEdt.GetSelection(Slt)
    If Psr.Status = PromptStatus.OK Then
      WrkGrd.SuspendLayout()
      Dim Oids As List(Of ObjectId) = Psr.Value.GetObjectIds.ToList
      For Rdx As Integer = 0 To WrkGrd.RowCount - 1
        Dim Hnd As String = WrkGrd(HndStr, Rdx).Value
        Dim Oid As ObjectId = ObjMix2Oid(Hnd)
        If Oids.Contains(Oid) Then
          Oids.Remove(Oid)
        End If
      Next
      For Each Oid As ObjectId In Oids
        If EntityData.Initialize(Oid, TblNam.Text) Then
          Dim Row As DataRow = WrkTbl.Rows.Add()
          ' The handle is written as upper-case hex; for example, a handle value of 679 becomes
          ' "2A7".
          Row.Item(HndStr) = Oid.Handle.Value.ToString("X")
        End If
      Next
      ' New rows carry no cell style, so the whole handle column is recolored.
      For Rdx As Integer = 0 To WrkGrd.RowCount - 1
        WrkGrd(0, Rdx).Style.BackColor = NulCol
      Next
      WrkGrd.ResumeLayout()
    End If
    Call FormShow(ActEdt, Me, False)
  End Sub

  Private Sub DatTyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatTyp.SelectedIndexChanged
    ' The current cell is cleared first because the grid refuses to hide the row that holds it.
    WrkGrd.CurrentCell = Nothing
    If DatTyp.Text = "*" Then
      For Rdx As Integer = 0 To WrkGrd.RowCount - 1
        WrkGrd.Rows(Rdx).Visible = True
      Next
    Else
      For Rdx As Integer = 0 To WrkGrd.RowCount - 1
        Dim Hnd As String = WrkGrd(HndStr, Rdx).Value
        Dim Oid As ObjectId = ObjMix2Oid(Hnd)
        ' Shows only rows whose object's DXF name equals the chosen type; "*" shows every row.
        WrkGrd.Rows(Rdx).Visible = (Oid.ObjectClass.DxfName = DatTyp.Text)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Selects a whole grid column from the field list. FldLst items were added in WrkTbl column
  ''' order, so the list index doubles as the grid column index. Index 0, the handle column, is
  ''' ignored.
  ''' </summary>
  Private Sub FldLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldLst.SelectedIndexChanged
    If WrkTbl.Columns.Count > 0 AndAlso FldLst.SelectedIndex > -1 AndAlso WrkGrd.ColumnCount > 0 Then
      WrkGrd.ClearSelection()
      Dim Col As Integer = FldLst.SelectedIndex
      If Col > 0 Then
        WrkGrd.SuspendLayout()
        Dim Vis As Integer = WrkGrd.Rows.GetFirstRow(DataGridViewElementStates.Visible)
        If Vis > -1 Then
          ' InFld stops WrkGrd_CurrentCellChanged from clearing the list selection that started
          ' this move.
          InFld = True
          WrkGrd.CurrentCell = WrkGrd.Rows(Vis).Cells(Col)
          InFld = False
        End If
        WrkGrd.FirstDisplayedScrollingColumnIndex = Col
        ' Rows hidden by the type filter are selected too, so a later CmdBeg action also reaches
        ' them.
        For Row As Integer = 0 To WrkGrd.RowCount - 1
          WrkGrd(Col, Row).Selected = True
        Next
        WrkGrd.ResumeLayout()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Saves the splitter width and check box states. A close that does not pass through Accept or
  ''' Cancel leaves the transaction uncommitted, and disposing it then rolls it back.
  ''' </summary>
  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Call RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
    Call RegPutValue("MapWorks", ObjKey, "DatOnl", DatOnl.Checked)
    Call RegPutValue("MapWorks", ObjKey, "PrpObj", PrpObj.Checked)
    Call RegPutValue("MapWorks", ObjKey, "ColObj", ColObj.Checked)
    TrnAct.Dispose()
  End Sub

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    ' Handled at form level because Load sets KeyPreview.
    If e.KeyCode = Keys.Escape Then
      Cancel_Click(Nothing, Nothing)
    End If

  End Sub

  ''' <summary>
  ''' Order matters here. The transaction must exist before any GetObject call, and OidLst must be
  ''' filled before SelectedIndex = 0 raises TblNam_SelectedIndexChanged, which builds the grid from
  ''' it.
  ''' </summary>
  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    If ActEdt.DarkTheme Then
      Call SetDark(Me, AppUseBlu)
      NulCol = Color.FromArgb(80, 80, 80)
    End If
    If Not Debugger.IsAttached Then
      Me.Text = "MapWorks " & Me.Text
    End If

    SplCon.SplitterDistance = RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
    DatOnl.Checked = CType(RegGetValue("MapWorks", ObjKey, "DatOnl", True), Boolean)
    PrpObj.Checked = CType(RegGetValue("MapWorks", ObjKey, "PrpObj", False), Boolean)
    ColObj.Checked = CType(RegGetValue("MapWorks", ObjKey, "ColObj", False), Boolean)

    TrnAct = ActDbs.TransactionManager.StartTransaction
    Dim Tbls As List(Of String) = EntityData.TableList(ObjectId.Null)
    ' With no tables found, one fixed table name is offered so the list is never empty.
    If Tbls.Count = 0 Then
      Tbls.Add("XD¦DSMW_XDATA")
    End If
    TblNam.Items.AddRange(Tbls.ToArray)
    If TblNam.Items.Count > 0 Then
      Dim BegTim As DateTime = Now
      ActEdt.EchoString("DS> Collecting Objects on Visible/Unlocked Layers ... ", False)
      DoEvents()
      Using MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForRead)
        Using Ltb As LayerTable = CType(ActDbs.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
          For Each Oid As ObjectId In MS
            Dim Ent As Entity = CType(Oid.GetObject(OpenMode.ForRead), Entity)
            Dim Ltr As LayerTableRecord = CType(Ent.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
            ' Objects on frozen, off or locked layers are left out for the whole session.
            If Not Ltr.IsFrozen AndAlso Not Ltr.IsOff AndAlso Not Ltr.IsLocked Then
              OidLst.Add(Oid)
            End If
          Next
        End Using
      End Using
      ActEdt.EchoString("DS> Collecting Objects on Visible/Unlocked Layers ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.0000 Seconds"), True)
      DoEvents()
      TblNam.SelectedIndex = 0
    End If
    ColTyp.Text = "String"
    Me.KeyPreview = True
    IsInit = False
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    Call ActEdt.ShowHelp(ObjKey)
  End Sub

  ''' <summary>
  ''' Rebuilds the table, field list and property list for the chosen table. The grid is rebound
  ''' only when OidLst has objects. The handle column is made read-only, frozen and titled "HND".
  ''' The distinct DXF names of the rows fill DatTyp. With exactly one type, the public properties
  ''' of that type whose type is in the System namespace are offered for PrpAdd_Click; with several
  ''' types, a "*" entry is added and selected.
  ''' </summary>
  Private Sub TblNam_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblNam.SelectedIndexChanged
    WrkTbl = EntityData.GetDataTable(TblNam.Text, OidLst, DatOnl.Checked)
    FldLst.Items.Clear() : PrpDic.Clear()
    PrpDic.Add("Color", "Integer") : PrpDic.Add("Layer", "String") : PrpDic.Add("Linetype", "String")
    For Each Col As DataColumn In WrkTbl.Columns
      FldLst.Items.Add(Col.ColumnName)
    Next
    If OidLst.Count > 0 Then
      WrkGrd.SuspendLayout()

      WrkGrd.DataSource = WrkTbl
      WrkGrd.AutoResizeColumns()
      WrkGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
      WrkGrd.ResumeLayout()

      If WrkGrd.ColumnCount > 0 Then
        WrkGrd.Columns(0).ReadOnly = True
        WrkGrd.Columns(0).Frozen = True
        WrkGrd.Columns(0).HeaderText = "HND"
        WrkGrd.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
      End If

      For Rdx As Integer = 0 To WrkGrd.RowCount - 1
        WrkGrd(0, Rdx).Style.BackColor = NulCol
      Next
      WrkGrd.ResumeLayout()

      WrkGrd.Focus()
      RgtFrm.Text = "Data Grid Editor (" & WrkGrd.RowCount & ") Records"

      Dim Una As New List(Of String)
      For Rdx As Integer = 0 To WrkGrd.RowCount - 1
        Dim Hnd As String = WrkGrd(HndStr, Rdx).Value
        Dim Oid As ObjectId = ObjMix2Oid(Hnd)
        Call CheckAdd(Una, Oid.ObjectClass.DxfName)
      Next
      IsInit = True
      DatTyp.Items.Clear()
      For Each Str As String In Una
        DatTyp.Items.Add(Str)
      Next
      If Una.Count = 1 Then
        Dim Lst As New List(Of Reflection.PropertyInfo)
        ' Properties are read from the object of the first grid row, which stands for all rows only
        ' because a single DXF type is present.
        Using Ent As Entity = CType(ObjMix2Oid(WrkGrd(HndStr, 0).Value).GetObject(OpenMode.ForRead), Entity)
          Lst = Ent.GetType.GetProperties.ToList
        End Using
        If Lst.Count > 0 Then
          For Each Prp As Reflection.PropertyInfo In Lst
            Dim Styp As String = Prp.PropertyType.ToString
            If Styp.StartsWith("System.") AndAlso Not PrpDic.ContainsKey(Prp.Name) Then
              ' Strips "System.", so System.Double is stored as "Double" and System.Int32 as
              ' "Int32".
              PrpDic.Add(Prp.Name, Styp.Substring(7))
            End If
          Next
        End If
        ' Setting the type runs DatTyp_SelectedIndexChanged, which filters the rows.
        DatTyp.Text = Una(0)
      Else
        DatTyp.Items.Add("*")
        DatTyp.Text = "*"
      End If
      IsInit = False
      PrpLst.Items.Clear()
      For Each KVP As KeyValuePair(Of String, String) In PrpDic
        PrpLst.Items.Add(KVP.Key)
      Next
    End If
  End Sub

  Private Sub WrkGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit, WrkGrd.CellEndEdit
    ' Both the red cell and the "*" row flag are needed for Accept_Click to write this edit.
    WrkGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    WrkGrd(0, e.RowIndex).Tag = "*"
  End Sub

  Private Sub WrkGrd_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WrkGrd.CurrentCellChanged
    ' Clicking any cell clears the field list selection unless FldLst_SelectedIndexChanged is
    ' moving the cell itself.
    If Not InFld Then FldLst.SelectedIndex = -1
  End Sub

#End Region

#Region " ------ DataGrid Event Handlers ------ "

  ''' <summary>
  ''' Adds a blank field of type Integer, Double or String to both WrkTbl and the entity data table.
  ''' Names already in FldLst or WrkTbl are refused. Unlike PrpAdd_Click, no object list is passed
  ''' to FieldAdd.
  ''' </summary>
  Private Sub ColAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColAdd.Click
    If IsValid(SngNam.Text) Then
      If Not FldLst.Items.Contains(SngNam.Text) Then
        If IsValid(WrkTbl.TableName) Then
          If Not WrkTbl.Columns.Contains(SngNam.Text) Then
            Dim Col As DataColumn = Nothing
            Select Case ColTyp.Text.ToUpper
              Case "INTEGER"
                Col = WrkTbl.Columns.Add(SngNam.Text, GetType(Int32))
              Case "DOUBLE"
                Col = WrkTbl.Columns.Add(SngNam.Text, GetType(Double))
              Case "STRING"
                Col = WrkTbl.Columns.Add(SngNam.Text, GetType(String))
            End Select
            EntityData.FieldAdd(TblNam.Text, SngNam.Text, ColTyp.Text, "", Nothing)
            FldLst.Items.Add(SngNam.Text)
            ' Mono's grid makes no column of its own for a column added to the bound table.
            If Not WrkGrd.Columns.Contains(Col.ColumnName) Then WrkGrd.Columns.Add(New DataGridViewTextBoxColumn With {.Name = Col.ColumnName, .DataPropertyName = Col.ColumnName})
          End If
        End If
      Else
        MsgBox("Column Name Already Exists !!!", MsgBoxStyle.Exclamation)
      End If
    Else
      MsgBox("Column Name is Blank !!!", MsgBoxStyle.Exclamation)
    End If
  End Sub

  Private Sub ColDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColDel.Click
    ' Index 0 is excluded so the handle column can never be deleted.
    If WrkGrd.ColumnCount > 0 AndAlso FldLst.SelectedIndex > 0 Then
      Dim Cln As String = FldLst.Text
      EntityData.FieldDelete(TblNam.Text, Cln, OidLst)
      ' Only the grid column is removed here; the WrkTbl column remains.
      WrkGrd.Columns.Remove(Cln)
      FldLst.Items.Remove(Cln)
      FldLst.SelectedIndex = -1
      ' Every row is flagged, but Accept_Click writes only the red cells of those rows.
      For Rdx As Integer = 0 To WrkGrd.RowCount - 1
        WrkGrd(0, Rdx).Tag = "*"
      Next
    End If
  End Sub

  ''' <summary>
  ''' Renames the current cell's column, which may not be the handle column. The prompt starts with
  ''' the current name. A blank name or one already listed is ignored without a message.
  ''' </summary>
  Private Sub ColRen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColRen.Click
    If WrkGrd.CurrentCell IsNot Nothing AndAlso Not WrkGrd.CurrentCell.OwningColumn.Name.ToUpper.Equals(HndStr.ToUpper) Then
      WrkGrd.Text = WrkGrd.Columns(WrkGrd.CurrentCell.ColumnIndex).Name
      Dim Col As DataColumn = WrkTbl.Columns.Item(WrkGrd.Text)
      Dim Too As String = Col.ColumnName
      Dim Prt As String = "Enter the new name to use for this column." & vbCrLf
      Dim Str As String = InputBox(Prt, Me.Text, Too).Trim
      If IsValid(Str) AndAlso Not FldLst.Items.Contains(Str) Then
        EntityData.FieldRename(TblNam.Text, Too, Str, OidLst)
        ' The list item is replaced in place so list indexes keep matching grid column indexes.
        FldLst.Items(FldLst.FindStringExact(Too)) = Str
        Col.ColumnName = Str
        ' Selecting the new name runs FldLst_SelectedIndexChanged, which selects the renamed
        ' column.
        FldLst.Text = Str
      End If
    End If
  End Sub

  ''' <summary>
  ''' Adds each selected object property as a column, or refills the column if it already exists,
  ''' and reads the value from every grid row. Boolean, Integer/Int32 and Double get typed columns,
  ''' and any other type, such as Single, becomes String. Values are marked red and rows flagged so
  ''' Accept writes them. Properties that fail on any row are listed once, sorted, on the command
  ''' line.
  ''' </summary>
  Private Sub PrpAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrpAdd.Click
    If PrpLst.SelectedItems.Count > 0 Then
      If IsValid(WrkTbl.TableName) Then
        Dim BegTim As DateTime = Now
        Dim HasErr As Boolean = False
        Dim ErrLst As New List(Of String)
        ActEdt.EchoString("DS> Adding Column Data ... ", False)
        DoEvents()
        For Each Prp As String In PrpLst.SelectedItems
          Dim Col As DataColumn = Nothing
          If Not WrkTbl.Columns.Contains(Prp) Then
            Select Case PrpDic(Prp)
              Case "Boolean"
                Col = WrkTbl.Columns.Add(Prp, GetType(Boolean))
              Case "Integer", "Int32"
                Col = WrkTbl.Columns.Add(Prp, GetType(Int32))
              Case "Double"
                Col = WrkTbl.Columns.Add(Prp, GetType(Double))
              Case Else
                Col = WrkTbl.Columns.Add(Prp, GetType(String))
            End Select
            FldLst.Items.Add(Prp)
            ' Mono's grid makes no column of its own for a column added to the bound table.
            If Col IsNot Nothing AndAlso Not WrkGrd.Columns.Contains(Prp) Then WrkGrd.Columns.Add(New DataGridViewTextBoxColumn With {.Name = Prp, .DataPropertyName = Prp})
            ' Only when ColObj is checked does the property also become a field of the entity data
            ' table.
            If ColObj.Checked Then
              EntityData.FieldAdd(TblNam.Text, Prp, PrpDic(Prp), "", OidLst)
            End If
          Else
            Col = WrkTbl.Columns(Prp)
          End If
          If Col IsNot Nothing Then
            For Rdx As Integer = 0 To WrkGrd.RowCount - 1
              Dim Hnd As String = WrkGrd(HndStr, Rdx).Value
              Dim Oid As ObjectId = ObjMix2Oid(Hnd)
              Dim Ent As Entity = CType(Oid.GetObject(OpenMode.ForRead), Entity)
              Try
                ' CallByName performs a late-bound property read, so a property missing on some
                ' row's object raises the error caught below.
                Dim Obj As Object = CallByName(Ent, Prp, CallType.Get)
                If Prp.Equals("Latitude") Or Prp.Equals("Longitude") Then
                  ' These two values are converted with ToDegrees before display.
                  Obj = GenDouble.ToDegrees(CDbl(Obj))
                End If
                WrkGrd(Col.ColumnName, Rdx).Value = Obj
                WrkGrd(Prp, Rdx).Style.ForeColor = Color.Red
                WrkGrd(0, Rdx).Tag = "*"
              Catch ex As Exception
                Call CheckAdd(ErrLst, Prp)
                HasErr = True
              End Try
            Next
          End If
        Next
        ActEdt.EchoString("DS> Adding Column Data ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        DoEvents()
        If HasErr Then
          ActEdt.EchoString("DS> Warning: One or more fields could not be obtained !!!", True)
          ErrLst.Sort()
          ActEdt.EchoString("DS> " & Joined(ErrLst, ","), True)
        End If
      End If
    Else
      MsgBox("No Properties Selected !!!", MsgBoxStyle.Exclamation)
    End If
  End Sub

  ''' <summary>
  ''' Sorts the display order by column name, handle column included. For example, Handle, Area and
  ''' Layer display as Area, Handle, Layer. Column indexes do not change, so FldLst still lines up
  ''' with the grid.
  ''' </summary>
  Private Sub TbrAsc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrAsc.Click
    Dim Una As New List(Of String)
    For Each Col As DataGridViewColumn In WrkGrd.Columns
      Una.Add(Col.Name)
    Next
    Una.Sort()
    Dim Ind As Integer = 0
    For Each Str As String In Una
      WrkGrd.Columns(Str).DisplayIndex = Ind
      Ind += 1
    Next
  End Sub

  Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
    GenDataGrid.Copy(WrkGrd)
  End Sub

  ''' <summary>
  ''' The same as TbrAsc_Click with the sorted names reversed, giving descending order.
  ''' </summary>
  Private Sub TbrDes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrDes.Click
    Dim Una As New List(Of String)
    For Each Col As DataGridViewColumn In WrkGrd.Columns
      Una.Add(Col.Name)
    Next
    Una.Sort()
    Una.Reverse()
    Dim Ind As Integer = 0
    For Each Str As String In Una
      WrkGrd.Columns(Str).DisplayIndex = Ind
      Ind += 1
    Next
  End Sub

  Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
    GenDataGrid.SendToExcel(WrkGrd, True)
  End Sub

  Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
    Call SendToBrowser(WrkGrd)
  End Sub

  Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
    Call GenDataGrid.SendToFile(WrkGrd)
  End Sub

  Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
    Call SendToTable(WrkGrd)
  End Sub

  Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
    GenDataGrid.SendToWord(WrkGrd, True)
  End Sub

  Private Sub TbrZom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrZom.Click
    ' Zooms to the current row's object with a 0.05 margin factor and highlights it while the form
    ' is hidden. It waits for Enter, then unhighlights the object and shows the form again.
    If WrkGrd.CurrentCell IsNot Nothing Then
      Dim Hnd As String = WrkGrd(HndStr, WrkGrd.CurrentCell.RowIndex).Value
      Dim Oid As ObjectId = ObjMix2Oid(Hnd)
      Dim Ent As Entity = CType(Oid.GetObject(OpenMode.ForRead), Entity)
      Dim Ext As Extents3d = Ent.GeometricExtents
      Call FormHide(ActEdt, Me, False)
      Call ActEdt.ZoomWindow(Ext.MinPoint, Ext.MaxPoint, 0.05F)
      Ent.Highlight()
      Call ActEdt.GetString(New PromptStringOptions(vbCrLf & "DS> Press ENTER to continue:"))
      Ent.Unhighlight()
      Call FormShow(ActEdt, Me, False)
    End If
  End Sub

#End Region

End Class
