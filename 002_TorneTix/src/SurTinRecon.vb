' Dialog that rebuilds a triangulated surface from drawing objects the user picks, then either
' imports it as a named surface or writes it to a TIN file. ObjSel_Click fills OidLst and enables
' Accept. Accept_Click turns the objects into a vertex list and a list of zero-based triangle
' index triples, wraps them in an OldHeader with extents and counts, and hands them to
' WriteTinFile. A single selected mesh is read from its own vertex and face records, while several
' faces or solids are merged through a rounded, de-duplicated vertex list. The two output
' checkboxes persist in the registry under ObjKey between sessions.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class SurTinRecon
    '
    Private TinOpt As Int32 = 0
    ''' <summary>
    ''' Object ids from the last successful selection; stays Nothing until ObjSel_Click succeeds,
    ''' which is why Accept starts disabled.
    ''' </summary>
    Private OidLst As List(Of ObjectId)
    '
    Private ObjKey As String = "SurTinRec"
    '
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        '
        Dim ErrStr As String = ""
        '
        If OutSur.Checked And Not GenStrings.IsValid(SurNam.Text) Then
            ErrStr = "No Surface Name Designated"
        ElseIf OutFil.Checked And Not GenStrings.IsValid(ExtFil.Text) Then
            ErrStr = "No Output File Name Specified"
        End If
        '
        If GenStrings.IsInvalid(ErrStr) Then
            Dim VrtLst As New List(Of Point3d)
            Dim TriLst As New List(Of TinTriangle)
            '
            Dim TimBeg As Date = Now()
            EchoString(ActEdt, "DS> Building TinSurface ... ", False) : GenSystem.DoEvents()
            '
            If OidLst.Count = 1 Then
                ' A single selected object is read as a mesh, using its own vertex order for the
                ' indices.
                Using TMgr As Transaction = ActDbs.TransactionManager.StartTransaction
                    '
                    Dim TmpObj As DatabaseServices.Entity = OidLst.Item(0).GetObject(OpenMode.ForRead)
                    If TypeOf TmpObj Is PolyFaceMesh Then
                        '
                        Dim FMsh As PolyFaceMesh = TmpObj
                        '
                        For Each VrtLoc As DatabaseServices.ObjectId In FMsh
                            Dim TmpVrt As DatabaseServices.Entity = TMgr.GetObject(VrtLoc, OpenMode.ForRead)
                            If TypeOf TmpVrt Is PolyFaceMeshVertex Then
                                Dim MshVrt As PolyFaceMeshVertex = TmpVrt
                                VrtLst.Add(MshVrt.Position)
                            ElseIf TypeOf TmpVrt Is FaceRecord Then
                                Dim MshFac As FaceRecord = TmpVrt
                                ' Face records hold 1-based vertex indices that are negative when
                                ' an edge is hidden, so Abs is taken and 1 subtracted. A face
                                ' counts as a triangle only when its fourth index is 0 or repeats
                                ' the first: indices 3,-4,5,0 give triangle 2,3,4, while a true
                                ' four-sided face is skipped.
                                If MshFac.GetVertexAt(3) = 0 OrElse Math.Abs(MshFac.GetVertexAt(0)) = Math.Abs(MshFac.GetVertexAt(3)) Then
                                    Dim TriEnt As New TinTriangle
                                    TriEnt.Id1 = Math.Abs(MshFac.GetVertexAt(0)) - 1
                                    TriEnt.Id2 = Math.Abs(MshFac.GetVertexAt(1)) - 1
                                    TriEnt.Id3 = Math.Abs(MshFac.GetVertexAt(2)) - 1
                                    TriLst.Add(TriEnt)
                                End If
                            End If
                        Next VrtLoc
                    ElseIf TypeOf TmpObj Is PolygonMesh Then
                        Dim PlgMsh As PolygonMesh = TmpObj
                        ' Only simple grid meshes are triangulated; other mesh types leave both
                        ' lists empty and fail the size check below.
                        If PlgMsh.PolyMeshType = Autodesk.AutoCAD.DatabaseServices.PolyMeshType.SimpleMesh Then
                            '
                            For Each VrtLoc As DatabaseServices.ObjectId In PlgMsh
                                Dim TmpVrt As DatabaseServices.Entity = TMgr.GetObject(VrtLoc, OpenMode.ForRead)
                                If TypeOf TmpVrt Is PolygonMeshVertex Then
                                    Dim MshVrt As PolygonMeshVertex = TmpVrt
                                    VrtLst.Add(MshVrt.Position)
                                End If
                            Next VrtLoc
                            '
                            Dim SPt As Int32 = 0
                            Dim NSz As Int32 = PlgMsh.NSize
                            Dim MSz As Int32 = PlgMsh.MSize
                            Dim NSI As Int32 = PlgMsh.NSize
                            Dim TriEnt As New TinTriangle
                            ' Vertices arrive in rows of NSize, and each grid cell becomes two
                            ' triangles. With NSize 3 and MSize 2, row 0 gives
                            ' (1,0,3),(1,3,4),(2,1,4),(2,4,5). The count check keeps the indices
                            ' inside VrtLst.
                            If VrtLst.Count = NSI * MSz Then
                                For M As Int32 = 0 To MSz - 2
                                    For N As Int32 = 0 To NSI - 2
                                        TriEnt.Id1 = SPt + N + 1 : TriEnt.Id2 = SPt + N + 0 : TriEnt.Id3 = SPt + N + 0 + NSz : TriLst.Add(TriEnt)
                                        TriEnt.Id1 = SPt + N + 1 : TriEnt.Id2 = SPt + N + 0 + NSz : TriEnt.Id3 = SPt + N + 1 + NSz : TriLst.Add(TriEnt)
                                    Next N
                                    ' SPt moves to the first vertex of the next row, so it is 3
                                    ' after row 0 in the example above.
                                    SPt += NSz
                                Next M
                            End If
                        End If
                    End If
                    '
                    TMgr.Commit()
                End Using
            Else
                ' Several 3D faces or solids: each one contributes its distinct corners, and
                ' corners shared between entities must end up with one vertex index.
                Dim TriInd As Int32 = 0
                Dim EntLst As New List(Of List(Of Point3d))
                Using TMgr As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each EntLoc As ObjectId In OidLst
                        Dim EntPnt As New List(Of Point3d)
                        Dim TmpEnt As DatabaseServices.Entity = EntLoc.GetObject(OpenMode.ForRead)
                        If TypeOf TmpEnt Is DatabaseServices.Face Then
                            Dim TmpFac As DatabaseServices.Face = TmpEnt
                            EntPnt = TmpFac.UniquePoints
                        ElseIf TypeOf TmpEnt Is DatabaseServices.Solid Then
                            Dim TmpSol As DatabaseServices.Solid = TmpEnt
                            EntPnt = TmpSol.UniquePoints
                        End If
                        '
                        If Not EntPnt.Clockwise Then
                            EntPnt.Reverse()
                        End If
                        '
                        Dim VrtEnt As New Point3d
                        Dim PntLst As New List(Of Point3d)
                        For Each VrtPnt As Point3d In EntPnt
                            ' Rounding to six decimals lets corners shared by neighbouring faces
                            ' compare equal despite tiny floating-point differences.
                            VrtEnt = VrtPnt.Rounded(6)
                            VrtLst.Add(VrtEnt)
                            PntLst.Add(VrtEnt)
                        Next VrtPnt
                        EntLst.Add(PntLst)
                    Next EntLoc
                    '
                    TMgr.Commit()
                End Using
                ' Duplicates are dropped only after every entity has been read. EntLst keeps each
                ' entity's own corner list so its indices can be looked up afterwards.
                VrtLst.PurgeDups(False)
                '
                Dim VrtCmp As New Compare3dByXY
                '
                For Each SrcLst As List(Of Point3d) In EntLst
                    Dim IdxLst As New List(Of Int32)
                    For Each VrtLoc As Point3d In SrcLst
                        ' BinarySearch needs VrtLst ordered by the same Compare3dByXY comparer, so
                        ' this lookup depends on the order PurgeDups leaves.
                        TriInd = VrtLst.BinarySearch(VrtLoc, VrtCmp)
                        IdxLst.Add(TriInd)
                    Next VrtLoc
                    '
                    Dim TriEnt As New TinTriangle
                    If SrcLst.Count = 3 Then
                        TriEnt.Id1 = IdxLst.Item(0) : TriEnt.Id2 = IdxLst.Item(1) : TriEnt.Id3 = IdxLst.Item(2) : TriLst.Add(TriEnt)
                    ElseIf SrcLst.Count = 4 Then
                        TriEnt.Id1 = IdxLst.Item(0) : TriEnt.Id2 = IdxLst.Item(1) : TriEnt.Id3 = IdxLst.Item(2) : TriLst.Add(TriEnt)
                        TriEnt.Id1 = IdxLst.Item(2) : TriEnt.Id2 = IdxLst.Item(3) : TriEnt.Id3 = IdxLst.Item(0) : TriLst.Add(TriEnt)
                    End If
                Next SrcLst
            End If
            EchoString(ActEdt, "DS> Building TinSurface ... " & Now.Subtract(TimBeg).TotalSeconds.ToString("0.0000 Seconds"), True) : GenSystem.DoEvents()
            '
            If VrtLst.Count > 3 AndAlso TriLst.Count > 1 Then
                Dim PntExt As Extents3d = VrtLst.Extents
                '
                Dim HdrRec As New OldHeader
                HdrRec.HdrStr = "" : HdrRec.HdrVer = 0 : HdrRec.DesStr = "Built with AlreMex TIN Reconstruct" & StrDup(80, " "c)
                HdrRec.EasMin = PntExt.MinPoint.X : HdrRec.NorMin = PntExt.MinPoint.Y : HdrRec.EasMax = PntExt.MaxPoint.X : HdrRec.NorMax = PntExt.MaxPoint.Y
                HdrRec.ElvMin = PntExt.MinPoint.Z : HdrRec.ElvMax = PntExt.MaxPoint.Z
                '
                Dim TriAry() As TinTriangle = TriLst.ToArray
                Dim VrtAry() As Point3d = VrtLst.ToArray
                ' No edge list is built; WriteTinFile receives Nothing for the edges.
                Dim EdgAry() As TinEdge = Nothing
                '
                HdrRec.NumPts = VrtAry.Length
                HdrRec.NumTri = TriAry.Length
                '
                If OutSur.Checked And GenStrings.IsValid(SurNam.Text) Then
                    Dim SurBeg As Date = Now
                    EchoString(ActEdt, "DS> Creating TinSurface (" & VrtLst.Count.ToString("N0") & ") Points ... ", False) : GenSystem.DoEvents()
                    '
                    Dim TmpPth As String = IO.Path.GetTempPath & "tempfile.mst"
                    Call WriteTinFile(TmpPth, 0, HdrRec, EdgAry, TriAry, VrtAry, Nothing)
                    Using TMgr As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim RetVal As Boolean = Surfaces.Import(TmpPth, SurNam.Text)
                        If Not RetVal Then
                            EchoString(ActEdt, vbCrLf & "DS> Error Importing Surface File !!!", True)
                        End If
                        TMgr.Commit()
                    End Using
                    IO.File.Delete(TmpPth)
                    '
                    Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("USERS4", "Surfaces")
                ElseIf OutFil.Checked And GenStrings.IsValid(ExtFil.Text) Then
                    ' File output uses TinOpt, which ExtSel_Click resets to 0 whenever a file is
                    ' picked.
                    Call WriteTinFile(ExtFil.Text, TinOpt, HdrRec, EdgAry, TriAry, VrtAry, Nothing)
                End If
                Call Me.Close()
            Else
                MsgBox("Could Not Construct TIN", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox(ErrStr, MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    '
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    '
    Private Sub ExtSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExtSel.Click
        '
        Dim TmpDlg As New System.Windows.Forms.SaveFileDialog
        With TmpDlg
            .Filter = GenSystem.ExtFilters(TinExportFilters)
            .Title = "Specify Target File"
            ' No overwrite prompt is shown, so an existing file can be chosen without
            ' confirmation.
            .OverwritePrompt = False
            .DefaultExt = "mst"
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ExtFil.Text = .FileName
                TinOpt = 0
            End If
        End With
    End Sub
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The checkbox states are saved on every close and read back in MainForm_Load.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutFil", OutFil.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutSur", OutSur.Checked)
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        '
        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If
        ' When no value is stored yet, file output defaults to on and surface output to off.
        OutFil.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "OutFil", True))
        OutSur.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "OutSur", False))
        SurNam.Text = GenDateTime.DateTimeKey(Nothing)
        ' Accept stays disabled until a selection succeeds, because Accept_Click reads OidLst.
        Accept.Enabled = False
        Cancel.Focus()
    End Sub
    Private Sub ObjSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjSel.Click
        ' The form is hidden so the user can pick in the drawing; it is shown again whether or not
        ' the selection succeeds.
        Call FormHide(ActEdt, Me, False)
        ' The filter matches DXF entity type names; POLYLINE covers the mesh types handled by the
        ' single-object branch.
        Dim TmpFlt As New SelectionFilter(New TypedValue() {New TypedValue(DatabaseServices.DxfCode.Start, "3DFACE,POLYLINE,SOLID")})
        Dim TmpRes As PromptSelectionResult = ActEdt.GetSelection(TmpFlt)
        If TmpRes.Status = PromptStatus.OK Then
            ObjRes.Text = "(" & TmpRes.Value.GetObjectIds.Length & ") Objects"
            ' A new selection replaces the previous list entirely instead of adding to it.
            OidLst = New List(Of ObjectId)(TmpRes.Value.GetObjectIds)
            Accept.Enabled = True
        End If
        Call FormShow(ActEdt, Me, False)
    End Sub
    ''' <summary>
    ''' One handler serves both checkboxes, so each input is enabled only while its output is
    ''' checked.
    ''' </summary>
    Private Sub OutMth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutSur.CheckedChanged, OutFil.CheckedChanged
        ExtFil.Enabled = OutFil.Checked
        ExtSel.Enabled = OutFil.Checked
        SurNam.Enabled = OutSur.Checked
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' The help topic uses ObjKey, the same key under which the settings are stored in the
        ' registry.
        Call ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
