' Converts one coordinate pair at a time from a source coordinate system to a target system inside
' AutoCAD and adds each result as a row in a grid. The six entry-method handlers set UseEnt and
' relabel the two entry boxes. ProcessRow reads the boxes according to UseEnt, builds a point with
' easting as X and northing as Y, passes it to TransformPoint with the two system names, and
' appends the source and converted values. Input comes from typing (Enter in the second box), the
' process button, or a point picked in the drawing. Settings are restored from the registry on
' load and written back on closing, and the toolbar handlers send the grid to the clipboard,
' files, documents or a drawing table.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Public Class PrjCoordEntry
    ''' <summary>
    ''' Entry method chosen by the radio handlers. 0 means none, and ProcessRow then refuses to run.
    ''' 1 and 2 are northing/easting in either order, 3 and 4 are plain decimal latitude/longitude,
    ''' and 5 and 6 are parsed with Dms2DD. Odd values put northing or latitude in the first box.
    ''' </summary>
    Private UseEnt As Integer = 0
    Private WasPik As Boolean = False
    ''' <summary>
    ''' Registry subkey for this form's own settings, also passed to ShowHelp as the help key.
    ''' </summary>
    Private ObjKey As String = "PrjCrdEnt"

    Private Sub Cancel_Click()
        '-----
        ' exits program
        '-----
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each of the six handlers only relabels the boxes and sets UseEnt, so MainForm_Load and
    ''' SrcTxt_Validated call them directly with Nothing to replay a choice. Calling one this way
    ''' does not change which radio button is checked.
    ''' </summary>
    Private Sub Entry1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Entry1.Click
        LabOne.Text = "Northing:"
        LabTwo.Text = "Easting:"
        UseEnt = 1
    End Sub
    Private Sub Entry2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Entry2.Click
        LabOne.Text = "Easting:"
        LabTwo.Text = "Northing:"
        UseEnt = 2
    End Sub
    Private Sub Entry3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Entry3.Click
        LabOne.Text = "Latitude:"
        LabTwo.Text = "Longitude:"
        UseEnt = 3
    End Sub
    Private Sub Entry4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Entry4.Click
        LabOne.Text = "Longitude:"
        LabTwo.Text = "Latitude:"
        UseEnt = 4
    End Sub
    ''' <summary>
    ''' Uses the same labels as Entry3. Only the UseEnt value differs, and ProcessRow uses it to
    ''' parse the boxes with Dms2DD instead of CDbl.
    ''' </summary>
    Private Sub Entry5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Entry5.Click
        LabOne.Text = "Latitude:"
        LabTwo.Text = "Longitude:"
        UseEnt = 5
    End Sub
    Private Sub Entry6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Entry6.Click
        LabOne.Text = "Longitude:"
        LabTwo.Text = "Latitude:"
        UseEnt = 6
    End Sub
    ''' <summary>
    ''' Selecting the whole existing value on focus lets the next keystrokes replace it. When the
    ''' box is empty, IsValid fails and nothing is selected.
    ''' </summary>
    Private Sub EntOne_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntOne.GotFocus
        '-----
        ' if a value is entered in EntOne, select it if this
        'event is fired
        '-----
        If IsValid(EntOne.Text) Then
            EntOne.SelectionStart = 0
            EntOne.SelectionLength = Len(EntOne.Text)
        End If
    End Sub

    Private Sub EntTwo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntTwo.GotFocus
        '-----
        ' if a value is entered in EntTwo, select it if this
        'event is fired
        '-----
        If IsValid(EntTwo.Text) Then
            EntTwo.SelectionStart = 0
            EntTwo.SelectionLength = Len(EntTwo.Text)
        End If
    End Sub

    ''' <summary>
    ''' Enter in the second box processes the pair. ProcessRow then moves focus back to EntOne, so a
    ''' series of points can be typed without the mouse.
    ''' </summary>
    Private Sub EntTwo_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EntTwo.KeyDown
        If e.KeyCode = Keys.Enter Then ProcessRow()
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click, ShoHlp.Click
        '-----
        ' calls the help routine passing this form name
        '-----
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Source and target systems go under the shared PrjGenCfg key, while the entry method and
    ''' radio states go under this form's ObjKey.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '-----
        ' store the values in the registry on unload
        '-----
        Call RegPutValue("MapWorks", "PrjGenCfg", "LstSrc", SrcTxt.Text)
        Call RegPutValue("MapWorks", "PrjGenCfg", "LstTar", TarTxt.Text)
        ' UseEnt is stored as text and converted back to an integer when it is assigned in
        ' MainForm_Load.
        Call RegPutValue("MapWorks", ObjKey, "LstEnt", Format(UseEnt))
        Call RegPutValue("MapWorks", ObjKey, "ResFmt", ResFmt.Checked)
        Call RegPutValue("MapWorks", ObjKey, "Entry1", Entry1.Checked)
        Call RegPutValue("MapWorks", ObjKey, "Entry2", Entry2.Checked)
        Call RegPutValue("MapWorks", ObjKey, "Entry3", Entry3.Checked)
        Call RegPutValue("MapWorks", ObjKey, "Entry4", Entry4.Checked)
        Call RegPutValue("MapWorks", ObjKey, "Entry5", Entry5.Checked)
        Call RegPutValue("MapWorks", ObjKey, "Entry6", Entry6.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '-----
        ' load the form UI from the stored registry values
        '-----
        Dim SrcPrj As String
        Dim TarPrj As String
        Dim LstEnt As String

        ' Applies the dark colour scheme only when the editor reports a dark theme.
        If DarkTheme(ActEdt()) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        '-----
        ' get from the registry
        '-----
        SrcPrj = RegGetValue("MapWorks", "PrjGenCfg", "LstSrc", "")
        TarPrj = RegGetValue("MapWorks", "PrjGenCfg", "LstTar", "")
        LstEnt = RegGetValue("MapWorks", ObjKey, "LstEnt", "")
        ResFmt.Checked = RegGetValue("MapWorks", ObjKey, "ResFmt", False)
        Entry1.Checked = RegGetValue("MapWorks", ObjKey, "Entry1", True)
        Entry2.Checked = RegGetValue("MapWorks", ObjKey, "Entry2", False)
        Entry3.Checked = RegGetValue("MapWorks", ObjKey, "Entry3", False)
        Entry4.Checked = RegGetValue("MapWorks", ObjKey, "Entry4", False)
        Entry5.Checked = RegGetValue("MapWorks", ObjKey, "Entry5", False)
        Entry6.Checked = RegGetValue("MapWorks", ObjKey, "Entry6", False)
        '-----
        ' if numeric, look it up
        '-----
        If IsValid(SrcPrj) AndAlso IsNumeric(SrcPrj) Then SrcPrj = FindAliasFromEpsg(SrcPrj)
        If IsValid(TarPrj) AndAlso IsNumeric(TarPrj) Then TarPrj = FindAliasFromEpsg(TarPrj)
        '-----
        ' test for existing values
        '-----
        If IsValid(SrcPrj) And IsValid(TarPrj) Then
            SrcTxt.Text = SrcPrj
            ' Calling the Validated handlers directly fills the descriptions and unit labels as if
            ' the user had left each box. UseEnt is still 0 at this point, so the entry-method
            ' adjustment in SrcTxt_Validated is skipped.
            SrcTxt_Validated(Nothing, Nothing)
            TarTxt.Text = TarPrj
            TarTxt_Validated(Nothing, Nothing)
        End If
        '-----
        ' set the entry box label strings to specify what is expected
        '-----
        If IsValid(LstEnt) Then
            UseEnt = LstEnt
            Select Case UseEnt
                Case 1
                    Entry1.Checked = True
                    Entry1_Click(Nothing, Nothing)
                Case 2
                    Entry2.Checked = True
                    Entry2_Click(Nothing, Nothing)
                Case 3
                    Entry3.Checked = True
                    Entry3_Click(Nothing, Nothing)
                Case 4
                    Entry4.Checked = True
                    Entry4_Click(Nothing, Nothing)
                Case 5
                    Entry5.Checked = True
                    Entry5_Click(Nothing, Nothing)
                Case 6
                    Entry6.Checked = True
                    Entry6_Click(Nothing, Nothing)
            End Select
        End If

        ResGrd.ColumnHeadersHeight = 36

        ' Runs source validation again now that UseEnt is restored. For example, a saved method of
        ' 5 with a source system of type "P" is switched to method 1 here.
        SrcTxt_Validated(Nothing, Nothing)
        ' When running from a .bundle folder, the system boxes become read-only, so systems change
        ' only through the selection buttons. Those buttons set the Text property in code, which
        ' still works.
        If My.Application.Info.DirectoryPath.Contains(".bundle") Then
            SrcTxt.ReadOnly = True
            TarTxt.ReadOnly = True
        End If
        ' Starts with focus on Cancel rather than an entry box.
        Cancel.Focus()

    End Sub

    Private Sub PikPnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikPnt.Click
        '-----
        ' anchor point selection
        '-----
        Dim opt As PromptPointOptions
        Dim res As PromptPointResult
        '-----
        ' setup anchor point
        '-----
        Me.Hide()
        opt = New PromptPointOptions(vbCrLf & "DS> Pick Point:")
        res = ActEdt.GetPoint(opt)
        If res.Status = PromptStatus.OK Then
            '-----
            ' account for different entry orders. If select
            ' fill text boxes with selected drawing values
            '-----
            Select Case UseEnt
                Case 1, 3, 5
                    EntOne.Text = res.Value.Y.ToString
                    EntTwo.Text = res.Value.X.ToString
                Case 2, 4, 6
                    EntOne.Text = res.Value.X.ToString
                    EntTwo.Text = res.Value.Y.ToString
            End Select
            WasPik = True
            EntTwo.Focus()
            ' A successful pick is converted immediately, adding one grid row per pick.
            Call ProcessRow()
        End If
        Me.Show()
    End Sub

    Private Sub PrcEnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcEnt.Click
        ProcessRow()
    End Sub


    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click
        '-----
        ' get the selection from the select system form
        '-----
        Dim TmpStr As String

        ' SelectSystem is given the current text. An empty return means no choice was made, so the
        ' box keeps its value.
        TmpStr = SelectSystem(SrcTxt.Text)
        If TmpStr.Length > 0 Then
            SrcTxt.Text = TmpStr
            SrcTxt_Validated(Nothing, Nothing)
        End If
    End Sub

    Private Sub SrcTxt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SrcTxt.Validated
        '-----
        ' validate the source system name/number when it is being left
        '-----
        Dim Res As PrjDatRec
        '-----
        ' skip if box is empty
        '-----
        If SrcTxt.TextLength > 0 Then
            '-----
            ' if a number is entered, then find the alias of the system
            '-----
            If IsNumeric(SrcTxt.Text) Then SrcTxt.Text = FindAliasFromEpsg(SrcTxt.Text)
            ' Both unit labels come from the same UniVal, so the two entry boxes always show the
            ' source system's unit.
            Res = SystemDetails(SrcTxt.Text)
            SrcDes.Text = DisplayDescription(Res)
            UniOne.Text = ToCase(UnitName(Res.UniVal), CaseMethod.Proper)
            UniTwo.Text = ToCase(UnitName(Res.UniVal), CaseMethod.Proper)
            ' Keeps the entry method consistent with the source system type. A "P" system with
            ' method 3 to 6 switches to method 1, a "G" system with method 1 or 2 switches to
            ' method 3, and any other type leaves the method unchanged. When UseEnt is 0, nothing
            ' is switched.
            If UseEnt > 0 Then
                If Res.SysTyp = "P" Then
                    If UseEnt > 2 Then Entry1_Click(Nothing, Nothing)
                Else
                    If Res.SysTyp = "G" And UseEnt < 3 Then Entry3_Click(Nothing, Nothing)
                End If
            End If
        End If
    End Sub


    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        '-----
        ' calls the help routine passing this form name
        '-----
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click
        '-----
        ' gets the form selection from the select system form
        '-----
        Dim TmpStr As String

        TmpStr = SelectSystem(TarTxt.Text)
        If TmpStr.Length > 0 Then
            TarTxt.Text = TmpStr
            TarTxt_Validated(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the source handler, this only updates the description. Units and entry method depend
    ''' on the source system alone.
    ''' </summary>
    Private Sub TarTxt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TarTxt.Validated
        '-----
        ' validate the target system name/number when it is being
        'left
        '-----
        ' get s target description if exist
        '-----
        Dim Res As PrjDatRec
        '-----
        ' make sure not empty
        '-----
        If TarTxt.TextLength > 0 Then
            '-----
            ' if a number is entered, then find the alias of the system
            '-----
            If IsNumeric(TarTxt.Text) Then TarTxt.Text = FindAliasFromEpsg(TarTxt.Text)
            Res = SystemDetails(TarTxt.Text)
            TarDes.Text = DisplayDescription(Res)
        End If
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        ' Copies the grid contents to the clipboard.
        Call SendToClipboard(ResGrd)
    End Sub


    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        '-----
        ' send the grid contents to Excel
        '-----
        Call SendToExcel(ResGrd, False)
    End Sub
    ''' <summary>
    ''' Removes the result rows and keeps the column layout.
    ''' </summary>
    Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        ResGrd.Rows.Clear()
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        '-----
        ' send the grid contents to the browser
        '-----
        Call SupExtDataGrid.SendToBrowser(ResGrd)
    End Sub


    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        '-----
        ' send the grid contents to a file
        '-----
        Call SendToFile(ResGrd)
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        '-----
        ' send the grid contents to a table
        '-----
        Call SupExtDataGrid.SendToTable(ResGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        '-----
        ' send the grid contents to Word
        '-----
        Call SendToWord(ResGrd, False)
    End Sub
    ''' <summary>
    ''' Enables only the methods that fit the type code: "G" allows methods 3 to 6, and any other
    ''' code allows 1 and 2. When the checked radio is disabled, the first allowed one is checked
    ''' instead.
    ''' </summary>
    Private Sub DoGraySet(ByVal SrcTyp As String)
        '-----
        ' gray the possible entry types
        '-----
        If SrcTyp = "G" Then
            Entry1.Enabled = False
            Entry2.Enabled = False
            Entry3.Enabled = True
            Entry4.Enabled = True
            Entry5.Enabled = True
            Entry6.Enabled = True
            If Entry1.Checked Or Entry2.Checked Then Entry3.Checked = True
        Else
            Entry1.Enabled = True
            Entry2.Enabled = True
            Entry3.Enabled = False
            Entry4.Enabled = False
            Entry5.Enabled = False
            Entry6.Enabled = False
            If Entry3.Checked Or Entry4.Checked _
            Or Entry5.Checked Or Entry6.Checked Then Entry1.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless both boxes are valid. Rejects non-numeric text for methods 1 to 4 and
    ''' refuses UseEnt 0. On success it adds one six-column row: source name, northing, easting,
    ''' target name, target Y, target X, each number with four decimals.
    ''' </summary>
    Private Sub ProcessRow()
        '-----
        ' variables
        '-----
        Dim EasVal As Double
        Dim NorVal As Double
        Dim SrcPt As Point3d
        Dim TarPt As Point3d
        Dim NewRow As String
        Dim CanPrj As Boolean
        '-----
        ' if anchor box entries is valid do work
        '-----
        If IsValid(EntOne.Text) And IsValid(EntTwo.Text) Then
            CanPrj = True
            ' Grid and decimal methods take plain numbers only; other text is reported and kept
            ' for correction, as with a missing entry method.
            If UseEnt >= 1 And UseEnt <= 4 And Not (IsNumeric(EntOne.Text) And IsNumeric(EntTwo.Text)) Then
                MsgBox("Value Must Be Numeric", vbExclamation + vbOKOnly, Me.Text)
                Exit Sub
            End If
            '-----
            ' account for different entry orders
            '-----
            Select Case UseEnt
                Case 1, 3
                    NorVal = CDbl(EntOne.Text)
                    EasVal = CDbl(EntTwo.Text)
                Case 2, 4
                    NorVal = CDbl(EntTwo.Text)
                    EasVal = CDbl(EntOne.Text)
                ' Methods 5 and 6 skip the numeric check because degree-minute-second text is left
                ' to Dms2DD to interpret.
                Case 5
                    NorVal = Dms2DD(EntOne.Text)
                    EasVal = Dms2DD(EntTwo.Text)
                Case 6
                    NorVal = Dms2DD(EntTwo.Text)
                    EasVal = Dms2DD(EntOne.Text)
                Case Else
                    MsgBox("No Entry Method Selected", vbExclamation + vbOKOnly, Me.Text)
                    CanPrj = False
            End Select
            If Not CanPrj Then Exit Sub
            ' Easting or longitude becomes X and northing or latitude becomes Y, matching the X/Y
            ' order used when a point is picked.
            SrcPt = New Point3d(EasVal, NorVal, 0)
            ' The transform uses the names currently in the system boxes, as shown after
            ' validation turned any EPSG number into an alias.
            TarPt = TransformPoint(SrcTxt.Text, TarTxt.Text, SrcPt)
            ' An invalid result adds no row and only shows a message. The entered values stay for
            ' correction.
            If SupExtPoint3d.IsValid(TarPt) Then
                ' The row is joined with "|" and split back into six cells, which holds only while
                ' neither system name contains a "|".
                With ResGrd
                    '-----
                    ' build row string if results are valid
                    '-----
                    NewRow = SrcTxt.Text & "|" & NorVal.ToString("0.0000") _
                                        & "|" & EasVal.ToString("0.0000") _
                                        & "|" & TarTxt.Text _
                                        & "|" & TarPt.Y.ToString("0.0000") _
                                        & "|" & TarPt.X.ToString("0.0000")
                    '-----
                    ' add to grid and select the last entry
                    '-----
                    .Rows.Add(Split(NewRow, "|", , vbBinaryCompare))
                    ' Selecting and scrolling to the new last row keeps the most recent result in
                    ' view.
                    .Rows(.Rows.Count - 1).Selected = True
                    .FirstDisplayedScrollingRowIndex = .Rows.Count - 1
                End With
            Else
                MsgBox("Error Projecting Coordinates", vbExclamation + vbOKOnly, Me.Text)
            End If
            ' Returns focus to the first box, where EntOne_GotFocus selects the old value so the
            ' next entry overwrites it.
            EntOne.Focus()
        End If
    End Sub

End Class
