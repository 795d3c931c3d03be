' Event handlers and helpers for a form that collects drawing objects into named collections,
' lists their data and property columns, picks folders, reviews shapefiles and edits a translation
' table. Picking an entry in ExpCbo fills the form-level dictionary ExpDic (collection name to
' object ids) from drawing groups, from ID layer filters or from model space object classes, then
' shows each name with its count in ExpGrd. ExpCol then walks ExpDic to build ExpTre, with a data
' node and a property node per collection, and the GroupToTable and StripShapeCode helpers match
' each collection name to a table in ExpDat. ExpCol depends on ExpDic being filled first, and
' GroupToTable depends on ExpCol having set ExpDat. The remaining handlers send RevGrd to other
' outputs, list .shp files into RevFil, and load, save and edit TrnGrd.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Public Class MapShapeMan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds ExpLst from scratch on each selection and fills ExpDic in whichever branch matches
    ''' the combo text, then rebuilds ExpGrd from ExpDic in every case.
    ''' </summary>
    Private Sub ExpCbo_SelectedIndexChanged(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles ExpCbo.SelectedIndexChanged
'---get combo box item find
        ExpLst.Items.Clear()
        Select Case ExpCbo.Text
            Case "Group Name"
                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim DicId As ObjectId = ActDbs.GroupDictionaryId
                    Dim GrpDic As DBDictionary = DicId.GetObject(OpenMode.ForRead)
                    For Each DicEnt As DictionaryEntry In GrpDic
                        Dim ObjGrp As Group = DicEnt.Value.GetObject(OpenMode.ForRead)
                        ' With ExpNum checked, only names containing both "(" and ")" are listed,
                        ' in any order: "Roads (11)" is kept and "Roads" is skipped.
                        If ExpNum.Checked Then
                            If ObjGrp.Name.Contains("(") AndAlso ObjGrp.Name.Contains(")") Then ExpLst.Items.Add(ObjGrp.Name,True)
                        Else
                            ExpLst.Items.Add(ObjGrp.Name,True)
                        End If
                    Next
                    Dim GrpNam As String
                    ExpDic.Clear()
                    ' ExpDic is built from the strings GenForms.CheckedStrings returns for ExpLst,
                    ' and every item was just added with its check set to True.
                    For Each GrpNam In GenForms.CheckedStrings(ExpLst)
                        Dim ObjGrp As Group = SupExtGroup.GroupByName(GrpNam)
                        ExpDic.Add(GrpNam, SupExtGroup.ObjectIds(ObjGrp))
                    Next
                    tr.Commit
                End Using
            Case "Layer Group"
                Dim StrTim As Date = Now
                EchoString(ActEdt,"DS> Scanning Model Space Objects ... ",False)
                GenSystem.DoEvents
                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim MdlSpc As BlockTableRecord = ModelSpace(ActDbs,OpenMode.ForRead)
                    Dim LayFlt As LayerFilterTree = ActDbs.LayerFilters
                    Dim LayFlc As LayerFilterCollection = LayFlt.Root.NestedFilters
                    ' LayGrp maps each chosen filter name to its layer ids, and LayLst gathers all
                    ' of those ids so an entity can be rejected with one lookup before the
                    ' per-filter search.
                    Dim LayGrp As Dictionary(Of String,List(Of ObjectId)) = New Dictionary(Of String,List(Of ObjectId))
                    Dim LayLst As List(Of ObjectId) = New List(Of ObjectId)
                    ' Only the filters directly under the root are walked; filters nested deeper
                    ' are not visited.
                    For Each LayFil As LayerFilter In LayFlc
                        ' Only ID filters (layer groups) hold an explicit layer list, so property
                        ' filters are passed over.
                        If LayFil.IsIdFilter Then
                            Dim LayIds As LayerGroup = Nothing
                            If ExpNum.Checked Then
                                If LayFil.Name.Contains("(") AndAlso LayFil.Name.Contains(")") Then LayIds = LayFil
                            Else
                                LayIds = LayFil
                            End If
                            If LayIds IsNot Nothing Then
                                Dim LayLst2 As List(Of ObjectId) = New List(Of ObjectId)
                                For Each LayId As ObjectId In LayIds.LayerIds
                                    LayLst2.Add(LayId)
                                Next
                                ' Filters sharing a name merge their layer lists under one key.
                                If Not(LayGrp.ContainsKey(LayIds.Name)) Then
                                    LayGrp.Add(LayIds.Name,LayLst2)
                                Else
                                    LayGrp(LayIds.Name).AddRange(LayLst2)
                                End If
                                LayLst.AddRange(LayLst2)
                            End If
                        End If
                    Next
                    For Each KvpEnt As KeyValuePair(Of String,List(Of ObjectId)) In LayGrp
                        ExpLst.Items.Add(KvpEnt.Key,True)
                    Next
                    ExpDic.Clear()
                    ' An entity is added under every filter that holds its layer, so with layer A
                    ' in filters G1 and G2 one entity counts in both rows. A filter whose layers
                    ' carry no entities still appears in ExpLst but gets no ExpDic key and no grid
                    ' row.
                    For Each SpcId As ObjectId In MdlSpc
                        Dim SpcEnt As Entity = SpcId.GetObject(OpenMode.ForRead)
                        If LayLst.Contains(SpcEnt.LayerId) Then
                            For Each KvpEnt As KeyValuePair(Of String,List(Of ObjectId)) In LayGrp
                                If KvpEnt.Value.Contains(SpcEnt.LayerId) Then
                                    If Not(ExpDic.ContainsKey(KvpEnt.Key)) Then ExpDic.Add(KvpEnt.Key,New List(Of ObjectId))
                                    ExpDic(KvpEnt.Key).Add(SpcId)
                                End If
                            Next
                        End If
                    Next
                    tr.Commit
                End Using
                ' Prints the elapsed time after the same prefix, e.g. "0.1234 Seconds".
                EchoString(ActEdt,"DS> Scanning Model Space Objects ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"),True)
                GenSystem.DoEvents
            Case "Object Type"
                ExpDic.Clear()
                Dim StrTim As Date = Now
                Dim ObjDic As SortedDictionary(Of String,List(Of ObjectId)) = New SortedDictionary(Of String,List(Of ObjectId))
                EchoString(ActEdt,"DS> Scanning Model Space Objects ... ",False)
                GenSystem.DoEvents
                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                    Dim tblRcd As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs,OpenMode.ForRead)
                    For Each objId As ObjectId In tblRcd
                        ' Objects are grouped by runtime class name, and the SortedDictionary
                        ' keeps those names in sorted order.
                        Dim objTyp As String = objId.ObjectClass.Name
                        If Not(ObjDic.ContainsKey(objTyp)) Then
                            ObjDic.Add(objTyp,New List(Of ObjectId)({objId}))
                        Else
                            ObjDic(objTyp).Add(objId)
                        End If
                    Next
                    tr.Commit
                End Using
                For Each KvpEnt As KeyValuePair(Of String,List(Of ObjectId)) In ObjDic
                    ' The display name is the DxfNameDict entry plus the TypeByClass code padded
                    ' to two digits, so code 3 becomes "(03)". StripShapeCode later removes this
                    ' bracketed part to recover the name.
                    Dim ObjNam As String = ExtProperties.DxfNameDict(KvpEnt.Key) & " (" & ShapeSupport.TypeByClass(KvpEnt.Key).ToString("00") & ")"
                    Dim ObjLst As List(Of ObjectId) = KvpEnt.Value
                    ExpLst.Items.Add(ObjNam,True)
                    ExpDic.Add(ObjNam,ObjLst)
                Next
                ObjDic.Clear
                EchoString(ActEdt,"DS> Scanning Model Space Objects ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"),True)
                GenSystem.DoEvents
        End Select
        ' Each grid row holds a collection name and its object count. Clearing CurrentCell drops
        ' the selection before the grid is sorted ascending on column 0.
        ExpGrd.Rows.Clear()
        If ExpDic.Count > 0 Then
            For Each KvpEnt As KeyValuePair(Of String,List(Of ObjectId)) In ExpDic
                ExpGrd.Rows.Add(KvpEnt.Key,KvpEnt.Value.Count)
            Next
        End If
        ExpGrd.CurrentCell = Nothing
        GenDataGrid.Sort(ExpGrd,0,"A")
    End Sub

    ''' <summary>
    ''' Needs ExpDic filled by ExpCbo first. ExpDat must be reset before the loop because
    ''' GroupToTable searches its tables for each collection.
    ''' </summary>
    Private Sub ExpCol_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles ExpCol.Click
        If ExpDic.Count > 0 Then
            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim StrTim As Date = Now
                EchoString(ActEdt,"DS> Obtaining Extended Data & Properties ... ",False)
                GenSystem.DoEvents()
                ExpDat = EntityData.GetDataSet(New List(Of ObjectId))
                ExpTre.Nodes.Clear()
                ExpTre.SuspendLayout
                ' The replace is case-sensitive, so "Site.dwg" gives "Site" but "Site.DWG" is left
                ' as it is.
                Dim RooNod As TreeNode = ExpTre.Nodes.Add(DwgName(ActEdt).Replace(".dwg",""))
                GenForms.TreeViewExt.HideCheckBox(RooNod)
                Dim TypDic As Dictionary(Of String,String) = New Dictionary(Of String,String)
                ' Each table that matches a collection is removed from TblNams.
                Dim TblNams As List(Of String) = EntityData.TableList(ObjectId.Null)
                For Each ExpKvp As KeyValuePair(Of String,List(Of ObjectId)) In ExpDic
                    Dim HavHan As Boolean = False
                    Dim GrpNam As String = ExpKvp.Key
                    Dim GrpIds As List(Of ObjectId) = ExpKvp.Value
                    ' Node keys follow the pattern name, name_DATA, name_DATA_column, name_PROP
                    ' and name_PROP_column. ExpTre_NodeMouseClick tests these suffixes.
                    Dim GrpNod As TreeNode = RooNod.Nodes.Add(GrpNam,GrpNam)
                    GenForms.TreeViewExt.HideCheckBox(GrpNod)
                    ' An empty collection records an empty class name, otherwise the class of its
                    ' first object stands for the whole collection. The node name is the key, so
                    ' collection names must be unique.
                    TypDic.Add(GrpNod.Name,If(GrpIds.Count > 0,GrpIds(0).ObjectClass.Name,""))
                    '=== data node
                    Dim DatNod As TreeNode = GrpNod.Nodes.Add(GrpNam & "_DATA","Object Data")
                    GenForms.TreeViewExt.HideCheckBox(DatNod)
                    Dim TblNam As String = GroupToTable(GrpNam)
                    If GenStrings.IsValid(TblNam) Then
                        TblNams.Remove(TblNam)
                        Dim EntDat As DataTable = EntityData.GetDataTable(TblNam,GrpIds,False)
                        For Each DatCol As DataColumn In EntDat.Columns
                            ' The HANDLE test ignores case. When the data table carries a handle,
                            ' the property branch skips its own HANDLE column so the handle
                            ' appears only once.
                            If DatCol.ColumnName.ToUpper.Equals("HANDLE") Then HavHan = True
                            Dim ColNod As TreeNode = DatNod.Nodes.Add(GrpNam & "_DATA_" & DatCol.ColumnName,DatCol.ColumnName)
                            ' The FeatId column is never prechecked; every other data column
                            ' follows ExpChd.
                            If Not(DatCol.ColumnName.Equals("FeatId")) Then ColNod.Checked = ExpChd.Checked
                        Next
                    Else
                        EchoString(ActEdt,"DS> Error: Collection [" & GrpNam & "] Does Not Match Any Collection !!!",True)
                        GenSystem.DoEvents()
                    End If
                    '=== property node
                    Dim PrpNod As TreeNode = GrpNod.Nodes.Add(GrpNam & "_PROP","Object Properties")
                    GenForms.TreeViewExt.HideCheckBox(PrpNod)
                    Dim PrpDat As DataSet = ExtProperties.GetDataSet(GrpIds)
                    ' A single property table means the collection holds one object type.
                    ' Otherwise the table names are printed, indented nine spaces, and no property
                    ' column nodes are added.
                    If PrpDat.Tables.Count = 1 Then
                        For Each PrpTbl As DataTable In PrpDat.Tables
                            For Each PrpCol As DataColumn In PrpTbl.Columns
                                Dim AddCol As Boolean = True
                                If PrpCol.ColumnName.ToUpper.Equals("HANDLE") Then
                                    If HavHan Then AddCol = False
                                End If
                                If AddCol Then
                                    Dim PrpChd As TreeNode = PrpNod.Nodes.Add(GrpNam & "_PROP_" & PrpCol.ColumnName,PrpCol.ColumnName)
                                    PrpChd.Checked = ExpChp.Checked
                                End If
                            Next
                        Next
                    Else
                        EchoString(ActEdt,"DS> Error: Collection [" & GrpNam & "] Contains Multiple Object Types !!!",True)
                        GenSystem.DoEvents()
                        For Each PrpTbl As DataTable In PrpDat.Tables
                            EchoString(ActEdt,StrDup(9," ") & PrpTbl.TableName,True)
                        Next
                    End If
                Next
                ' Layout resumes only after all nodes are added, so the tree is not redrawn once
                ' per node.
                ExpTre.ResumeLayout()
                ExpTre.Nodes(0).Expand()
                ExpTre.Nodes(0).EnsureVisible()
                EchoString(ActEdt,"DS> Obtaining Extended Data & Properties ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"),True)
                GenSystem.DoEvents()
                tr.Commit()
            End Using
        Else
            MsgBox("No Process Objects Collected",MsgBoxStyle.OkOnly)
        End If
    End Sub
    ''' <summary>
    ''' Handles ExpSel.Click and writes the chosen folder into ExpFol.Text. Cancelling leaves the
    ''' text as it was.
    ''' </summary>
    Private Sub ExpFol_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles ExpSel.Click
        Using FolDlg As FolderBrowserDialog = New FolderBrowserDialog()
            FolDlg.Description = "Select Folder"
            FolDlg.ShowNewFolderButton = False
            FolDlg.RootFolder = Environment.SpecialFolder.MyComputer
            FolDlg.SelectedPath = DwgPath(ActEdt)
            ' These later settings override the earlier ones, so the dialog shows the drawing's
            ' path as its description and offers a new-folder button.
            FolDlg.Description = FolDlg.SelectedPath
            FolDlg.ShowNewFolderButton = True
            Dim FolRes As DialogResult = FolDlg.ShowDialog(Me)
            If FolRes = Windows.Forms.DialogResult.OK Then
                ExpFol.Text = FolDlg.SelectedPath
            End If
        End Using
    End Sub
    Private Sub ExpSrt_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles ExpSrt.Click
        ExpTre.Sort()
    End Sub
    ''' <summary>
    ''' Stores the node under the cursor in ExpNod. The node counts only when its name contains
    ''' DATA, PROP or XTRA as a substring, so a group name that itself contains "DATA" also
    ''' qualifies. A left click does nothing, and a right click shows ConMnu.
    ''' </summary>
    Private Sub ExpTre_NodeMouseClick(ByVal sender As Object,ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles ExpTre.NodeMouseClick
        Dim HavUsr As Boolean = False
        ExpNod = ExpTre.GetNodeAt(ExpTre.PointToClient(Cursor.Position))
        If Not(ExpNod Is Nothing) Then
            For Each UsrTyp As String In {"DATA","PROP","XTRA"}
                If ExpNod.Name.Contains(UsrTyp) Then HavUsr = True
            Next
            If HavUsr Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    Dim TmpInt As Integer = 0
                ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                    ConMnu.Show()
                End If
            End If
        End If
    End Sub
    Private Sub RevCpy_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles RevCpy.Click
        GenDataGrid.SendToClipboard(RevGrd)
    End Sub
    ''' <summary>
    ''' Keeps the chosen folder in RevDir, lists the base names of its .shp files into RevFil in
    ''' sorted order, and clears DwgVue. Only the top folder is searched.
    ''' </summary>
    Private Sub RevFol_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles RevFol.Click
        Using FolDlg As FolderBrowserDialog = New FolderBrowserDialog()
            FolDlg.Description = "Select Folder"
            FolDlg.ShowNewFolderButton = False
            FolDlg.RootFolder = Environment.SpecialFolder.MyComputer
            FolDlg.SelectedPath = DwgPath(ActEdt)
            FolDlg.Description = FolDlg.SelectedPath
            Dim FolRes As DialogResult = FolDlg.ShowDialog(Me)
            If FolRes = Windows.Forms.DialogResult.OK Then
                RevDir = FolDlg.SelectedPath
                Dim ShpNams As List(Of String) = New List(Of String)(IO.Directory.GetFiles(RevDir,"*.shp"))
                RevFil.Items.Clear()
                Dim ShpNam As String
                For Each ShpNam In ShpNams
                    Dim RevNam As String = System.IO.Path.GetFileNameWithoutExtension(ShpNam)
                    RevFil.Items.Add(RevNam)
                Next
                RevFil.Sorted = True
                GenPanel.ClearAll(DwgVue)
            End If
        End Using
    End Sub
    Private Sub RevSav_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles RevSav.Click
        GenDataGrid.SendToFile(RevGrd)
    End Sub
    Private Sub RevPrt_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles RevPrt.Click
        SupExtDataGrid.SendToBrowser(RevGrd)
    End Sub
    Private Sub RevTbl_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles RevTbl.Click
        SupExtDataGrid.SendToTable(RevGrd)
    End Sub
    Private Sub RevExl_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles RevExl.Click
        GenDataGrid.SendToExcel(RevGrd,True)
    End Sub
    Private Sub RevWrd_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles RevWrd.Click
        GenDataGrid.SendToWord(RevGrd,True)
    End Sub
    Private Sub VueReg_Click(ByVal sender As System.Object,ByVal e As System.EventArgs)
        GenPanel.RedrawAll(DwgVue)
    End Sub
    Private Sub VueExt_Click(ByVal sender As System.Object,ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Maps TrnGrd column 0 to column 1 for every row. A repeated value in column 0 makes
    ''' Dictionary.Add throw.
    ''' </summary>
    Private Function TranslateDict() As Dictionary(Of String,String)
        Dim DicRet As Dictionary(Of String,String) = New Dictionary(Of String,String)
        For RowInx As Integer = 0 To TrnGrd.RowCount - 1
            DicRet.Add(CStr(Me.TrnGrd.Item(0,RowInx).Value),CStr(Me.TrnGrd.Item(1,RowInx).Value))
        Next
        Return DicRet
    End Function
    Private Sub TrnLod_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles TrnLod.Click
        ' TrnSmt keeps whatever FileLoad returns for the loaded translation file.
        TrnSmt = GenDataGrid.FileLoad(TrnGrd,"Shapefile Manager Translations (*.smt)","")
    End Sub
    Private Sub TrnSav_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles TrnSav.Click
        GenDataGrid.FileSave(TrnGrd,"Shapefile Manager Translations (*.smt)")
    End Sub
    Private Sub TrnAdd_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles TrnAdd.Click
        GenDataGrid.RowAdd(TrnGrd)
    End Sub
    Private Sub TrnDel_Click(ByVal sender As System.Object,ByVal e As System.EventArgs) Handles TrnDel.Click
        GenDataGrid.RowDelete(TrnGrd)
    End Sub
    ''' <summary>
    ''' Returns a fixed list of seven class names, in the same order on every call.
    ''' </summary>
    Private Function BuildDrawCodes() As List(Of String)
        Dim DrwLst As List(Of String) = New List(Of String)
        DrwLst.AddRange({"CogoPoint","MultiLine","Parcel","Point","Polyline2d","Polyline3d","Spline"})
        Return DrwLst
    End Function
    ''' <summary>
    ''' Example: "LineSymbol (11)" strips to "LINESYMBOL", which matches table "OD_LineSymbol"
    ''' because the first three characters of each table name are dropped. The result is returned
    ''' upper-cased, as "OD_LINESYMBOL", and table names shorter than three characters make
    ''' Substring throw.
    ''' </summary>
    Private Function GroupToTable(ByVal GrpNam As String) As String
