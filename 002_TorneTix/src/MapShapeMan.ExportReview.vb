' Exports grouped drawing entities to shapefiles, reloads a chosen shapefile for review in a
' preview panel and grid, and saves the form's settings when it closes. In the export path, ExpDic
' supplies each group's entity ids, and the checked nodes in ExpTre decide which EntityData and
' ExtProperties columns go into a per-group DataTable keyed by hex handle. That table is then
' written row by row beside each entity's geometry. In the review path, RevFil picks a file under
' RevDir whose records feed the DwgVue overlay, the RevExt extents list and the RevGrd grid.
' Closing the form by any path, including the end of an export or the Escape key, runs
' FormClosing, which stores settings under the MapWorks registry key.
Imports System.Reflection.Assembly
Imports Microsoft.Win32
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports DotNetSupp
Imports SupExtEditor
Imports SupExtDatabase
Imports SupExtDBObjects
Imports ASC = Autodesk.AutoCAD.Colors
Imports AREX = Autodesk.AutoCAD.Runtime.Exception
Imports ACS = Autodesk.AutoCAD.DatabaseServices.SymbolUtilityServices
Imports AG2 = Autodesk.AutoCAD.Geometry.Point2d
Imports AG3 = Autodesk.AutoCAD.Geometry.Point3d
Imports BmpImageFormat = System.Drawing.Imaging.ImageFormat
Imports LightBox = TorneTix.LightEngine.LightBox
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Cad = Autodesk.AutoCAD.DatabaseServices
Imports ext = MapWorksAC10.ShapeExtensions
Imports dg = DotNetSupp.GenData
Imports gs = DotNetSupp.GenStrings
Imports gsy = DotNetSupp.GenSystem
Imports gf = DotNetSupp.GenFiles
Imports gr = DotNetSupp.GenRegistry
Imports gdt = DotNetSupp.GenDateTime

