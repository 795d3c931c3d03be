' Places block references in model space at station and offset positions along a chosen alignment,
' one per row of the WrkGrd grid (block, station, offset, scale, rotation, layer, attributes).
' Loading the form fills the alignment and block lists and restores the delete-old option from the
' registry, and closing saves it back. Rows can come from a delimited text file, from the block
' picker, or from the clipboard, and can be saved back to the file or sent to other applications.
' Accept turns each row into a point through Alignments.PointLocation, inserts the blocks with
' their attributes, and tags each new block with extended data holding the alignment's handle.
' That tag is how a later run, with DelOld checked, finds and erases the blocks placed along the
' same alignment before inserting new ones.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Linq

Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Runtime

Imports DotNetSupp

Public Class AliBlkPlace
    ''' <summary>
    ''' The alignment in current use is shared by the handlers: it is replaced on list selection and
    ''' on picking, and read again by name in Accept, so placement always follows whatever
    ''' AliLst.Text names at that moment.
    ''' </summary>
    Private AliInf As New Alignments.AlignInfo   'Alignment Information
    ''' <summary>
    ''' Used both as the registry subkey for saved options and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "AliBlkPlc"       'Registry Key Name

#Region "Forms & Objects"
    '***************************************************************************************************************************************
    '*** Perform Actions for Form Load
    '***************************************************************************************************************************************
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form follows the editor's dark theme when that theme is active.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The product prefix is added to the title only when no debugger is attached.
        If System.Diagnostics.Debugger.IsAttached = False Then Text = "MapWorks " & Text

        '*** Load Previous Values ***
        DelOld.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DelOld", True)

        '*** Load Available Alignments ***
        Using Trx As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The transaction only covers reads for the lists and is disposed without a commit.
            Dim AliNam As List(Of String) = Alignments.GetList

            If AliNam.Count > 0 Then
                AliLst.Items.AddRange(AliNam.ToArray)
                AliLst.SelectedIndex = 0
            End If

            Dim BlkNam As List(Of String) = SupExtDatabase.BlockList(ActDbs, False, False)

            If BlkNam.Count > 0 Then
                BlkLst.Items.AddRange(BlkNam.ToArray)
                BlkLst.SelectedIndex = 0
            End If

            ' Placement needs both an alignment and a block, so if either list is empty the
            ' controls that start it are disabled.
            If AliNam.Count = 0 Or BlkNam.Count = 0 Then
                RanBar.Enabled = False
                Accept.Enabled = False
            End If
        End Using

        ' Lets the form see Escape in KeyDown even while a child control has focus.
        KeyPreview = True
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' These warnings are raised in Shown rather than Load so they appear over the visible
        ' form.
        If AliLst.Items.Count = 0 Then MsgBox("No Alignments Defined!", MsgBoxStyle.Exclamation, Text)
        If BlkLst.Items.Count = 0 Then MsgBox("No Blocks Defined!", MsgBoxStyle.Exclamation, Text)
    End Sub

    '***************************************************************************************************************************************
    '*** Accept & Save Variable Values
    '***************************************************************************************************************************************
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '*** Set Registry Status ***
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
    End Sub

    '***************************************************************************************************************************************
    '*** Perform Actions for Key Press
    '***************************************************************************************************************************************
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes without placing anything, the same as Cancel.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    '***************************************************************************************************************************************
    '*** Write Values to Drawing
    '***************************************************************************************************************************************
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        '*** Exit if No Data ***
        If WrkGrd.RowCount <= 1 Then
            ' The grid's last row is treated as the empty new-entry row, both here and in the
            ' loops below, so a count of one means no data rows.
            MsgBox("No Location Data Found", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If

        '*** Alignment Registration Name ***
        Const AliNam As String = "DSCS_ALIBLKPLC"

        '*** Open Drawing ***
        Using Trx As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The block table resolves each row's block name to its definition.
            Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
            Dim MdlRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            '*** Get Current Alignment Information ***
            AliInf = Alignments.GetInfo(AliLst.Text)
            Dim ObjSta As Double = AliInf.BegSta

            '*** Delete Old Objects ***
            If DelOld.Checked Then
                ' Filtering on the registered application name selects every entity that carries
                ' this tag, whichever alignment it was placed along.
                Dim fltLst As New List(Of TypedValue)
                fltLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AliNam))
                Dim oPrmFlt As New SelectionFilter(fltLst.ToArray), oPrmRes As PromptSelectionResult = ActEdt.SelectAll(oPrmFlt)
                If oPrmRes.Value IsNot Nothing Then
                    For Each ObjOid In oPrmRes.Value.GetObjectIds
                        Dim AliEnt As Entity = ObjOid.GetObject(OpenMode.ForRead)
                        Dim AliEnr As ResultBuffer = AliEnt.GetXDataForApplication(AliNam)
                        ' Item 0 of the extended data is the application name and item 1 the
                        ' alignment handle as a hex string, written by the tagging step at the end
                        ' of this method. For example "2A3" parses to 675, which is then resolved
                        ' to an ObjectId.
                        Dim AliArr As Array = AliEnr.AsArray
                        Dim HorHdl As String = CType(AliArr(1), TypedValue).Value.ToString
                        Dim IntHdl As Int64 = Int64.Parse(HorHdl, System.Globalization.NumberStyles.HexNumber)
                        Dim HorOid As ObjectId = ActDbs.GetObjectId(False, New Handle(IntHdl), 0)
                        ' Only blocks tagged with the current alignment are erased, so blocks
                        ' placed along other alignments remain.
                        If HorOid.Equals(AliInf.HorOid) Then ObjectErase(ActDbs, ObjOid)
                    Next
                End If
            End If

            '*** Add Blocks ***
            Dim MlnOid As New List(Of ObjectId)
            ' Stops one row early to skip the new-entry row.
            For Idx As Integer = 0 To WrkGrd.RowCount - 2
                '*** Get Current Block Information ***
                Dim BlkNam As String = WrkGrd.Item(0, Idx).Value

                '*** Calculate Location & Insert Block ***
                If BlkLst.Items.Contains(BlkNam) Then
                    Dim StaTxt As String = System.Convert.ToString(WrkGrd.Item(1, Idx).Value).Trim
                    Dim OfsTxt As String = System.Convert.ToString(WrkGrd.Item(2, Idx).Value).Trim
                    ' A blank station or offset becomes 0 here, but such a row is still not
                    ' placed, because the condition below needs both texts to be non-empty.
                    Dim BlkSta As Double = If(StaTxt.Length > 0, CDbl(StaTxt), 0)
                    Dim BlkOff As Double = If(OfsTxt.Length > 0, CDbl(OfsTxt), 0)
                    ' Scale and rotation are converted from the cell values; new rows default them
                    ' to "1.0" and "0.0".
                    Dim BlkScl As Double = WrkGrd.Item(3, Idx).Value
                    Dim BlkRot As Double = WrkGrd.Item(4, Idx).Value
                    Dim BlkLay As String = WrkGrd.Item(5, Idx).Value
                    Dim AttArr As String = WrkGrd.Item(6, Idx).Value
                    Dim PntNor As Double, PntEas As Double

                    ' PointLocation returns northing and easting through its by-reference
                    ' arguments; when it returns False the station and offset could not be placed
                    ' and the row is skipped without a message.
                    If StaTxt.Length > 0 AndAlso OfsTxt.Length > 0 AndAlso Alignments.PointLocation(AliInf.HorOid, BlkSta, BlkOff, PntNor, PntEas) Then
                        ' Easting goes to X and northing to Y, with the block at elevation 0.
                        Dim PExt As New Point3d(PntEas, PntNor, 0)
                        Dim BlkDef As BlockTableRecord = BlkTbl(BlkNam).GetObject(OpenMode.ForRead, False)
                        Using BlkRef As New BlockReference(PExt, BlkTbl(BlkNam))
                            BlkRef.SetDatabaseDefaults()
                            BlkRef.ScaleFactors = New Scale3d(BlkScl, BlkScl, BlkScl)
                            ' The layer comes from the row's layer name, resolved to an id through
                            ' LayerAdd.
                            BlkRef.LayerId = LayerAdd(ActDbs, BlkLay, -1)
                            ' Colour is BYBLOCK, so objects inside the block drawn with that
                            ' colour take it from the reference.
                            BlkRef.ColorIndex = SupExtColor.String2Index("BYBLOCK")
                            ' Rotation is entered in degrees: 90 becomes about 1.5708 radians.
                            BlkRef.Rotation = GenMath.Deg2Rad(BlkRot)
                            ' The reference is appended to model space and added to the
                            ' transaction before its attributes are appended, because attribute
                            ' references can only be appended to a reference that is already in
                            ' the database.
                            MdlRec.AppendEntity(BlkRef)
                            Trx.AddNewlyCreatedDBObject(BlkRef, True)

                            '*** Check Attributes ***
                            If AttArr IsNot Nothing AndAlso AttArr.Length > 0 AndAlso BlkDef.HasAttributeDefinitions Then
                                ' The attributes cell holds one "TAG:Value" pair per line,
                                ' separated by linefeeds.
                                Dim AttLst() As String = AttArr.Split(vbLf)
                                '*** Add Attribute References ***
                                For Each ObjOid As ObjectId In BlkDef
                                    Dim DBObj As Entity = Trx.GetObject(ObjOid, OpenMode.ForWrite)
                                    If TypeOf DBObj Is AttributeDefinition Then
                                        Using AtrDef As AttributeDefinition = CType(DBObj, AttributeDefinition)
                                            Using AtrRef As New AttributeReference()
                                                AtrRef.SetDatabaseDefaults()
                                                ' Copying from the definition with the reference's
                                                ' BlockTransform places each attribute according to
                                                ' the insertion point, scale and rotation just set.
                                                AtrRef.SetAttributeFromBlock(AtrDef, BlkRef.BlockTransform)
                                                For Each StrLin As String In AttLst
                                                    ' Splitting into at most two parts keeps colons in
                                                    ' the value: "NAME:A:1" gives tag NAME and value
                                                    ' "A:1". Tags are matched regardless of case; if a
                                                    ' tag appears twice the later line wins, and
                                                    ' attributes with no matching line keep the
                                                    ' definition's default text.
                                                    Dim AttVal() As String = StrLin.Split(New Char() {":"c}, 2)
                                                    If AttVal(0).ToUpper = AtrRef.Tag.ToUpper Then AtrRef.TextString = AttVal(1)
                                                Next
                                                BlkRef.AttributeCollection.AppendAttribute(AtrRef)
                                                Trx.AddNewlyCreatedDBObject(AtrRef, True)
                                            End Using
                                        End Using
                                    End If
                                Next
                            End If

                            '*** Save Handle ***
                            MlnOid.Add(BlkRef.ObjectId)
                        End Using
                    End If
                Else
                    EchoString(ActEdt, "DS> Block Definition [" & BlkNam & "] Does Not Exist!", True)
                End If
            Next

            '*** Attach XData to Each Object ***
            RegAppAdd(ActDbs, AliNam)
            Using BlkDat As New ResultBuffer
                BlkDat.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AliNam))
                ' The handle entry is what the delete step reads back as a hex string to recognise
                ' blocks of this alignment.
                BlkDat.Add(New TypedValue(DxfCode.ExtendedDataHandle, AliInf.HorOid.Handle))
                For Each EntOid As ObjectId In MlnOid
                    Dim EntObj As Entity = EntOid.GetObject(OpenMode.ForWrite)
                    ' Every inserted block receives the same two entries: application name and
                    ' alignment handle.
                    EntObj.XData = BlkDat
                Next
            End Using

            '*** Complete Transaction ***
            Trx.Commit()

            '*** Close Form ***
            Me.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Closes without changes; the delete-old option is still saved by FormClosing.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        '*** Close Form ***
        Me.Close()
    End Sub

#End Region

#Region "Select Alignment"
    '***************************************************************************************************************************************
    '*** Get Selected Alignment Data
    '***************************************************************************************************************************************
    Private Sub AliLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        ' GetInfo reads drawing objects, so it is called inside a transaction.
        Using Trx As Transaction = ActDbs.TransactionManager.StartTransaction
            AliInf = Alignments.GetInfo(AliLst.Text)
        End Using
    End Sub

    '***************************************************************************************************************************************
    '*** Select Other Alignment Entity
    '***************************************************************************************************************************************
    Private Sub AliPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliPik.Click
        ' The form is disabled while the user picks in the drawing and re-enabled afterwards
        ' whatever the pick returns.
        Me.Enabled = False

        '*** Select Object ***
        Dim poStrAli As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        poStrAli.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim prAli As PromptEntityResult = ActEdt.GetEntity(poStrAli)

        '*** Add Information for Alignment***
        If prAli.Status = PromptStatus.OK Then
            Dim AliOid As ObjectId = prAli.ObjectId
            Using Trx As Transaction = ActDbs.TransactionManager.StartTransaction
                AliInf = Alignments.GetInfo(AliOid)
                ' Only a pick that yields a valid alignment changes the list text and echoes its
                ' name and station range.
                If AliInf.HorOid.IsValid Then
                    AliLst.Text = AliInf.AliNam
                    SupExtEditor.EchoString(ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)
                End If
            End Using
        End If

        Me.Enabled = True
    End Sub

    '***************************************************************************************************************************************
    '*** Load Parameters
    '***************************************************************************************************************************************
    Private Sub DatLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatLod.Click
        ' File layout: a line starting "AlreMex CBP", the row count, a header line that is read
        ' and ignored, then one row per line with fields separated by "¦" and linefeeds inside a
        ' field stored as "»".
        Dim FilDlg As New OpenFileDialog
        FilDlg.Filter = "Alignment Block Place File (*.cbp)|*.cbp"
        FilDlg.Title = "Select Data File"
        If FilDlg.ShowDialog() = DialogResult.OK Then
            ' Existing rows are cleared first, so a file without the signature line leaves the
            ' grid empty.
            WrkGrd.Rows.Clear()
            WrkGrd.SuspendLayout()
            Dim FrsRow As String = ""
            Using RdrFil As New StreamReader(FilDlg.FileName, System.Text.Encoding.Default)
                Dim InpLin As String = RdrFil.ReadLine
                If InpLin IsNot Nothing AndAlso InpLin.StartsWith("AlreMex CBP") Then
                    '*** Get Number of Entries ***
                    Dim RowCnt As Integer = GenStrings.ToInteger(RdrFil.ReadLine())

                    '*** Load All Entries ***
                    If RowCnt > 0 Then WrkGrd.Rows.Add(RowCnt)
                    Dim HdrLin As String = RdrFil.ReadLine
                    For RowIdx As Integer = 0 To RowCnt - 1
                        Dim StrLin As String = RdrFil.ReadLine
                        Dim StrArr As New List(Of String)(StrLin.Split("¦"))
                        ' Fields fill the columns by position, in the order the save writes them.
                        For ColIdx As Integer = 0 To StrArr.Count - 1
                            WrkGrd.Item(ColIdx, RowIdx).Value = StrArr(ColIdx).Replace("»", vbLf).Trim
                        Next

                        '*** Get First Available Entry ***
                        If FrsRow.Length = 0 Then
                            If BlkLst.Items.Contains(StrArr(0)) Then FrsRow = StrArr(0)
                        End If
                    Next
                End If
                RdrFil.Close()
            End Using

            '*** Select First Entry ***
            If FrsRow.Length > 0 Then BlkLst.Text = FrsRow

            ' With no current cell, SelBlk adds a new row instead of overwriting a loaded one.
            WrkGrd.CurrentCell = Nothing
            WrkGrd.ResumeLayout()
        End If
    End Sub

    '***************************************************************************************************************************************
    '*** Save Parameters
    '***************************************************************************************************************************************
    Private Sub DatSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatSav.Click
        ' Commits any edit in progress so the cell being typed in is saved too.
        WrkGrd.EndEdit()
        Dim FilDlg As New SaveFileDialog
        FilDlg.Filter = "Alignment Block Place File (*.cbp)|*.cbp"
        FilDlg.Title = "Specify Output File"
        ' An existing file is overwritten without asking, since the writer opens it with append
        ' off.
        FilDlg.OverwritePrompt = False
        If FilDlg.ShowDialog() = DialogResult.OK Then
            Using WrtFil As New StreamWriter(FilDlg.FileName, False, System.Text.Encoding.Default)
                WrtFil.WriteLine("AlreMex CBP 1.0")
                ' The count leaves out the new-entry row, matching the rows written below.
                WrtFil.WriteLine(Format(WrkGrd.RowCount - 1, ""))
                WrtFil.WriteLine("Block¦Station¦Offset¦Scale¦Rotation¦Layer¦Attributes")
                For RowIdx As Integer = 0 To WrkGrd.RowCount - 2
                    For ColIdx As Integer = 0 To WrkGrd.ColumnCount - 1
                        Dim CurCel As String = ""
                        If WrkGrd.Item(ColIdx, RowIdx).Value IsNot Nothing Then
                            CurCel = WrkGrd.Item(ColIdx, RowIdx).Value
                        End If
                        ' Linefeeds in multi-line attribute cells become "»" so each row stays on
                        ' one line; loading turns them back.
                        WrtFil.Write(CurCel.Replace(vbLf, "»").Trim)
                        ' The separator goes between columns but not after the last one.
                        WrtFil.Write(IIf(ColIdx < WrkGrd.ColumnCount - 1, "¦", ""))
                    Next
                    WrtFil.WriteLine()
                Next
                WrtFil.Close()
            End Using
        End If
    End Sub

    '***************************************************************************************************************************************
    '*** Update WrkGrd State
    '***************************************************************************************************************************************
    Private Sub WrkGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WrkGrd.CurrentCellDirtyStateChanged
        ' Committing as soon as the cell becomes dirty puts the new value into the grid without
        ' waiting for the user to leave the cell.
        If WrkGrd.IsCurrentCellDirty = True Then
            WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    '***************************************************************************************************************************************
    '*** Set Default Values
    '***************************************************************************************************************************************
    Private Sub WrkGrd_DefaultValuesNeeded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles WrkGrd.DefaultValuesNeeded
        ' These are the same defaults SelBlk uses when it adds a row itself.
        With e.Row
            .Cells("InsBlk").Value = ""
            .Cells("InsSta").Value = ""
            .Cells("InsOfs").Value = ""
            .Cells("InsScl").Value = "1.0"
            .Cells("InsRot").Value = "0.0"
            .Cells("InsLay").Value = ""
            .Cells("InsAtt").Value = ""
        End With
    End Sub

#End Region

#Region "Insert Block"
    '***************************************************************************************************************************************
    '*** Insert Selected Block Name
    '***************************************************************************************************************************************
    Private Sub SelBlk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelBlk.Click
        '*** Add Data ***
        ' With no current cell a row is added, with the defaults a new row gets, and made current.
        If WrkGrd.CurrentCell Is Nothing Then WrkGrd.CurrentCell = WrkGrd.Item(0, WrkGrd.Rows.Add("", "", "", "1.0", "0.0", "", ""))
        ' The selected block name overwrites the block column of the current row.
        WrkGrd.Item(0, WrkGrd.CurrentCell.RowIndex).Value = BlkLst.Text
        WrkGrd.EndEdit()
    End Sub

#End Region

#Region "Additional Utilities"
    '***************************************************************************************************************************************
    '*** Display Help File
    '***************************************************************************************************************************************
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens the help topic registered under the same key used for the registry.
        SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub

#End Region

#Region "Toolbar Functions"
    '***************************************************************************************************************************************
    '*** Perform Data Grid Function
    '***************************************************************************************************************************************
    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        ' Sends the grid contents to the browser through the shared data-grid helper.
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        ' Copies the grid contents for pasting elsewhere.
        GenDataGrid.Copy(WrkGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        ' Sends the grid contents to Excel through the shared helper.
        GenDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    Private Sub TbrPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPst.Click
        ' Pastes into the grid, for example rows copied from a spreadsheet.
        GenDataGrid.Paste(WrkGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        ' Sends the grid contents to Word through the shared helper.
        GenDataGrid.SendToWord(WrkGrd, False)
    End Sub

#End Region

End Class
