' Builds a point table in model space from a drawing template. On load the form fills the
' alignment, template and point-group lists and restores the last title from the registry. Picking
' a template shows a preview, and choosing an alignment switches to a template whose name ends in
' "ALI". Accept inserts the template at a picked upper-left point, explodes it, and tags the
' single resulting Table with DSMW_UPDATE xdata before passing it to AppCommand.ObjectUpdate. The
' title is saved back to the registry when the form closes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PntInqTable

#Region " Class Structures "

    ''' <summary>
    ''' Set only by AliPik_Click, from the alignment the user picks in the drawing.
    ''' </summary>
    Private AliInf As New Alignments.AlignInfo
    ''' <summary>
    ''' Used both as the registry subkey for the saved title and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "PntInqTbl"

#End Region

#Region " Method Events "

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' The form is hidden so the editor can take the point pick, and it is closed at the end
        ' whether or not a point was given.
        FormHide(ActEdt, Me, False)

        Dim PntryOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Table Insertion (Upper Left):")
        Dim PntryRes As PromptPointResult = ActEdt.GetPoint(PntryOpt)
        If PntryRes.Status = PromptStatus.OK Then
            Dim PntId As ObjectId = ObjectId.Null
            Using PntTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim FilNam As String = TplLst.Text
                ' The template file name is also the block name, which is how Btbl(FilNam) finds
                ' the definition just loaded.
                BlockLoad(ActDbs, GenDatFol, FilNam)

                Dim Mspc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim Btbl As BlockTable = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                Dim BtrDef As BlockTableRecord = CType(Btbl(FilNam).GetObject(OpenMode.ForWrite, False), BlockTableRecord)
                Dim BrfIns As BlockReference = New BlockReference(PntryRes.Value, Btbl(FilNam))
                BrfIns.SetDatabaseDefaults()
                With BrfIns
                    ' Scaling by the database text size lets the table follow current text height;
                    ' a text size of 2.5 gives a uniform scale of 2.5.
                    .ScaleFactors = New Scale3d(ActDbs.Textsize, ActDbs.Textsize, ActDbs.Textsize)

                    ' The last id is recorded before exploding, so NewObjectIds can collect only
                    ' the entities created afterwards.
                    Dim ObjId As ObjectId = LastObjectId(ActDbs)
                    Mspc.AppendEntity(BrfIns)
                    PntTrans.AddNewlyCreatedDBObject(BrfIns, True)
                    ' Exploding places the template's contents directly in the owner space, and
                    ' the temporary reference is then erased.
                    BrfIns.ExplodeToOwnerSpace()
                    BrfIns.Erase()

                    Dim ObjIds As ObjectIdCollection = New ObjectIdCollection
                    ObjIds.Add(BtrDef.ObjectId)
                    ' Purge leaves only unreferenced ids in the collection, so a count of 1 means
                    ' the definition is no longer used and can be erased, leaving no block behind.
                    ActDbs.Purge(ObjIds)
                    If ObjIds.Count = 1 Then
                        BtrDef.Erase()
                    End If

                    Dim NewIds As List(Of ObjectId) = NewObjectIds(ActDbs, ObjId, Nothing)
                    ' The exploded result is treated as the table only when exactly one new object
                    ' appeared; otherwise nothing is tagged, but the transaction still commits.
                    If NewIds.Count = 1 Then
                        PntId = NewIds(0)

                        Dim PntEnt As Table = CType(PntId.GetObject(OpenMode.ForWrite), Table)

                        ' The xdata holds, in this order, the app name, the "PT1" marker, the
                        ' alignment name, the group name and the title.
                        RegAppAdd(ActDbs, "DSMW_UPDATE")
                        Dim XDatBuf As ResultBuffer = New ResultBuffer
                        XDatBuf.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "DSMW_UPDATE"))
                        XDatBuf.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "PT1"))
                        XDatBuf.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), AliLst.Text))
                        XDatBuf.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), GrpLst.Text))
                        XDatBuf.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), TitTxt.Text))
                        PntEnt.XData = XDatBuf

                        If PntId.IsValid Then
                            AppCommand.ObjectUpdate(SupExtObjectId.ToList(PntId))
                        End If
                    End If

                    PntTrans.Commit()
                End With
            End Using
        End If

        Me.Close()
    End Sub

    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        Dim Ttl As String = "Point Table"
        ' "[AliNam]" is appended as literal text, not replaced with the selected name here.
        If AliLst.Text.Length > 0 Then Ttl &= " - Alignment [AliNam]"

        For Each Nam As String In TplLst.Items
            ' The match ignores case, and the first template ending in "ALI" wins; setting
            ' TplLst.Text can in turn refresh the preview.
            If Nam.ToUpper.EndsWith("ALI") Then
                TplLst.Text = Nam
                Exit For
            End If
        Next

        TitTxt.Text = Ttl
    End Sub

    Private Sub AliPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliPik.Click
        FormHide(ActEdt, Me, False)

        Dim AliOpt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        AliOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim AliRes As PromptEntityResult = ActEdt.GetEntity(AliOpt)
        ' On cancel or a failed pick, the form comes back unchanged.
        If AliRes.Status <> PromptStatus.OK Then
            FormShow(ActEdt, Me, False)
            Exit Sub
        End If

        Dim AliId As ObjectId = AliRes.ObjectId
        Using AliTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            AliInf = Alignments.GetInfo(AliId)
            ' The list and echo are updated only when the alignment has a valid horizontal id,
            ' with stations shown to two decimals, such as "0.00 > 1250.50".
            If AliInf.HorOid.IsValid = True Then
                AliLst.Text = AliInf.AliNam
                EchoString(ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & _
                    " > " & AliInf.EndSta.ToString("0.00") & ")", True)
            End If
        End Using

        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The title is saved on every close, including Cancel, and is restored by MainForm_Load.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "TitTxt", TitTxt.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) = True Then
            DotNetSupp.SetDark(Me, AppSupport.AppUseBlu)
        End If
        ' The product prefix is added only when no debugger is attached.
        If System.Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If

        TitTxt.Text = DotNetSupp.RegGetValue("MapWorks", ObjKey, "TitTxt", "Point Table")

        Using UseTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliNams As List(Of String) = Alignments.GetList()
            If AliNams.Count > 0 Then
                AliLst.Items.AddRange(AliNams.ToArray)
            End If

            ' Templates are drawings named PntTbl*.dwg in GenDatFol, listed without their
            ' extension, and PntTblStd is preselected when present.
            Dim TfoArr() As String = System.IO.Directory.GetFiles(GenDatFol, "PntTbl*.dwg")
            For Each MbrStr As String In TfoArr
                Dim TmpStr As String = System.IO.Path.GetFileNameWithoutExtension(MbrStr)
                TplLst.Items.Add(TmpStr)
            Next
            If TplLst.Items.Contains("PntTblStd") = True Then
                TplLst.Text = "PntTblStd"
            End If

            Dim GrpNams As List(Of String) = Points.GroupNames()
            If GrpNams.Count > 0 Then
                GrpLst.Items.AddRange(GrpNams.ToArray)
            End If
            GrpLst.SelectedIndex = 0

            UseTrans.Commit()
        End Using
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TplLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TplLst.SelectedIndexChanged
        Dim FilNam As String = GenDatFol & "\" & TplLst.Text & ".dwg"
        Dim PreBmp As System.Drawing.Bitmap = DwgBitmap(FilNam, 1.0F)
        Dim OldImg As System.Drawing.Image = PreImg.Image
        If PreBmp IsNot Nothing Then
            PreImg.SizeMode = PictureBoxSizeMode.CenterImage
            ' The preview is copied into a new bitmap so the source returned by DwgBitmap can be
            ' disposed at once.
            Dim ImgBmp As System.Drawing.Bitmap = New System.Drawing.Bitmap(PreBmp.Width, PreBmp.Height)
            Dim ImgGrf As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(ImgBmp)
            ImgGrf.DrawImage(PreBmp, 0, 0)
            ImgGrf.Dispose()
            PreBmp.Dispose()
            PreImg.Image = ImgBmp
        Else
            PreImg.Image = Nothing
        End If
        ' The old image is disposed only after it has been replaced, so the picture box never
        ' holds a disposed image.
        If OldImg IsNot Nothing Then OldImg.Dispose()
    End Sub

#End Region

End Class
