Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp
Public Class PntEditSpread
    ''' <summary>
    ''' Loading leaves this False so that cells filled from the drawing are not painted ForChg;
    ''' Accept treats any ForChg cell as an edit, so a value change made while this is False is
    ''' never written back.
    ''' </summary>
    Private PrcChg As Boolean = True                   ' Causes Change Event to Fire

    ''' <summary>
    ''' Accept writes every row whose first cell has this back color as a point, whether or not any
    ''' cell in it is ForChg.
    ''' </summary>
    Private BakNew As System.Drawing.Color = Drawing.Color.WhiteSmoke
    Private ForChg As System.Drawing.Color = Drawing.Color.Red
    ''' <summary>
    ''' TbrDel paints every cell of a row this color and Accept erases any row whose first cell has
    ''' it, so the color itself is the deletion flag.
    ''' </summary>
    Private BakDel As System.Drawing.Color = Drawing.Color.LightPink

    ''' <summary>
    ''' These column indexes must match the column order of the filled grid, because every read and
    ''' write in this form addresses cells by them.
    ''' </summary>
    Private PntCol As Integer = 0
    Private NorCol As Integer = 1
    Private EasCol As Integer = 2
    Private ElvCol As Integer = 3
    Private DesCol As Integer = 4

    ''' <summary>
    ''' Key passed to ShowHelp to open this dialog's help page.
    ''' </summary>
    Private ObjKey As String = "PntEdtSpr"

#Region "Entry Point"
    ''' <summary>
    ''' Points are read and the grid filled inside a transaction that is disposed without Commit.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, e As System.EventArgs) Handles MyBase.Load
        If ActEdt.DarkTheme Then SetDark(Me, AppUseBlu)
        ' The product name prefixes the title only when no debugger is attached.
        If (Not Debugger.IsAttached) Then Me.Text = "MapWorks " & Me.Text
        Using Tctn As Transaction = ActDbs.TransactionManager.StartTransaction                           'begin transaction
            PrcChg = False
            ActEdt.EchoString("DS> Obtaining, Sorting & Displaying Points ... ", False)                  'Update Status
            GenSystem.DoEvents()                                                                         'refresh screens
            AddHandler WrkGrd.SortCompare, AddressOf WrkGrd_SortCompare
            ' PrcChg is False around this call so that loading does not mark any cell as changed.
            Call Points.FillGrid(Me.WrkGrd, Points.GetAll())                                             'Fill GRID w/Table
            ActEdt.EchoString("DS> Obtaining, Sorting & Displaying Points ... Done.", True)              'Update Status
            GenSystem.DoEvents()                                                                         'refresh screens
            PrcChg = True
        End Using
        ' Key preview lets the form see Escape before the grid handles it, so Escape closes the
        ' dialog from any control.
        KeyPreview = True                                                                                'sets key preview on
    End Sub
#End Region

