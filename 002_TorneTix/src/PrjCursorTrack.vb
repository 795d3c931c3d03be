' Shows live coordinates of the AutoCAD cursor in a grid: first in the drawing's own coordinate
' system, then in any extra systems the user adds, each converted with Project.TransformPoint. Row
' 0 always holds the drawing system, labelled "ACAD" when the drawing has none; later rows are the
' added systems, whose codes are saved to the registry as a comma list and rebuilt on load. Load
' restores the display options, builds the grid and subscribes to document events. Each hooked
' document then refreshes the grid on every cursor move and, after a command ends, either reloads
' the drawing system or echoes the ID point. DwgSys and FmtStr are shared by all handlers and are
' set in Load before any of them run.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class PrjCursorTrack
#Region "Purpose Code Controls"

    ''' <summary>
    ''' Number format used by all grid and echo output; rebuilt whenever the decimals box or CrdCom
    ''' changes, and once in Load.
    ''' </summary>
    Private FmtStr As String = ""
    ''' <summary>
    ''' Code of the system assigned to the active drawing, set by DocActivated. An empty value means
    ''' the drawing has none, and then no transformation into the added rows is attempted.
    ''' </summary>
    Private DwgSys As String = ""
    ''' <summary>
    ''' Registry subkey under "MapWorks" for every setting of this form; it is also passed as the
    ''' help topic.
    ''' </summary>
    Private ObjKey As String = "PrjCurTrk"

    Private Sub CrdAdd_Click(sender As Object, e As EventArgs) Handles CrdAdd.Click
        ' SelectSystem returns the chosen code, or an empty string when nothing was picked, in
        ' which case no row is added.
        Dim InpStr As String = Project.SelectSystem("")

        If InpStr.Length > 0 Then
            Dim CrdSys As Project.PrjDatRec = Project.SystemDetails(InpStr)
            Dim Indx As Integer = CrdGrd.Rows.Add(InpStr, "", "", "")
            ' The row Tag keeps the system type; hover and echo use degrees-minutes-seconds for a
            ' row only when its tag is "G" and CrdDms is checked.
            CrdGrd.Rows(Indx).Tag = CrdSys.SysTyp
            ' The row list is saved at once rather than only when the form closes.
            CrdUpdReg()
        End If
    End Sub

    Private Sub CrdCom_CheckedChanged(sender As Object, e As EventArgs) Handles CrdCom.CheckedChanged
        ' An empty decimals box is skipped, so FmtStr and the registry keep their last values.
        If CrdDec.Text.Length > 0 Then
            FmtStr = GenFormat.FormatStr(GenStrings.ToInteger(CrdDec.Text), CrdCom.Checked)
            GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdCom", CrdCom.Checked)
        End If
    End Sub

    Private Sub CrdDec_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CrdDec.SelectedIndexChanged
        If CrdDec.Text.Length > 0 Then
            FmtStr = GenFormat.FormatStr(GenStrings.ToInteger(CrdDec.Text), CrdCom.Checked)
            GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdDec", CrdDec.Text)
        End If
    End Sub

    Private Sub CrdDel_Click(sender As Object, e As EventArgs) Handles CrdDel.Click
        If CrdGrd.CurrentCell IsNot Nothing Then
            ' Row 0 is the drawing's own system and cannot be deleted; selecting it does nothing
            ' and shows no message.
            If CrdGrd.CurrentCell.RowIndex > 0 Then
                CrdGrd.Rows.RemoveAt(CrdGrd.CurrentCell.RowIndex)
                CrdUpdReg()
            End If
        Else
            MsgBox("No Row Selected")
        End If
    End Sub

    Private Sub CrdDms_CheckedChanged(sender As Object, e As EventArgs) Handles CrdDms.CheckedChanged
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdDms", CrdDms.Checked)
    End Sub

    Private Sub CrdEch_CheckedChanged(sender As Object, e As EventArgs) Handles CrdEch.CheckedChanged
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdEch", CrdEch.Checked)
    End Sub

    Private Sub CrdElv_CheckedChanged(sender As Object, e As EventArgs) Handles CrdElv.CheckedChanged
        CrdGrd.Columns("ColElv").Visible = CrdElv.Checked
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdElv", CrdElv.Checked)
    End Sub

    Private Sub CrdInf_Click(sender As Object, e As EventArgs) Handles CrdInf.Click
        If CrdGrd.CurrentCell IsNot Nothing Then
            Dim Txt As String = CrdGrd(0, CrdGrd.CurrentCell.RowIndex).Value
            If Txt.ToUpper = "ACAD" Then
                MsgBox(
                    "System ACAD represents your current drawing," & vbCrLf &
                    "with no coodinate systems assigned." & vbCrLf & vbCrLf &
                    "Therefore no additional information available.", MsgBoxStyle.Information, "MapWorks")
            Else
                Dim Out As String = Project.XmlInfo(Txt)
                If GenStrings.IsValid(Out) Then
                    ' A fixed temporary file name is used, so each call overwrites the previous
                    ' XML before opening it in Internet Explorer.
                    Dim TempFn As String = Path.GetTempPath & "Untitled.xml"
                    File.WriteAllText(TempFn, Out)
                    Process.Start("iexplore.exe", TempFn)
                Else
                    MsgBox("No XML Content Obtained")
                End If
            End If
        Else
            MsgBox("No Row Selected")
        End If
    End Sub

    Private Sub MainForm_HandleDestroyed(sender As Object, e As EventArgs) Handles Me.HandleDestroyed
        ' All options are written again on close, including those already saved by their change
        ' handlers.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdCom", CrdCom.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdDms", CrdDms.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdElv", CrdElv.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdEch", CrdEch.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdDec", CrdDec.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        ' The last argument is the default used when the registry holds no value yet, e.g. three
        ' decimals.
        CrdCom.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdCom", True)
        CrdDms.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdDms", False)
        CrdElv.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdElv", False)
        CrdEch.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdEch", True)
        CrdDec.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdDec", "3")

        ' FmtStr must exist before any hover arrives, since the handlers attached below start
        ' formatting points straight away.
        FmtStr = GenFormat.FormatStr(CInt(CrdDec.Text), CrdCom.Checked)
        CrdGrd.Columns("ColElv").Visible = CrdElv.Checked
        ' Row 0 must exist before DocActivated writes the system name into cell (0,0).
        CrdGrd.Rows.Add("ACAD", "", "", "")

        Dim AddPrj As String = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdAdd", "")
        If AddPrj.Length > 0 Then
            ' Each saved code becomes a row after row 0, in stored order; its type is looked up
            ' again rather than read from the registry.
            For Each Itm As String In New List(Of String)(AddPrj.Split(","c))
                Dim Indx As Integer = CrdGrd.Rows.Add(Itm, "", "", "")
                Dim CrdSys As Project.PrjDatRec = Project.SystemDetails(Itm)
                CrdGrd.Rows(Indx).Tag = CrdSys.SysTyp
            Next
        End If
        CrdGrd.AutoResizeColumns()
        CrdGrd.CurrentCell = Nothing

        ' DocumentCreated fires only for documents opened later, so the already active document is
        ' hooked by the direct DocCreated call below.
        AddHandler Application.DocumentManager.DocumentCreated, New DocumentCollectionEventHandler(AddressOf DocCreated)
        AddHandler Application.DocumentManager.DocumentBecameCurrent, New DocumentCollectionEventHandler(AddressOf DocActivated)
        AddHandler Application.DocumentManager.DocumentToBeDestroyed, New DocumentCollectionEventHandler(AddressOf DocToBeDestroyed)

        DocCreated(Nothing, Nothing)
        DocActivated(Nothing, Nothing)
        ' For IntelliCAD the decimals box is locked, so FmtStr keeps the count restored from the
        ' registry.
        If SupExtEditor.ProductType(SupExtEditor.ActEdt) = SupExtEditor.ProductEnum.IntelliCAD Then CrdDec.Enabled = False
    End Sub

    Private Sub MainForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub CrdUpdReg()
        Dim TmpStr As String = ""
        ' Starts at 1 so row 0 is never saved: rows "ACAD", "A", "B" give "A,B", and a grid
        ' holding only row 0 gives an empty string, which Load skips.
        For LpdRot As Int16 = 1 To CrdGrd.RowCount - 1
            TmpStr &= IIf(TmpStr.Length > 0, ",", "")
            TmpStr &= CrdGrd(0, LpdRot).Value
        Next
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdAdd", TmpStr)
    End Sub

    Private Sub DocActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' Runs on document switch, after the two system commands, and once from Load.
        DwgSys = Project.DwgCodeGet()
        If DwgSys.Length > 0 Then
            CrdGrd(0, 0).Value = DwgSys
        Else
            CrdGrd(0, 0).Value = "ACAD"
        End If
    End Sub

    Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' Hooks the created document, or the active one when called directly from Load.
        Dim Doc As Document = If(e IsNot Nothing, e.Document, Application.DocumentManager.MdiActiveDocument)
        AddHandler Doc.CommandEnded, AddressOf DocCommandEnded
        AddHandler Doc.Editor.PointMonitor, AddressOf HoverCallBack
        ' Re-enables the form that DocToBeDestroyed disabled when the last drawing closed.
        Me.Enabled = True
    End Sub


    Private Sub DocCommandEnded(ByVal sender As Object, ByVal e As CommandEventArgs)
        ' Both the enable button and the echo option must be on for the echo; the system-refresh
        ' commands always run.
        If (SysEna.Checked AndAlso CrdEch.Checked) OrElse e.GlobalCommandName.ToUpper = "ADESETCRDSYS" OrElse e.GlobalCommandName.ToUpper = "PRJDWGSYS" Then
            ' The two system commands only refresh DwgSys and row 0, whatever the enable and echo
            ' options are.
            If e.GlobalCommandName.ToUpper = "ADESETCRDSYS" Then
                DocActivated(Nothing, Nothing)
            ElseIf e.GlobalCommandName.ToUpper = "PRJDWGSYS" Then
                DocActivated(Nothing, Nothing)
            ElseIf e.GlobalCommandName.ToUpper = "ID" AndAlso (SysEna.Checked And AppCommand.CurTrk.Visible) Then
                ' LASTPOINT holds the point the ID command just reported.
                Dim LastPoint As Point3d = CType(Application.GetSystemVariable("LASTPOINT"), Point3d)
                For LpdRot As Int32 = 0 To CrdGrd.RowCount - 1
                    Dim Sys As String = CrdGrd(0, LpdRot).Value
                    Dim Typ As String = CrdGrd.Rows(LpdRot).Tag

                    Dim NorStr As String = ""
                    Dim EasStr As String = ""
                    Dim ElvStr As String = ""

                    ' With a drawing system, every row, row 0 included, is transformed from
                    ' DwgSys; without one, only row 0 gets the raw point and the other rows echo
                    ' with empty N and E.
                    If DwgSys.Length > 0 Then
                        Dim strSys As String = CrdGrd(0, LpdRot).Value
                        Dim SysPnt As Point3d = Project.TransformPoint(DwgSys, strSys, LastPoint)
                        If CrdDms.Checked AndAlso Typ = "G" Then
                            EasStr = GenFormat.FmtDmsAng(SysPnt.X, GenStrings.ToInteger(CrdDec.Text))
                            NorStr = GenFormat.FmtDmsAng(SysPnt.Y, GenStrings.ToInteger(CrdDec.Text))
                        Else
                            EasStr = Format(SysPnt.X, FmtStr)
                            NorStr = Format(SysPnt.Y, FmtStr)
                        End If
                        ElvStr = Format(SysPnt.Z, FmtStr)
                    ElseIf LpdRot = 0 Then
                        EasStr = Format(LastPoint.X, FmtStr)
                        NorStr = Format(LastPoint.Y, FmtStr)
                        ElvStr = Format(LastPoint.Z, FmtStr)
                    End If

                    ' One line per row: the code, then northing taken from Y, then easting taken
                    ' from X.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), String.Format("{0}  N:{1}  E:{2}", Sys, NorStr, EasStr), True)
                Next
            End If
        End If
    End Sub

    Private Sub DocToBeDestroyed(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' Count still includes the closing document, so 1 means the last drawing is going away;
        ' the values are cleared and the form stays disabled until DocCreated runs again.
        If Application.DocumentManager.Count = 1 Then
            For LpdRot As Int32 = 0 To CrdGrd.RowCount - 1
                CrdGrd(1, LpdRot).Value = ""
                CrdGrd(2, LpdRot).Value = ""
                CrdGrd(3, LpdRot).Value = ""
            Next
            Me.Enabled = False
        End If
    End Sub

    Private Sub HoverCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        ' Nothing is updated unless tracking is enabled and the tracking window is visible.
        If SysEna.Checked And AppCommand.CurTrk.Visible Then
            Try
                CrdGrd.SuspendLayout()
                For LpdRot As Int32 = 0 To CrdGrd.RowCount - 1
                    Dim Itm As String = CrdGrd(0, LpdRot).Value
                    Dim Typ As String = CrdGrd.Rows(LpdRot).Tag
                    If LpdRot = 0 Then
                        ' Row 0 shows the untransformed cursor point, Y in column 1 and X in
                        ' column 2, so the columns read northing, easting, elevation.
                        CrdGrd(0, LpdRot).Value = IIf(DwgSys.Length > 0, DwgSys, "ACAD")
                        CrdGrd(1, LpdRot).Value = e.Context.RawPoint.Y.ToString(FmtStr)
                        CrdGrd(2, LpdRot).Value = e.Context.RawPoint.X.ToString(FmtStr)
                        CrdGrd(3, LpdRot).Value = e.Context.RawPoint.Z.ToString(FmtStr)
                    Else
                        Dim LatStr As String = ""
                        Dim LonStr As String = ""
                        Dim HgtStr As String = ""
                        ' Without a drawing system, the added rows get blank cells rather than
                        ' stale values.
                        If DwgSys.Length > 0 Then
                            Dim strSys As String = CrdGrd(0, LpdRot).Value
                            Dim SrcAcd As Point3d = New Point3d(e.Context.RawPoint.X, e.Context.RawPoint.Y, e.Context.RawPoint.Z)
                            ' Converts the cursor point from the drawing system into this row's
                            ' system.
                            Dim SysPnt As Point3d = Project.TransformPoint(DwgSys, strSys, SrcAcd)
                            ' For geographic rows, X is written as longitude and Y as latitude in
                            ' the same northing/easting columns.
                            If CrdDms.Checked AndAlso Typ = "G" Then
                                LonStr = GenFormat.FmtLongitude(SysPnt.X, GenStrings.ToInteger(CrdDec.Text))
                                LatStr = GenFormat.FmtLatitude(SysPnt.Y, GenStrings.ToInteger(CrdDec.Text))
                            Else
                                LonStr = Format(SysPnt.X, FmtStr)
                                LatStr = Format(SysPnt.Y, FmtStr)
                            End If
                            HgtStr = Format(SysPnt.Z, FmtStr)
                        End If
                        CrdGrd(1, LpdRot).Value = LatStr
                        CrdGrd(2, LpdRot).Value = LonStr
                        CrdGrd(3, LpdRot).Value = HgtStr
                    End If
                Next
                ' Clearing the current cell after each refresh keeps a selection highlight off the
                ' changing values.
                CrdGrd.CurrentCell = Nothing
            Catch ex As System.Exception
                ' A failure, such as a transform error, is echoed to the command line instead of
                ' leaving the monitor callback, and Finally always resumes layout.
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), ex.Message, True)
            Finally
                CrdGrd.ResumeLayout()
            End Try
        End If
    End Sub

#End Region


End Class
