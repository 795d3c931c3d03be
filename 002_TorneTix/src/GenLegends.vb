' Builds or refreshes two kinds of legend tables in the current drawing: a linetype legend and a
' symbol legend. Each command first scans every table entity that carries DSMW_UPDATE xdata and
' keeps the first one whose marker string is "LL1" or "ST1". Options come from the MapWorks
' registry area under a per-command prefix and are written back only after the user accepts a
' choice. A new table is placed at a picked point, its columns depend on the option toggles, and
' it is tagged with xdata holding the marker and options before AppCommand.ObjectUpdate is called
' on it. A table found by the scan is only passed to that same call again, without any prompts.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp
Imports System.Windows.Forms

Public Module GenLegends

  ''' <summary>
  ''' If a linetype legend already exists it is refreshed at once; otherwise a point prompt repeats,
  ''' with keywords that change the prefix, width, scale and description setting, until a point is
  ''' picked or the prompt is cancelled.
  ''' </summary>
  Public Sub LtypeLegend()

    '================================================================================
    Call SetCommandHelp(ActEdt, "")
    ' Groups this command's stored settings apart from the symbol legend's "GenSymLeg" group, so
    ' the two commands never share registry values.
    Dim strPrefix As String = "GenLtpLeg"
    '================================================================================
    ''' Initialize Linetype Legend ObjectId
    '''
    Dim idLtpTbl As ObjectId = ObjectId.Null

    ' The filter admits only table entities that have xdata for DSMW_UPDATE; the loop below then
    ' tells linetype and symbol legends apart by their marker.
    Dim C As New List(Of TypedValue)
    C.Add(New TypedValue(DxfCode.Start, "ACAD_TABLE"))
    C.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_UPDATE"))

    Dim filter As New SelectionFilter(C.ToArray)
    Dim P As PromptSelectionResult = ActEdt.SelectAll(filter)
    If P.Status = PromptStatus.OK Then
      Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
        For Each ObjId As ObjectId In P.Value.GetObjectIds
          Dim Objs As Short() = Nothing
          Dim Buff As Object() = Nothing
          Dim E As Entity = ObjId.GetObject(OpenMode.ForRead)
          ' The second returned item is compared with the marker that the creation branch writes
          ' right after the application name; the first match wins and any later tables are
          ' ignored.
          If XdataGet(E, "DSMW_UPDATE", Objs, Buff) Then
            ''' Update existing
            If Buff(1) = "LL1" Then
              idLtpTbl = ObjId
              Exit For
            End If
          End If
        Next
      End Using
    End If

    ' A null id means no linetype legend was found, so a new one must be created interactively.
    If idLtpTbl.IsNull Then

      Dim sinLtScale As Single = 0 ' Initialize linetype scale
      Dim sinExaDef As Single = 0 ' Initialize default width of linetype example

      '================================================================================
      ''' Initialize defaults
      '''
      Dim sinLtsVar As Single = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("LTSCALE")
      ' The scale comes from LTSCALE and depends on MSLTSCALE; for example, with LTSCALE 400 and
      ' MSLTSCALE 0 this gives 400/800 = 0.5 and a default width of 40, and with MSLTSCALE nonzero
      ' it gives 400/20 = 20 and a width of 2.
      If Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("MSLTSCALE") = 0 Then
        sinLtScale = sinLtsVar / 800.0
        sinExaDef = 40
      Else
        sinLtScale = sinLtsVar / 20.0
        sinExaDef = 2
      End If
      ' The stored values replace the defaults only when present; the scale is never read from the
      ' registry, so it is recomputed from LTSCALE on every run.
      Dim strPreStr As String = RegGetValue("MapWorks", strPrefix, "PreStr", "ZLT-")
      Dim sinExaWid As Single = RegGetValue("MapWorks", strPrefix, "ExaWid", sinExaDef)
      Dim strColDes As String = RegGetValue("MapWorks", strPrefix, "ColDes", "Yes")

      '================================================================================
      Dim blnCancel As Boolean = False
      ' Keyword answers change only the local values and loop back, so several options can be
      ' adjusted before the corner is picked; any status other than OK, Keyword or Cancel simply
      ' repeats the prompt.
      While Not blnCancel

        ' Echoed on each pass so the effect of the last keyword is visible before the next prompt.
        Call EchoString(ActEdt, String.Format("DS> Prefix:{0}, Width:{1}, Scale:{2}, Description:{3}", _
                                              strPreStr, sinExaWid.ToString("0.0"), sinLtScale.ToString("0.0000"), strColDes), True)

        '''
        ''' Select upper left corner of legend first
        '''
        Dim oPtrOpt As New PromptPointOptions(vbCrLf & "DS> Upper Left Corner:")
        oPtrOpt.Keywords.Add("Prefix")
        oPtrOpt.Keywords.Add("Width")
        oPtrOpt.Keywords.Add("Scale")
        oPtrOpt.Keywords.Add("Desc")
        Dim oPtrRes As PromptPointResult = ActEdt.GetPoint(oPtrOpt)
        ' Settings are saved only once a corner is accepted, so changes made and then cancelled
        ' are not kept; the scale is not saved here.
        If oPtrRes.Status = PromptStatus.OK Then

          ''' Set registry updates
          RegPutValue("MapWorks", strPrefix, "PreStr", strPreStr)
          RegPutValue("MapWorks", strPrefix, "ExaWid", sinExaWid)
          RegPutValue("MapWorks", strPrefix, "ColDes", strColDes)

          Using TR As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim ModelSpace As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
            ' The table goes into whatever space is current, which is opened for write through
            ' CurrentSpaceId.
            Dim BlkTblRec As BlockTableRecord = DirectCast(ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            '''
            ''' Build table columns
            '''
            Dim dsmwCol As SupExtTable.TableColumn = Nothing
            ' Fields are set on dsmwCol without constructing it, so TableColumn is used as a value
            ' type; each Add stores a copy, which is why one variable can be reused for every
            ' column.
            Dim dsmwCols As New List(Of SupExtTable.TableColumn)
            '''
            ''' Example column
            ''' 
            dsmwCol.ColNam = "Example" : dsmwCol.ColWid = 10 : dsmwCol.ColAli = 2
            dsmwCols.Add(dsmwCol)
            '''
            dsmwCol.ColNam = "Name" : dsmwCol.ColWid = 10 : dsmwCol.ColAli = 1
            dsmwCols.Add(dsmwCol)
            '''
            If strColDes = "Yes" Then
              ' With any value other than "Yes" the table has only the Example and Name columns.
              dsmwCol.ColNam = "Description" : dsmwCol.ColWid = 30 : dsmwCol.ColAli = 1
              dsmwCols.Add(dsmwCol)
            End If
            '''
            ''' Build linetype table
            '''
            Dim dsmwTbl As New Table
            ' The picked point becomes the table position, which the prompt describes as the upper
            ' left corner.
            dsmwTbl.Position = oPtrRes.Value
            Call SupExtTable.Initialize(dsmwTbl, "Linetype Table", dsmwCols)
            '''
            BlkTblRec.AppendEntity(dsmwTbl)
            ' The new table must be registered with the transaction after it is appended, or it
            ' would not be committed with it.
            TR.AddNewlyCreatedDBObject(dsmwTbl, True)
            '''
            ''' Register extended data for linetype table
            '''
            RegAppAdd(ActDbs, "DSMW_UPDATE")
            '''
            Dim RB As New ResultBuffer
            ' Xdata layout: application name, marker "LL1", prefix, example width, scale. The
            ' lookup at the top of the command relies on the marker being in this position.
            RB.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_UPDATE")) ' Registred Application Name 
            RB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "LL1"))
            RB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, strPreStr))
            RB.Add(New TypedValue(DxfCode.ExtendedDataReal, sinExaWid))
            RB.Add(New TypedValue(DxfCode.ExtendedDataReal, sinLtScale))
            dsmwTbl.XData = RB
            ' Called before Commit and after the xdata is attached, so the table it receives
            ' already carries its marker and options.
            Call AppCommand.ObjectUpdate(dsmwTbl.ObjectId)
            TR.Commit()

          End Using

          ' Only a successful creation ends the loop from this branch.
          blnCancel = True

        Else
          If oPtrRes.Status = PromptStatus.Keyword Then
            Select Case oPtrRes.StringResult
              Case "Prefix"
                Dim oStrOpt As New PromptStringOptions(vbCrLf & "DS> Prefix String:")
                oStrOpt.DefaultValue = strPreStr
                Dim oStrRes As PromptResult = ActEdt.GetString(oStrOpt)
                If oStrRes.Status = PromptStatus.OK Then
                  strPreStr = oStrRes.StringResult
                End If
              Case "Width"
                Dim oDblOpt As New PromptDoubleOptions(vbCrLf & "DS> Example Width:")
                oDblOpt.DefaultValue = sinExaWid
                Dim oDblRes As PromptDoubleResult = ActEdt.GetDouble(oDblOpt)
                If oDblRes.Status = PromptStatus.OK Then sinExaWid = oDblRes.Value
              Case "Scale"
                Dim oDblOpt As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                oDblOpt.DefaultValue = sinLtScale
                Dim oDblRes As PromptDoubleResult = ActEdt.GetDouble(oDblOpt)
                If oDblRes.Status = PromptStatus.OK Then sinLtScale = oDblRes.Value
              Case "Desc"
                ' Toggles between "Yes" and "No"; any stored value other than "Yes" becomes "Yes".
                strColDes = IIf(strColDes = "Yes", "No", "Yes")
            End Select
          Else
            If oPtrRes.Status = PromptStatus.Cancel Then
              blnCancel = True
            End If
          End If
        End If
      End While
    Else
      ' Nothing is prompted and the stored xdata is left as it is; only ObjectUpdate runs, inside
      ' its own transaction.
      Call EchoString(ActEdt, "DS> Updating Existing Linetype Table ...", False)
      Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
        Call AppCommand.ObjectUpdate(idLtpTbl)
        TR.Commit()
      End Using
      Call EchoString(ActEdt, "DS> Updating Existing Linetype Table ... Done.", True)
    End If

  End Sub
  ''' <summary>
  ''' One keyword loop serves creation, editing block descriptions, listing blocks and refreshing;
  ''' the creation keywords are offered only while no symbol legend exists.
  ''' </summary>
  Public Sub SymbolLegend()

    '================================================================================
    Call SetCommandHelp(ActEdt, "")
    Dim strPrefix As String = "GenSymLeg"
    '================================================================================
    ''' Initialize Symbol Legend ObjectId
    '''
    Dim idSymTbl As ObjectId = ObjectId.Null

    Dim C As New List(Of TypedValue)
    C.Add(New TypedValue(DxfCode.Start, "ACAD_TABLE"))
    C.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_UPDATE"))

    Dim filter As New SelectionFilter(C.ToArray)
    Dim P As PromptSelectionResult = ActEdt.SelectAll(filter)
    If P.Status = PromptStatus.OK Then
      Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
        For Each ObjId As ObjectId In P.Value.GetObjectIds
          Dim Objs As Short() = Nothing
          Dim Buff As Object() = Nothing
          Dim E As Entity = ObjId.GetObject(OpenMode.ForRead)
          ' Same lookup as the linetype legend, but it keeps the first table whose marker is
          ' "ST1".
          If XdataGet(E, "DSMW_UPDATE", Objs, Buff) Then
            ''' Update existing
            If Buff(1) = "ST1" Then
              idSymTbl = ObjId
              Exit For
            End If
          End If
        Next
      End Using
    End If

    '================================================================================
    ''' Initialize defaults
    '''
    Dim strIncIns As String = RegGetValue("MapWorks", strPrefix, "IncIns", "Yes")
    ' The count toggle is stored under "ColCnt", and the scale defaults to 0.0.
    Dim strIncPnt As String = RegGetValue("MapWorks", strPrefix, "IncPnt", "Yes")
    Dim strIncCnt As String = RegGetValue("MapWorks", strPrefix, "ColCnt", "Yes")
    Dim strIncDes As String = RegGetValue("MapWorks", strPrefix, "ColDes", "Yes")
    Dim sinUseScl As Single = RegGetValue("MapWorks", strPrefix, "UseScl", 0.0)

    '================================================================================
    Dim blnCancel As Boolean = False
    While Not blnCancel

      '================================================================================
      Dim PKO As New PromptKeywordOptions(vbCrLf & "DS> Option")
      '''
      If idSymTbl.IsNull Then
        ' Once a symbol table exists, the creation settings are neither echoed nor offered as
        ' keywords.
        Call EchoString(ActEdt, String.Format("DS> Include Inserts:{0}, Points:{1}, Count:{2}, Desc:{3}, Scale:{4}", _
                                              strIncIns, strIncPnt, strIncCnt, strIncDes, sinUseScl.ToString("N2")), True)
        PKO.Keywords.Add("Add")
        PKO.Keywords.Add("Count")
        PKO.Keywords.Add("Desc")
        PKO.Keywords.Add("Inserts")
        PKO.Keywords.Add("Points")
        PKO.Keywords.Add("Scale")
      End If
      '''
      PKO.Keywords.Add("Edit")
      PKO.Keywords.Add("List")
      ' The id is valid here only when the scan found a table, because a table made by Add ends
      ' the loop right after it is created.
      If idSymTbl.IsValid Then PKO.Keywords.Add("Update")
      '''
      PKO.AllowNone = True
      Dim PKR As PromptResult = ActEdt.GetKeywords(PKO)
      If PKR.Status = PromptStatus.OK And IsValid(PKR.StringResult) Then

        ''' Set registry updates
        RegPutValue("MapWorks", strPrefix, "IncIns", strIncIns)
        ' Saved before the keyword is handled, so a toggle is stored only on the next accepted
        ' keyword; for example, Count Yes→No followed by Enter leaves "Yes" in the registry.
        RegPutValue("MapWorks", strPrefix, "IncPnt", strIncPnt)
        RegPutValue("MapWorks", strPrefix, "ColCnt", strIncCnt)
        RegPutValue("MapWorks", strPrefix, "ColDes", strIncDes)
        RegPutValue("MapWorks", strPrefix, "UseScl", sinUseScl)

        Select Case PKR.StringResult

          Case "Add"

            ''' Selection parameters for symbol insert referencing
            '''
            Dim oPtrOpt As New PromptPointOptions(vbCrLf & "DS> Upper Left Corner:")
            Dim oPtrRes As PromptPointResult = ActEdt.GetPoint(oPtrOpt)
            If oPtrRes.Status = PromptStatus.OK Then

              Using TR As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim ModelSpace As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
                ' As in the linetype legend, the table is placed in the current space.
                Dim BlkTblRec As BlockTableRecord = DirectCast(ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)
                '''
                ''' Build table columns
                '''
                Dim dsmwCol As SupExtTable.TableColumn = Nothing
                ' With every toggle on, the column widths add up to 7+12+6+24 = 49.
                Dim dsmwCols As New List(Of SupExtTable.TableColumn)
                '''
                ''' Symbol column
                '''
                dsmwCol.ColNam = "Symbol" : dsmwCol.ColWid = 7 : dsmwCol.ColAli = 2
                dsmwCols.Add(dsmwCol)
                '''
                dsmwCol.ColNam = "Name" : dsmwCol.ColWid = 12 : dsmwCol.ColAli = 1
                dsmwCols.Add(dsmwCol)
                '''
                If strIncCnt = "Yes" Then
                  dsmwCol.ColNam = "Count" : dsmwCol.ColWid = 6 : dsmwCol.ColAli = 3
                  dsmwCols.Add(dsmwCol)
                End If
                '''
                If strIncDes = "Yes" Then
                  dsmwCol.ColNam = "Description" : dsmwCol.ColWid = 24 : dsmwCol.ColAli = 1
                  dsmwCols.Add(dsmwCol)
                End If
                '''
                ''' Build symbol table
                '''
                Dim dsmwTbl As New Table
                dsmwTbl.Position = oPtrRes.Value
                Call SupExtTable.Initialize(dsmwTbl, "Symbol Table", dsmwCols)
                '''
                BlkTblRec.AppendEntity(dsmwTbl)
                TR.AddNewlyCreatedDBObject(dsmwTbl, True)
                ' The id is kept so the loop state matches the new table, although the blnCancel
                ' assignment below ends the loop anyway.
                idSymTbl = dsmwTbl.ObjectId
                '''
                ''' Register extended data for symbol table
                '''
                RegAppAdd(ActDbs, "DSMW_UPDATE")
                '''
                Dim RB As New ResultBuffer
                RB.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSMW_UPDATE")) ' Registred Application Name
                RB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "ST1"))
                ' Each toggle is stored as its uppercased first letter, e.g. "Yes"→"Y"; the Count
                ' and Desc choices are not stored in the xdata and are reflected only in the
                ' table's columns.
                RB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, strIncIns.Substring(0, 1).ToUpper))
                RB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, strIncPnt.Substring(0, 1).ToUpper))
                RB.Add(New TypedValue(DxfCode.ExtendedDataReal, sinUseScl))
                dsmwTbl.XData = RB
                '''
                Call AppCommand.ObjectUpdate(dsmwTbl.ObjectId)
                TR.Commit()

              End Using

              ''' Exit now if done 
              blnCancel = True

            End If

          Case "Count"
            ' These toggles, like Desc, Inserts and Points, only flip a local value and loop back
            ' to the prompt.
            strIncCnt = IIf(strIncCnt = "Yes", "No", "Yes")
          Case "Desc"
            strIncDes = IIf(strIncDes = "Yes", "No", "Yes")
          Case "Edit"

            ' Edit changes the Comments text of a named block definition, which the List report
            ' shows as its description.
            Dim oStrOpt As New PromptStringOptions(vbCrLf & "DS> Block Name:")
            Dim oStrRes As PromptResult = ActEdt.GetString(oStrOpt)
            If oStrRes.Status = PromptStatus.OK Then

              Dim strBlkNam As String = oStrRes.StringResult
              Dim strBlkDes As String = ""
              Dim blnIsValid As Boolean = False

              ''' Update block description
              '''
              Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
                ' A first transaction only checks that the block exists and reads its current
                ' text; write access is requested in a second transaction only when a new value is
                ' given.
                Dim BlkTblRec As BlockTableRecord = BlockRecByName(ActDbs, strBlkNam, OpenMode.ForRead)
                If BlkTblRec IsNot Nothing Then
                  strBlkDes = BlkTblRec.Comments
                  blnIsValid = True
                End If
                TR.Commit()
              End Using

              If blnIsValid Then
                ' InputBox starts with the current comment and returns an empty string when
                ' cancelled.
                Dim strDlgInp As String = InputBox("New Description:", "Block Legend", strBlkDes)
                If IsValid(strDlgInp) Then
                  Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim BlkTblRec As BlockTableRecord = BlockRecByName(ActDbs, strBlkNam, OpenMode.ForWrite)
                    BlkTblRec.Comments = strDlgInp
                    TR.Commit()
                  End Using
                End If
              Else
                Call EchoString(ActEdt, "DS> Block Name [" & strBlkNam & "] Not Found !!!", True)
              End If

            End If

          Case "Inserts"
            strIncIns = IIf(strIncIns = "Yes", "No", "Yes")
          Case "List"
            Dim oStrOpt As New PromptStringOptions(vbCrLf & "DS> Name Filter:")
            ' With the default "*" the Like test matches every name; a filter such as "TREE*"
            ' would list TREE1 and TREE_OAK.
            oStrOpt.DefaultValue = "*"
            Dim oStrRes As PromptResult = ActEdt.GetString(oStrOpt)
            If oStrRes.Status = PromptStatus.OK Then
              '''
              ''' Set selection qualifiers
              '''
              Dim strFiltr As String = oStrRes.StringResult
              '''
              Using DG As New DataGridView
                DG.AllowUserToAddRows = False
                DG.RowHeadersVisible = False
                DG.Columns.Add("COL000", "Name")
                DG.Columns.Add("COL000", "Description")
                DG.Tag = "Block Description Report"
                Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
                  Dim BT As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                  For Each blkId As ObjectId In BT
                    Dim BTR As BlockTableRecord = blkId.GetObject(OpenMode.ForRead)
                    ' Names starting with "*" belong to anonymous and layout blocks, so they are
                    ' left out even when the pattern matches them.
                    If BTR.Name Like strFiltr AndAlso Not BTR.Name.StartsWith("*") Then DG.Rows.Add(New Object() {BTR.Name, BTR.Comments})
                  Next
                  TR.Commit()
                End Using
                ' When nothing matches, no report is shown and no message is echoed.
                If DG.RowCount > 0 Then
                  ' The rows are sorted on the Name column before output.
                  Call GenDataGrid.Sort(DG, 0, "A")
                  Call PromptOutput(DG)
                End If
              End Using

            End If
          Case "Points"
            strIncPnt = IIf(strIncPnt = "Yes", "No", "Yes")
          Case "Scale"
            Dim oDblOpt As New PromptDoubleOptions(vbCrLf & "DS> Scale:")
            oDblOpt.DefaultValue = GenSingle.ToDouble(sinUseScl)
            ' With this set, pressing Enter keeps the current scale.
            oDblOpt.UseDefaultValue = True
            Dim oDblRes As PromptDoubleResult = ActEdt.GetDouble(oDblOpt)
            If oDblRes.Status = PromptStatus.OK Then sinUseScl = oDblRes.Value
          Case "Update"
            Call EchoString(ActEdt, "DS> Updating Existing Symbol Table ...", False)
            Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
              ' A refresh changes neither the table's xdata nor the stored settings, and the loop
              ' continues afterwards.
              Call AppCommand.ObjectUpdate(idSymTbl)
              TR.Commit()
            End Using
            Call EchoString(ActEdt, "DS> Updating Existing Symbol Table ... Done.", True)
        End Select

      Else

        ' Enter, cancel or any other non-OK result ends the command without writing the registry,
        ' so any toggles made since the last accepted keyword are lost.
        blnCancel = True

      End If
    End While

  End Sub
End Module
