Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports DotNetSupp

Public Class GeoBoreEditor

   ''' <summary>
   ''' Used as the registry subkey for remembered defaults and as the help topic key.
   ''' </summary>
   Private ObjKey As String = "GeoBorEdt"
   ''' <summary>
   ''' ObjectId.Null means the next save inserts a new block reference; a valid id makes the save
   ''' move and rewrite that block instead.
   ''' </summary>
   Private PrcOid As ObjectId = ObjectId.Null
   ''' <summary>
   ''' Strata lookup table read on load; while it is Nothing, entering a code fills in no strata
   ''' text.
   ''' </summary>
   Private StrTbl As DataTable = Nothing

   '   B O R E H O L E   E V E N T   ********************************************
   Private Sub BorCal_Click(sender As Object, e As EventArgs) Handles BorCal.Click

      '  Recalculate Grid Rows From First Row
      GridRecalc(0)

   End Sub

   '   B O R E H O L E   E V E N T   ********************************************
   Private Sub BorGrd_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles BorGrd.CellEnter

      '  Force Focus On Cells Instead Of Grid When Leaving a Readonly Cell
      If BorGrd.CurrentCell.ReadOnly = True Then

         '  Invoke To Run After Event
         BeginInvoke(New InvokeDelegate(AddressOf SetCellFocus))

      End If

   End Sub

   '   B O R E H O L E   E V E N T   ********************************************
   Private Sub BorGrd_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles BorGrd.CellValidated

      '  When Code Is Changed We Look For Descriptions In Tbl
      If e.ColumnIndex = 0 Then

         If StrTbl IsNot Nothing Then

            Dim Cde As String = BorGrd(0, e.RowIndex).Value
            ' Single quotes are doubled so a code containing an apostrophe stays one literal in
            ' the Select filter expression.
            Dim TblRow As DataRow() = StrTbl.Select("Code = '" & Replace(Cde, "'", "''") & "'")
            ' Only an exact single match fills the strata cell; no match or several matches leave
            ' it as typed.
            If TblRow.Length = 1 Then
               BorGrd(1, e.RowIndex).Value = TblRow(0).Item("Strata")
            End If


         End If

         '  When Thickness Is Validated We Recalculate Following Rows
      ElseIf e.ColumnIndex = 2 Then

         ' Depth and elevation are recalculated from the edited row down, so rows above keep their
         ' values.
         GridRecalc(e.RowIndex)

      End If

   End Sub


   '   B O R E H O L E   E V E N T   ********************************************
   Private Sub BorGrd_KeyDown(sender As Object, e As KeyEventArgs) Handles BorGrd.KeyDown

      '  Ctrl Enter Moves To Next Row
      If e.Control = True AndAlso e.KeyCode = Keys.Return AndAlso BorGrd.CurrentCell.RowIndex < BorGrd.RowCount - 1 Then
         ' Jumps to the first column of the next row.
         BorGrd.CurrentCell = BorGrd(0, BorGrd.CurrentCell.RowIndex + 1)

      End If

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub BorLod_Click(sender As Object, e As EventArgs) Handles BorLod.Click

      '  Hide Form
      SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

      '  Borehole Entity
      Dim BoreEnt As Entity = Nothing

      '  Select Borehole
      Dim Points As PromptEntityOptions = New PromptEntityOptions(ControlChars.Lf & "DS> Select Borehole:")
      Points.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
      Points.AddAllowedClass(GetType(BlockReference), True)
      Dim PtRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Points)

      If PtRes.Status = PromptStatus.OK Then

         '  Clear Header Grid
         HdrGrd.Rows.Clear()

         Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            '  Entity
            BoreEnt = PtRes.ObjectId.GetObject(OpenMode.ForRead)
            PrcOid = PtRes.ObjectId
            ' The entity options only accept block references, so this assignment holds a
            ' BlockReference.
            Dim BoreRef As BlockReference = BoreEnt

            '  Get XData
            Dim BoreBuf As ResultBuffer = BoreEnt.GetXDataForApplication(GeoBoreSupport.GeoDatNam)
            If BoreBuf IsNot Nothing Then

               For Each TypVal As TypedValue In BoreBuf

                  ' Each ASCII XData string is either "NAME¦value" or "field¦value"; other type
                  ' codes, such as the application name, are skipped.
                  If TypVal.TypeCode = DxfCode.ExtendedDataAsciiString Then

                     '  Name
                     If TypVal.Value.ToString.ToUpper.StartsWith("NAME") Then
                        BorNam.Text = GenStrings.SplitLast(TypVal.Value.ToString, "¦")

                        '  Header Field
                     Else
                        Dim Vals As New List(Of String)(TypVal.Value.ToString.Split(New Char() {"¦"c}))
                        ' A stored string without a "¦" has no second element, so saved header
                        ' entries must keep the separator.
                        HdrGrd.Rows.Add(Vals(0), Vals(1))

                     End If
                  End If
               Next
            End If

            '  Set Properties
            BorNor.Text = BoreRef.Position.Y.ToString("F6")
            ' Block X is east, Y is north and Z is the collar height, the same mapping the save
            ' uses to build the insert point.
            BorEas.Text = BoreRef.Position.X.ToString("F6")
            BorCol.Text = BoreRef.Position.Z.ToString("F6")

            '  Fill Grid
            GenDataGrid.GridFromTable(BorGrd, GeoBoreSupport.GetBoreData(PtRes.ObjectId))

            '  Set Tags
            SetColumnTags()
            Trans.Commit()
            BorGrd.Focus()

         End Using

      End If

      '  Show Form
      SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub BorNew_Click(sender As Object, e As EventArgs) Handles BorNew.Click

      '  Borehole Entity
      PrcOid = ObjectId.Null

      '  Properties
      BorNam.Text = ""
      BorNor.Text = ""
      BorEas.Text = ""
      BorCol.Text = ""

      '  Grids
      HdrGrd.Rows.Clear()

      '  Recall Default Header
      Dim HdrLst As String = GenRegistry.RegGetValue("MapWorks", ObjKey, "HdrSet", "")
      If HdrLst.Length > 0 Then
         Dim HdrVls As New List(Of String)(HdrLst.Split(New Char() {"¦"c}))
         For Each HdrVal As String In HdrVls
            HdrGrd.Rows.Add(HdrVal, "")
         Next
      End If

      '  Recall Default Grid If It Exists
      Dim ColCnt As Integer = GenRegistry.RegGetValue("MapWorks", ObjKey, "ColCnt", 0)

      '  Create Grid From Defaults
      If ColCnt > 0 Then

         Dim Cols As New Dictionary(Of String, String)
         ' Registry keys are numbered from Col001 up to the stored count, e.g. a count of 3 reads
         ' Col001, Col002 and Col003.
         For Cindx As Integer = 1 To ColCnt
            Dim ColKey As String = "Col" & Format(Cindx, "000")
            Dim ColVal As String = GenRegistry.RegGetValue("MapWorks", ObjKey, ColKey, "")
            Dim ColLst As New List(Of String)(ColVal.Split(New Char() {","c}))
            ' Each value is "Name,Type", so column names must not contain commas or repeat, or the
            ' dictionary rejects them.
            Cols.Add(ColLst.Item(0), ColLst.Item(1))
         Next
         GenDataGrid.FillFromData(BorGrd, GeoBoreSupport.NewBoreFields(Cols))

      Else
         GenDataGrid.FillFromData(BorGrd, GeoBoreSupport.NewBoreEmpty())

      End If

      '  Set Tags
      SetColumnTags()

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub BorPrt_Click(sender As Object, e As EventArgs) Handles BorPrt.Click

      Dim Html As String = ""
      Html &= "<font face= 'Arial' size='2'>"
      ' The four basic properties are added to the header grid only for the export and removed
      ' again afterwards; row headers are hidden so they do not appear in the HTML.
      HdrGrd.RowHeadersVisible = False
      HdrGrd.Rows.Insert(0, New Object() {"Name", BorNam.Text})
      HdrGrd.Rows.Insert(1, New Object() {"North", BorNor.Text})
      HdrGrd.Rows.Insert(2, New Object() {"East", BorEas.Text})
      HdrGrd.Rows.Insert(3, New Object() {"Collar", BorCol.Text})
      Html &= GenDataGrid.GridToHtml(HdrGrd, "", 0, Nothing)
      For Rindx As Integer = 0 To 3
         HdrGrd.Rows.RemoveAt(0)
      Next
      HdrGrd.RowHeadersVisible = True

      Html &= "<br>"
      BorGrd.RowHeadersVisible = False
      Html &= GenDataGrid.GridToHtml(BorGrd, "", 0, Nothing)
      BorGrd.RowHeadersVisible = True

      Html &= "</font>"

      '  Create Temp File
      Dim HtmTempFile As String = IO.Path.GetTempPath() & "\report.htm"
      ' The report file name is fixed, so every export overwrites the previous one before the
      ' default .htm handler opens it.
      IO.File.WriteAllText(HtmTempFile, Html)
      Process.Start(HtmTempFile)
      GenSystem.DoEvents()

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub BorSav_Click(sender As Object, e As EventArgs) Handles BorSav.Click

      If BorNam.Text.Length > 0 Then

         Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            '  Transaction Objects
            Dim MdlBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim BoreRef As BlockReference = Nothing
            Dim BoreDat As DataTable = Nothing
            Dim Values As List(Of Object) = Nothing
            Dim Cindxs As List(Of Integer) = Nothing
            Dim Attribs As Dictionary(Of String, String) = Nothing

            '  Properties
            Dim BorPos As Point3d = New Point3d(GenStrings.ToDouble(BorEas.Text), GenStrings.ToDouble(BorNor.Text), GenStrings.ToDouble(BorCol.Text))

            '  Create Block Reference
            If PrcOid.IsValid Then
               ' An existing block keeps its identity and is only moved to the entered
               ' coordinates.
               BoreRef = PrcOid.GetObject(OpenMode.ForWrite)
               SupExtBlockRef.MoveTo(BoreRef, BorPos)

            Else
               Dim BlkNam As String = MapDefault.GeoBorBlk
               Dim BlkBtr As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, BlkNam, OpenMode.ForRead)
               ' After New, PrcOid is Null, so saving always inserts a new reference of the
               ' configured block on layer BorLay.
               BoreRef = SupExtBlockRec.AddInsert(MdlBtr, BlkBtr, BorPos, MapDefault.GeoBorScl, 0.0, Nothing)
               BoreRef.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, "BorLay", -1)
               PrcOid = BoreRef.ObjectId

            End If

            '  XData Fields
            Dim XdtFld As New List(Of String)({"NORTH", "EAST"})

            '  XData Containers
            Cindxs = New List(Of Integer)
            Values = New List(Of Object)
            ' The registered application name must come first in the XData list, followed by the
            ' NAME entry.
            Cindxs.Add(DxfCode.ExtendedDataRegAppName)
            Values.Add(GeoBoreSupport.GeoDatNam)
            Cindxs.Add(DxfCode.ExtendedDataAsciiString)
            Values.Add("NAME" & "¦" & BorNam.Text)

            '  Populate Attributes
            Attribs = New Dictionary(Of String, String)
            Attribs.Add("NAME", BorNam.Text)
            Attribs.Add("COLLAR", GenStrings.ToDouble(BorCol.Text).ToString("0.00"))

            '  Populate XData
            For Rindx As Integer = 0 To HdrGrd.RowCount - 2
               Dim RowNam As String = HdrGrd(0, Rindx).Value
               Dim RowVal As String = HdrGrd(1, Rindx).Value
               Cindxs.Add(DxfCode.ExtendedDataAsciiString)
               Values.Add(RowNam & "¦" & RowVal)

               '  Populate Attribs
               If XdtFld.Contains(RowNam.ToUpper) = False Then
                  ' Header names become uppercase attribute keys, so two rows that differ only in
                  ' case, or a row named NAME or COLLAR, make Dictionary.Add throw.
                  Attribs.Add(RowNam.ToUpper, RowVal)

               End If
            Next

            '  Set Attributes And XData
            SupExtBlockRef.SetAttributes(BoreRef, Attribs)
            SupExtEntity.XdataSet(BoreRef, Cindxs.ToArray, Values.ToArray)

            '  Save Grid
            BoreDat = New DataTable
            BoreDat.TableName = "BoreHole"
            GenDataTable.LoadGrid(BoreDat, BorGrd)
            GeoBoreSupport.SetBoreData(PrcOid, BoreDat)
            Trans.Commit()

         End Using

         '  Echo
         SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Borehole " & BorNam.Text & " Saved At " & Now.ToString, True)

      Else
         MsgBox("Borehole Name is Blank!", MsgBoxStyle.Exclamation, Me.Text)

      End If
   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub ClpCpy_Click(sender As Object, e As EventArgs) Handles ClpCpy.Click

      '  Copy Grid
      GenDataGrid.Copy(BorGrd)

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub ClpCut_Click(sender As Object, e As EventArgs) Handles ClpCut.Click

      '  Cut Grid
      GenDataGrid.Cut(BorGrd)

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub ClpPst_Click(sender As Object, e As EventArgs) Handles ClpPst.Click

      '  Paste Grid
      GenDataGrid.Paste(BorGrd)

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub ColAdd_Click(sender As Object, e As EventArgs) Handles ColAdd.Click

      '  Prompt For Column
      Dim NewName As String = InputBox("Column Name:", Me.Text)
      If NewName.Length = 0 Then Exit Sub
      If BorGrd.Columns.Contains(NewName) = False Then

         '  Add Column
         Dim Col As New DataGridViewTextBoxColumn
         Col.Name = NewName
         Col.SortMode = DataGridViewColumnSortMode.NotSortable
         BorGrd.Columns.Add(Col)

      Else
         MsgBox("Column Already Exists", vbExclamation, Me.Text)

      End If
   End Sub


   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub ColDel_Click(sender As Object, e As EventArgs) Handles ColDel.Click

      '  Columns Not Allowed To Be Deleted
      Dim Cnams As New List(Of String)({"Code", "Thick", "Strata"})
      ' Code, Thick and Strata cannot be removed because the lookup and the recalculation rely on
      ' them.
      Dim RemNam As String = BorGrd.Columns(BorGrd.CurrentCell.ColumnIndex).Name
      If Cnams.Contains(RemNam) = False Then
         BorGrd.Columns.Remove(RemNam)
      Else
         MsgBox("Cannot Delete This Column", vbExclamation, Me.Text)
      End If
   End Sub
   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub ColIns_Click(sender As Object, e As EventArgs) Handles ColIns.Click

      ' The first seven columns keep fixed positions; new columns may only be inserted at index 7
      ' or later.
      If BorGrd.CurrentCell.ColumnIndex >= 7 Then

         '  Name Of New Column
         Dim NewName As String = InputBox("Column Name:", Me.Text)
         If NewName.Length = 0 Then Exit Sub
         If BorGrd.Columns.Contains(NewName) = False Then

            '  Add Column
            Dim Col As New DataGridViewTextBoxColumn
            Col.Name = NewName
            Col.SortMode = DataGridViewColumnSortMode.NotSortable
            BorGrd.Columns.Insert(BorGrd.CurrentCell.ColumnIndex, Col)

         Else
            MsgBox("Column Already Exists", MsgBoxStyle.Exclamation, Me.Text)

         End If
      Else
         MsgBox("Cannot Insert Column Here", MsgBoxStyle.Exclamation, Me.Text)

      End If

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub ColLft_Click(sender As Object, e As EventArgs) Handles ColLft.Click

      ' A column at index 7 or below is never moved left, so user columns cannot move into the
      ' fixed block.
      If BorGrd.CurrentCell.ColumnIndex > 7 Then

         '  Copy Column
         Dim CurCol As DataGridViewColumn = BorGrd.Columns(BorGrd.CurrentCell.ColumnIndex)

         '  Insert Copy Column To Left
         Dim NewCol As DataGridViewColumn = BorGrd.Columns(BorGrd.CurrentCell.ColumnIndex).Clone
         ' A temporary unique name avoids a clash with the original column until the original is
         ' removed.
         NewCol.Name = GenDateTime.DateTimeKey(Nothing)
         NewCol.SortMode = DataGridViewColumnSortMode.NotSortable
         BorGrd.Columns.Insert(BorGrd.CurrentCell.ColumnIndex - 1, NewCol)

         '  Move Data
         For Rindx As Integer = 0 To BorGrd.RowCount - 1
            BorGrd(NewCol.Index, Rindx).Value = BorGrd(CurCol.Index, Rindx).Value
         Next
         ' The insertion shifted the current column one place right, so minus two lands on the
         ' copy; e.g. current 9, copy inserted at 8, current becomes 10, and the focus moves to 8.
         BorGrd.CurrentCell = BorGrd(BorGrd.CurrentCell.ColumnIndex - 2, BorGrd.CurrentCell.RowIndex)

         '  Remmove and Rename New
         BorGrd.Columns.Remove(CurCol)
         NewCol.Name = CurCol.Name

      End If
   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub ColRgt_Click(sender As Object, e As EventArgs) Handles ColRgt.Click

      If BorGrd.CurrentCell.ColumnIndex < BorGrd.ColumnCount - 1 Then

         '  Copy Column
         Dim CurCol As DataGridViewColumn = BorGrd.Columns(BorGrd.CurrentCell.ColumnIndex)

         '  Insert Copy Column To Right
         Dim NewCol As DataGridViewColumn = BorGrd.Columns(BorGrd.CurrentCell.ColumnIndex).Clone
         NewCol.Name = GenDateTime.DateTimeKey(Nothing)
         NewCol.SortMode = DataGridViewColumnSortMode.NotSortable
         ' Inserting at +2 places the copy right of the column that currently sits to the right;
         ' after the original is removed, the copy takes that column's former place.
         BorGrd.Columns.Insert(BorGrd.CurrentCell.ColumnIndex + 2, NewCol)

         '  Move Data
         For Rindx As Integer = 0 To BorGrd.RowCount - 1
            BorGrd(NewCol.Index, Rindx).Value = BorGrd(CurCol.Index, Rindx).Value
         Next
         BorGrd.CurrentCell = BorGrd(BorGrd.CurrentCell.ColumnIndex + 2, BorGrd.CurrentCell.RowIndex)

         '  Remmove and Rename New
         BorGrd.Columns.Remove(CurCol)
         NewCol.Name = CurCol.Name

      End If
   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub DefSet_Click(sender As Object, e As EventArgs) Handles DefSet.Click

      Dim Answer As Microsoft.VisualBasic.MsgBoxResult = MsgBox("Set Current Layout As Default", vbYesNo, "Borehole Editor Defaults")
      If Answer = MsgBoxResult.Yes Then

         '  Update Header Default
         Dim HdrLst As String = ""
         For Rindx As Integer = 0 To HdrGrd.RowCount - 2
            ' Header field names are joined with "¦"; only names are stored, not values.
            HdrLst &= IIf(HdrLst.Length > 0, "¦", "")
            HdrLst &= HdrGrd(0, Rindx).Value
         Next
         GenRegistry.RegPutValue("MapWorks", ObjKey, "HdrSet", HdrLst)

         '  Set Entry "Col" + "000"
         Dim Cindx As Integer = 1
         ' The count covers every grid column, including the fixed ones, in display order.
         GenRegistry.RegPutValue("MapWorks", ObjKey, "ColCnt", BorGrd.ColumnCount.ToString)
         For Each Col As DataGridViewColumn In BorGrd.Columns

            Dim Key As String = "Col" & Format(Cindx, "000")
            Dim CrtLin As String = ""
            If Col.Tag IsNot Nothing AndAlso Col.Tag.ToString.Length > 0 Then
               ' The type comes from the column tag set in SetColumnTags; untagged columns are
               ' saved as String.
               CrtLin = Col.Name & "," & Col.Tag
            End If
            If CrtLin = "" Then
               CrtLin = Col.Name & ",String"
            End If
            GenRegistry.RegPutValue("MapWorks", ObjKey, Key, CrtLin)
            Cindx += 1

         Next
      End If
   End Sub

   '   B O R E H O L E   E V E N T   ********************************************
   Private Sub WrkGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles HdrGrd.CurrentCellDirtyStateChanged

      '  Update Data Source When Cells Change
      If HdrGrd.IsCurrentCellDirty Then

         ' Each edit is committed at once so the cell value is current without leaving the cell.
         HdrGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)

      End If
   End Sub

   '   F O R M   E V E N T   *****************************************************
   Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
      If (e.KeyCode = Keys.Escape) Then Me.Close()
   End Sub

   '   F O R M   E V E N T   *****************************************************
   Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

      '  Set UI
      If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
         GenForms.SetDark(Me, AppSupport.AppUseBlu)

      End If
      If Diagnostics.Debugger.IsAttached = False Then
         Me.Text = "MapWorks " & Me.Text
      End If

      '  Read Strata Table
      StrTbl = GeoBoreSupport.StrataTableGet(MapDefault.GeoCstFil)

      '  Create New Form
      BorNew_Click(Nothing, Nothing)
      ' KeyPreview lets the form see Escape even while a grid has focus.
      Me.KeyPreview = True

   End Sub

   '   F O R M   E V E N T   *****************************************************
   Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

      If GeoBoreSupport.CoreBlockCheck() = True Then
         SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Borehole Block [" & MapDefault.GeoBorBlk & "] Defined ... Drawing Modification Occurred.", True)

      End If
   End Sub

   '   B O R E H O L E   B U T T O N   *******************************************
   Private Sub PntPik_Click(sender As Object, e As EventArgs) Handles PntPik.Click

      Dim PtOpt As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf & "DS> Point Location:")
      Dim PtRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PtOpt)
      ' Only north and east are taken from the picked point; the collar text is left as entered.
      If PtRes.Status = PromptStatus.OK Then

         '  Set Coordinates
         Dim PikPnt As Point3d = PtRes.Value
         BorNor.Text = Format(PikPnt.Y, "0.0000")
         BorEas.Text = Format(PikPnt.X, "0.0000")

      End If
   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click

      GenDataGrid.RowAdd(BorGrd)

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click

      GenDataGrid.RowDelete(BorGrd)

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub RowIns_Click(sender As Object, e As EventArgs) Handles RowIns.Click

      GenDataGrid.RowInsert(BorGrd)

   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub SetColumnTags()

      ' Description, depth and elevation are computed or looked up, so the user cannot edit them.
      Dim NoEdits As New List(Of String)({"DESCRIPTION", "DEPTH", "ELEVATION"})
      For Each Col As DataGridViewColumn In BorGrd.Columns
         Select Case Col.Name.ToUpper
            Case "CODE"
               Col.Tag = "String"

            Case "DESCRIPTION"
               Col.Tag = "String"

            Case "THICK", "DEPTH", "ELEVATION", "MOIST", "ASH", "SULFUR"
               Col.Tag = "Double"
               Col.DefaultCellStyle.Format = "N2"
               Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Case "BTU"
               Col.Tag = "Long"
               Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

         End Select

         '  No Edits
         If NoEdits.Contains(Col.Name.ToUpper) = True Then
            Col.ReadOnly = True
         End If

         Col.SortMode = DataGridViewColumnSortMode.NotSortable

      Next
   End Sub

   '   B O R E H O L E   B U T T O N   ********************************************
   Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

      SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)

   End Sub

   Private Delegate Sub InvokeDelegate()

   ''' <summary>
   ''' Columns are addressed by index: 2 thickness, 3 depth, 4 elevation.
   ''' </summary>
   Private Sub GridRecalc(Optional BegRow As Integer = 0)

      Cursor = Cursors.WaitCursor : GenSystem.DoEvents()

      '  Beginning Depth (If Asked For)
      Dim CurDpt As Double = 0.0
      ' A partial recalculation continues from the depth and elevation already shown in the row
      ' above.
      If BegRow > 0 Then
         CurDpt = BorGrd(3, BegRow - 1).Value
      End If

      '  Beginning Elevation (If Asked For)
      Dim CurElv As Double = GenStrings.ToDouble(BorCol.Text)
      If BegRow > 0 Then
         CurElv = BorGrd(4, BegRow - 1).Value
      End If

      '  Loop Through Grid Recalculating Values
      For Rindx As Integer = BegRow To BorGrd.RowCount - 2

         ' Values are late bound, so each thickness must convert to a number. For example, with a
         ' collar of 100 and thicknesses 2.5 and 1.5, depths are 2.5 and 4.0 and elevations are
         ' 97.5 and 96.0.
         Dim TmpThk As Object = BorGrd(2, Rindx).Value
         BorGrd(3, Rindx).Value = CurDpt + TmpThk
         BorGrd(4, Rindx).Value = CurElv - TmpThk
         CurDpt += TmpThk
         CurElv -= TmpThk

      Next

      Cursor = Cursors.Default : GenSystem.DoEvents()

   End Sub

   Private Sub SetCellFocus()

      Dim Col As Integer = BorGrd.CurrentCellAddress.X
      Dim Row As Integer = BorGrd.CurrentCellAddress.Y
      ' This runs through BeginInvoke because CurrentCell cannot be changed inside CellEnter. It
      ' moves one column right of the read-only cell, so a read-only last column has no cell to
      ' move to.
      BorGrd.CurrentCell = BorGrd.Rows(Row).Cells(Col + 1)

   End Sub

End Class