'---GrpNam looks like: LineSymbol (11)
        Dim ObjStr As String = ""
        For Each ObjKvp As KeyValuePair(Of String,List(Of ObjectId)) In ExpDic
            ' The key is matched case-insensitively, and its stripped form is upper-cased before
            ' comparing with the upper-cased table name. An empty return means no table matched, which the
            ' caller tests with IsValid.
            If ObjKvp.Key.ToUpper = GrpNam.ToUpper Then ObjStr = StripShapeCode(ObjKvp.Key) : Exit For
        Next
        Dim TblRet As String = ""
        For Each ExpTbl As DataTable In ExpDat.Tables
            Dim TblNam As String = ExpTbl.TableName.ToUpper.Substring(3)
            If TblNam.Equals(ObjStr.ToUpper) Then TblRet = ExpTbl.TableName.ToUpper : Exit For
        Next
        Return TblRet
    End Function
    ''' <summary>
    ''' Codes that are not listed return an empty string. Codes 3 and 5 both give Polyline2d, and 13
    ''' and 15 both give Polyline3d.
    ''' </summary>
    Private Function ObjectType(ByVal FilTyp As Integer) As String
        Dim ObjTyp As String = ""
        Select Case FilTyp
            Case 1 : ObjTyp = "Point"
            Case 3 : ObjTyp = "Polyline2d"
            Case 5 : ObjTyp = "Polyline2d"
            Case 11 : ObjTyp = "CogoPoint"
            Case 13 : ObjTyp = "Polyline3d"
            Case 15 : ObjTyp = "Polyline3d"
        End Select
        Return ObjTyp
    End Function
    ''' <summary>
    ''' Always returns a one-item list. A name without a mapping is passed through unchanged.
    ''' </summary>
    Private Function PropCodes(ByVal SrcStr As String) As List(Of String)
        Dim PrpLst As List(Of String) = New List(Of String)
        Select Case SrcStr
            Case "CogoPoint" : PrpLst.Add("Cogo Point")
            Case "FeatureLine" : PrpLst.Add("Feature Line")
            Case "MultiLine" : PrpLst.Add("MLine")
            Case "Polyline2d" : PrpLst.Add("Polyline")
            Case "Polyline3d" : PrpLst.Add("Polyline (3D)")
            Case Else : PrpLst.Add(SrcStr)
        End Select
        Return PrpLst
    End Function
    ''' <summary>
    ''' Rebuilds the bracketed part from the extracted text, removes every occurrence of it and
    ''' trims the result. With "11" extracted, "LineSymbol (11)" becomes "LineSymbol".
    ''' </summary>
    Private Function StripShapeCode(ByVal ChkStr As String) As String
        Dim GrpVal As String = GenStrings.Extract(ChkStr,"(",")")
        Dim GrpCod As String = "(" & GrpVal & ")"
        Return ChkStr.Replace(GrpCod,"").Trim
    End Function

End Class
