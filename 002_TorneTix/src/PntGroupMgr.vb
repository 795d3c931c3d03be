' A WinForms dialog for AutoCAD that edits the drawing's point groups. A grid lists every point, a
' list picks the current group, and a text box shows that group's membership as a range string.
' Toggling grid rows adds or removes points in the group, and editing the range text reselects
' rows and replaces the group's membership. Two boolean flags keep the handlers from writing back
' while rows are selected in code. One transaction is opened on load; Accept commits it, and
' Cancel or Escape aborts it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing

Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenStrings

Public Class PntGroupMgr

   ''' <summary>
   ''' While False, the row-state and selection handlers do nothing, so selection set in code is not
   ''' written into the group row by row. It is cleared around bulk reselection and first set True
   ''' at the end of load.
   ''' </summary>
   Private GrdRea As Boolean = False
   ''' <summary>
   ''' Gates GrpPts_Validating. It starts False and becomes True only after WrkGrd_SelectionChanged
   ''' runs, so the range text is not written to the group until then.
   ''' </summary>
   Private TxtRea As Boolean = False
   ''' <summary>
   ''' Opened in MainForm_Load and kept for the form's whole life; FormClosing disposes it.
   ''' </summary>
   Private TrnAct As Transaction = Nothing
   ''' <summary>
   ''' Used both as the registry subkey for saved layout and as the help topic key.
   ''' </summary>
   Private ObjKey As String = "PntGrpMgr"

   'Grid

   Private Sub WrkGrd_RowStateChanged(sender As Object, e As System.Windows.Forms.DataGridViewRowStateChangedEventArgs) Handles WrkGrd.RowStateChanged
      ' Reacts only to Selected state changes while GrdRea is set. Each single-row toggle at once
      ' adds or removes that one point number (column 0) in the group named by GrpLst.Text.
      If GrdRea AndAlso e.StateChanged = DataGridViewElementStates.Selected Then
         Dim Indx As Integer = e.Row.Index
         Dim SNum As String = CStr(WrkGrd.Item(0, Indx).Value)
         If WrkGrd.Rows(Indx).Selected Then Points.GroupPointsAdd(GrpLst.Text, New List(Of String)(New String() {SNum})) Else Points.GroupPointsDelete(GrpLst.Text, New List(Of String)(New String() {SNum}))
      End If
   End Sub

   Private Sub WrkGrd_SortCompare(sender As Object, e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles WrkGrd.SortCompare
      ' Compares column 0 as integers, so "9" sorts before "10" instead of after it. Equal numbers
      ' yield 1. A non-numeric cell makes CInt throw; Handled then stays False and the default
      ' comparison applies.
      If e.Column.Index = 0 Then
         Try
            e.SortResult = IIf(CInt(e.CellValue1) < CInt(e.CellValue2), -1, 1)
            e.Handled = True
         Catch
         End Try
      End If
   End Sub

   ''' <summary>
   ''' Rebuilds the range text from every selected row. Point numbers are sorted numeric-then-alpha
   ''' and then collapsed by Points.RangeString. TxtRea is held False during the assignment so the
   ''' new text is not treated as user input.
   ''' </summary>
   Private Sub WrkGrd_SelectionChanged(sender As Object, e As System.EventArgs) Handles WrkGrd.SelectionChanged
      If GrdRea Then
         Dim PntSel As New List(Of String)
         For Each WrkRow As DataGridViewRow In WrkGrd.SelectedRows
            PntSel.Add(CStr(WrkRow.Cells(0).Value))
         Next
         TxtRea = False : SortNumericAlpha(PntSel) : GrpPts.Text = Points.RangeString(PntSel) : TxtRea = True
      End If
   End Sub

   Private Sub RowHid_Click(sender As System.Object, e As System.EventArgs) Handles RowHid.Click
      ' Unchecking shows every row again. Checking hides nothing until the next group selection
      ' applies visibility.
      If Not RowHid.Checked Then
         For Indx As Integer = 0 To WrkGrd.RowCount - 1
            WrkGrd.Rows(Indx).Visible = True
         Next
      End If
   End Sub

   'Group List
   Private Sub GrpLst_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles GrpLst.SelectedIndexChanged
      ' Cleared so that mirroring the group's membership in the grid does not write back into the
      ' group. It is restored below even when no group is selected.
      GrdRea = False
      If GrpLst.SelectedIndex > -1 Then
         GrpPts.Text = Points.GroupRange(GrpLst.Text) : GrpDes.Text = Points.GroupDescGet(GrpLst.Text)
         ' The range string is expanded back into point numbers so they can be matched against the
         ' column 0 text.
         Dim GrpPnt As List(Of String) = Points.RangeList(GrpPts.Text)
         For Indx As Integer = 0 To WrkGrd.RowCount - 1
            Dim SurPnt As String = WrkGrd.Item(0, Indx).Value
            ' With RowHid checked, only the rows that belong to the group stay visible.
            WrkGrd.Rows(Indx).Selected = GrpPnt.Contains(SurPnt) : If RowHid.Checked Then WrkGrd.Rows(Indx).Visible = WrkGrd.Rows(Indx).Selected
         Next
         WrkGrd.CurrentCell = Nothing
      End If
      GrdRea = True
   End Sub

   Private Sub GrpDes_TextChanged(sender As System.Object, e As System.EventArgs) Handles GrpDes.TextChanged
      Points.GroupDescSet(GrpLst.Text, GrpDes.Text)
   End Sub

   Private Sub GrpNew_Click(sender As System.Object, e As System.EventArgs) Handles GrpNew.Click
      Dim NewNam As String = InputBox("Group Name:", "Group New", "").Trim
      ' Names that are blank after trimming are ignored. On success the new name is appended and
      ' made the list text, which loads it as the current group.
      If IsValid(NewNam) Then If Points.GroupAdd(NewNam) Then GrpLst.Items.Add(NewNam) : GrpLst.Text = NewNam Else MsgBox("Error Adding Group", MsgBoxStyle.Exclamation, Text)
   End Sub

   Private Sub GrpRen_Click(sender As System.Object, e As System.EventArgs) Handles GrpRen.Click
      Dim OldNam As String = GrpLst.Text, NewNam As String = InputBox("New Name:", "Group Rename", OldNam).Trim
      If IsValid(NewNam) Then
         ' Replaces the entry in place, then toggles Sorted off and on so the list re-sorts with
         ' the new name.
         If Not Points.GroupRename(OldNam, NewNam) Then MsgBox("Error Renaming Group", MsgBoxStyle.Exclamation, Text) Else GrpLst.Items(GrpLst.SelectedIndex) = NewNam : GrpLst.Sorted = False : GrpLst.Sorted = True
      End If
   End Sub

   Private Sub GrpCpy_Click(sender As System.Object, e As System.EventArgs) Handles GrpCpy.Click
      ' Proposes the old name plus "-COPY", for example "EDGE" becomes "EDGE-COPY".
      Dim OldNam As String = GrpLst.Text, NewNam As String = InputBox("New Name:", "Group Copy", OldNam + "-COPY").Trim
      If IsValid(NewNam) Then
         If Not Points.GroupCopy(OldNam, NewNam) Then MsgBox("Error Copying Group", MsgBoxStyle.Exclamation, Text) Else GrpLst.Items.Add(NewNam) : GrpLst.Sorted = False : GrpLst.Sorted = True
      End If
   End Sub

   Private Sub GrpDel_Click(sender As System.Object, e As System.EventArgs) Handles GrpDel.Click
      Dim GrpNam As String = GrpLst.Text
      ' After removal the first remaining group is selected, so the grid and range text show a
      ' real group. If no groups remain, nothing is selected.
      If Not Points.GroupDelete(GrpNam) Then MsgBox("Error Deleting Group", MsgBoxStyle.Exclamation, Text) Else GrpLst.Items.Remove(GrpNam) : If GrpLst.Items.Count > 0 Then GrpLst.SelectedIndex = 0
   End Sub

   Private Sub GrpBro_Click(sender As System.Object, e As System.EventArgs) Handles GrpBro.Click
      ' Builds an HTML table of each group's name, description and range string, headed by the
      ' drawing's full path. Nothing is produced when there are no groups.
      Dim GrpNam As List(Of String) = Points.GroupNames()
      If GrpNam.Count > 0 Then
         Dim ObjHtm As String = "", ObjTmp As String = ""
         ObjHtm += "<html><body>"
         ObjHtm += "<font face='Arial' size='2'>"
         ObjHtm += "<b>Drawing: " + DwgFull(ActEdt()) + "</b><hr><br>"
         ObjHtm += "<table style='font-family: Arial; font-size: 10pt; border-collapse: collapse' border='1' bordercolor='#000000' cellpadding='5'>"
         ObjHtm += "<tr><td><b>Name</b></td>"
         ObjHtm += "<td><b>Description</b></td>"
         ObjHtm += "<td><b>Points</b></td></tr>"
         Dim GroNam As String, GroCom As String, RanStr As String
         For Each GroNam In GrpNam
            RanStr = Points.GroupRange(GroNam) : GroCom = Points.GroupDescGet(GroNam)
            ObjHtm += "<tr>"
            ObjHtm += "<td>" + GroNam + "</td>"
            ObjHtm += "<td>" + GroCom + "</td>"
            ObjHtm += "<td>" + RanStr + "</td>"
            ObjHtm += "</tr>"
         Next
         ObjHtm += "</table></font>"
         ObjHtm += "</body></html>"
         ' Fixed file name in the temp folder, so each report overwrites the previous one before
         ' the default handler opens it.
         ObjTmp = IO.Path.GetTempPath() + "tempfile.htm"
         IO.File.WriteAllText(ObjTmp, ObjHtm) : Process.Start(ObjTmp)
      End If
   End Sub

   'Points
   Private Sub GrpPts_TextChanged(sender As System.Object, e As System.EventArgs) Handles GrpPts.TextChanged
      ' Measures the text wrapped at the box width with unbounded height. The vertical scroll bar
      ' appears only when the text is taller than the box.
      Dim MesSiz As New Size(GrpPts.Width, Integer.MaxValue)
      Dim ProSiz As Size = TextRenderer.MeasureText(GrpPts.Text, GrpPts.Font, MesSiz, TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl)
      If ProSiz.Height > GrpPts.Height Then GrpPts.ScrollBars = ScrollBars.Vertical Else GrpPts.ScrollBars = ScrollBars.None
   End Sub

   Private Sub GrpPts_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles GrpPts.KeyPress
      ' Enter commits the range text at once by running validation, and Handled suppresses the
      ' carriage return.
      If CStr(e.KeyChar) = vbCr Then GrpPts_Validating(Nothing, Nothing) : e.Handled = True
   End Sub

   ''' <summary>
   ''' Parses the range text, selects exactly the matching rows with GrdRea off so the row events do
   ''' not also write, then replaces the whole membership through GroupPointsSet. The KeyPress and
   ''' CmdBeg handlers call it with Nothing arguments.
   ''' </summary>
   Private Sub GrpPts_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles GrpPts.Validating
      If TxtRea Then
         GrdRea = False
         Dim GrpPnt As List(Of String) = Points.RangeList(GrpPts.Text)
         For Indx As Integer = 0 To WrkGrd.RowCount - 1
            Dim SurPnt As String = WrkGrd.Item(0, Indx).Value
            WrkGrd.Rows(Indx).Selected = GrpPnt.Contains(SurPnt)
         Next : Points.GroupPointsSet(GrpLst.Text, GrpPnt) : GrdRea = True
      End If
   End Sub

   Private Sub CmdLst_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles CmdLst.SelectedIndexChanged
      ' Shows only the inputs each bulk command needs and seeds defaults: elevation -32000 to
      ' 32000, number 1 to 32000, description pattern "*".
      Select Case CmdLst.Text
         Case "Add Elevation Range", "Remove Elevation Range"
            LabOne.Visible = True : LabOne.Text = "Min:" : FldOne.Visible = True : FldOne.Text = "-32000"
            LabTwo.Visible = True : LabTwo.Text = "Max:" : FldTwo.Visible = True : FldTwo.Text = "32000"
         Case "Add Number Range", "Remove Number Range"
            LabOne.Visible = True : LabOne.Text = "Min:" : FldOne.Visible = True : FldOne.Text = "1"
            LabTwo.Visible = True : LabTwo.Text = "Max:" : FldTwo.Visible = True : FldTwo.Text = "32000"
         Case "Add Description Match", "Remove Description Match"
            LabOne.Visible = True : LabOne.Text = "Like:" : FldOne.Visible = True : FldOne.Text = "*"
            LabTwo.Visible = False : FldTwo.Visible = False
         Case Else
            LabOne.Visible = False : FldOne.Visible = False
            LabTwo.Visible = False : FldTwo.Visible = False
      End Select
   End Sub

   ''' <summary>
   ''' Runs the chosen bulk command by selecting (Add) or deselecting (Remove) matching rows with
   ''' GrdRea off, then commits the result once at the end.
   ''' </summary>
   Private Sub CmdBeg_Click(sender As System.Object, e As System.EventArgs) Handles CmdBeg.Click

      GrdRea = False

      Dim DoAdd As Boolean = CmdLst.Text.StartsWith("Add")
      Select Case CmdLst.Text
         Case "Add All", "Remove All"
            For SelRow As Integer = 0 To WrkGrd.RowCount - 1
               WrkGrd.Rows(SelRow).Selected = DoAdd
            Next
         Case "Add Description Match", "Remove Description Match"
            For SelRow As Integer = 0 To WrkGrd.RowCount - 1
               Dim Descri As String = WrkGrd.Item(4, SelRow).Value.ToString
               ' A row matches if its description (column 4) contains the text literally or fits
               ' it as a VB Like pattern. For example, "*" matches everything through Like, and
               ' "MH" matches "MH 12" by containment.
               If Descri.Contains(FldOne.Text) OrElse Descri Like FldOne.Text Then WrkGrd.Rows(SelRow).Selected = DoAdd
            Next
         Case "Add Elevation Range", "Remove Elevation Range"
            ' Blank or non-numeric bounds leave the selection unchanged, but the commit at the end
            ' still runs.
            If IsValid(FldOne.Text) AndAlso IsValid(FldTwo.Text) Then
               If IsNumeric(FldOne.Text) AndAlso IsNumeric(FldTwo.Text) Then
                  Dim EleBeg As Double = ToDouble(FldOne.Text), EleEnd As Double = ToDouble(FldTwo.Text)
                  For SelRow As Integer = 0 To WrkGrd.RowCount - 1
                     If CDbl(WrkGrd.Item(3, SelRow).Value).Between(EleBeg, EleEnd) = True Then WrkGrd.Rows(SelRow).Selected = DoAdd
                  Next
               End If
            End If
         Case "Add Inside Object", "Remove Inside Object"
            ' The form is disabled while the user picks in the drawing editor, and re-enabled
            ' whatever the pick result.
            Me.Enabled = False
            Dim PusEnt As New PromptEntityOptions(vbLf + "DS> Boundary Object: ") : PusEnt.SetRejectMessage(vbLf + "DS> Selection Error !")
            Dim DlgRes As PromptEntityResult = ActEdt.GetEntity(PusEnt)
            If DlgRes.Status = PromptStatus.OK Then
               Dim IdOsr As ObjectId = DlgRes.ObjectId
               Dim EntFen As Entity = IdOsr.GetObject(OpenMode.ForRead)
               Dim SpeCol As List(Of Point3d) = EntFen.Points(-1.0)
               ' Fewer than three vertices cannot enclose an area, so the pick is rejected.
               If SpeCol.Count > 2 Then
                  For SelRow As Integer = 0 To WrkGrd.RowCount - 1
                     ' Column 2 is used as X and column 1 as Y, with the elevation dropped, so the
                     ' inside test is two-dimensional.
                     Dim WrkPos As New Point3d(CDbl(WrkGrd.Item(2, SelRow).Value), CDbl(WrkGrd.Item(1, SelRow).Value), 0.0)
                     If WrkPos.PntInPoly(SpeCol.Extents, SpeCol, False) Then WrkGrd.Rows(SelRow).Selected = DoAdd
                  Next
               Else
                  MsgBox("Invalid Linear Object!", MsgBoxStyle.Exclamation, Me.Text)
               End If
            End If
            Me.Enabled = True
         Case "Add Inside Window", "Remove Inside Window"
            Me.Enabled = False
            Dim PusPnt As New PromptPointOptions(vbCrLf + "DS> Lower Left Corner:")
            Dim DlgPnt As PromptPointResult = ActEdt.GetPoint(PusPnt)
            If DlgPnt.Status = PromptStatus.OK Then
               Dim PusCor As New PromptCornerOptions(vbCrLf + "DS> Upper Right Corner:", DlgPnt.Value)
               Dim DlgCor As PromptPointResult = ActEdt.GetCorner(PusCor)
               If DlgCor.Status = PromptStatus.OK Then
                  For SelRow As Integer = 0 To WrkGrd.RowCount - 1
                     ' Bounds are used exactly as picked, so the first pick needs the smaller X
                     ' and Y. If the picks are reversed, no row matches.
                     If WrkGrd.Item(2, SelRow).Value >= DlgPnt.Value.X AndAlso WrkGrd.Item(2, SelRow).Value <= DlgCor.Value.X Then
                        If WrkGrd.Item(1, SelRow).Value >= DlgPnt.Value.Y AndAlso WrkGrd.Item(1, SelRow).Value <= DlgCor.Value.Y Then
                           WrkGrd.Rows(SelRow).Selected = DoAdd
                        End If
                     End If
                  Next
               End If
            End If : Me.Enabled = True
         Case "Add Selected", "Remove Selected"
            ' Hides the form so points can be selected in the drawing, then compares each selected
            ' point's number text with column 0.
            FormHide(ActEdt, Me, False) : Dim WrkPnt As List(Of SurveyPoint) = Points.SelectPoints("")
            For SelRow As Integer = 0 To WrkGrd.RowCount - 1
               Dim EncFlg As Boolean = False
               For Each WrkPoi As SurveyPoint In WrkPnt
                  If WrkPoi.Point = WrkGrd.Item(0, SelRow).Value.ToString Then EncFlg = True : Exit For
               Next
               If EncFlg Then WrkGrd.Rows(SelRow).Selected = DoAdd
            Next : FormShow(ActEdt, Me, False)
         Case "Add Number Range", "Remove Number Range"
            If IsValid(FldOne.Text) AndAlso IsValid(FldTwo.Text) Then
               If IsNumeric(FldOne.Text) AndAlso IsNumeric(FldTwo.Text) Then
                  Dim PntBeg As Integer = ToInteger(FldOne.Text), PntEnd As Integer = ToInteger(FldTwo.Text)
                  For SelRow As Integer = 0 To WrkGrd.RowCount - 1
                     ' Column 0 text is converted to an integer before the range test against the
                     ' two bounds.
                     If CStr(WrkGrd.Item(0, SelRow).Value).ToInteger.Between(PntBeg, PntEnd) = True Then WrkGrd.Rows(SelRow).Selected = DoAdd
                  Next
               End If
            End If
      End Select

      ' Set True before the call below so WrkGrd_SelectionChanged actually runs. That rebuilds the
      ' range text and sets TxtRea, which lets validation write the new membership to the group.
      GrdRea = True

      WrkGrd_SelectionChanged(Nothing, Nothing)

      GrpPts_Validating(Nothing, Nothing)

   End Sub

   'Form
   Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

      If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
      If Not Debugger.IsAttached Then Me.Text = "MapWorks " + Me.Text

      ' Started before the grid is filled and held until Accept commits or Cancel aborts.
      TrnAct = ActDbs.TransactionManager.StartTransaction

      ' Splitter position and the hide-rows option are restored from the registry, and FormClosing
      ' saves them back.
      SplCon.SplitterDistance = CInt(RegGetValue("MapWorks", ObjKey, "SplCon", CInt(SplCon.Panel1.Width)))
      RowHid.Checked = CBool(RegGetValue("MapWorks", ObjKey, "RowHid", CBool(False)))

      EchoString(ActEdt, "DS> Obtaining, Sorting & Displaying Points ... ", False) : DoEvents()

      ' Attached before filling and sorting so the initial sort on column 0 is numeric.
      AddHandler WrkGrd.SortCompare, AddressOf WrkGrd_SortCompare
      Points.FillGrid(WrkGrd, Points.GetAll) : If WrkGrd.RowCount > 0 Then WrkGrd.Sort(WrkGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

      EchoString(ActEdt, "DS> Obtaining, Sorting & Displaying Points ... Done.", True) : DoEvents()

      If WrkGrd.RowCount > 0 Then
         ' Selecting index 0 loads the first group into the grid and range text.
         Dim WrkNam As List(Of String) = Points.GroupNames() : If WrkNam.Count > 0 Then GrpLst.Items.AddRange(WrkNam.ToArray) : GrpLst.SelectedIndex = 0
         Me.KeyPreview = True
         GrdRea = True
      Else
         ' With no points the form is made invisible and closed at once, then the message is
         ' shown.
         Me.Opacity = 0 : Me.Close() : MsgBox("No Points in Drawing", MsgBoxStyle.Exclamation, Me.Text)
      End If

   End Sub

   Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      RegPutValue("MapWorks", ObjKey, "SplCon", CInt(SplCon.Panel1.Width))
      RegPutValue("MapWorks", ObjKey, "RowHid", CBool(RowHid.Checked))
      ' Accept and Cancel commit or abort before calling Close, and this handler runs last, so
      ' disposal follows either path.
      TrnAct.Dispose()
   End Sub

   Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
      ' Escape takes the Cancel path and aborts all edits; KeyPreview, set on load, lets the form
      ' see the key first.
      If e.KeyCode = Keys.Escape Then Cancel_Click(Nothing, Nothing)
   End Sub

   Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
      ShowHelp(ActEdt, ObjKey)
   End Sub

   Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
      ' Commit has to come before Close, because FormClosing disposes the transaction.
      TrnAct.Commit() : Me.Close()
   End Sub

   Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
      TrnAct.Abort() : Me.Close()
   End Sub

End Class
