' A dialog that draws cross-section 3D polylines by sampling one or more surfaces along sample
' lines that belong to an alignment. Loading the form restores its settings from the registry,
' fills the alignment, layer and surface lists, checks every surface and selects the first
' alignment, which in turn fills the sample series list. Accept runs in a single transaction. For
' each checked surface it may first erase earlier results tagged with DSMW_SECSRC xdata, then
' densifies each sample line, elevates it on the surface and draws it. Closing the form saves the
' interval, layer pattern and delete option.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports DotNetSupp

''' <summary>
''' ObjKey is the registry subkey for this dialog's settings and also the key passed to the help
''' call.
''' </summary>
Public Class SecSampleSurface
    '
    Private ObjKey As String = "SecSmpSur"
    '
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        '
        If SurLst.CheckedItems.Count > 0 Then
            '
            If SerNam.Text.Length > 0 Then
                '
                Using trn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                    '
                    Dim mSpa As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                    '
                    Dim ALI As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
                    '
                    If ALI.HorOid.IsValid Then
                        ' Keys are Doubles, but only the ObjectId values are used, in the order
                        ' the dictionary enumerates them. When the series has no sample lines,
                        ' nothing is drawn and the transaction still commits.
                        Dim mSmp As Dictionary(Of Double, ObjectId) = ComSections.GetSampleIds(ALI.HorOid, SmpLst.Text, False)
                        If mSmp.Count > 0 Then
                            '
                            SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs(), "DSMW_SECSRC")
                            '
                            For Each SURNAM As String In SurLst.CheckedItems
                                '
                                Dim SerLay As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), SecLay.Text.Replace("[SurNam]", SURNAM), -1)
                                ' "[SurNam]" in both the layer pattern and the series name is
                                ' replaced per surface, so each surface gets its own layer and
                                ' series string.
                                Dim SerStr As String = SerNam.Text.Replace("[SurNam]", SURNAM)
                                '
                                If DelOld.Checked Then 'Delete Previous Geometry
                                    ' Group code 1001 matches any entity carrying DSMW_SECSRC
                                    ' xdata anywhere in the drawing. Narrowing to this alignment
                                    ' and series happens in the loop below.
                                    Dim gTyp As List(Of TypedValue) = New List(Of TypedValue)
                                    gTyp.Add(New TypedValue(1001, "DSMW_SECSRC"))
                                    Dim gFil As SelectionFilter = New SelectionFilter(gTyp.ToArray)
                                    Dim pRes As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(New SelectionFilter(gTyp.ToArray))
                                    ' Value is Nothing when no entity matches, so the erase pass
                                    ' is skipped.
                                    If pRes.Value IsNot Nothing Then
                                        For Each gOid As ObjectId In pRes.Value.GetObjectIds
                                            Dim gEnt As Entity = gOid.GetObject(OpenMode.ForRead)
                                            Dim gDat As Array
                                            gDat = gEnt.GetXDataForApplication("DSMW_SECSRC").AsArray
                                            ' Item 0 of the xdata is the application name. Items 2
                                            ' and 3 are compared to the alignment handle and series
                                            ' string, ignoring case.
                                            If ALI.HorOid.Handle.ToString.ToUpper = CType(gDat(2), TypedValue).Value.ToString.ToUpper Then
                                                ' Only an entity whose alignment handle and series
                                                ' string both match is erased, so sections from
                                                ' other alignments or series are kept.
                                                If SerStr.ToUpper = CType(gDat(3), TypedValue).Value.ToString.ToUpper Then
                                                    SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), gOid) : End If : End If : Next : End If : End If
                                '
                                Surfaces.Activate(SURNAM) : SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), SURNAM & ":", mSmp.Count)
                                '
                                For Each mItm As KeyValuePair(Of Double, ObjectId) In mSmp
                                    '
                                    Dim gPts As List(Of Point3d) = ComSections.GetSamplePoints(mItm.Value, False)
                                    ' The result runs from the start point, through the first
                                    ' leg's intermediate points, the middle point and the second
                                    ' leg's intermediate points, to the end point. Indexes 0 to 2
                                    ' are read, so each sample line must have at least three
                                    ' points.
                                    Dim iPts As List(Of Point3d) = New List(Of Point3d)
                                    '
                                    iPts.Add(gPts(0))
                                    ' Intermediate points are placed by polar offset from the
                                    ' leg's start along its azimuth, at whole multiples of SmpDis.
                                    Dim aDeg As Double = SupExtMath.Azimuth(gPts(0), gPts(1))
                                    '
                                    Dim mLen As Integer = CInt(Math.Ceiling(Math.Round(SupExtMath.Distance(gPts(0), gPts(1), False) / SmpDis.Value, 9)))
                                    '
                                    For mCnt As Integer = 1 To mLen - 1
                                        ' The count is rounded up, once a tiny rounding error in
                                        ' the length is dropped. A 34.0 leg at interval 10.0 gives 4, so points
                                        ' fall at 10, 20 and 30, then the endpoint at 34. A leg
                                        ' no longer than an interval adds no points between its
                                        ' ends.
                                        iPts.Add(SupExtPoint3d.PointPolar(gPts(0), aDeg, SmpDis.Value * mCnt))
                                    Next
                                    '
                                    iPts.Add(gPts(1))
                                    ' The second leg is densified the same way from the middle
                                    ' point. A 25.0 leg at interval 10.0 gives ceiling(2.5) = 3,
                                    ' so points fall at 10 and 20 before the endpoint.
                                    Dim bDeg As Double = SupExtMath.Azimuth(gPts(1), gPts(2))
                                    '
                                    Dim nLen As Integer = CInt(Math.Ceiling(Math.Round(SupExtMath.Distance(gPts(1), gPts(2), False) / SmpDis.Value, 9)))
                                    '
                                    For mCnt As Integer = 1 To nLen - 1
                                        ' The offset counts from gPts(1), not from the start of
                                        ' the whole line, so spacing restarts at the middle point.
                                        iPts.Add(SupExtPoint3d.PointPolar(gPts(1), bDeg, SmpDis.Value * mCnt))
                                    Next
                                    '
                                    iPts.Add(gPts(2))
                                    '
                                    Surfaces.ElevatePoints(iPts, SURNAM)
                                    '
                                    Dim mPts As List(Of Point3d) = New List(Of Point3d)
                                    ' Points whose elevated Z is -32000 or lower are left out. A
                                    ' line can therefore come out with gaps closed over, or with
                                    ' too few points to draw.
                                    For Each mPnt As Point3d In iPts
                                        If mPnt.Z > -32000 Then mPts.Add(mPnt)
                                    Next
                                    '
                                    iPts.Clear()
                                    '
                                    If mPts.Count >= 2 Then
                                        '
                                        Dim pLin As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(mPts), False)
                                        ' ColorIndex 256 is ByLayer, so the colour follows the
                                        ' per-surface layer created above.
                                        pLin.SetDatabaseDefaults() : pLin.LayerId = SerLay : pLin.ColorIndex = 256
                                        '
                                        Dim mSco As ComSections.SectionInfo = New ComSections.SectionInfo
                                        ' Records the alignment and the surface-specific series
                                        ' name on the new polyline through ComSections before it
                                        ' is added to model space.
                                        mSco.AliOid = ALI.HorOid : mSco.SerNam = SerStr : ComSections.SetSectionInfo(pLin, mSco)
                                        ' New entities only persist when trn.Commit runs. An
                                        ' exception before that disposes the transaction
                                        ' uncommitted, and the erasures and new polylines of the
                                        ' whole run are discarded together.
                                        mSpa.AppendEntity(pLin) : trn.AddNewlyCreatedDBObject(pLin, True) : End If
                                    '
                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                                Next
                                ' The progress meter is started and stopped once per surface,
                                ' counting sample lines.
                                SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
                            Next
                        End If
                    End If
                    '
                    trn.Commit()
                End Using
                '
                Me.Close()
            Else
                ' Validation failures leave the form open so the user can correct the input.
                MsgBox("Series Name is Blank", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            ' Surfaces are checked before the series name, so an empty selection is reported
            ' first.
            MsgBox("No Surface Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    '
    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        '
        Using trn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            '
            Dim ALI As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
            '
            SerNam.Text = AliLst.Text & "-[SurNam]"
            '
            SmpLst.Items.Clear()
            ' The list is rebuilt for the chosen alignment. When it has no series, SmpLst stays
            ' empty and Accept later finds no sample lines.
            SmpLst.Items.AddRange(ComSections.GetSeriesNames(ALI.HorOid).ToArray)
            If SmpLst.Items.Count > 0 Then SmpLst.SelectedIndex = 0
            '
            trn.Commit()
        End Using
        '
    End Sub
    '
    Private Sub AliPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliPik.Click
        '
        SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)
        '
        Dim iPnt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        ' The form is hidden during the pick so the drawing can be clicked, and is shown again
        ' whether or not the pick succeeds.
        iPnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        '
        Dim iSel As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(iPnt)
        '
        If iSel.Status = PromptStatus.OK Then
            '
            Dim iOid As ObjectId = iSel.ObjectId
            '
            Using SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                '
                Dim iAli As Alignments.AlignInfo = Alignments.GetInfo(iOid)
                '
                If iAli.HorOid.IsValid Then
                    '
                    AliLst.Text = iAli.AliNam
                    '
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Alignment: " & iAli.AliNam & _
                                            " (" & iAli.BegSta.ToString("0.00") & _
                                            " > " & iAli.EndSta.ToString("0.00") & ")", True)
                    '
                End If
                '
            End Using
        End If
        '
        SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)
        '
    End Sub
    '
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Closing raises FormClosing, so cancelling still saves the current settings.
        Me.Close()
    End Sub
    '
    Private Sub HelpShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpShow.Click
        ' Help is looked up by the same ObjKey used for the registry.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SmpDis", SmpDis.Value)
        ' Saved on every close, whether after Accept, Cancel or Escape.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SecLay", SecLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
        '
    End Sub
    '
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Works only because Load sets KeyPreview, letting the form see keys before its controls
        ' do.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    '
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The title prefix is added only outside the debugger.
        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If
        '
        SmpDis.Value = CDec(GenRegistry.RegGetValue("MapWorks", ObjKey, "SmpDis", 10.0))
        ' The defaults apply on first use: interval 10.0, layer pattern "[SurNam]-Sections" and
        ' deleting old geometry turned on.
        SecLay.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "SecLay", "[SurNam]-Sections"))
        DelOld.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "DelOld", True))
        '
        Using trn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

            ' The lists are read inside a transaction, which is ended without a commit since
            ' nothing is written.
            AliLst.Items.AddRange(Alignments.GetList().ToArray)
            SecLay.Items.AddRange(SupExtDatabase.LayerList(SupExtDatabase.ActDbs(), False).ToArray)
            ' Surface names come from the keys of the surface name dictionary.
            SurLst.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict()))

        End Using
        '
        SurAll_Click(Nothing, Nothing)
        ' In a single-line If both statements after Then are conditional, so Accept stays disabled
        ' when the drawing has no alignments. Setting SelectedIndex fires
        ' AliLst_SelectedIndexChanged, which fills the series list and the default series name.
        If AliLst.Items.Count > 0 Then AliLst.SelectedIndex = 0 : Accept.Enabled = True
        '
        Me.KeyPreview = True
        '
    End Sub
    '
    Private Sub SerPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmpPik.Click
        '
        Dim iPnt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        ' Unlike the alignment pick, the form stays visible during this prompt.
        iPnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        '
        Dim iSel As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(iPnt)
        '
        If iSel.Status = PromptStatus.OK Then
            '
            Dim iOid As ObjectId = iSel.ObjectId
            '
            Using SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                Dim iEnt As Entity = CType(iOid.GetObject(OpenMode.ForRead), Entity)
                ' Entities without DSMW_SECSRC xdata are ignored without a message.
                If SupExtEntity.XdataNames(iEnt).Contains("DSMW_SECSRC") Then
                    Dim iDat As Array = iEnt.GetXDataForApplication("DSMW_SECSRC").AsArray
                    ' Item 3 holds the series string after "[SurNam]" was replaced, so the picked
                    ' name is reused exactly as stored rather than as a pattern.
                    SerNam.Text = CType(iDat(3), TypedValue).Value.ToString
                End If
            End Using
            '
        End If
    End Sub
    '
    Private Sub SurAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SurAll.Click
        ' Also called from Load with Nothing arguments to start with every surface checked.
        For iCnt As Integer = 0 To SurLst.Items.Count - 1
            SurLst.SetItemChecked(iCnt, True)
        Next
    End Sub
    '
    Private Sub SurNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SurNon.Click
        ' Unchecks every surface. Accept then refuses to run until at least one is checked again.
        For iCnt As Integer = 0 To SurLst.Items.Count - 1
            SurLst.SetItemChecked(iCnt, False)
        Next
    End Sub

End Class