#Region "Active Execution"
    Private Sub ActLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ActLst.SelectedIndexChanged
        ' Cases are tried in order and the first match wins, so "Select Number Range" and "Clear
        ' Number Range" reach the EndsWith("Range") case. Place any new action above a broader
        ' test it would also satisfy.
        Select Case True
            Case ActLst.Text.StartsWith("Add to")
                LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Value:"
                LabTwo.Enabled = False : ValTwo.Enabled = False : LabTwo.Text = "Value:"
            Case ActLst.Text.EndsWith("Set String")
                LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Value:"
                LabTwo.Enabled = False : ValTwo.Enabled = False : LabTwo.Text = "Value:"
            Case ActLst.Text.EndsWith("Range")
                LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Begin:"
                LabTwo.Enabled = True : ValTwo.Enabled = True : LabTwo.Text = "End:"
            Case ActLst.Text = "Desc Prefix/Suffix"
                LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Prefix:"
                LabTwo.Enabled = True : ValTwo.Enabled = True : LabTwo.Text = "Suffix:"
            Case ActLst.Text = "Desc Replace"
                LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Find:"
                LabTwo.Enabled = True : ValTwo.Enabled = True : LabTwo.Text = "Replace:"
            Case ActLst.Text = "Desc Remove"
                LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Begin:"
                LabTwo.Enabled = True : ValTwo.Enabled = True : LabTwo.Text = "Count:"
            Case ActLst.Text = "Point Prefix/Suffix"
                LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Prefix:"
                LabTwo.Enabled = True : ValTwo.Enabled = True : LabTwo.Text = "Suffix:"
            Case ActLst.Text.StartsWith("Scale")
                LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Value:"
                LabTwo.Enabled = False : ValTwo.Enabled = False : LabTwo.Text = "Value:"
            ' Separators and actions without inputs (delete, case changes, invert, swap) disable
            ' both boxes and clear their text.
            Case Else
                LabOne.Enabled = False : ValOne.Enabled = False : ValOne.Text = ""
                LabTwo.Enabled = False : ValTwo.Enabled = False : ValTwo.Text = ""
        End Select
    End Sub
    Private Sub CmdBeg_Click(sender As System.Object, e As System.EventArgs) Handles CmdBeg.Click
        Dim SelDir As Boolean = ActLst.Text.StartsWith("Select")
        Select Case ActLst.Text
            Case "Add to Point"                                                                'Adds a specified number to the selected point numbers
                If ValOne.Text.IsValid Then
                    If IsNumeric(CObj(ValOne.Text)) Then
                        ' Rows are handled in grid order and each new number is checked against
                        ' the current values of all other rows. For example, with points 1 and 2
                        ' selected and a value of 1, row 1 would become 2 and is refused, then row
                        ' 2 becomes 3.
                        For I As Integer = 0 To WrkGrd.RowCount - 1
                            ' A point that is not a number gets nothing added, and no new
                            ' number clashes with it.
                            If WrkGrd.Rows(I).Selected AndAlso IsNumeric(WrkGrd(PntCol, I).Value) Then
                                Dim Val1 As Integer = CType(WrkGrd(PntCol, I).Value, Integer)
                                Dim Val2 As Integer = Val1 + CType(CObj(ValOne.Text), Integer)
                                Dim ErrPnt As Boolean = False
                                For J As Integer = 0 To WrkGrd.RowCount - 1
                                    If Not (J = I) AndAlso IsNumeric(WrkGrd(PntCol, J).Value) Then
                                        Dim Test As Integer = CType(WrkGrd(PntCol, J).Value, Integer)
                                        If Val2.Equals(Test) Then ErrPnt = True : Exit For
                                    End If
                                Next
                                If Not ErrPnt Then
                                    WrkGrd(PntCol, I).Value = Val2                             'change the value of the desired element
                                Else
                                    ActEdt.EchoString("DS> Can't Assign Number (" & Val2 & "), Already Exists", True)
                                End If
                            End If
                        Next
                    Else
                        MsgBox("Input Value Error")
                    End If
                End If
            Case "Add to Northing", "Add to Easting", _
                 "Add to Elevation"                                                            'Adds specified value to selected North, East or Elev Values
                If ValOne.Text.IsValid Then
                    If IsNumeric(CObj(ValOne.Text)) Then
                        ' The last word of the action text chooses the column. If the list text
                        ' and these strings differ, ColInd stays 0 and the point column is changed
                        ' instead.
                        Dim ColInd As Integer = 0 : Dim TstCol As String = ActLst.Text.SplitLast("")
                        If TstCol = "Northing" Then
                            ColInd = NorCol
                        ElseIf TstCol = "Easting" Then
                            ColInd = EasCol
                        ElseIf TstCol = "Elevation" Then
                            ColInd = ElvCol
                        End If
                        For I As Integer = 0 To WrkGrd.RowCount - 1
                            If WrkGrd(0, I).Selected Then
                                WrkGrd(ColInd, I).Value = WrkGrd(ColInd, I).Value + CObj(ValOne.Text.ToDouble)
                            End If
                        Next
                    Else
                        MsgBox("Input Value Error")
                    End If
                End If
            Case "Delete Selected"                                                             'Deletes Selected Rows
                ' Reuses the toolbar toggle, so running this on rows already marked clears their
                ' mark.
                TbrDel.PerformClick()
            Case "Desc Prefix/Suffix"                                                          'Prefix/Suffix for Descriptions
                If ValOne.Text.IsValid Then
                    For I As Integer = 0 To WrkGrd.RowCount - 1
                        If WrkGrd.Rows(I).Selected Then                                        'check to see that the row is selected
                            Dim ChgItm As String = CType(WrkGrd(DesCol, I).Value, String)      'Get the current Value of the Selected Cell
                            WrkGrd(DesCol, I).Value = ValOne.Text & ChgItm & ValTwo.Text                'Set the New Value to the Selected Cell
                        End If
                    Next
                End If
            Case "Desc Replace"
                If ValOne.Text.IsValid Then
                    For I As Integer = 0 To WrkGrd.RowCount - 1
                        If WrkGrd.Rows(I).Selected Then                                        'check to see that the row is selected
                            If WrkGrd(DesCol, I).Value.ToString.ToUpper.Contains(ValOne.Text.ToUpper) Then
                                WrkGrd(DesCol, I).Value = Regex.Replace(WrkGrd(DesCol, I).Value.ToString, Regex.Escape(ValOne.Text), Function(m As Match) ValTwo.Text, RegexOptions.IgnoreCase)
                            End If
                        End If
                    Next
                End If
            Case "Desc Remove"
                If ValOne.Text.IsValid AndAlso ValTwo.Text.IsValid Then
                    For I As Integer = 0 To WrkGrd.RowCount - 1
                        If WrkGrd.Rows(I).Selected Then                                        'check to see that the row is selected
                            ' This keeps, rather than deletes, Count characters starting at the
                            ' 1-based Begin position. For example, "ABCDEFG" with Begin 2 and
                            ' Count 3 passes 7 >= 5 and becomes "BCD".
                            If WrkGrd(DesCol, I).Value.ToString.Length >= (ValOne.Text.ToInteger + ValTwo.Text.ToInteger) Then
                                WrkGrd(DesCol, I).Value = WrkGrd(DesCol, I).Value.ToString.Substring(ValOne.Text.ToInteger - 1, ValTwo.Text.ToInteger)
                            End If
                        End If
                    Next
                End If
            Case "Desc Set String"                                                             'Sets SELECTED Value(s) to Specified String
                If ValOne.Text.IsValid Then
                    For I As Integer = 0 To WrkGrd.RowCount - 1
                        If WrkGrd.Rows(I).Selected Then                                        'check to see that the row is selected
                            WrkGrd(DesCol, I).Value = ValOne.Text
                        End If
                    Next
                End If
            Case "Desc Upper Case", "Desc Lower Case", "Desc Sentence Case", _
                 "Desc Title Case"                                                             'Upper/lower/Sentence Case for Descriptions
                For I As Integer = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(I).Selected Then                                            'check to see that the row is selected
                        Dim ChgItm As String = CType(WrkGrd(DesCol, I).Value, String)          'Get the current Value of the Selected Cell
                        ' The second word of the action text ("Upper", "Lower", "Sentence" or
                        ' "Title") picks the case method; any other word leaves the text unchanged
                        ' but still writes it back.
                        Dim CasTyp As String = ActLst.Text.SplitIndex(1, "")
                        If CasTyp = "Upper" Then                                               'Convert to UPPER CASE as needed
                            ChgItm = ChgItm.ToCase(GenStrings.CaseMethod.Upper)
                        ElseIf CasTyp = "Lower" Then                                           'Convert to lower case as needed
                            ChgItm = ChgItm.ToCase(GenStrings.CaseMethod.Lower)
                        ElseIf CasTyp = "Sentence" Then                                        'Convert to Sentence case as needed
                            ChgItm = ChgItm.ToCase(GenStrings.CaseMethod.Sentence)
                        ElseIf CasTyp = "Title" Then                                           'Convert to Title case as needed
                            ChgItm = ChgItm.ToCase(GenStrings.CaseMethod.Title)
                        End If
                        WrkGrd(DesCol, I).Value = ChgItm                                       'Set the New Value to the Selected Cell
                    End If
                Next
            Case "Invert Elevations"                                                           'Inversion of Selected Elevations
                For I As Integer = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(I).Selected Then
                        Dim sng1 As Double = CType(WrkGrd(ElvCol, I).Value, Double)            'Get the current Value of the Selected Cell
                        Dim sng2 As Double = sng1.Inverted
                        WrkGrd(ElvCol, I).Value = sng2                                         'Set the New Value to the Selected Cell
                    End If
                Next
            Case "Point Prefix/Suffix"
                For I As Integer = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(I).Selected Then                                        'check to see that the row is selected
                        Dim ChgItm As String = CType(WrkGrd(PntCol, I).Value, String)      'Get the current Value of the Selected Cell
                        ChgItm = ValOne.Text & ChgItm & ValTwo.Text
                        WrkGrd(PntCol, I).Value = ChgItm                                       'Set the New Value to the Selected Cell
                    End If
                Next
            Case "Scale Northing", "Scale Easting", "Scale Elevation"                          'Multiplies specified value by Selected North, East or Elev Values
                If ValOne.Text.IsValid Then
                    If IsNumeric(CObj(ValOne.Text)) Then
                        Dim ColInd As Integer = 0 : Dim TstCol As String = ActLst.Text.SplitLast("")
                        If TstCol = "Northing" Then
                            ColInd = NorCol
                        ElseIf TstCol = "Easting" Then
                            ColInd = EasCol
                        ElseIf TstCol = "Elevation" Then
                            ColInd = ElvCol
                        End If
                        For I As Integer = 0 To WrkGrd.RowCount - 1
                            If WrkGrd(0, I).Selected Then
                                WrkGrd(ColInd, I).Value = WrkGrd(ColInd, I).Value * CObj(ValOne.Text.ToDouble)
                            End If
                        Next
                    Else
                        MsgBox("Input Value Error")
                    End If
                End If
            Case "Select Number Range", "Clear Number Range"                                   'Select Points (rows) within a range
                If ValOne.Text.IsValid AndAlso ValTwo.Text.IsValid Then
                    If IsNumeric(CObj(ValOne.Text)) AndAlso IsNumeric(CObj(ValTwo.Text)) Then
                        Dim Itm1 As Integer = ValOne.Text.ToInteger
                        Dim Itm2 As Integer = ValTwo.Text.ToInteger
                        For I As Integer = 0 To WrkGrd.RowCount - 1                            'for the entire column
                            ' Only rows whose selection state would change are tested. SelDir is
                            ' True for "Select Number Range" and False for "Clear Number Range",
                            ' so the same loop adds rows to or removes rows from the selection.
                            If WrkGrd.Rows(I).Selected <> SelDir Then                          'check rows whose selection would change
                                ' Rows outside the Begin to End numbers, and points that are not
                                ' numbers, keep their current selection.
                                If IsNumeric(WrkGrd(PntCol, I).Value) AndAlso CType(WrkGrd(PntCol, I).Value, Integer).Between(Itm1, Itm2) Then WrkGrd.Rows(I).Selected = SelDir
                            End If
                        Next
                    End If
                End If
            Case "Swap North/East"                                                             'Swap North & East values
                ' Asks for confirmation because the swap applies to every selected row at once.
                Dim OutInt As MsgBoxResult = MsgBox("Continue to Swap North/East Values?", MsgBoxStyle.OkCancel, Me.Text)
                If OutInt = MsgBoxResult.Ok Then
                    For I As Integer = 0 To WrkGrd.RowCount - 1
                        If WrkGrd.Rows(I).Selected Then
                            Dim NorTmp As Double = CType(WrkGrd(NorCol, I).Value, Double)
                            Dim EasTmp As Double = CType(WrkGrd(EasCol, I).Value, Double)
                            WrkGrd(EasCol, I).Value = NorTmp : WrkGrd(NorCol, I).Value = EasTmp
                        End If
                    Next
                End If

        End Select
    End Sub
