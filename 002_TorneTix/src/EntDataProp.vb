' Drives a form that copies values between the fields of an entity data table and properties of
' selected drawing objects, where each grid row pairs one field with one property. Loading lists
' the tables, and picking a table fills the grid's field and property combo columns. SelObj_Click
' stores the chosen objects in OidLst for Accept_Click. Accept_Click then goes through every
' object and every row in one transaction, either writing field text into properties through
' PropertySet or reading properties into the field dictionary through PropertyGet.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Public Class EntDataProp
#Region "Global"
  'Handle Data
  Private OidLst As List(Of ObjectId)

  'Form Help
  Private ObjKey As String = "EntDatPrp"
#End Region

#Region "Properties"
  ''' <summary>
  ''' The value of a listed object property as text.
  ''' </summary>
  Private Function PropertyGet(ByVal Enty As Entity, ByVal PrpNam As String) As String
    ' Names needing a cast or a helper are handled here; every other name falls to late binding,
    ' so a wrong object type throws and the caller skips the row.
    Select Case PrpNam
      Case "Color" : Return Enty.ColorIndex.ToString
      Case "Elevation" : Return SupExtEntity.GetElevation(Enty).ToString
      Case "EndPointZ" : Return CType(Enty, Curve).EndPoint.Z.ToString
      Case "Length2D" : Return SupExtCurve.Length2D(Enty).ToString
      Case "Length3D" : Return SupExtCurve.Length3D(Enty).ToString
      Case "NodeZ" : Return CType(Enty, DBPoint).Position.Z.ToString
      Case "StartPointZ" : Return CType(Enty, Curve).StartPoint.Z.ToString
      ' Covers Layer, Linetype, Radius, Diameter and Thickness by reading the same-named property
      ' of the runtime type, so a line asked for Radius throws.
      Case Else : Return CStr(CallByName(Enty, PrpNam, CallType.Get))
    End Select
  End Function

  ''' <summary>
  ''' Sets a listed object property from text; False for the lengths, which are only read.
  ''' </summary>
  Private Function PropertySet(ByVal Enty As Entity, ByVal PrpNam As String, ByVal PrpVal As String) As Boolean
    Select Case PrpNam
      ' CInt rounds the parsed number to even on halves, so "3.6" gives 4 and "2.5" gives 2.
      Case "Color" : Enty.ColorIndex = CInt(DotNetSupp.GenStrings.ToDouble(PrpVal))
      ' Layer and Linetype are set by id, so the name goes through SupExtDatabase helpers that
      ' return an id for it.
      Case "Layer" : Enty.LayerId = SupExtDatabase.LayerAdd(Enty.Database, PrpVal, -1)
      Case "Linetype" : Enty.LinetypeId = SupExtDatabase.LtypeAdd(Enty.Database, PrpVal)
      Case "Elevation" : SupExtEntity.SetElevation(Enty, DotNetSupp.GenStrings.ToDouble(PrpVal))
      ' The new point comes from SupExtPoint3d.Flattened, given the current end point and the
      ' parsed number, and is assigned late-bound to the runtime type's EndPoint.
      Case "EndPointZ" : CallByName(Enty, "EndPoint", CallType.Let, SupExtPoint3d.Flattened(CType(Enty, Curve).EndPoint, DotNetSupp.GenStrings.ToDouble(PrpVal)))
      ' Returning False keeps these rows from marking the drawing as changed.
      Case "Length2D", "Length3D" : Return False
      Case "NodeZ" : CType(Enty, DBPoint).Position = SupExtPoint3d.Flattened(CType(Enty, DBPoint).Position, DotNetSupp.GenStrings.ToDouble(PrpVal))
      Case "StartPointZ" : CallByName(Enty, "StartPoint", CallType.Let, SupExtPoint3d.Flattened(CType(Enty, Curve).StartPoint, DotNetSupp.GenStrings.ToDouble(PrpVal)))
      ' Radius, Diameter and Thickness take the text parsed to a Double, so "2.5" sets 2.5.
      Case Else : CallByName(Enty, PrpNam, CallType.Let, DotNetSupp.GenStrings.ToDouble(PrpVal))
    End Select
    Return True
  End Function
#End Region

