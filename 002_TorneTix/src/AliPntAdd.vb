' Places survey points along a chosen alignment at a fixed station increment, once for each offset
' listed in the grid, and can join each non-zero offset's points into a polyline. The alignment
' comes from the list or from a pick in the drawing; either way it sets AliInf and the station
' range. Accept then walks offsets and stations inside one transaction, fills each description
' from a template, and hands all points to Points.Add in one batch. Settings are restored from the
' registry on load and saved only when the dialog closes with OK.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class AliPntAdd

    ''' <summary>
    ''' Set by AliLst_SelectedIndexChanged or AliPik_Click, and read by Accept for HorOid and
    ''' AliNam. Load selects the first list item when any alignments exist and otherwise disables
    ''' Accept, so Accept never runs before this is filled.
    ''' </summary>
    Private AliInf As Alignments.AlignInfo = Nothing
    ''' <summary>
    ''' Serves both as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "AliPntAdd"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        If WrkGrd.RowCount > 0 Then

            Dim DatBeg As Double = GenDouble.RoundBy(BegSta.Value, +StaInc.Value)
            Dim DatEnd As Double = GenDouble.RoundBy(EndSta.Value, -StaInc.Value)

            Using Ta As Transaction = ActDbs.TransactionManager.StartTransaction

                Dim MsPs As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim NewPts As New List(Of SurveyPoint)

                For OffRow As Integer = 0 To WrkGrd.RowCount - 1
                    ' Column 0 holds the numeric offsets that OfsAdd_Click adds.
                    Dim CurOfs As Double = CType(WrkGrd.Item(0, OffRow).Value, Double)
                    Dim CurPts As New List(Of Point3d)
                    ' Stations step from DatBeg to DatEnd inclusive. For example, 100 to 150 with
                    ' an increment of 10 visits 100, 110, 120, 130, 140 and 150.
                    For CurSta As Double = DatBeg To DatEnd Step StaInc.Value
                        Dim OfsNor As Double = 0
                        Dim OfsEst As Double = 0
                        ' Stations where PointLocation returns False are skipped, so they yield
                        ' neither a survey point nor a polyline vertex.
                        If Alignments.PointLocation(AliInf.HorOid, CurSta, CurOfs, OfsNor, OfsEst) Then

                            ' Easting goes to X and northing to Y, with Z at zero, so the joining
                            ' polyline is flat.
                            Dim NewPnt As Point3d = New Point3d(OfsEst, OfsNor, 0)
                            Dim PntInf As New SurveyPoint
                            PntInf.Point = "<Auto>"
                            PntInf.Northing = OfsNor
                            PntInf.Easting = OfsEst
                            PntInf.Elevation = 0
                            ' A numeric entry is used as a fixed elevation, and any other
                            ' non-empty text is treated as a surface name. A surface result at or
                            ' below -32000 is ignored, which leaves the elevation at 0.
                            If IsNumeric(PntElv.Text) Then
                                PntInf.Elevation = GenStrings.ToDouble(PntElv.Text)
                            ElseIf GenStrings.IsValid(PntElv.Text) Then
                                Dim SfcElv As Double = Surfaces.ElevAtPoint(PntInf.Location, PntElv.Text)
                                If SfcElv > -32000 Then PntInf.Elevation = SfcElv
                            End If
                            PntInf.RawDescription = PntDes.Text
                            ' Placeholders are filled per point. With the default template,
                            ' alignment CL, station 120 and offset 5, the description becomes
                            ' "A:CL S:120 O:5".
                            PntInf.RawDescription = PntInf.RawDescription.Replace("<AliNam>", AliInf.AliNam)
                            PntInf.RawDescription = PntInf.RawDescription.Replace("<StaVal>", CStr(CurSta))
                            PntInf.RawDescription = PntInf.RawDescription.Replace("<OfsVal>", CStr(CurOfs))

                            NewPts.Add(PntInf)
                            CurPts.Add(NewPnt)
                        End If
                    Next
                    ' Offset 0 never gets a polyline, even when ConOfs is checked.
                    If Not CurOfs.Equals(0) AndAlso ConOfs.Checked Then
                        Dim OfsPln As Entity = SupExtPoint3d.ToPolyline(CurPts)
                        MsPs.AppendEntity(OfsPln)
                        Ta.AddNewlyCreatedDBObject(OfsPln, True)
                    End If
                Next

                ' Points are created in one batch after every offset is walked. If fewer come back
                ' than were requested, only a message is echoed: the transaction still commits,
                ' keeping the polylines and whichever points were made.
                If Points.Add(NewPts, True, PntGrp.Text).Count < NewPts.Count Then

                    EchoString(ActEdt, "DS> Error Creating One or More Points !!!", True)

                End If

                Ta.Commit()

            End Using

            ' DialogResult must be OK before Close, because FormClosing saves the settings only in
            ' that case.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MsgBox("Nothing To Do", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        Using Ta As Transaction = ActDbs.TransactionManager.StartTransaction
            AliInf = Alignments.GetInfo(AliLst.Text)
            ' The controls' range (0 to 32000) is widened to take the alignment's stations.
            BegSta.Minimum = Math.Min(BegSta.Minimum, CDec(AliInf.BegSta)) : EndSta.Minimum = BegSta.Minimum
            ' The limits are only widened, never narrowed, so switching alignments keeps the
            ' widest range seen. Widening must come before Value is set, since a NumericUpDown
            ' rejects a Value outside its Minimum and Maximum.
            BegSta.Maximum = Math.Max(BegSta.Maximum, CDec(AliInf.EndSta)) : EndSta.Maximum = BegSta.Maximum
            BegSta.Value = CDec(AliInf.BegSta)
            EndSta.Value = CDec(AliInf.EndSta)
        End Using
    End Sub

    Private Sub AliPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliPik.Click
        Dim PtOpt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        PtOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim PtRes As PromptEntityResult = ActEdt.GetEntity(PtOpt)
        If PtRes.Status = PromptStatus.OK Then
            Dim AliOid As ObjectId = PtRes.ObjectId
            Using Ta As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim PikInf As Alignments.AlignInfo = Alignments.GetInfo(AliOid)
                ' A picked entity is taken only when GetInfo yields a valid HorOid. Otherwise
                ' AliInf and the list keep their current state.
                If PikInf.HorOid.IsValid Then
                    AliInf = PikInf
                    AliLst.Text = PikInf.AliNam
                End If
            End Using
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FieldGotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PntDes.GotFocus, PntGrp.GotFocus, PntElv.GotFocus
        If TypeOf sender Is TextBox Then
            CType(sender, TextBox).SelectAll()
        ElseIf TypeOf sender Is NumericUpDown Then
            ' sender is Object here, so .text is resolved late-bound at run time.
            CType(sender, NumericUpDown).Select(0, sender.text.Length)
        End If
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, _
      ByVal e As System.Windows.Forms.FormClosingEventArgs) _
      Handles MyBase.FormClosing
        ' Cancel or the window close button leaves the stored settings untouched.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            RegPutValue("MapWorks", ObjKey, "ConOfs", ConOfs.Checked)
            RegPutValue("MapWorks", ObjKey, "PntDes", PntDes.Text)
            RegPutValue("MapWorks", ObjKey, "PntGrp", PntGrp.Text)
            RegPutValue("MapWorks", ObjKey, "StaInc", StaInc.Value)
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(CType(Me, Control), AppUseBlu)
        If Not System.Diagnostics.Debugger.IsAttached Then Text = "MapWorks " & Me.Text
        ConOfs.Checked = CBool(RegGetValue("MapWorks", ObjKey, "ConOfs", False))
        ' The second argument is the default value, used when nothing has been stored yet.
        PntDes.Text = CStr(RegGetValue("MapWorks", ObjKey, "PntDes", "A:<AliNam> S:<StaVal> O:<OfsVal>"))
        PntGrp.Text = CStr(RegGetValue("MapWorks", ObjKey, "PntGrp", "ALIGNPTS"))
        StaInc.Value = CDec(RegGetValue("MapWorks", ObjKey, "StaInc", 10.0))
        Using Ta As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliNam As List(Of String) = Alignments.GetList()
            ' With no alignments, Accept stays disabled, and Shown also warns the user.
            If AliNam.Count > 0 Then
                AliLst.Items.AddRange(AliNam.ToArray)
                AliLst.SelectedIndex = 0
            Else
                Accept.Enabled = False
            End If
            PntElv.Items.AddRange(KeyArray(Surfaces.GetNameDict))
            PntGrp.Items.AddRange(Points.GroupNames.ToArray)
        End Using
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If AliLst.Items.Count = 0 Then
            MsgBox("No Alignments Defined!", MsgBoxStyle.Exclamation, Me.Text)
            Accept.Enabled = False
        End If
    End Sub

    Private Sub OfsAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OfsAdd.Click
        If GenStrings.IsValid(OfsTxt.Text) Then
            ' The grid is re-sorted ascending after each add, so Accept processes offsets from
            ' lowest to highest.
            WrkGrd.Rows.Add(GenStrings.ToDouble(OfsTxt.Text))
            OfsTxt.Text = ""
            GenDataGrid.Sort(WrkGrd, 0, "A")
            WrkGrd.CurrentCell = Nothing
        End If
    End Sub

    Private Sub OfsNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OfsNew.Click
        WrkGrd.Rows.Clear()
    End Sub

    Private Sub OfsTxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OfsTxt.KeyDown
        ' Only Ctrl+Enter adds the offset; a plain Enter does nothing here.
        If e.KeyCode = Windows.Forms.Keys.Enter AndAlso e.Modifiers = Windows.Forms.Keys.Control Then
            OfsAdd.PerformClick()
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
