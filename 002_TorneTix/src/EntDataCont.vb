' Windows Forms dialog that copies text found inside closed boundaries into each boundary's
' data-table fields. The user picks boundaries (ObjSel), a table and field list (TblNam, FldLst)
' and an option, then Accept runs a window-polygon selection inside every boundary and gathers
' block attributes or text strings as name/value records. With the station option, the texts are
' ordered top to bottom and named from the checked fields in list order. Matching records are
' written into every table attached to the boundary, and option choices persist through the
' registry between Load and FormClosing.
Imports System.Text
Imports Microsoft.VisualBasic
Imports DotNetSupp
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class EntDataCont
    ''' <summary>
    ''' Used both as the registry subkey for saved options and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "EntDatCon"
    ''' <summary>
    ''' Boundaries chosen in ObjSel; Accept does nothing but warn while it is empty.
    ''' </summary>
    Dim BndLst As New List(Of ObjectId)

    ''' <summary>
    ''' One harvested value: the field it targets, the text, and the text's Y coordinate for
    ''' ordering.
    ''' </summary>
    Private Structure TxtRec
        Public VerPos As Double
        Public FldNam As String
        Public FldVal As String
    End Structure

    ''' <summary>
    ''' All boundaries share one transaction committed after the loop, so table writes for every
    ''' boundary land together; leaving the Using block early through an exception disposes the
    ''' transaction without Commit.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        If BndLst.Count > 0 Then

            'Setup the Progress Bar Length and Icons ...
            ProgressInit(ActEdt, "Processing:", BndLst.Count)

            Dim SupCnt As Integer = 0
            Dim SupInf As New System.Text.StringBuilder

            SupInf.AppendLine("Name" & vbTab & "Slope" & vbTab & "Distance")

            Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
                For Each EntId As ObjectId In BndLst

                    ' TxtRec is a structure, so each Add stores a copy and later edits of DatRec
                    ' do not change records already in DatLst.
                    Dim DatRec As TxtRec = Nothing
                    Dim DatLst As New List(Of TxtRec)
                    Dim SupLst As New List(Of Double)
                    Dim ModLst As New List(Of Double)

                    Dim Contour As Entity = EntId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    ' The boundary's vertices become the selection polygon; fewer than three
                    ' points cannot enclose an area, so such entities are skipped.
                    Dim Boundrys As List(Of Point3d) = SupExtEntity.Points(Contour, 0)
                    Dim ConName As String = GetNameDesc(Contour).Item1
                    If (Boundrys.Count > 2) Then

                        ' The filter depends on the option: attribute blocks, plain text, only
                        ' SurSlpArr blocks carrying DSMW_UPDATE extended data (group 1001 filters
                        ' on the registered application), or text for station ordering.
                        Dim SelfltLst As New List(Of TypedValue)
                        If OptAtt.Checked Then
                            SelfltLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
                        ElseIf OptLay.Checked Then
                            SelfltLst.Add(New TypedValue(DxfCode.Start, "TEXT,MTEXT"))
                        ElseIf OptSlp.Checked Then
                            SelfltLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
                            SelfltLst.Add(New TypedValue(DxfCode.BlockName, "SurSlpArr"))
                            SelfltLst.Add(New TypedValue(1001, "DSMW_UPDATE"))
                        ElseIf OptSta.Checked Then
                            SelfltLst.Add(New TypedValue(DxfCode.Start, "TEXT,MTEXT"))
                        End If
                        Dim SelfltObj As New SelectionFilter(SelfltLst.ToArray)
                        ' A polygon window selection only sees what is on screen, which is why the
                        ' Error branch below suggests zooming to extents.
                        Dim FltRes As PromptSelectionResult = ActEdt.SelectWindowPolygon(SupExtPntCollection.ToCollection(Boundrys), SelfltObj)

                        Select Case FltRes.Status
                            Case PromptStatus.OK
                                EchoString(ActEdt, "DS> " & "Processing [" & ConName & "], (" & FltRes.Value.GetObjectIds.Length & ") Objects.", True)
                                Dim EntIdAry() As ObjectId = FltRes.Value.GetObjectIds
                                For Each ObjId As ObjectId In EntIdAry
                                    Select Case ObjId.ObjectClass.Name
                                        Case "AcDbBlockReference"
                                            Dim AcBrfObj As BlockReference = ObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                            Dim AttDatDct As Dictionary(Of String, String) = GetAttributes(AcBrfObj)

                                            ' A LABEL attribute is read as a number after dropping
                                            ' the percent sign, e.g. "12.5%" becomes 12.5 and is
                                            ' kept for averaging.
                                            If AttDatDct.ContainsKey("LABEL") Then
                                                Dim StrNumStr As String = AttDatDct.Item("LABEL").Replace("%", "")
                                                SupLst.Add(ToDouble(StrNumStr))
                                            End If

                                            ' Every attribute becomes a record named by its tag,
                                            ' so a tag that matches a table field is copied
                                            ' straight into it.
                                            For Each KeyDat As KeyValuePair(Of String, String) In AttDatDct
                                                DatRec.VerPos = 0.0
                                                DatRec.FldNam = KeyDat.Key
                                                DatRec.FldVal = KeyDat.Value
                                                DatLst.Add(DatRec)
                                            Next KeyDat

                                        Case "AcDbMText"
                                            Dim MtxObj As MText = ObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                            ' Text records keep their Y position; the layer
                                            ' becomes the field name only under the layer option.
                                            DatRec.VerPos = MtxObj.Location.Y
                                            If OptLay.Checked Then DatRec.FldNam = MtxObj.Layer
                                            DatRec.FldVal = MtxObj.Text
                                            DatLst.Add(DatRec)
                                        Case "AcDbText"
                                            Dim TxtObj As DBText = ObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                            DatRec.VerPos = TxtObj.Position.Y.ToString
                                            If OptLay.Checked Then DatRec.FldNam = TxtObj.Layer
                                            DatRec.FldVal = TxtObj.TextString
                                            DatLst.Add(DatRec)
                                        Case Else
                                    End Select
                                Next
                            Case PromptStatus.Error
                                EchoString(ActEdt, "DS> " & "No Qualifying Items Found, Zoom Object Extents?", True)
                        End Select
                    End If

                    ' The averaged LABEL values become one more record under the field name typed
                    ' in FldLst, so several slope arrows in one boundary give a single mean.
                    If SupLst.Count > 0 Then
                        Dim SupItm As Double
                        SupItm = GenDouble.Average(SupLst)
                        ' Per-item detail rows for the clipboard are produced only when ModLst
                        ' holds values and none is zero.
                        If ModLst.Count > 0 AndAlso Not ModLst.Contains(0) Then
                            SupItm = GenDouble.Average(SupLst, ModLst)
                            For i As Integer = 0 To SupLst.Count - 1
                                SupInf.AppendLine(ConName & vbTab & SupLst.Item(i) & vbTab & ModLst.Item(i))
                                SupCnt += 1
                            Next
                        End If

                        If IsValid(FldLst.Text) Then
                            DatRec.VerPos = 0.0
                            DatRec.FldNam = FldLst.Text
                            DatRec.FldVal = SupItm
                            DatLst.Add(DatRec)
                        End If
                    End If

                    If (DatLst.Count > 0) Then
                        ' Sorting ascending by Y and reversing puts the highest text first. With
                        ' texts at Y 30, 20, 10 and checked fields A and B, 30 is named A and 20
                        ' is named B, and 10 keeps the name DatRec last held; only as many records
                        ' as there are checked fields are renamed.
                        If OptSta.Checked And FldLst.CheckedIndices.Count > 0 Then
                            DatLst.Sort(AddressOf CompareVerPos)
                            DatLst.Reverse()
                            Dim DatIdx As Integer = 0
                            Dim NewLst As New List(Of TxtRec)
                            For Each DatRec In DatLst
                                If DatIdx < FldLst.CheckedIndices.Count Then
                                    DatRec.FldNam = FldLst.CheckedItems.Item(DatIdx)
                                End If
                                NewLst.Add(DatRec)
                                DatIdx += 1
                            Next
                            DatLst = NewLst
                        End If

                        ' Every table in the drawing is tried, not only the one shown in TblNam.
                        Dim TblLst As List(Of String) = TableList(ObjectId.Null)
                        For Each TblStr As String In TblLst
                            Dim DatUpd As Boolean = False
                            EntityData.Initialize(EntId, TblStr)
                            Dim EntDatDct As Dictionary(Of String, String) = GetDataDict(EntId, TblStr)
                            For Each DatItm As TxtRec In DatLst
                                ' Only names already present as fields are updated; when two
                                ' records share a name, the later one in DatLst wins.
                                If EntDatDct.ContainsKey(DatItm.FldNam) Then
                                    EntDatDct.Item(DatItm.FldNam) = DatItm.FldVal
                                    DatUpd = True
                                End If
                            Next
                            ' The dictionary is written back only when at least one field changed,
                            ' so boundaries with no matching names are left untouched.
                            If DatUpd Then
                                SetDataDict(EntId, TblStr, EntDatDct)
                            End If
                        Next TblStr
                    End If
                    ProgressBump(ActEdt) '' Increment the Progress Bar by 1 ...
                Next EntId
                acTrans.Commit()
            End Using

            ' The clipboard is touched only when at least one detail row was appended, leaving its
            ' contents alone otherwise.
            If SupCnt > 0 Then
                Clipboard.Clear()
                Clipboard.SetText(SupInf.ToString)
                EchoString(ActEdt, "DS> Copied (" & CStr(SupCnt) & ") Detail Records to Clipboard", True)
            End If

            ProgressStop(ActEdt) ''Release the Progress Bar Icons ...
            Me.Close()
        Else
            MsgBox("No Objects Selected !!!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Moves the selected field up by inserting a copy of the item above it just after the
    ''' selection and removing the original. For [A,B,C] with B selected, Insert gives [A,B,A,C],
    ''' RemoveAt(0) gives [B,A,C], and the saved check state is restored on A at index 1.
    ''' </summary>
    Private Sub MovUpp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MovUpp.Click
        If FldLst.SelectedIndex > 0 Then
            Dim CheckVal As Boolean = FldLst.GetItemChecked(FldLst.SelectedIndex - 1)
            FldLst.Items.Insert(FldLst.SelectedIndex + 1, FldLst.Items.Item(FldLst.SelectedIndex - 1))
            FldLst.Items.RemoveAt(FldLst.SelectedIndex - 1)
            FldLst.SetItemChecked(FldLst.SelectedIndex + 1, CheckVal)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of MovUpp: the item below is copied in front of the selection and its original
    ''' removed. For [A,B,C] with B selected, Insert gives [A,C,B,C], the selection moves to 2,
    ''' RemoveAt(3) leaves [A,C,B], and C's check state goes back to index 1.
    ''' </summary>
    Private Sub MovDnn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MovDnn.Click
        If FldLst.SelectedIndex >= 0 AndAlso FldLst.SelectedIndex < FldLst.Items.Count - 1 Then
            Dim CheckVal As Boolean = FldLst.GetItemChecked(FldLst.SelectedIndex + 1)
            FldLst.Items.Insert(FldLst.SelectedIndex, FldLst.Items.Item(FldLst.SelectedIndex + 1))
            FldLst.Items.RemoveAt(FldLst.SelectedIndex + 1)
            FldLst.SetItemChecked(FldLst.SelectedIndex - 1, CheckVal)
        End If
    End Sub

    ''' <summary>
    ''' Saves the four option states under ObjKey so MainForm_Load can restore them next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("MapWorks", ObjKey, "OptAtt", OptAtt.Checked)
        RegPutValue("MapWorks", ObjKey, "OptLay", OptLay.Checked)
        RegPutValue("MapWorks", ObjKey, "OptSlp", OptSlp.Checked)
        RegPutValue("MapWorks", ObjKey, "OptSta", OptSta.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If

        ' Defaults apply when nothing is stored yet: the attribute option on, the others off.
        OptAtt.Checked = RegGetValue("MapWorks", ObjKey, "OptAtt", True)
        OptLay.Checked = RegGetValue("MapWorks", ObjKey, "OptLay", False)
        OptSlp.Checked = RegGetValue("MapWorks", ObjKey, "OptSlp", False)
        OptSta.Checked = RegGetValue("MapWorks", ObjKey, "OptSta", False)

        Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim TblLst As List(Of String) = TableList(ObjectId.Null)
            TblNam.Items.AddRange(TblLst.ToArray)
            acTrans.Commit()
        End Using

        ' Selecting the first table raises TblNam_SelectedIndexChanged, which fills FldLst with
        ' that table's fields.
        If TblNam.Items.Count > 0 Then
            TblNam.SelectedIndex = 0
            FldLst.Enabled = True
            TooStr.Enabled = True
        End If

        Me.KeyPreview = True
    End Sub

    ''' <summary>
    ''' The form is hidden during the pick so the user can reach the drawing, then shown again.
    ''' </summary>
    Private Sub ObjSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjSel.Click 'Select Boundaries ...

        FormHide(ActEdt, Me, False)

        ActEdt.WriteMessage(vbLf & "DS> " & "Zoom to show the full extents of boundaries first !!!")
        ActEdt.WriteMessage(vbLf & "DS> " & "Select Linear Closed Objects ...")
        Dim SelfltLst As New List(Of TypedValue)
        ' The "*" filter accepts any entity type; Accept later skips entities that give fewer than
        ' three points.
        SelfltLst.Add(New TypedValue(DxfCode.Start, "*"))
        Dim SelfltObj As New SelectionFilter(SelfltLst.ToArray)
        Dim FltRes As PromptSelectionResult = ActEdt.GetSelection(SelfltObj)
        If FltRes.Status = PromptStatus.OK Then
            ' A new selection replaces the previous list entirely, while a cancelled pick keeps
            ' the old one.
            BndLst = New List(Of ObjectId)(FltRes.Value.GetObjectIds)
            ObjRes.Text = "(" & Format(BndLst.Count) & ") " & "Objects Selected"
            Accept.Enabled = True
        End If

        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub OptChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptAtt.CheckedChanged, OptLay.CheckedChanged, OptSta.CheckedChanged
        DoGray()
    End Sub

    Private Sub SelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelAll.Click
        For i As Integer = 0 To FldLst.Items.Count - 1
            FldLst.SetItemChecked(i, True)
        Next i
    End Sub

    Private Sub SelNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelNon.Click
        For i As Integer = 0 To FldLst.Items.Count - 1
            FldLst.SetItemChecked(i, False)
        Next i
    End Sub

    ''' <summary>
    ''' Rebuilds the field list from the chosen table's field definitions, which discards earlier
    ''' check marks and ordering.
    ''' </summary>
    Private Sub TblNam_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblNam.SelectedIndexChanged
        FldLst.Items.Clear()
        Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim NamLst As List(Of String)
            NamLst = GenDataTable.Names(EntityData.FieldList(TblNam.Text))
            FldLst.Items.AddRange(NamLst.ToArray)
            FldLst.Enabled = True
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Ascending comparison on Y for List.Sort; Accept reverses the result to get top-to-bottom
    ''' order.
    ''' </summary>
    Private Function CompareVerPos(ByVal RecOne As TxtRec, ByVal RecTwo As TxtRec) As Integer
        If RecOne.VerPos = RecTwo.VerPos Then Return 0
        If RecOne.VerPos < RecTwo.VerPos Then Return -1
        Return 1
    End Function

    ''' <summary>
    ''' The station option uses the checked order in FldLst, so it enables the list and checks all
    ''' fields; the other options clear the checks and disable the list and its tools.
    ''' </summary>
    Private Sub DoGray()
        If OptSta.Checked Then
            FldLst.Enabled = True
            FldLst.SelectedIndex() = -1
            TooStr.Enabled = True
            For i As Integer = 0 To FldLst.Items.Count - 1
                FldLst.SetItemChecked(i, True)
            Next i

        Else
            For i As Integer = 0 To FldLst.Items.Count - 1
                FldLst.SetItemChecked(i, False)
            Next i

            FldLst.Enabled = False
            FldLst.SelectedIndex() = -1
            TooStr.Enabled = False
        End If
    End Sub

End Class