Partial Public Class MapShapeMan
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Runs the export only when every check below leaves sMsg unset; otherwise the message is shown
  ''' and the form stays open. One transaction spans all groups so entities can be opened for
  ''' reading, and it is committed after the last group.
  ''' </summary>
  Private Sub ExpPrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpPrc.Click

    Dim sMsg As String = ""
    ' Checks run in order and only the first failure is reported, so the folder is checked before
    ' the group list and the dictionary.
    If Not Directory.Exists(ExpFol.Text) Then
      sMsg = "Invalid Output Folder Selected"
    ElseIf ExpLst.Items.Count = 0 Then
      sMsg = "No Source Grouping Designated"
    ElseIf ExpDic.Count = 0 Then
      sMsg = "Export Dictionary Not Initialized"
    End If

    If gs.IsInvalid(sMsg) Then

      ' The WKT text and the translation map are fetched once and reused for every group; the
      ' map's columns are swapped before use, and it then renames export fields when data is
      ' written.
      Dim sWktInfo As String = Project.WktInfo(Project.DwgCodeGet)
      Dim dicTra As Dictionary(Of String, String) = TranslateDict()
      SupExtDictionary.SwapColumns(dicTra)
      ProgressInit(ActEdt, "Processing:", ExpDic.Count)

      ' Entity geometry is read through ObjId.GetObject inside this transaction, so the
      ' transaction must stay open until every file is written.
      Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
        Dim lTbl As List(Of String) = EntityData.TableList(ObjectId.Null)
        For Each PrcKvp As KeyValuePair(Of String, List(Of ObjectId)) In ExpDic
          Dim lObjIds As List(Of ObjectId) = PrcKvp.Value
          Dim sObjNam As String = PrcKvp.Key.ToUpper
          ExpLst.SelectedItem = sObjNam
          SetStatus(ActEdt, sObjNam)

          ' The group key carries a bracketed type code: for "ROADS (3)", "(" is at 6 and ")" at
          ' 8, sTmp is "(3)", gs.Extract gets that text with the bracket delimiters to give
          ' enuTyp, and the file becomes ExpFol\ROADS.shp.
          Dim iParL As Integer = sObjNam.IndexOf("(")
          Dim iParR As Integer = sObjNam.IndexOf(")")
          Dim sTmp As String = sObjNam.Substring(iParL, iParR - iParL + 1)
          Dim enuTyp As Integer = gs.Extract(sTmp, "(", ")")
          Dim sShpNam As String = sObjNam.Replace(sTmp, "").Trim
          Dim sShpFil As String = ExpFol.Text & "\" & sShpNam & ".shp"

          ' A locked target is skipped with a message, and the progress bar still advances so its
          ' count matches ExpDic.Count.
          If Not gsy.FileInUse(sShpFil) Then

            ' A group with no entities creates no shapefile and no .prj.
            If lObjIds.Count > 0 Then

              ' One row per entity, keyed by the handle written as uppercase hex (for example
              ' 10255 becomes "280F"); later lookups match only if the source tables store handles
              ' in the same form.
              Dim tblExp As New DataTable
              tblExp.TableName = sShpNam
              tblExp.Columns.Add("Handle", GetType(String))
              For Each ObjId As ObjectId In lObjIds
                tblExp.Rows.Add(ObjId.Handle.Value.ToString("X"))
              Next

              'Go through each EntityData Table and Add Fields ...
              Dim sTbl As String = GroupToTable(sObjNam)
              If gs.IsValid(sTbl) Then
                ' Data fields are added only when the group's _DATA node is found exactly once,
                ' and each field only when its own node is unique and checked.
                Dim nGrp() As TreeNode = ExpTre.Nodes(0).Nodes.Find(sObjNam & "_DATA", True)
                If nGrp.Length = 1 Then
                  Dim lCol As New List(Of String)

                  Dim tblSto As DataTable = EntityData.GetDataTable(sTbl, lObjIds, False)
                  For Each colSto As DataColumn In tblSto.Columns
                    Dim sFld As String = sObjNam & "_DATA_" & colSto.ColumnName
                    Dim nFld() As TreeNode = ExpTre.Nodes(0).Nodes.Find(sFld, True)
                    If nFld.Length = 1 Then
                      If nFld(0).Checked Then
                        ' A column name already in the table is not added again, so the first
                        ' source to supply a name keeps it and later sources cannot overwrite that
                        ' column.
                        If Not tblExp.Columns.Contains(colSto.ColumnName) Then
                          tblExp.Columns.Add(colSto.ColumnName, colSto.DataType)
                          lCol.Add(colSto.ColumnName)
                        End If
                      End If
                    End If
                  Next

                  'Populate the Values ...
                  For Each rowSto As DataRow In tblSto.Rows
                    Dim sHndRow As String = rowSto("Handle")

                    ' Source rows whose handle is not among the exported entities match nothing
                    ' and are ignored.
                    Dim lRows() As DataRow = tblExp.Select("Handle = '" & sHndRow & "'")
                    If lRows.Length = 1 Then
                      For Each sCol As String In lCol
                        lRows(0)(sCol) = rowSto(sCol)
                      Next
                    End If
                  Next
                End If
              End If

              'Go through the Tables of ExtProps ...
              Dim dSet2 As DataSet = ExtProperties.GetDataSet(lObjIds)
              ' Properties are merged only when the entities yield exactly one table; zero or
              ' several tables skip the merge, and the export continues with the columns gathered
              ' so far.
              If dSet2.Tables.Count = 1 Then
                Dim lCol As New List(Of String)

                Dim tblSto As DataTable = dSet2.Tables(0)
                For Each colSto As DataColumn In tblSto.Columns
                  Dim sFld As String = sObjNam & "_PROP_" & colSto.ColumnName
                  Dim nFld() As TreeNode = ExpTre.Nodes(0).Nodes.Find(sFld, True)
                  If nFld.Length = 1 Then
                    If nFld(0).Checked Then
                      If Not tblExp.Columns.Contains(colSto.ColumnName) Then
                        tblExp.Columns.Add(colSto.ColumnName, colSto.DataType)
                        lCol.Add(colSto.ColumnName)
                      End If
                    End If
                  End If
                Next

                'Populate the Values ...
                For Each rowSto As DataRow In tblSto.Rows
                  Dim sHndRow As String = rowSto("Handle")

                  Dim lRows() As DataRow = tblExp.Select("Handle = '" & sHndRow & "'")
                  If lRows.Length = 1 Then
                    For Each sCol As String In lCol
                      lRows(0)(sCol) = rowSto(sCol)
                    Next
                  End If
                Next
                'Multiple objects would mess us up here ...
              Else
                ' The error lists the names of all returned tables, so with no tables the bracket
                ' is empty.
                Dim lStr As New List(Of String)
                For Each tblTmp As DataTable In dSet2.Tables
                  lStr.Add(tblTmp.TableName)
                Next
                EchoString(ActEdt, "DS> Error: [" & sObjNam & "] " _
                           & "Multiple Object Types [" & gs.Joined(lStr, ",") & "]", True)
              End If

              ' FeatId is renamed to FeatIdX only when no FeatIdX column exists; if both exist,
              ' both stay as they are.
              If tblExp.Columns.Contains("FeatId") And Not tblExp.Columns.Contains("FeatIdX") Then
                tblExp.Columns("FeatId").ColumnName = "FeatIdX"
              End If

              'Field Analysis ...
              Dim lField As List(Of GenDataTable.DataField) = GenDataTable.FieldAnalyzeTable(tblExp, dicTra, True)

              ' The field list comes from analysing the finished table with the translation map,
              ' so every column must be added before this point.
              Using shpFil As New ShapeFile
                shpFil.Create(sShpFil, enuTyp)
                shpFil.AddFields(lField)
                For Each ObjId As ObjectId In lObjIds
                  Dim entCad As Entity = ObjId.GetObject(OpenMode.ForRead)
                  ' Codes 1, 11 and 21 write only the first point of each entity; the other listed
                  ' codes write all points as a single part; any other code writes no geometry,
                  ' though the record's data is still written.
                  Select Case shpFil.FileCode
                    Case 1, 11, 21
                      Dim lPts As List(Of AG3) = SupExtEntity.Points(entCad, -1.0)
                      shpFil.WritePoint(lPts(0))
                    Case 3, 5, 13, 15, 23, 25
                      Dim lPts As List(Of AG3) = SupExtEntity.Points(entCad, -1.0)
                      Dim lLin As New List(Of List(Of AG3))(New List(Of AG3)() {lPts})
                      shpFil.WritePoints(lLin)
                  End Select
                  ' Each column's value is copied as text, with DBNull becoming an empty string,
                  ' and the field name is renamed through dicTra when it has an entry. A handle
                  ' with no single matching row writes an empty dictionary.
                  If Not tblExp Is Nothing Then
                    Dim dicData As New Dictionary(Of String, String)
                    Dim sHandle As String = ObjId.Handle.Value.ToString("X")
                    Dim nRows() As DataRow = tblExp.Select("Handle = '" & sHandle & "'")
                    If nRows.Length = 1 Then
                      For Each colZ As DataColumn In tblExp.Columns
                        Dim sFld As String = colZ.ColumnName
                        Dim sVal As String = ""
                        If Not IsDBNull(nRows(0)(sFld)) Then sVal = nRows(0)(sFld)
                        If dicTra.ContainsKey(sFld) Then sFld = dicTra(sFld)
                        dicData.Add(sFld, sVal)
                      Next
                    End If
                    shpFil.WriteData(dicData)
                  End If
                Next
              End Using
              ' The projection file shares the shapefile's base name and is written only when WKT
              ' text exists.
              If gs.IsValid(sWktInfo) Then
                Dim sPrjFil As String = IO.Path.ChangeExtension(sShpFil, ".prj")
                IO.File.WriteAllText(sPrjFil, sWktInfo)
              End If
            End If
          Else
            EchoString(ActEdt, "DS> Error: File [" & sShpNam & "] Appears Locked (In Use) !!!", True)
          End If
          ' DoEvents after each group lets the status text, list selection and progress bar
          ' repaint during a long export.
          ProgressBump(ActEdt)
          gsy.DoEvents()
        Next
        ExpLst.SelectedItem = Nothing
        SetStatus(ActEdt, "")
        ProgressStop(ActEdt)
        Trans.Commit()
      End Using
      ' Closing here also runs FormClosing, so settings are saved after each completed export.
      Me.Close()
    Else
      MsgBox(sMsg, MsgBoxStyle.Exclamation, Me.Text)
    End If
  End Sub

#Region "REview And Edit ..."

  ''' <summary>
  ''' Loads the selected file from RevDir into three views: a field definition list (RevFld), a
  ''' drawing in DwgVue, and an attribute grid (RevGrd). RevExt is rebuilt as a list of extents for
  ''' the zoom feature, and the load time and any reader errors are echoed at the end.
  ''' </summary>
  Private Sub RevFil_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RevFil.SelectedIndexChanged

    Dim dtmStr As DateTime = Now
    Dim sFil As String = RevFil.Text
    Dim sDir As String = RevDir
    Dim sPth As String = sDir & "\" & sFil & ".shp"
    EchoString(ActEdt, "DS> Loading [" & sFil.ToUpper & ".SHP] ... ", False)
    gsy.DoEvents()

    Using shpFil As New ShapeFile
      shpFil.EchoCmds = False
      shpFil.Open(sPth)

      ' dSiz pads the view window on every side, so extents 0,0 to 100,50 give a window of
      ' -2.5,-2.5 to 102.5,52.5.
      Dim lClr As String, lFil As String, dSiz As Double = 2.5

      Dim lField As List(Of GenDataTable.DataField) = shpFil.FieldList

      'Set up the Metadata ... 
      Dim tblMta As New DataTable(sFil)
      tblMta.Columns.Add("Name", GetType(String))
      tblMta.Columns.Add("Type", GetType(String))
      tblMta.Columns.Add("Len", GetType(String))
      tblMta.Columns.Add("Dec", GetType(String))
      ' Each field's name, type, length and decimals become one row of the metadata grid, in file
      ' order.
      For Each fldDef As GenDataTable.DataField In lField
        Dim rowMta As DataRow = tblMta.Rows.Add()
        rowMta(0) = fldDef.FldNam
        rowMta(1) = fldDef.FldTyp
        rowMta(2) = fldDef.FldLen
        rowMta(3) = fldDef.FldDec
      Next
      RevFld.DataSource = tblMta
      VueLyo.ColumnStyles(0).SizeType = SizeType.AutoSize
      RevFld.ScrollBars = ScrollBars.Vertical
      RevFld.AutoResizeColumns()
      GenPanel.ClearAll(DwgVue)

      'Render the Drawing in the Panel ... Start with OverlayData ... 
      lClr = "255," & SystemColors.GradientActiveCaption.R & "," & SystemColors.GradientActiveCaption.G _
             & "," & SystemColors.GradientActiveCaption.B
      lFil = "75," & SystemColors.GradientActiveCaption.R & "," & SystemColors.GradientActiveCaption.G _
             & "," & SystemColors.GradientActiveCaption.B
      GenPanel.ClearAll(DwgVue)
      ' The window is set from the file's extents before any geometry is added.
      GenPanel.SetWindow(DwgVue, (shpFil.Extents.MinPoint.X - dSiz), (shpFil.Extents.MinPoint.Y - dSiz) _
                         , (shpFil.Extents.MaxPoint.X + dSiz), (shpFil.Extents.MaxPoint.Y + dSiz))
      GenPanel.RedrawAll(DwgVue)

      'Set up the Grid with real fields ... 
      Dim tblFld As New DataTable(sFil)
      ' Grid column types follow the field code: "N" or "F" with decimals becomes Double, no
      ' decimals and length above 5 becomes Long (length 10 gives Long, length 4 gives Integer).
      ' Codes other than C, D, L, N and F get no column and are not shown.
      For Each fldDef As GenDataTable.DataField In lField
        Select Case fldDef.FldTyp
          Case "C"
            tblFld.Columns.Add(fldDef.FldNam, GetType(String))
            tblFld.Columns(fldDef.FldNam).MaxLength = fldDef.FldLen
          Case "D"
            tblFld.Columns.Add(fldDef.FldNam, GetType(DateTime))
          Case "L"
            tblFld.Columns.Add(fldDef.FldNam, GetType(Boolean))
          Case "N", "F"
            If fldDef.FldDec > 0 Then
              tblFld.Columns.Add(fldDef.FldNam, GetType(Double))
            Else
              If fldDef.FldLen > 5 Then
                tblFld.Columns.Add(fldDef.FldNam, GetType(Long))
              Else
                tblFld.Columns.Add(fldDef.FldNam, GetType(Integer))
              End If
            End If
        End Select
      Next

      'Set up the RevExt used for Zooming to the Shape ...
      RevExt.Clear()

      'Then do the GoeData in the panel ... and get the Attributes ... 
      Dim iTot As Integer = shpFil.Count
      Dim iTyp As Integer = shpFil.FileType

      ' Records are read by zero-based index; the label drawn beside each point is the one-based
      ' number iRcd + 1, sized by RevSiz.
      For iRcd As Integer = 0 To (iTot - 1)
        'This Renders the Geometry ... 
        Select Case shpFil.FileType
          Case ShapeSupport.ShapeType.Point, ShapeSupport.ShapeType.PointZ
            Dim ptLoc As AG3 = shpFil.ReadPoint(iRcd)
            GenPanel.AddOverlay(DwgVue, "S|255|255|0|0|0")
            GenPanel.AddOverlay(DwgVue, "C|" & ptLoc.X & "|" & ptLoc.Y & "|2")

            GenPanel.AddOverlay(DwgVue, "S|255|255|255|255|0")
            GenPanel.AddOverlay(DwgVue, "A|" & ptLoc.X & "|" & ptLoc.Y _
                                & "|" & RevSiz.Text & "|" & (iRcd + 1).ToString)
            ' A point adds a zero-size extent at its own location.
            RevExt.Add(New Autodesk.AutoCAD.DatabaseServices.Extents2d _
                       (ptLoc.X, ptLoc.Y, ptLoc.X, ptLoc.Y))

          Case ShapeSupport.ShapeType.Polyline, ShapeSupport.ShapeType.Polygon _
            , ShapeSupport.ShapeType.PolylineZ, ShapeSupport.ShapeType.PolygonZ
            Dim shpExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d
            GenPanel.AddOverlay(DwgVue, "S|255|45|174|242|0")
            Dim lLins As List(Of List(Of AG3)) = shpFil.ReadPoints(iRcd)
            If lLins.Count > 0 Then
              For Each lLin As List(Of AG3) In lLins
                ' A part with exactly two points is drawn as a single line; other parts become one
                ' polyline string with coordinates rounded to 3 places, such as
                ' "P|1.235,2|3,4|5,6".
                If lLin.Count = 2 Then
                  GenPanel.AddOverlay(DwgVue, "L|" & lLin(0).X & "|" & lLin(0).Y _
                    & "|" & lLin(1).X & "|" & lLin(1).Y)
                Else
                  Dim sTmp As String = "P|"
                  For iPnt As Integer = 0 To (lLin.Count - 1)
                    sTmp &= GenDouble.RoundTo(lLin(iPnt).X, 3) _
                      & "," & GenDouble.RoundTo(lLin(iPnt).Y, 3) _
                      & IIf(iPnt < (lLin.Count - 1), "|", "")
                  Next
                  GenPanel.AddOverlay(DwgVue, sTmp)
                End If
                For Each pt As Autodesk.AutoCAD.Geometry.Point3d In lLin
                  shpExt.AddPoint(pt)
                Next
              Next

              ' One extent covers every part of the record; a line or polygon record with no parts
              ' adds nothing to RevExt.
              RevExt.Add(shpExt.To2D)
            End If
        End Select

        'This populates the Attributes ... 
        Dim dicRcd As Dictionary(Of String, String) = shpFil.ReadData(iRcd)
        ' A row is added for every record, including records with no drawn geometry.
        Dim rowNew As DataRow = tblFld.Rows.Add()
        For Each colDat As DataColumn In tblFld.Columns
          ' Only non-empty values are assigned, so empty fields stay DBNull; Boolean and DateTime
          ' text goes through the parse helpers, while other text relies on DataRow conversion to
          ' the column's type.
          If (gs.IsValid(dicRcd(colDat.ColumnName))) Then
            If colDat.DataType.Name = "Boolean" Then
              rowNew(colDat.ColumnName) = gs.ToBoolean(dicRcd(colDat.ColumnName))
            ElseIf colDat.DataType.Name = "DateTime" Then
              rowNew(colDat.ColumnName) = gdt.DateFromString((dicRcd(colDat.ColumnName)))
            Else
              rowNew(colDat.ColumnName) = dicRcd(colDat.ColumnName)
            End If
          End If
        Next
      Next
      GenPanel.RedrawAll(DwgVue)

      'Display the Attributes using the DataGrid ...
      IsInit = True
      ' IsInit stays True only while the grid is rebound and row headers are numbered.
      RevGrd.SuspendLayout()
      RevGrd.DataSource = tblFld
      RevGrd.AutoResizeColumns()
      RevGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
      RevGrd.EnableHeadersVisualStyles = False
      For Each rowG As System.Windows.Forms.DataGridViewRow In RevGrd.Rows
        ' Headers show the zero-based row position, and Tag keeps that position even when the grid
        ' is later sorted.
        rowG.HeaderCell.Value = rowG.Index
        rowG.Tag = rowG.Index
      Next
      RevGrd.ResumeLayout()
      RevGrd.CurrentCell = Nothing
      IsInit = False

      'Cycle through this is there are errors to be displayed ... 
      gsy.DoEvents()
      ' The reader's error list is echoed after loading, below a line naming the file.
      Dim lErr As List(Of String) = shpFil.ErrorList
      If lErr.Count <> 0 Then
        EchoString(ActEdt, ("DS> Errors: " & IO.Path.GetFileNameWithoutExtension(sPth)), True)
        For Each sErr As String In lErr
          EchoString(ActEdt, ("  " & sErr), True)
        Next
      End If

    End Using
    EchoString(ActEdt, "DS> Loading [" & sFil.ToUpper & ".SHP] ... " _
               & Now.Subtract(dtmStr).TotalSeconds.ToString("0.0000 Seconds"), True)
    gsy.DoEvents()
  End Sub

