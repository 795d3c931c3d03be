' Imports survey points given as station and offset along an alignment from a text file, converts
' them to northing and easting, and creates them as points in a chosen point group. A file is
' loaded into RawTxt, then TbrCal_Click parses each line either by a one-character delimiter with
' 1-based field numbers or by fixed-width columns, locates it on the alignment named in AliLst and
' fills WrkGrd. Accept_Click then creates points from the rows still checked. AliInf is the
' alignment state the handlers share: it is set from the list or from an on-screen pick, and
' reloaded before each calculation. Layout settings are read from the registry on load and written
' back on close, while RangeEvent and DoGray keep the fixed-width ruler and enabled boxes in step
' with the delimiter choice.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows

Public Class AliPntImport

    ''' <summary>
    ''' Alignment data shared by the list, pick and calculate handlers; its HorOid is the alignment
    ''' TbrCal_Click locates stations and offsets against.
    ''' </summary>
    Dim AliInf As TorneTix.Alignments.AlignInfo
    ''' <summary>
    ''' Used both as the registry subkey for the saved layout settings and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "AliPntImp"

#Region "Form Events"
    ''' <summary>
    ''' Builds one SurveyPoint per checked row and creates all of them in a single Points.Add call
    ''' inside a transaction. The transaction is committed even when fewer points come back than
    ''' were sent; in that case only a warning is shown. The form closes after any attempt, but an
    ''' empty grid only shows a message and the form stays open.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim SrvLst As List(Of TorneTix.SurveyPoint)
        Dim SrvPnt As TorneTix.SurveyPoint
        Dim TrnSct As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim RowPos As Integer
        If WrkGrd.RowCount > 0 Then
            SrvLst = New List(Of TorneTix.SurveyPoint)
            For RowPos = 0 To WrkGrd.Rows.Count - 1
                ' Column 0 is the check box. Column 1 is the point id, and the rest are read by
                ' column name, so those columns must match the order in which TbrCal_Click adds
                ' row values. If no row is checked, an empty list still reaches Points.Add.
                If WrkGrd.Item(0, RowPos).Value = True Then
                    SrvPnt = New TorneTix.SurveyPoint
                    SrvPnt.Point = WrkGrd.Item(1, RowPos).Value
                    SrvPnt.Northing = WrkGrd.Item("PntNor", RowPos).Value
                    SrvPnt.Easting = WrkGrd.Item("PntEas", RowPos).Value
                    SrvPnt.Elevation = WrkGrd.Item("PntElv", RowPos).Value
                    SrvPnt.RawDescription = WrkGrd.Item("PntDes", RowPos).Value
                    SrvLst.Add(SrvPnt)
                End If
            Next
            ' Finally disposes the transaction either way, so if Add throws the uncommitted work
            ' is aborted rather than left open.
            TrnSct = TorneTix.SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Try
                If TorneTix.Points.Add(SrvLst, False, PntGrp.Text).Count < SrvLst.Count Then MsgBox("Error Creating One or More Points", MsgBoxStyle.Exclamation, Me.Text)
                TrnSct.Commit()
            Finally
                If TrnSct IsNot Nothing Then TrnSct.Dispose()
            End Try
            Me.Close()
        Else
            MsgBox("Nothing to Process", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Reloads AliInf by alignment name on every selection change, including the one MainForm_Load
    ''' causes by selecting index 0. The transaction is only read from and is disposed without
    ''' Commit.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        Dim TrnAct As Autodesk.AutoCAD.DatabaseServices.Transaction = TorneTix.SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
        Try
            AliInf = TorneTix.Alignments.GetInfo(AliLst.Text)
        Finally
            If TrnAct IsNot Nothing Then TrnAct.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick the alignment in the drawing instead of from the list. AliInf is replaced
    ''' by the pick's result even when its HorOid is not valid. The list text and echo are updated
    ''' only for a valid HorOid; for example, stations 0 to 1250.5 echo as (0.00 &gt; 1250.50).
    ''' </summary>
    Private Sub AliPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliPik.Click
        Dim AliPrm As Autodesk.AutoCAD.EditorInput.PromptEntityOptions
        Dim AliSel As Autodesk.AutoCAD.EditorInput.PromptEntityResult
        Dim AliOid As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim AliTrn As Autodesk.AutoCAD.DatabaseServices.Transaction
        ' The leading line feed starts the prompt and reject message on a fresh command line.
        AliPrm = New Autodesk.AutoCAD.EditorInput.PromptEntityOptions("" & Chr(10) & "DS> Select Alignment: ")
        AliPrm.SetRejectMessage("" & Chr(10) & "DS> Selection Error !")
        AliSel = TorneTix.SupExtEditor.ActEdt.GetEntity(AliPrm)
        If AliSel.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            AliOid = AliSel.ObjectId
            AliTrn = TorneTix.SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Try
                AliInf = TorneTix.Alignments.GetInfo(AliOid)
                If AliInf.HorOid.IsValid Then
                    AliLst.Text = AliInf.AliNam
                    TorneTix.SupExtEditor.EchoString(TorneTix.SupExtEditor.ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)
                End If
            Finally
                If AliTrn IsNot Nothing Then AliTrn.Dispose()
            End Try
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Switches the layout boxes between the two parse modes of TbrCal_Click. When IsInvalid
    ''' rejects FldDel, lines are cut as fixed-width columns, so the ruler and every Beg/Wid box are
    ''' enabled. Otherwise lines are split on the delimiter and only the Beg/Wid boxes are disabled.
    ''' The field-number boxes stay enabled in both modes because IsNumeric on them decides which
    ''' values are read or marked.
    ''' </summary>
    Private Sub DoGray()
        If DotNetSupp.GenStrings.IsInvalid(FldDel.Text) Then
            RulTop.Enabled = True
            RulBot.Enabled = True
            RulBar.Enabled = True
            PntFld.Enabled = True
            PntBeg.Enabled = True
            PntWid.Enabled = True
            StaFld.Enabled = True
            StaBeg.Enabled = True
            StaWid.Enabled = True
            OfsFld.Enabled = True
            OfsBeg.Enabled = True
            OfsWid.Enabled = True
            ElvFld.Enabled = True
            ElvBeg.Enabled = True
            ElvWid.Enabled = True
            DesFld.Enabled = True
            DesBeg.Enabled = True
            DesWid.Enabled = True
        Else
            RulTop.Enabled = False
            RulBot.Enabled = False
            RulBar.Enabled = False
            PntFld.Enabled = True
            PntBeg.Enabled = False
            PntWid.Enabled = False
            StaFld.Enabled = True
            StaBeg.Enabled = False
            StaWid.Enabled = False
            OfsFld.Enabled = True
            OfsBeg.Enabled = False
            OfsWid.Enabled = False
            ElvFld.Enabled = True
            ElvBeg.Enabled = False
            ElvWid.Enabled = False
            DesFld.Enabled = True
            DesBeg.Enabled = False
            DesWid.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Loads a .csv or .txt file into RawTxt with runs of blank lines collapsed and one trailing
    ''' line break dropped, then shows the file path in the frame title.
    ''' </summary>
    Private Sub FilLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilLod.Click
        Dim RawDlg As System.Windows.Forms.OpenFileDialog
        Dim FilTxt As String
        RawDlg = New System.Windows.Forms.OpenFileDialog
        RawDlg.Filter = "All Supported Formats|*.csv;*.txt|Comma Separated Values File (*.csv)|*.csv|Ascii Text Files (*.txt)|*.txt"
        If RawDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            FilTxt = My.Computer.FileSystem.ReadAllText(RawDlg.FileName)
            ' Replace does not rescan its own output, so one pass only shortens each run of line
            ' breaks, and the loop repeats until no doubled break is left. For example, A, three
            ' breaks, B becomes A, two breaks, B after the first pass and A, one break, B after
            ' the second.
            Do Until FilTxt.Contains(System.Environment.NewLine & System.Environment.NewLine) = False
                FilTxt = FilTxt.Replace(System.Environment.NewLine & System.Environment.NewLine, System.Environment.NewLine)
            Loop
            ' Removing the final break keeps RawTxt from ending with an empty line.
            If FilTxt.EndsWith(System.Environment.NewLine) Then FilTxt = FilTxt.Substring(0, FilTxt.Length - System.Environment.NewLine.Length)
            RawTxt.SuspendLayout()
            RawTxt.Text = FilTxt
            RawTxt.ResumeLayout()
            RawFrm.Text = "Raw File" & " " & "[" & RawDlg.FileName & "]"
        End If
    End Sub

    ''' <summary>
    ''' Leaving the delimiter box redraws the ruler and reapplies the enabled states, since both
    ''' depend on whether FldDel is usable.
    ''' </summary>
    Private Sub FldDel_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldDel.Validated
        RangeEvent(Nothing, Nothing)
        DoGray()
    End Sub

    ''' <summary>
    ''' Saves each layout box's raw text, unvalidated, under ObjKey in the MapWorks registry area so
    ''' MainForm_Load can restore the same layout next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "PntFld", PntFld.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "PntBeg", PntBeg.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "PntWid", PntWid.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "StaFld", StaFld.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "StaBeg", StaBeg.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "StaWid", StaWid.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OfsFld", OfsFld.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OfsBeg", OfsBeg.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OfsWid", OfsWid.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "ElvFld", ElvFld.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "ElvBeg", ElvBeg.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "ElvWid", ElvWid.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DesFld", DesFld.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DesBeg", DesBeg.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DesWid", DesWid.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "FldDel", FldDel.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "HdrIgn", HdrIgn.Text)
    End Sub

    ''' <summary>
    ''' Applies the dark theme when the editor uses one, restores the layout, fills the alignment
    ''' and point-group lists, then draws the ruler. The defaults describe station in columns 1 to
    ''' 10, offset from column 20 and elevation from column 30, each 10 wide, which are fields 1, 2
    ''' and 3 when delimited. The point and description boxes default to empty, so IsNumeric fails
    ''' and those values are not read until a field number is entered.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TrnAct As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim AliLst As List(Of String)
        Dim LayLst As List(Of String)

        If TorneTix.SupExtEditor.DarkTheme(TorneTix.SupExtEditor.ActEdt) Then
            DotNetSupp.GenForms.SetDark(Me, TorneTix.AppSupport.AppUseBlu)
        End If

        ' The MapWorks prefix is added to the title only when no debugger is attached.
        If System.Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If

        PntFld.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "PntFld", "")
        PntBeg.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "PntBeg", "")
        PntWid.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "PntWid", "")
        StaFld.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "StaFld", "1")
        StaBeg.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "StaBeg", "1")
        StaWid.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "StaWid", "10")
        OfsFld.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OfsFld", "2")
        OfsBeg.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OfsBeg", "20")
        OfsWid.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OfsWid", "10")
        ElvFld.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "ElvFld", "3")
        ElvBeg.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "ElvBeg", "30")
        ElvWid.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "ElvWid", "10")
        DesFld.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DesFld", "")
        DesBeg.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DesBeg", "")
        DesWid.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DesWid", "")
        FldDel.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "FldDel", "")
        HdrIgn.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "HdrIgn", "0")

        TrnAct = TorneTix.SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Try
            AliLst = TorneTix.Alignments.GetList
            ' Selecting index 0 raises SelectedIndexChanged, which loads AliInf for the first
            ' alignment. With no alignments there is nothing to locate against, so calculate and
            ' accept are disabled and MainForm_Shown warns the user.
            If AliLst.Count > 0 Then
                Me.AliLst.Items.AddRange(AliLst.ToArray)
                Me.AliLst.SelectedIndex = 0
            Else
                Me.TbrCal.Enabled = False
                Me.Accept.Enabled = False
            End If

            LayLst = TorneTix.Points.GroupNames
            ' When there are no group names, PntGrp keeps whatever text it has, and Accept_Click
            ' passes that text to Points.Add.
            If LayLst.Count > 0 Then
                Me.PntGrp.Items.AddRange(LayLst.ToArray)
                Me.PntGrp.SelectedIndex = 0
            End If
        Finally
            If TrnAct IsNot Nothing Then TrnAct.Dispose()
        End Try

        ' Draws the ruler once from the restored settings; no sender or event data is needed.
        RangeEvent(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Raised after the form is first displayed, so the warning appears over the visible dialog.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If AliLst.Items.Count = 0 Then
            MsgBox("No Alignments Found!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Draws a marker line in RulBar showing where each fixed-width field falls, using P, S, O, E
    ''' and D for point, station, offset, elevation and description. It runs on entering and leaving
    ''' any Beg/Wid box, from FldDel_Validated and at load. A field is marked only when its
    ''' field-number box is numeric, by passing its begin column, width and a run of that many
    ''' letters to SetMiddle; with the defaults, station is ten S characters from column 1. In
    ''' delimited mode the line stays blank.
    ''' </summary>
    Private Sub RangeEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PntBeg.Leave, PntBeg.Enter, PntWid.Leave, PntWid.Enter, _
                                                                                               StaBeg.Leave, StaBeg.Enter, StaWid.Leave, StaWid.Enter, _
                                                                                               OfsBeg.Leave, OfsBeg.Enter, OfsWid.Leave, OfsWid.Enter, _
                                                                                               ElvBeg.Leave, ElvBeg.Enter, ElvWid.Leave, ElvWid.Enter, _
                                                                                               DesBeg.Leave, DesBeg.Enter, DesWid.Leave, DesWid.Enter
        Dim MkrLin As String

        ' 99 matches the width TbrCal_Click pads each source line to before cutting fixed-width
        ' columns.
        MkrLin = StrDup(99, " ")
        If DotNetSupp.GenStrings.IsInvalid(FldDel.Text) Then
            If IsNumeric(PntFld.Text) = True Then DotNetSupp.GenStrings.SetMiddle(MkrLin, DotNetSupp.GenStrings.ToInteger(PntBeg.Text), DotNetSupp.GenStrings.ToInteger(PntWid.Text), StrDup(DotNetSupp.GenStrings.ToInteger(PntWid.Text), "P"))
            If IsNumeric(StaFld.Text) = True Then DotNetSupp.GenStrings.SetMiddle(MkrLin, DotNetSupp.GenStrings.ToInteger(StaBeg.Text), DotNetSupp.GenStrings.ToInteger(StaWid.Text), StrDup(DotNetSupp.GenStrings.ToInteger(StaWid.Text), "S"))
            If IsNumeric(OfsFld.Text) = True Then DotNetSupp.GenStrings.SetMiddle(MkrLin, DotNetSupp.GenStrings.ToInteger(OfsBeg.Text), DotNetSupp.GenStrings.ToInteger(OfsWid.Text), StrDup(DotNetSupp.GenStrings.ToInteger(OfsWid.Text), "O"))
            If IsNumeric(ElvFld.Text) = True Then DotNetSupp.GenStrings.SetMiddle(MkrLin, DotNetSupp.GenStrings.ToInteger(ElvBeg.Text), DotNetSupp.GenStrings.ToInteger(ElvWid.Text), StrDup(DotNetSupp.GenStrings.ToInteger(ElvWid.Text), "E"))
            If IsNumeric(DesFld.Text) = True Then DotNetSupp.GenStrings.SetMiddle(MkrLin, DotNetSupp.GenStrings.ToInteger(DesBeg.Text), DotNetSupp.GenStrings.ToInteger(DesWid.Text), StrDup(DotNetSupp.GenStrings.ToInteger(DesWid.Text), "D"))
        End If
        RulBar.Text = MkrLin
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        TorneTix.SupExtEditor.ShowHelp(TorneTix.SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Parses every line of RawTxt into WrkGrd rows. Lines that IsValid rejects are neither counted
    ''' nor parsed, and the first HdrIgn counted lines are skipped as headers. A row is added only
    ''' when both a station string and an offset string are present. Progress advances once per
    ''' source line, skipped or not, matching the count given to ProgressInit.
    ''' </summary>
    Private Sub TbrCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCal.Click
        Dim LinBeg As Integer
        Dim LinPnt As String
        Dim LinSta As String
        Dim TmpSta As String
        Dim LinOfs As String
        Dim LinElv As String
        Dim LinDes As String
        Dim PrsAli As String
        Dim PrsLst As List(Of String)
        Dim SrcLin As String
        Dim PrsLin As List(Of String)
        Dim SrcPrd As String
        Dim OfsDis As Double
        Dim StaDis As Double
        Dim WrkNor As Double
        Dim WrkEas As Double
        Dim ElvNum As Double
        If DotNetSupp.GenStrings.IsValid(RawTxt.Text) Then
            ' The transaction is only read from and ends without Commit when Using disposes it.
            Using CalTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = TorneTix.SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                WrkGrd.Rows.Clear()
                WrkGrd.SuspendLayout()
                ' Reloading from the list text means the calculation uses the alignment named in
                ' AliLst, even if a pick set AliInf to something else.
                AliInf = TorneTix.Alignments.GetInfo(AliLst.Text)
                Me.Cursor = Cursors.WaitCursor
                DotNetSupp.GenSystem.DoEvents()
                LinBeg = 0
                ' LinSta is cleared once, not per line, so a fixed-width line whose station cannot
                ' be read reuses the previous line's station. For example, a line at station 150
                ' followed by a line with blank station columns places both offsets at 150. TmpSta
                ' is only assigned in fixed-width mode.
                LinSta = ""
                TmpSta = ""
                PrsLst = New List(Of String)(RawTxt.Lines)
                TorneTix.SupExtEditor.ProgressInit(TorneTix.SupExtEditor.ActEdt, "Evaluating: ", PrsLst.Count)
                For Each SrcPrd In PrsLst
                    If DotNetSupp.GenStrings.IsValid(SrcPrd) Then
                        LinBeg = LinBeg + 1
                        ' With HdrIgn at 2, the first two counted lines are skipped and parsing
                        ' starts with the third.
                        If LinBeg > DotNetSupp.GenStrings.ToInteger(HdrIgn.Text) Then
                            ' Defaults used when a field is not configured: the point becomes
                            ' <Auto>, offset and elevation 0.00, and description empty.
                            LinPnt = "<Auto>"
                            LinOfs = "0.00"
                            LinElv = "0.00"
                            LinDes = ""
                            If DotNetSupp.GenStrings.IsValid(FldDel.Text) Then
                                ' Only the first character of FldDel is used as the separator.
                                ' Field numbers are 1-based, so field 1 is PrsLin(0), and a field
                                ' number beyond the split count throws an out-of-range exception.
                                PrsLin = New List(Of String)(SrcPrd.Split(CChar(FldDel.Text)))
                                If IsNumeric(PntFld.Text) = True Then LinPnt = PrsLin(DotNetSupp.GenStrings.ToInteger(PntFld.Text) - 1).Trim
                                ' A delimited station is taken as read, without the IsNumeric test
                                ' applied to fixed-width stations.
                                If IsNumeric(StaFld.Text) = True Then LinSta = PrsLin(DotNetSupp.GenStrings.ToInteger(StaFld.Text) - 1).Trim
                                If IsNumeric(OfsFld.Text) = True Then LinOfs = PrsLin(DotNetSupp.GenStrings.ToInteger(OfsFld.Text) - 1).Trim
                                If IsNumeric(ElvFld.Text) = True Then LinElv = PrsLin(DotNetSupp.GenStrings.ToInteger(ElvFld.Text) - 1).Trim
                                If IsNumeric(DesFld.Text) = True Then LinDes = PrsLin(DotNetSupp.GenStrings.ToInteger(DesFld.Text) - 1).Trim
                            Else
                                ' Lines are padded to the same 99 columns the ruler shows, and a
                                ' column beyond a line's text trims to an empty string. Station
                                ' and offset are always cut here, whatever their field-number
                                ' boxes hold, and CInt throws if a Beg or Wid box is not numeric.
                                SrcLin = SrcPrd.PadRight(99)
                                If IsNumeric(PntFld.Text) = True Then LinPnt = Trim(Mid(SrcLin, CInt(PntBeg.Text), CInt(PntWid.Text)))
                                TmpSta = Trim(Mid(SrcLin, CInt(StaBeg.Text), CInt(StaWid.Text)))
                                LinOfs = Trim(Mid(SrcLin, CInt(OfsBeg.Text), CInt(OfsWid.Text)))
                                If IsNumeric(ElvFld.Text) = True Then LinElv = Trim(Mid(SrcLin, CInt(ElvBeg.Text), CInt(ElvWid.Text)))
                                If IsNumeric(DesFld.Text) = True Then LinDes = Trim(Mid(SrcLin, CInt(DesBeg.Text), CInt(DesWid.Text)))
                            End If
                            ' A fixed-width station replaces LinSta only when it is non-empty and
                            ' numeric; otherwise the earlier station stays in force.
                            If TmpSta.Length > 0 Then
                                If IsNumeric(TmpSta) = True Then
                                    LinSta = TmpSta
                                End If
                            End If
                            ' An empty offset, which happens when the fixed-width offset columns
                            ' are blank, drops the line.
                            If LinSta.Length > 0 Then
                                If LinOfs.Length > 0 Then
                                    PrsAli = CStr(IIf(DotNetSupp.GenStrings.IsInvalid(LinPnt) = True, "<Auto>", LinPnt))
                                    StaDis = DotNetSupp.GenStrings.ToDouble(LinSta)
                                    OfsDis = DotNetSupp.GenStrings.ToDouble(LinOfs)
                                    ElvNum = DotNetSupp.GenStrings.ToDouble(LinElv)
                                    ' Northing and easting are preset to NaN so a location
                                    ' PointLocation does not assign shows as NaN rather than the
                                    ' previous line's coordinates.
                                    WrkNor = Double.NaN
                                    WrkEas = Double.NaN
                                    TorneTix.Alignments.PointLocation(AliInf.HorOid, StaDis, OfsDis, WrkNor, WrkEas)
                                    ' Row values go in the order check, point, station, offset,
                                    ' northing, easting, elevation, description; new rows start
                                    ' checked.
                                    WrkGrd.Rows.Add(New Object() {True, PrsAli, StaDis, OfsDis, WrkNor, WrkEas, ElvNum, LinDes})
                                End If
                            End If
                        End If
                    End If
                    ' Advanced outside the header and validity tests so the progress count matches
                    ' the total line count.
                    TorneTix.SupExtEditor.ProgressBump(TorneTix.SupExtEditor.ActEdt)
                Next
                TorneTix.SupExtEditor.ProgressStop(TorneTix.SupExtEditor.ActEdt)
                ' Clearing the current cell leaves no cell selected once the grid is filled.
                WrkGrd.CurrentCell = Nothing
                WrkGrd.ResumeLayout()
                Me.Cursor = Cursors.Default
                DotNetSupp.GenSystem.DoEvents()
            End Using
        Else
            MsgBox("Nothing to Process", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Each toolbar action below hands the current WrkGrd, including any cells the user edited
    ''' after calculating, to a shared grid helper.
    ''' </summary>
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        DotNetSupp.GenDataGrid.Copy(WrkGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        DotNetSupp.GenDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        ' The print button sends the grid to the browser helper.
        TorneTix.SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        DotNetSupp.GenDataGrid.SendToFile(WrkGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        ' Sends the grid to the TorneTix table helper rather than a DotNetSupp one.
        TorneTix.SupExtDataGrid.SendToTable(WrkGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        DotNetSupp.GenDataGrid.SendToWord(WrkGrd, False)
    End Sub
#End Region

End Class