#Region "Events"
  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    If WrkGrd.RowCount > 0 Then
      Dim Dirty As Boolean = False
      Dim Dbs As Database = Application.DocumentManager.MdiActiveDocument.Database
      Using Trx As Transaction = Dbs.TransactionManager.StartTransaction

        ' The progress meter counts objects, not object-row pairs.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing:", OidLst.Count)
        For Each Oid As ObjectId In OidLst
          ' Opened for write even when only reading properties, so one loop serves both
          ' directions.
          Dim Enty As Entity = Oid.GetObject(OpenMode.ForWrite)
          ' Holds this object's field values by field name; it is both the source for PropertySet
          ' and the target for PropertyGet.
          Dim DatDic As Dictionary(Of String, String) = EntityData.GetDataDict(Oid, TblNam.Text)

          For Each GrdRow As DataGridViewRow In WrkGrd.Rows
            Dim FldNam As String = CStr(GrdRow.Cells("DatFld").Value)
            Dim PrpNam As String = CStr(GrdRow.Cells("ObjPrp").Value)
            ' Rows missing either the field or the property are skipped.
            If String.IsNullOrEmpty(FldNam) OrElse String.IsNullOrEmpty(PrpNam) Then Continue For
            ' An object without the property (a line has no radius) is left as it is.
            Try
              If DatPrp.Checked Then
                ' A field absent from this object's record leaves the property untouched.
                If DatDic.ContainsKey(FldNam) AndAlso PropertySet(Enty, PrpNam, DatDic(FldNam)) Then Dirty = True
              Else
                ' Reading always marks a change, but the dictionary reaches the object only
                ' through the write-back below.
                DatDic(FldNam) = PropertyGet(Enty, PrpNam)
                Dirty = True
              End If
            Catch ex As System.Exception
            End Try
          Next
          ' Writes the whole dictionary back to the object's record in the chosen table.
          If PrpDat.Checked AndAlso Dirty Then EntityData.SetDataDict(Oid, TblNam.Text, DatDic)

          SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        ' Dirty is shared by all objects, so one change anywhere commits everything; otherwise the
        ' transaction ends uncommitted and nothing opened for write is saved.
        If Dirty = True Then Trx.Commit()
      End Using

      ' The form closes whether or not anything was committed.
      Me.Close()
    Else
      MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
    End If
  End Sub

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  Private Sub FilLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilLod.Click
    DotNetSupp.GenDataGrid.FileLoad(WrkGrd, "EntData Property Exchange (*.opx)", "")
  End Sub

  Private Sub FilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSav.Click
    DotNetSupp.GenDataGrid.FileSave(WrkGrd, "EntData Property Exchange (*.opx)")
  End Sub

  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    'Form Theme
    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
      DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
    End If

    'Tables
    Using Trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      ' The table names are read inside a transaction that is committed unchanged.
      Dim Tables As List(Of String) = EntityData.TableList()
      TblNam.Items.AddRange(Tables.ToArray)
      Trx.Commit()
    End Using
    ' Selecting the first table raises TblNam_SelectedIndexChanged, which fills the grid's combo
    ' columns.
    If TblNam.Items.Count > 0 Then TblNam.SelectedIndex = 0

    ' Accept stays off until a selection succeeds, so Accept_Click never runs without OidLst.
    Accept.Enabled = False

    Me.KeyPreview = True
  End Sub

  Private Sub RowAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowAdd.Click
    DotNetSupp.GenDataGrid.RowAdd(WrkGrd)
  End Sub

  Private Sub RowDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowDel.Click
    DotNetSupp.GenDataGrid.RowDelete(WrkGrd)
  End Sub

  Private Sub SelObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelObj.Click
    Dim SelRes As PromptSelectionResult
    Dim SelTvs As New List(Of TypedValue)
    Dim SelFlt As SelectionFilter

    ' The form is hidden so the user can pick in the drawing, then shown again at the end whatever
    ' the prompt's result.
    SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)
    SupExtEditor.ActEdt().WriteMessage(vbLf & "DS> Select Objects ...")

    ' A start-type filter of "*" lets objects of any type be picked.
    SelTvs.Add(New TypedValue(DxfCode.Start, "*"))
    SelFlt = New SelectionFilter(SelTvs.ToArray)
    SelRes = SupExtEditor.ActEdt().GetSelection(SelFlt)

    If SelRes.Status = PromptStatus.OK Then
      ' A cancelled prompt keeps the earlier selection.
      OidLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds())
      Accept.Enabled = True
    End If

    SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
  End Sub

  Private Sub TblNam_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblNam.SelectedIndexChanged
    ' Field names belong to one table, so existing rows are dropped when the table changes.
    WrkGrd.Rows.Clear()

    'Data Properties
    Using Trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim TblLst As List(Of System.Data.DataColumn) = EntityData.FieldList(TblNam.Text)
      Using DtaFld As DataGridViewComboBoxColumn = WrkGrd.Columns.Item("DatFld")
        DtaFld.Items.Clear()
        For Each Itm As System.Data.DataColumn In TblLst
          DtaFld.Items.Add(Itm.ColumnName)
        Next
        ' Sorting puts the field names in alphabetical order in the drop-down, whatever order the
        ' table gives them.
        DtaFld.Sorted = True
      End Using
      Trx.Commit()
    End Using

    'Object Properties
    Using ObjPrp As DataGridViewComboBoxColumn = WrkGrd.Columns.Item("ObjPrp")
      ObjPrp.Items.Clear()
      ' These names must match the cases in PropertyGet and PropertySet or the late-bound
      ' branches.
      ObjPrp.Items.AddRange(New Object() {"Color", "Diameter", "Elevation", "EndPointZ", "Layer", "Length2D", "Length3D", "Linetype", "NodeZ", "Radius", "StartPointZ", "Thickness"})
    End Using
  End Sub

  Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
    SupExtDataGrid.SendToBrowser(WrkGrd)
  End Sub

  Private Sub WrkGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WrkGrd.CurrentCellDirtyStateChanged
    If WrkGrd.IsCurrentCellDirty Then
      ' Commits a combo choice at once, so the cell holds the value without the user leaving it.
      WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End If
  End Sub

  Private Sub WrkGrd_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles WrkGrd.RowsAdded
    ' The table choice is locked while rows exist, because changing it would clear them.
    TblNam.Enabled = IIf(WrkGrd.RowCount = 0, True, False)
  End Sub

  Private Sub WrkGrd_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles WrkGrd.RowsRemoved
    TblNam.Enabled = IIf(WrkGrd.RowCount = 0, True, False)
  End Sub
#End Region
End Class