#End Region

#Region "Utility ..."

  ''' <summary>
  ''' Saves splitter sizes, folder and option values, the label size, the zoom buffer text, the
  ''' active tab name and TrnSmt as values under ObjKey in the MapWorks key.
  ''' </summary>
  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    gr.RegPutValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)
    gr.RegPutValue("MapWorks", ObjKey, "ImpFol", ImpFol.Text)
    gr.RegPutValue("MapWorks", ObjKey, "ImpHyp", ImpHyp.Checked)
    gr.RegPutValue("MapWorks", ObjKey, "ImpTri", ImpGrp.Text)
    gr.RegPutValue("MapWorks", ObjKey, "ImpUpd", ImpUpd.Checked)
    gr.RegPutValue("MapWorks", ObjKey, "ExpChd", ExpChd.Checked)
    gr.RegPutValue("MapWorks", ObjKey, "ExpChp", ExpChp.Checked)
    gr.RegPutValue("MapWorks", ObjKey, "ExpChl", ExpChl.Checked)
    gr.RegPutValue("MapWorks", ObjKey, "ExpNum", ExpNum.Checked)
    gr.RegPutValue("MapWorks", ObjKey, "LabSiz", RevSiz.Text)
    gr.RegPutValue("MapWorks", ObjKey, "RevSpl", RevSpl.Panel1.Height)
    gr.RegPutValue("MapWorks", ObjKey, "ZomBuf", RevZom.Text)
    gr.RegPutValue("MapWorks", ObjKey, "TabPag", CType(TabCon, TabControl).SelectedTab.Name)
    gr.RegPutValue("MapWorks", ObjKey, "TrnSmt", TrnSmt)

  End Sub

#End Region

#Region "Form Specific Key Handlers ..."

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    ' Escape closes the form, which also saves settings through FormClosing.
    If e.KeyCode = Keys.Escape Then Me.Close()

  End Sub

#End Region

End Class
