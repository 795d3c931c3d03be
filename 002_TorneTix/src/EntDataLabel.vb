' Creates multi-line MText labels in model space, filling the [Field] placeholders of a
' user-written template with values that EntityData.GetDataDict returns for each selected entity
' and the chosen table. Accept_Click does the work inside one transaction: it hides the form and
' prompts for objects, optionally erases labels made earlier, and then places one tagged label per
' entity that yields a valid point. MainForm_Shown fills the table list, picking a table fills the
' field list, and FldAdd_Click pastes placeholders into the template. Settings are read from the
' registry under ObjKey on load and written back on closing.
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class EntDataLabel

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' The form is hidden so the user can pick in the drawing; if the selection is not OK, the
        ' form is shown again in the Else branch.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")

        Dim sf As SelectionFilter
        Dim tv As New List(Of TypedValue)
        ' Group code 0 with "*" matches every entity type, so the filter accepts any object.
        tv.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "*"))

        sf = New SelectionFilter(tv.ToArray)

        Dim psr As PromptSelectionResult
        psr = SupExtEditor.ActEdt.GetSelection(sf)

        If psr.Status = PromptStatus.OK Then
            ' This application name tags every label created here, and the DelOld step uses it to
            ' find earlier labels.
            Dim rap As String = "DSGM_OBJDATLAB"
            Dim aid As New List(Of ObjectId)(psr.Value.GetObjectIds)

            Using trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim btr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                If DelOld.Checked Then
                    Dim tvs As New List(Of TypedValue)
                    tvs.Add(New TypedValue(1001, rap))
                    Dim sfd = New SelectionFilter(tvs.ToArray)
                    ' This matches every entity in the drawing that carries xdata for this
                    ' application, not just the picked ones.
                    Dim pst = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(tvs.ToArray))

                    If pst.Value IsNot Nothing Then
                        SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, pst.Value.GetObjectIds)

                        ' Labels just erased are dropped from the work list so they are not opened
                        ' or labelled again further down.
                        For Each oid As ObjectId In pst.Value.GetObjectIds
                            aid.Remove(oid)
                        Next
                    End If
                End If

                ' The application must be registered before xdata naming it is attached to the new
                ' labels.
                SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, rap)
                Dim cpr As Integer = 0
                Dim lpr As Integer

                ' MText uses "\P" as its paragraph break, so each template line becomes its own
                ' line in the label.
                Dim stp As String = DatTpl.Text.Replace(vbCrLf, "\P")

                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", 100)

                For Each oid As ObjectId In aid
                    Dim ent As Entity = CType(oid.GetObject(OpenMode.ForRead), Entity)

                    Dim apt As List(Of Point3d) = SupExtEntity.Points(ent, 0)
                    Dim pnt As New Point3d

                    ' With one point it is used directly, and with several a centroid kept inside
                    ' the shape is used; with none, pnt stays a default Point3d and IsValid
                    ' decides whether the entity gets a label.
                    If apt.Count = 1 Then
                        pnt = apt.Item(0)
                    ElseIf apt.Count > 1 Then
                        pnt = SupExtPoint3d.Centroid(apt, SupExtPoint3d.CentroidMethod.AlwaysInside)
                    End If

                    If SupExtPoint3d.IsValid(pnt) Then
                        Dim sts As String = stp

                        Dim afl As Dictionary(Of String, String) = EntityData.GetDataDict(oid, TblNam.Text)

                        ' Each "[Key]" is replaced by its value, and placeholders naming fields
                        ' the table lacks stay in the text literally.
                        For Each fld As KeyValuePair(Of String, String) In afl
                            sts = sts.Replace("[" & fld.Key & "]", fld.Value)
                        Next

                        Using ltx As New MText
                            ltx.SetDatabaseDefaults()

                            ltx.Location = SupExtPoint3d.Flattened(pnt, 0)
                            ' Middle-center attachment centres the label on the computed point.
                            ltx.Attachment = AttachmentPoint.MiddleCenter
                            ltx.Contents = sts

                            btr.AppendEntity(ltx)
                            trn.AddNewlyCreatedDBObject(ltx, True)

                            Using rbf As New ResultBuffer
                                rbf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, rap))
                                ' Group code 1005 stores the source entity's handle, linking each
                                ' label back to the object it describes.
                                rbf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1005, oid.Handle))
                                ltx.XData = rbf
                            End Using
                        End Using
                    End If

                    cpr += 1
                    ' The bar is bumped only when the whole percent changes, giving about 100
                    ' bumps to match ProgressInit. Example: with 250 entities, the third gives
                    ' 3/250*100 = 1.2, which becomes 1, so it bumps once since lpr started at 0.
                    Dim ppr As Integer = CInt((cpr / (aid.Count) * 100))
                    If ppr <> lpr Then
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        lpr = ppr

                        DotNetSupp.GenSystem.DoEvents()
                    End If
                Next

                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False)
                DotNetSupp.GenSystem.DoEvents()

                ' Erasures and new labels persist only here; if an exception occurs earlier, the
                ' transaction is disposed uncommitted and all of them are rolled back.
                trn.Commit()

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True)
                DotNetSupp.GenSystem.DoEvents()
            End Using

            Me.Close()
        Else
            SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub FldAdd_Click(sender As Object, e As EventArgs) Handles FldAdd.Click
        Dim fld As String = ""
        For Each itm As String In FldLst.SelectedItems
            Dim snm As String = "[" & itm & "]"

            ' Example with items A and B: when LstFld is checked this builds "A: [A]" CRLF "B:
            ' [B]", and when unchecked it builds " [A] [B]".
            fld = fld & (IIf(LstFld.Checked, IIf(fld = "", "", vbCrLf) & itm & ": ", " ") & snm)
        Next

        ' A trailing line break is added only when the template already passes GenStrings.IsValid,
        ' and Paste inserts the result at the caret.
        fld = fld & IIf(DotNetSupp.GenStrings.IsValid(DatTpl.Text), vbCrLf, "")

        DatTpl.Paste(fld)
    End Sub

    Private Sub LstSrt_CheckedChanged(sender As Object, e As EventArgs) Handles LstSrt.CheckedChanged
        FldLst.Sorted = LstSrt.Checked
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Each value saved here is read back in MainForm_Load under the same "MapWorks" key and
        ' ObjKey.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DatTpl", DatTpl.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "LstFld", LstFld.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "LstSrt", LstSrt.Checked)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        If Not System.Diagnostics.Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If

        SplCon.SplitterDistance = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)

        DelOld.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DelOld", True)
        LstFld.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "LstFld", True)
        LstSrt.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "LstSrt", True)

        DatTpl.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DatTpl", "")
        ' Trailing CRLFs are stripped from the stored template so blank lines do not build up
        ' between sessions.
        DatTpl.Text = DotNetSupp.GenStrings.StripEndingChars(DatTpl.Text, vbCrLf)

        ' KeyPreview lets MainForm_KeyDown see Escape even while a child control has focus.
        Me.KeyPreview = True
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Using trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Table names come from EntityData inside a transaction, and the first table is then
            ' selected so its fields can be listed.
            Dim aln As List(Of String) = EntityData.TableList(ObjectId.Null)
            TblNam.Items.AddRange(aln.ToArray)

            trn.Commit()
        End Using

        If TblNam.Items.Count > 0 Then
            TblNam.Text = TblNam.Items(0)
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TblNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TblNam.SelectedIndexChanged
        ' The field list is rebuilt from scratch for each table chosen, timed, and echoed to the
        ' command line.
        FldLst.Items.Clear()

        Dim sdt As Date = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining All Fields ... ", False)
        DotNetSupp.GenSystem.DoEvents()

        Using trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim fdc As List(Of DataColumn) = EntityData.FieldList(TblNam.Text)

            For Each col As DataColumn In fdc
                FldLst.Items.Add(col.ColumnName)
            Next

            trn.Commit()
        End Using

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining All Fields ... " & (Now.Subtract(sdt)).TotalSeconds.ToString("0.0000 Seconds"), True)
        DotNetSupp.GenSystem.DoEvents()
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        DatTpl.Clear()
    End Sub

    Private Sub TbrLod_Click(sender As Object, e As EventArgs) Handles TbrLod.Click
        Using dlg As OpenFileDialog = New OpenFileDialog()
            dlg.Filter = "Text Files (*.txt)|*.txt"
            dlg.Title = "Select Text File"

            If dlg.ShowDialog() = DialogResult.OK Then
                ' The file's contents replace the whole template rather than being inserted.
                DatTpl.Text = System.IO.File.ReadAllText(dlg.FileName)
            End If
        End Using
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        Using dlg As SaveFileDialog = New SaveFileDialog()
            dlg.Filter = "Text Files (*.txt)|*.txt"
            dlg.Title = "Designate Text File"

            If dlg.ShowDialog() = DialogResult.OK Then
                System.IO.File.WriteAllText(dlg.FileName, DatTpl.Text)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' ObjKey names the registry subkey for this dialog's settings and is the help key passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "EntDatLab"
End Class
