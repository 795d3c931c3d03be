' Exports profile geometry from the active drawing to a CSV, DXF or DWG file chosen by the user.
' ExportFile runs a keyword prompt loop where the user can change the output folder, file type,
' drawing version and whether a bounding frame is added. Each change is stored at once in the
' registry section ProExtOpt under MapWorks, so the next run starts from the last choices.
' Choosing Proceed asks for objects and a target file name, reads each object's vertices through
' SupExtProfile.AllVer, and writes them into the output file.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Module ProCmdUtils

#Region "Export"

    ''' <summary>
    ''' Takes no arguments; all input comes from the active editor, the active database and the
    ''' stored registry options, and all output goes to the file picked in the save dialog and to
    ''' command-line messages.
    ''' </summary>
    Public Sub ExportFile()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' Every registry read and write below uses this section name, and the key names FilPth,
        ' FilTyp, DwgVer and AddExt must match between reads and writes for settings to persist.
        Dim sRegSect As String = "ProExtOpt"
        ' On first use the folder defaults to the path of the current drawing; later runs use the
        ' last folder picked through the Folder option.
        Dim sFilPth As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sRegSect, "FilPth", SupExtEditor.DwgPath(SupExtEditor.ActEdt)))
        ' The Select Case branches below compare these strings exactly, so a stored type such as
        ' dXf reaches the DXF branch only in that exact spelling and case.
        Dim sFilTyp As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sRegSect, "FilTyp", "dXf"))
        Dim sDwgVer As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sRegSect, "DwgVer", "2010"))
        Dim sAddExt As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sRegSect, "AddExt", "No"))
        Dim bDone As Boolean = False
        ' The settings are echoed again on every pass, so the user can change several options in
        ' turn before choosing Proceed.
        Do Until bDone
            With SupExtEditor.ActEdt
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Type: [" & sFilTyp & "], Version: [" & sDwgVer & "], Extents: [" & sAddExt & "]", True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Folder [" & sFilPth & "]", True)
            End With
            Dim oPrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
            With oPrmOpt
                .Keywords.Add("Extents")
                .Keywords.Add("Folder")
                .Keywords.Add("Type")
                .Keywords.Add("Version")
                .Keywords.Add("Proceed")
                ' With Proceed as the default, pressing Enter at this prompt starts the export.
                .Keywords.Default = "Proceed"
            End With
            Dim oPrmRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(oPrmOpt)
            ' Any other status, such as cancelling with Esc, goes to the Else branch and leaves
            ' the loop without exporting.
            If oPrmRes.Status = PromptStatus.OK Or oPrmRes.Status = PromptStatus.Keyword Then
                Select Case oPrmRes.StringResult
                    Case "Extents"
                        Dim oExtOpt As New PromptKeywordOptions(vbCrLf & "DS> Extents:")
                        With oExtOpt
                            .Keywords.Add("Yes")
                            .Keywords.Add("No")
                            ' The current choice is offered as the default so Enter keeps it; the
                            ' registry is written only when this prompt succeeds.
                            .Keywords.Default = sAddExt
                        End With
                        Dim oExtRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(oExtOpt)
                        If oExtRes.Status = PromptStatus.OK Or oExtRes.Status = PromptStatus.Keyword Then
                            sAddExt = oExtRes.StringResult
                            DotNetSupp.GenRegistry.RegPutValue("MapWorks", sRegSect, "AddExt", sAddExt)
                        End If
                    Case "Folder"
                        Using oFolderDialog As New FolderBrowserDialog
                            With oFolderDialog
                                .Description = "Select Output Folder"
                                .ShowNewFolderButton = False
                                .SelectedPath = sFilPth
                                Select Case oFolderDialog.ShowDialog()
                                    ' Only an OK result changes the folder; cancelling the dialog
                                    ' keeps the previous path and stores nothing.
                                    Case DialogResult.OK
                                        sFilPth = oFolderDialog.SelectedPath
                                        DotNetSupp.GenRegistry.RegPutValue("MapWorks", sRegSect, "FilPth", sFilPth)
                                    Case Else
                                End Select
                            End With
                        End Using
                    Case "Type"
                        ' The capital letters in each keyword mark the shortcut the user may type,
                        ' for example X for dXf and W for dWg.
                        Dim oTypOpt As New PromptKeywordOptions(vbCrLf & "DS> Format:")
                        With oTypOpt
                            .Keywords.Add("Csv")
                            .Keywords.Add("dXf")
                            .Keywords.Add("dWg")
                            .Keywords.Default = sFilTyp
                        End With
                        Dim oTypRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(oTypOpt)
                        If oTypRes.Status = PromptStatus.OK Or oTypRes.Status = PromptStatus.Keyword Then
                            sFilTyp = oTypRes.StringResult
                            DotNetSupp.GenRegistry.RegPutValue("MapWorks", sRegSect, "FilTyp", sFilTyp)
                        End If
                    Case "Version"
                        Dim ovrOpt As New PromptKeywordOptions(vbCrLf & "DS> Version:")
                        With ovrOpt
                            .Keywords.Add("2000")
                            .Keywords.Add("2004")
                            .Keywords.Add("2007")
                            .Keywords.Add("2010")
                            .Keywords.Add("2013")
                            .Keywords.Add("2018")
                            ' The default is read from the VerOpt value, falling back to the
                            ' current version when that value is absent, while the chosen version
                            ' is written back under DwgVer.
                            .Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sRegSect, "VerOpt", sDwgVer))
                        End With
                        Dim ovrRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(ovrOpt)
                        If ovrRes.Status = PromptStatus.OK Or ovrRes.Status = PromptStatus.Keyword Then
                            sDwgVer = ovrRes.StringResult
                            DotNetSupp.GenRegistry.RegPutValue("MapWorks", sRegSect, "DwgVer", sDwgVer)
                        End If
                    Case "Proceed"
                        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Profile Objects to Export ...")
                        Dim oTyvVal As New List(Of TypedValue)
                        ' The comma in the Start value lists alternative entity types, so the
                        ' selection accepts AECC_PROFILE objects and lightweight polylines and
                        ' nothing else.
                        Dim oTyvAll As New TypedValue(DxfCode.Start, "AECC_PROFILE,LWPOLYLINE")
                        oTyvVal.Add(oTyvAll)
                        Dim oSelFil As New SelectionFilter(oTyvVal.ToArray)
                        Dim oSelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oSelFil)
                        If oSelRes.Status = PromptStatus.OK Then
                            Using oDlgFil As New SaveFileDialog
                                With oDlgFil
                                    ' The extension comes from the lowercased type keyword, so dXf
                                    ' gives the filter Output File (*.dxf)|*.dxf.
                                    .Filter = "Output File (*." & sFilTyp.ToLower & ")|*." & sFilTyp.ToLower & ""
                                    .Title = "Designate Output File"
                                    .InitialDirectory = sFilPth
                                    If oDlgFil.ShowDialog = DialogResult.OK Then
                                        ' These lists run in parallel: the n-th polyline in
                                        ' oAllPly is later drawn on the layer named by the n-th
                                        ' entry of oLayNam with the colour at the n-th entry of
                                        ' oClrNdx, both lists being passed to
                                        ' SupExtProfile.AllVer.
                                        Dim oLayNam As New List(Of String)
                                        Dim oClrNdx As New List(Of Integer)
                                        Dim oAllPly As New List(Of List(Of Point2d))
                                        Dim oAllExt As New Extents3d
                                        ' A fresh Extents3d is never used as a starting point;
                                        ' bExtSet stays False until the first valid object extents
                                        ' replace it, and later ones are merged in.
                                        Dim bExtSet As Boolean = False
                                        Dim oTxnMgr As TransactionManager = SupExtDatabase.ActDbs.TransactionManager
                                        ' This transaction on the active database stays open for
                                        ' the whole object loop and is committed after every
                                        ' selected object has been handled.
                                        Using oTxnSel As Transaction = oTxnMgr.StartTransaction
                                            For Each oObjId In oSelRes.Value.GetObjectIds
                                                Dim dMaxLen As Double = 0.0
                                                Dim bCloActv As Boolean = False
                                                Dim oVerLst As New List(Of Point2d)
                                                Dim oObjExt As New Extents3d
                                                ' AllVer receives this object's vertex list and
                                                ' extents along with the shared layer and colour
                                                ' lists; dMaxLen and bCloActv are passed as well but
                                                ' not read afterwards.
                                                SupExtProfile.AllVer(oObjId, oVerLst, oClrNdx, oLayNam, oObjExt, dMaxLen, bCloActv)
                                                ' An object needs at least three vertices to be
                                                ' exported; objects with fewer are reported and
                                                ' skipped.
                                                If oVerLst.Count > 2 Then
                                                    oAllPly.Add(oVerLst)
                                                    If SupExtExtents3d.IsValid(oObjExt) Then
                                                        If bExtSet Then oAllExt.AddExtents(oObjExt) Else oAllExt = oObjExt
                                                        bExtSet = True
                                                    End If
                                                    ' From here oObjExt holds the combined extents of
                                                    ' every exported object so far rather than this
                                                    ' object alone, unless no valid extents have been
                                                    ' seen yet.
                                                    If bExtSet Then oObjExt = oAllExt
                                                    ' The output file is rewritten from scratch inside
                                                    ' the object loop, each time with all polylines
                                                    ' gathered so far, so the last write holds every
                                                    ' accepted profile. With three accepted objects the
                                                    ' file is written three times, with one, two and
                                                    ' then three polylines.
                                                    Select Case sFilTyp
                                                        Case "Csv"
                                                            ' False as the second argument overwrites the file
                                                            ' instead of appending to it.
                                                            Using sw As New IO.StreamWriter(oDlgFil.FileName, False, System.Text.Encoding.Default)
                                                                sw.WriteLine("Station,Elevation")
                                                                ' Vertices of all polylines follow one another under
                                                                ' a single header, with no row separating one
                                                                ' profile from the next; X is written as station and
                                                                ' Y as elevation.
                                                                For Each oLstPnt In oAllPly
                                                                    For Each oVerPnt As Point2d In oLstPnt
                                                                        sw.WriteLine("{0},{1}", oVerPnt.X, oVerPnt.Y)
                                                                    Next
                                                                Next
                                                                sw.Close()
                                                            End Using
                                                        Case "dXf", "dWg"
                                                            ' The first argument True builds default drawing
                                                            ' contents, so model space and the standard tables
                                                            ' exist before entities are added.
                                                            Using oNewDbs As New Database(True, False)
                                                            Using oNewTxn As Transaction = oNewDbs.TransactionManager.StartTransaction
                                                                Dim oModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(oNewDbs, OpenMode.ForWrite)
                                                                ' iIndexer follows the position in oAllPly so the
                                                                ' matching layer name and colour can be taken from
                                                                ' the parallel lists.
                                                                Dim iIndexer As Integer = 0
                                                                For Each oLstPnt In oAllPly
                                                                    Dim oNewPly As New Polyline
                                                                    ' The layer name passes through StripSpecial before
                                                                    ' LayerAdd, which returns the layer id assigned to
                                                                    ' the new polyline.
                                                                    oNewPly.LayerId = SupExtDatabase.LayerAdd(oNewDbs, DotNetSupp.GenStrings.StripSpecial(oLayNam.Item(iIndexer), ""), oClrNdx.Item(iIndexer))
                                                                    ' Vertices are inserted in list order with zero
                                                                    ' bulge and zero widths, so every segment is
                                                                    ' straight and of zero width.
                                                                    For iVerNdx As Integer = 0 To oLstPnt.Count - 1
                                                                        oNewPly.AddVertexAt(iVerNdx, oLstPnt.Item(iVerNdx), 0.0, 0.0, 0.0)
                                                                    Next
                                                                    oModSpc.AppendEntity(oNewPly)
                                                                    oNewTxn.AddNewlyCreatedDBObject(oNewPly, True)
                                                                    iIndexer += 1
                                                                Next
                                                                ' Only the exact keyword Yes adds the frame; any
                                                                ' other stored value is handled as No.
                                                                If sAddExt = "Yes" Then
                                                                    ' The frame is drawn only when
                                                                    ' SupExtExtents3d.IsValid accepts oObjExt, which holds
                                                                    ' the combined extents of the objects exported so far.
                                                                    If SupExtExtents3d.IsValid(oObjExt) Then
                                                                        ' The frame is an unrotated rectangle at Z = 0 built
                                                                        ' from the combined extents; for extents from
                                                                        ' (0,100) to (500,140) the lines run (0,100) to
                                                                        ' (0,140), to (500,140), to (500,100) and back to
                                                                        ' (0,100).
                                                                        Dim oLinLft As New Line(New Point3d(oObjExt.MinPoint.X, oObjExt.MinPoint.Y, 0.0), New Point3d(oObjExt.MinPoint.X, oObjExt.MaxPoint.Y, 0.0))
                                                                        oModSpc.AppendEntity(oLinLft)
                                                                        oNewTxn.AddNewlyCreatedDBObject(oLinLft, True)
                                                                        Dim oLinTop As New Line(New Point3d(oObjExt.MinPoint.X, oObjExt.MaxPoint.Y, 0.0), New Point3d(oObjExt.MaxPoint.X, oObjExt.MaxPoint.Y, 0.0))
                                                                        oModSpc.AppendEntity(oLinTop)
                                                                        oNewTxn.AddNewlyCreatedDBObject(oLinTop, True)
                                                                        Dim oLinRgt As New Line(New Point3d(oObjExt.MaxPoint.X, oObjExt.MaxPoint.Y, 0.0), New Point3d(oObjExt.MaxPoint.X, oObjExt.MinPoint.Y, 0.0))
                                                                        oModSpc.AppendEntity(oLinRgt)
                                                                        oNewTxn.AddNewlyCreatedDBObject(oLinRgt, True)
                                                                        Dim oLinBot As New Line(New Point3d(oObjExt.MaxPoint.X, oObjExt.MinPoint.Y, 0.0), New Point3d(oObjExt.MinPoint.X, oObjExt.MinPoint.Y, 0.0))
                                                                        oModSpc.AppendEntity(oLinBot)
                                                                        oNewTxn.AddNewlyCreatedDBObject(oLinBot, True)
                                                                    End If
                                                                End If
                                                                ' The commit must happen before the Using block
                                                                ' ends, because disposing an uncommitted transaction
                                                                ' aborts it and the new entities would be missing
                                                                ' from the written file.
                                                                oNewTxn.Commit()
                                                            End Using
                                                            If sFilTyp = "dXf" Then
                                                                ' The second DxfOut argument is the decimal
                                                                ' precision, here 16 places, and
                                                                ' SupExtEditor.DwgVersEnum turns the version keyword
                                                                ' into the version passed to the writer.
                                                                oNewDbs.DxfOut(oDlgFil.FileName, 16, SupExtEditor.DwgVersEnum(sDwgVer))
                                                            ElseIf sFilTyp = "dWg" Then
                                                                ' Only the DWG path runs SupExtDatabase.ZoomExtents
                                                                ' on the new database before saving.
                                                                SupExtDatabase.ZoomExtents(oNewDbs)
                                                                oNewDbs.SaveAs(oDlgFil.FileName, SupExtEditor.DwgVersEnum(sDwgVer))
                                                            End If
                                                            End Using
                                                        ' A type value matching none of the keywords writes
                                                        ' no file.
                                                        Case Else
                                                    End Select
                                                Else
                                                    ' The object id is printed so the user can find
                                                    ' which selected object gave fewer than three
                                                    ' vertices.
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Object (" & SupExtObjectId.AsString(oObjId) & ") No Profile Points Found !!!", True)
                                                End If
                                            Next
                                            ' Committing here ends the read transaction after all
                                            ' objects have been processed and all writes are done.
                                            oTxnSel.Commit()
                                        End Using
                                    End If
                                End With
                            End Using
                        End If
                        ' Proceed ends the loop whether or not the selection or the save dialog
                        ' was completed, so cancelling either returns to the command line rather
                        ' than to the option prompt.
                        bDone = True
                End Select
            Else
                bDone = True
            End If
        Loop
    End Sub

#End Region

End Module