#End Region

#Region "Grid Events"
    Private Sub WrkGrd_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles WrkGrd.CellFormatting
        ' While the current cell is in edit mode the value's plain ToString is shown in place of
        ' the column's formatted text.
        If WrkGrd.IsCurrentCellInEditMode AndAlso WrkGrd.CurrentCell IsNot Nothing AndAlso _
           e.ColumnIndex = WrkGrd.CurrentCell.ColumnIndex AndAlso e.RowIndex = WrkGrd.CurrentCell.RowIndex AndAlso _
           WrkGrd(e.ColumnIndex, e.RowIndex).Value IsNot Nothing Then e.Value = WrkGrd(e.ColumnIndex, e.RowIndex).Value.ToString
    End Sub
    Private Sub WrkGrd_CellValidating(ByVal sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles WrkGrd.CellValidating
        ' Only a typed change to the point column is checked. The compare ignores case across all
        ' other rows, and e.Cancel keeps the user in the cell until the name is unique.
        If WrkGrd.IsCurrentCellDirty AndAlso e.ColumnIndex = PntCol Then
            Dim ErrMsg As String = "" : Dim TstStr As String = e.FormattedValue.ToString.ToUpper
            For I As Integer = 0 To WrkGrd.RowCount - 1
                If I = e.RowIndex Then Continue For
                Dim TmpStr As String = CType(WrkGrd(PntCol, I).Value, String)
                If TmpStr.ToUpper.Equals(TstStr) Then
                    ErrMsg = "Point Name Exists" : Exit For
                End If
            Next
            If ErrMsg.IsValid Then
                MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Me.Text) : e.Cancel = True
            End If
        End If
    End Sub
    Private Sub WrkGrd_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellValueChanged
        ' Marks only the edited cell; Accept scans every column for this color to decide whether a
        ' row is written.
        If PrcChg Then WrkGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = ForChg
    End Sub
    Private Sub WrkGrd_SelectionChanged(sender As System.Object, e As System.EventArgs) Handles WrkGrd.SelectionChanged
        ' The action bar and Save are usable only while at least one whole row is selected. All
        ' input boxes are re-enabled here whatever the current action is.
        Dim TmpBol As Boolean = (WrkGrd.SelectedRows.Count > 0)
        ActLbl.Enabled = TmpBol : ActLst.Enabled = TmpBol
        LabOne.Enabled = TmpBol : ValOne.Enabled = TmpBol : LabTwo.Enabled = TmpBol : ValTwo.Enabled = TmpBol
        CmdBeg.Enabled = TmpBol : TbrSav.Enabled = TmpBol
    End Sub
    ''' <summary>
    ''' Sorts the point column as integers. When a value will not convert, for example after a
    ''' prefix or suffix makes it text, the exception is swallowed and Handled stays False, so the
    ''' grid uses its default comparison.
    ''' </summary>
    Private Sub WrkGrd_SortCompare(ByVal Sender As Object, ByVal E As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles WrkGrd.SortCompare
        If E.Column.Index = PntCol Then
            Try                                                                                'Needed for the Initial Loading Event
                ' Never returns 0, so two equal numbers are always ordered as first greater than
                ' second.
                E.SortResult = CType(IIf(CType(E.CellValue1, Integer) < CType(E.CellValue2, Integer), _
                                         -1, 1), Integer)
                E.Handled = True
            Catch
            End Try
        End If
    End Sub
#End Region

#Region "Exit Events"
    Private Sub Accept_Click(ByVal sender As Object, e As System.EventArgs) Handles Accept.Click
        Dim IdsLst As New List(Of ObjectId) : Dim PntLst As New List(Of SurveyPoint)           'instantiate lists
        ActEdt.EchoString("DS> Applying Additions, Changes and Deletions ... ", False)         'Update Status
        GenSystem.DoEvents()                                                                   'refresh screens
        Using Tctn As Transaction = ActDbs.TransactionManager.StartTransaction                 'begin transaction
            ' Rows are classified by the first cell's colors only. A row marked for deletion is
            ' erased even if edited, because the ElseIf skips its change test. A row with a BakNew
            ' first cell is written in full.
            For I As Integer = 0 To WrkGrd.RowCount - 1                                        'for the entire column
                Dim ChgBol As Boolean = False                                                  'Indicates that values have been changed
                If WrkGrd(0, I).Style.BackColor = BakDel Then                                  'Row has been Deleted
                    IdsLst.Add(WrkGrd.Rows(I).Tag)                                             'add point to delete list
                ElseIf WrkGrd(0, I).Style.BackColor = BakNew Then                              'Row has been Added
                    ChgBol = True                                                              'Mark for Changes
                Else                                                                           'Row has not been Added
                    For C As Integer = 0 To WrkGrd.ColumnCount - 1
                        If WrkGrd(C, I).Style.ForeColor = ForChg Then ChgBol = True : Exit For 'Cell has a Changed Value
                    Next
                End If
                If ChgBol Then
                    Dim SnvRow As New SurveyPoint                                              'instantiate a new survey point
                    SnvRow.Point = CType(WrkGrd(PntCol, I).Value, String)                      'add point Name
                    SnvRow.Northing = CType(WrkGrd(NorCol, I).Value, Double)                   'add point Northing
                    SnvRow.Easting = CType(WrkGrd(EasCol, I).Value, Double)                    'add point Easting
                    SnvRow.Elevation = CType(WrkGrd(ElvCol, I).Value, Double)                  'add point Elevation
                    SnvRow.RawDescription = CType(WrkGrd(DesCol, I).Value, String)             'add point raw description
                    ' The row Tag carries the point's ObjectId, which Points.Add receives along
                    ' with the grid values.
                    SnvRow.ObjectId = WrkGrd.Rows(I).Tag
                    Call PntLst.Add(SnvRow)
                End If
            Next
            ' Erasures run before Points.Add, and both happen inside one transaction that is
            ' committed only after both calls return.
            If IdsLst.Count > 0 Then Call ActDbs.ObjectErase(IdsLst)                           'Delete Points
            If PntLst.Count > 0 Then Call Points.Add(PntLst, False, "")                        'Create or Change Points
            Tctn.Commit()
        End Using
        ActEdt.EchoString("DS> Applying Additions, Changes and Deletions ... Done.", True)     'Update Status
        GenSystem.DoEvents()                                                                   'refresh screens
        Me.Close()
    End Sub
    ''' <summary>
    ''' Closes without writing; edits and deletion marks exist only in the grid and are lost.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()                                             'Closes the Form if Escape Key Pressed
    End Sub
#End Region

#Region "Tools"
    Private Sub SelAll_Click(ByVal sender As Object, e As System.EventArgs) Handles SelAll.Click
        For I As Integer = 0 To WrkGrd.RowCount - 1
            WrkGrd.Rows(I).Selected = True
        Next
    End Sub
    ''' <summary>
    ''' Selects the rows of points that share a location with another row (northing and easting
    ''' equal at the drawing's LUPREC decimals, as PntEdtDup compares them).
    ''' </summary>
    Private Sub SelDup_Click(ByVal sender As Object, e As System.EventArgs) Handles SelDup.Click
        Dim LocKey As Func(Of Integer, String) = Function(I) Math.Round(CDbl(WrkGrd(NorCol, I).Value), ActDbs.Luprec) & "¦" & Math.Round(CDbl(WrkGrd(EasCol, I).Value), ActDbs.Luprec)
        Dim KeyLst As List(Of String) = Enumerable.Range(0, WrkGrd.RowCount).Select(LocKey).ToList
        For I As Integer = 0 To WrkGrd.RowCount - 1
            If KeyLst.IndexOf(KeyLst(I)) <> KeyLst.LastIndexOf(KeyLst(I)) Then WrkGrd.Rows(I).Selected = True
        Next
    End Sub
    ''' <summary>
    ''' Asks for the Begin and End numbers at the command line, then selects the rows in that range
    ''' as the "Select Number Range" action does.
    ''' </summary>
    Private Sub SelRng_Click(ByVal sender As Object, e As System.EventArgs) Handles SelRng.Click
        Call FormHide(ActEdt, Me, False)
        Dim BegRes As PromptIntegerResult = ActEdt.GetInteger(vbLf & "DS> Begin Number:")
        Dim EndRes As PromptIntegerResult = If(BegRes.Status = PromptStatus.OK, ActEdt.GetInteger(vbLf & "DS> End Number:"), BegRes)
        Call FormShow(ActEdt, Me, False)
        If EndRes.Status <> PromptStatus.OK Then Exit Sub
        ActLst.Text = "Select Number Range" : ValOne.Text = BegRes.Value : ValTwo.Text = EndRes.Value
        Call CmdBeg_Click(Nothing, Nothing)
    End Sub
    Private Sub SelNon_Click(ByVal sender As Object, e As System.EventArgs) Handles SelNon.Click
        For I As Integer = 0 To WrkGrd.RowCount - 1
            WrkGrd.Rows(I).Selected = False
        Next
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, e As System.EventArgs) Handles ShoHlp.Click
        ActEdt.ShowHelp(ObjKey)                                                                'Call Help Web Page
    End Sub
    Private Sub TbrExl_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrExl.Click
        WrkGrd.SendToExcel(True)
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrTbl.Click
        WrkGrd.SendToTable()
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        WrkGrd.SendToBrowser()
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click
        WrkGrd.SendToWord(True)
    End Sub

    ''' <summary>
    ''' Writes only the selected rows, using their current grid values, and rows marked for deletion
    ''' are included if selected.
    ''' </summary>
    Private Sub TbrSav_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrSav.Click
        Using FleOpn As New SaveFileDialog                                                     'instantiate the form
            FleOpn.Filter = PntExportFilters.ExtFilters()                                      'retrieve list of file extentions
            FleOpn.Title = "Specify Output File"                                               'identify form purpose
            If (FleOpn.ShowDialog = DialogResult.OK) Then                                      'display the save file dialog
                GenSystem.DoEvents()
                Dim FilNam As String = FleOpn.FileName                                         'Retrieve File Name
                Dim PntLst As New List(Of SurveyPoint)                                         'Create Empty Point Collection
                For I As Integer = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(I).Selected Then
                        Dim SnvRow As New SurveyPoint                                          'instantiate a new survey point
                        SnvRow.Point = CType(WrkGrd(PntCol, I).Value, String)                  'add point Name
                        SnvRow.Northing = CType(WrkGrd(NorCol, I).Value, Double)               'add point Northing
                        SnvRow.Easting = CType(WrkGrd(EasCol, I).Value, Double)                'add point Easting
                        SnvRow.Elevation = CType(WrkGrd(ElvCol, I).Value, Double)              'add point Elevation
                        SnvRow.RawDescription = CType(WrkGrd(DesCol, I).Value, String)         'add point raw description
                        Call PntLst.Add(SnvRow)
                    End If
                Next
                If PntFileWrite(FilNam, PntLst) Then                                           'create the point file
                    ' The status line shows the count and the extension in upper case without its
                    ' dot; for example, "job.csv" reports "CSV".
                    ActEdt.EchoString("DS> (" & PntLst.Count & ") points written to " & _
                                      System.IO.Path.GetExtension(FilNam).ToUpper.Replace(".", "") & " file.", True)
                End If
            End If
        End Using
    End Sub
    Private Sub TbrCpy_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click
        WrkGrd.SendToClipboard()                                                               'Send the contents to Clipboard
    End Sub
    Private Sub TbrDel_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TbrDel.Click
        WrkGrd.SuspendLayout()                                                                 'Suspend Layout while Modifying Grid Color
        ' This toggles the mark. A marked row goes back to White, not to its earlier color, so an
        ' unmarked row is then judged only by its ForChg cells.
        For I As Integer = 0 To WrkGrd.RowCount - 1
            If WrkGrd.Rows(I).Selected Then                                                    'Checks to see if Row is selected
                Dim BakTmp As System.Drawing.Color = System.Drawing.Color.Transparent
                If WrkGrd(0, I).Style.BackColor = BakDel Then                                  'need to reset to normal color
                    BakTmp = Drawing.Color.White
                Else                                                                           'need to set to delete color
                    BakTmp = BakDel
                End If
                For J As Integer = 0 To WrkGrd.ColumnCount - 1
                    WrkGrd(J, I).Style.BackColor = BakTmp
                Next
            End If
        Next
        WrkGrd.ResumeLayout()                                                                  'Resume Layout after Modifying Grid Color
        ' Clearing the current cell leaves no cell in edit or focus state after the colors change.
        WrkGrd.CurrentCell = Nothing                                                           'Reset Current Cell to NO Selection
    End Sub
#End Region

End Class
