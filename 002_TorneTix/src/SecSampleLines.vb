' Builds cross-section sample lines across a chosen alignment and tags them with a series name.
' Loading the form restores saved settings, lists alignments and layers, then fills the station
' fields for the first alignment. The Add action fills the grid with candidate stations, each with
' left and right widths. Accept draws one three-vertex polyline for each checked row on the chosen
' layer, optionally erasing the series' earlier lines first. Closing the form saves the settings
' again under the same key.
Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Public Class SecSampleLines
    ''' <summary>
    ''' Stays True while the form loads, so the SelectedIndexChanged event raised by setting
    ''' SelectedIndex = 0 is ignored. Load then clears it and calls the handler itself, once the
    ''' layer list is filled.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Holds the selected alignment: its polyline id and start and end stations. The station
    ''' fields, the sample lookup, station-to-distance conversion and curve points all read it.
    ''' </summary>
    Private AliInf As New AlignInfo
    ''' <summary>
    ''' Serves as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SecSmpLin"
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If SerNam.Text.Length > 0 Then
            If SmpGrd.RowCount > 0 Then
                Using Tnx As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim MspSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    If DelOld.Checked Then
                        If HasAppId(ActDbs, "DSMW_SECSMP") Then
                            ' Finds existing samples for this alignment and series name, keyed by
                            ' station, so only that series is erased. This lookup is skipped when
                            ' the app id was never registered, so no samples can exist yet.
                            Dim SmpIds As Dictionary(Of Double, ObjectId) = GetSampleIds(AliInf.HorOid, _
                                    SerNam.Text, False)
                            For Each SmpKvp As KeyValuePair(Of Double, ObjectId) In SmpIds
                                ObjectErase(ActDbs, SmpKvp.Value)
                            Next
                        End If
                    End If
                    ' Registers the app id before any sample data is attached to a new polyline.
                    RegAppAdd(ActDbs, "DSMW_SECSMP")
                    Dim DrwLayOid As ObjectId = LayerAdd(ActDbs, DrwLay.Text, -1)
                    Dim AliPly As Autodesk.AutoCAD.DatabaseServices.Polyline = AliInf.HorOid.GetObject(OpenMode.ForRead)
                    ProgressInit(ActEdt, "Processing:", SmpGrd.RowCount)
                    For Row As Integer = 0 To SmpGrd.RowCount - 1
                        If SmpGrd.Item(0, Row).Value = True Then
                            Dim SmpStn As Double = SmpGrd.Item(1, Row).Value
                            Dim MaxLft As Double = SmpGrd.Item(2, Row).Value
                            Dim MaxRgt As Double = SmpGrd.Item(3, Row).Value
                            ' Converts station to distance along the polyline: with a start
                            ' station of 1000 and a sample at 1250, the centre vertex sits 250
                            ' units along.
                            Dim AliDst As Double = SmpStn - AliInf.BegSta
                            Dim Pt0 As Point3d = PointAtDist(AliPly, AliDst, True)
                            Dim LocX As Double
                            Dim LocY As Double
                            ' The left offset is passed as a negative value, and the outputs come
                            ' back Y first, then X. If either side cannot be located, the row is
                            ' skipped without a message.
                            If PointLocation(AliInf.HorOid, SmpStn, -MaxLft, LocY, LocX) Then
                                Dim LftPt As New Point3d(LocX, LocY, 0)
                                If PointLocation(AliInf.HorOid, SmpStn, +MaxRgt, LocY, LocX) Then
                                    Dim RgtPt As New Point3d(LocX, LocY, 0)
                                    ' Vertex order is left edge, centreline point, right edge, so
                                    ' every sample line runs from left to right across the
                                    ' alignment.
                                    Dim SmpLst As New List(Of Point3d)(New Point3d() {LftPt, Pt0, RgtPt})
                                    Dim SmpPly As Autodesk.AutoCAD.DatabaseServices.Polyline = AddLwPolyline(MspSpc, SmpLst, Nothing)
                                    SmpPly.LayerId = DrwLayOid
                                    Dim Sam As New SampleInfo With {.AliOid = AliInf.HorOid, .SerNam = SerNam.Text}
                                    ' Attaches the alignment id and series name to the line, so a
                                    ' later run with "Delete Old" can find and erase it.
                                    SetSampleInfo(SmpPly, Sam)
                                End If
                            End If
                        End If
                        ' Bumped for every row, checked or not, so the count matches the RowCount
                        ' the progress bar was started with.
                        ProgressBump(ActEdt)
                    Next Row
                    Tnx.Commit()
                End Using
                ' Runs after the transaction is committed and disposed, just before the form
                ' closes.
                ProgressStop(ActEdt)
                Me.Close()
            Else
                MsgBox("No Sample Rows Designated", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Series Name is Blank", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        If Not IsInit Then
            Using Tnx As Transaction = ActDbs.TransactionManager.StartTransaction
                AliInf = GetInfo(AliLst.Text)
                BegSta.Text = AliInf.BegSta.ToString(AliStaFmt)
                EndSta.Text = AliInf.EndSta.ToString(AliStaFmt)
                ' Replaces any series name the user typed with the alignment name plus "-Samples";
                ' for example, "Main" becomes "Main-Samples".
                SerNam.Text = AliLst.Text & "-Samples"
                Tnx.Commit()
            End Using
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the current text and check states, so the next Load restores them through
        ' RegGetValue.
        RegPutValue("MapWorks", ObjKey, "StaInt", StaInt.Text)
        RegPutValue("MapWorks", ObjKey, "MaxLft", MaxLft.Text)
        RegPutValue("MapWorks", ObjKey, "MaxRgt", MaxRgt.Text)
        RegPutValue("MapWorks", ObjKey, "DrwLay", DrwLay.Text)
        RegPutValue("MapWorks", ObjKey, "SmpBeg", SmpBeg.Checked)
        RegPutValue("MapWorks", ObjKey, "SmpEnd", SmpEnd.Checked)
        RegPutValue("MapWorks", ObjKey, "SmpPcs", SmpPcs.Checked)
        RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then
            SetDark(Me, AppUseBlu)
        End If
        If Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If
        ' Each value falls back to the default shown when nothing has been saved yet: 50.0 for the
        ' interval and widths, "Sections" for the layer, and checked for all options.
        StaInt.Text = RegGetValue("MapWorks", ObjKey, "StaInt", "50.0")
        MaxLft.Text = RegGetValue("MapWorks", ObjKey, "MaxLft", "50.0")
        MaxRgt.Text = RegGetValue("MapWorks", ObjKey, "MaxRgt", "50.0")
        DrwLay.Text = RegGetValue("MapWorks", ObjKey, "DrwLay", "Sections")
        SmpBeg.Checked = RegGetValue("MapWorks", ObjKey, "SmpBeg", True)
        SmpEnd.Checked = RegGetValue("MapWorks", ObjKey, "SmpEnd", True)
        SmpPcs.Checked = RegGetValue("MapWorks", ObjKey, "SmpPcs", True)
        DelOld.Checked = RegGetValue("MapWorks", ObjKey, "DelOld", True)
        Using Tnx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliLst As List(Of String) = Alignments.GetList()
            If AliLst.Count > 0 Then
                Me.AliLst.Items.AddRange(AliLst.ToArray)
                Me.AliLst.SelectedIndex = 0
            End If
            Dim LayLst As List(Of String) = LayerList(ActDbs, False)
            DrwLay.Items.AddRange(LayLst.ToArray)
            Tnx.Commit()
        End Using
        IsInit = False
        ' Runs the handler now that the list is filled and IsInit is False, so the station fields
        ' and series name match the first alignment.
        AliLst_SelectedIndexChanged(Nothing, Nothing)
        Me.KeyPreview = True
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Without alignments, Accept stays disabled, because every drawing step needs AliInf.
        If Me.AliLst.Items.Count = 0 Then
            GenSystem.DoEvents()
            MsgBox("No Alignmentns Found", MsgBoxStyle.Exclamation, Me.Text)
            Me.Accept.Enabled = False
        Else
            Me.Accept.Enabled = True
        End If
    End Sub

    Private Sub PikLft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikLft.Click
        Dim PtnRes As PromptDoubleResult = ActEdt.GetDistance(New PromptDistanceOptions(vbCrLf & "DS> Pick Left Distance:"))
        If PtnRes.Status = PromptStatus.OK Then
            ' Stored with three decimals; SmpAdd parses this text again when building rows.
            MaxLft.Text = PtnRes.Value.ToString("0.000")
        End If
    End Sub

    Private Sub PikRgt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikRgt.Click
        Dim PtnRes As PromptDoubleResult = ActEdt.GetDistance(New PromptDistanceOptions(vbCrLf & "DS> Pick Right Distance:"))
        If PtnRes.Status = PromptStatus.OK Then
            MaxRgt.Text = PtnRes.Value.ToString("0.000")
        End If
    End Sub

    Private Sub SmpAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmpAdd.Click
        Dim AddLst As New List(Of Double) 'Contains Additional Stations From Add Buttons
        ' The Tag properties hold the parsed numbers, so the rows added below carry numeric
        ' widths.
        MaxLft.Tag = GenStrings.ToDouble(MaxLft.Text)
        MaxRgt.Tag = GenStrings.ToDouble(MaxRgt.Text)
        StaInt.Tag = GenStrings.ToDouble(StaInt.Text)
        If SmpBeg.Checked Then
            AddLst.Add(GenStrings.ToDouble(BegSta.Text))
        End If
        If SmpEnd.Checked Then
            AddLst.Add(GenStrings.ToDouble(EndSta.Text))
        End If
        ' RoundBy gets the positive interval for the start station and the negative interval for
        ' the end station. Start and end themselves are added above only when their boxes are
        ' checked.
        Dim StaBeg As Double = GenDouble.RoundBy(GenStrings.ToDouble(BegSta.Text), 0 + StaInt.Tag)
        Dim StaEnd As Double = GenDouble.RoundBy(GenStrings.ToDouble(EndSta.Text), 0 - StaInt.Tag)
        ' Inclusive loop: with StaBeg 1050, StaEnd 1150 and interval 50, it yields 1050, 1100 and
        ' 1150.
        For Sta As Double = StaBeg To StaEnd Step StaInt.Tag
            AddLst.Add(Sta)
        Next Sta
        If SmpPcs.Checked Then
            Using Tnx As Transaction = ActDbs.TransactionManager.StartTransaction
                Using AliPly As Autodesk.AutoCAD.DatabaseServices.Polyline = GetPolyLine(AliInf.HorOid)
                    Dim PlyInf As List(Of KeyValuePair(Of Double, String)) = CurveInfo(AliPly)
                    For Each PcPt As KeyValuePair(Of Double, String) In PlyInf
                        ' CurveInfo keys are distances along the polyline, so the start station is
                        ' added to turn them into stations.
                        AddLst.Add(AliInf.BegSta + PcPt.Key)
                    Next
                End Using
                Tnx.Commit()
            End Using
        End If
        AddLst.Sort()
        For Each StaNew As Double In AddLst
            Dim Bump As Boolean = False
            For Row As Integer = 0 To SmpGrd.RowCount - 1
                ' Rows are compared by exact station value. Since each new row is added to the
                ' grid at once, repeats within AddLst, such as a start station that equals an
                ' interval station, are also added only once.
                If SmpGrd(1, Row).Value = StaNew Then
                    Bump = True
                    Exit For
                End If
            Next Row
            If Bump = False Then
                ' New rows start checked with the current default widths. Existing rows keep their
                ' own widths and check state.
                SmpGrd.Rows.Add(True, StaNew, MaxLft.Tag, MaxRgt.Tag)
            End If
        Next StaNew
        ' Sorts the grid by the station column in ascending order, putting pre-existing rows in
        ' order with the new ones.
        GenDataGrid.Sort(SmpGrd, 1, "A")
    End Sub
End Class
