' Shows a dockable tree of the current drawing's alignments, pipe networks, points and surfaces,
' with context menus that list or zoom to the selected point or surface. Load subscribes to
' document-manager and system-variable events and builds a root skeleton. Each category branch
' holds a "." placeholder so it shows an expander. The branch is filled only when expanded:
' TreeAddBranch queries the drawing inside a document lock and transaction. A document switch
' rebuilds the tree, and writing USERS4 reloads branches by collapsing and re-expanding them.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

Public Class AppProject

#Region "Class Level Variables"

    ''' <summary>
    ''' Stays True until Load has built the first tree, so AfterExpand loads no branch during
    ''' start-up.
    ''' </summary>
    Dim IsInit As Boolean = True            ' Initialization flag
    ''' <summary>
    ''' Key passed to ShowHelp when the help toolbar button is clicked.
    ''' </summary>
    Dim ObjKey As String = "DwgPrjTre"        ' Key for help file
    ''' <summary>
    ''' These node fields are reassigned on every TreeResetAll, and TreeAddBranch fills them by
    ''' field rather than by the node it receives. The initial New instances are not part of the
    ''' tree.
    ''' </summary>
    Dim TopNod As New TreeNode              ' Top node
    Dim AliNod As New TreeNode              ' Alignment node
    Dim PipNod As New TreeNode              ' Pipes node
    Dim PntNod As New TreeNode              ' Points node
    Dim SurNod As New TreeNode              ' Surfaces node

#End Region

#Region "Form Events"


    Private Sub MainForm_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed

    End Sub

    ''' <summary>
    ''' Handlers are registered before the first fill, and IsInit is cleared last, so only expands
    ''' after Load query the drawing.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' If current IDE theme is dark, turn on MapWorks dark theme
        If DarkTheme(SupExtEditor.ActEdt) Then SetDark(Me, AppUseBlu)

        ' Set Me title
        If Not Debugger.IsAttached Then
            ' The title prefix is added only when no debugger is attached.
            Me.Text = "MapWorks " & Me.Text
        End If

        AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocToBeDestroyed
        AddHandler Application.SystemVariableChanged, AddressOf SysVarChanged

        ' Fill tree for current document
        DocActivated(Nothing, Nothing)

        ' From here on, expanding a category branch loads its contents.
        IsInit = False

    End Sub

    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Resize event
    End Sub

    Private Sub PrjTre_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles PrjTre.AfterExpand

        If IsInit = False Then
            ' The first expand of a branch removes the "." placeholder added by TreeResetAll.
            ' TreeAddBranch then clears and refills the branch, so every expand re-queries the
            ' drawing.
            If e.Node.FirstNode.Text = "." Then PrjTre.Nodes.Remove(e.Node.FirstNode)
            TreeAddBranch(e.Node)
        End If

    End Sub

    Private Sub TbrHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrHlp.Click

        ' Help
        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub TreRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreRef.Click
        ' A manual refresh rebuilds the skeleton, so every branch ends up collapsed and unloaded.
        TreeResetAll()
    End Sub

#End Region

#Region "DocChanged Events"

    Private Sub DocActivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)

        ' Any document becoming current rebuilds the tree, and TreeResetAll takes the drawing name
        ' from the active editor.
        TreeResetAll()

    End Sub

    Private Sub DocCreated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)

        ' Re-enables the form after DocToBeDestroyed disabled it when the last drawing closed.
        Enabled = True

    End Sub

    Private Sub DocCommandEnded(ByVal sender As Object, _
    ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)

        ' Document command finishing callback event

    End Sub

    Private Sub DocToBeDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)

        ' The count still includes the document being destroyed, so 1 means the last drawing is
        ' closing. The form stays disabled until a new document is created.
        If Application.DocumentManager.Count = 1 Then Enabled = False


    End Sub

    Private Sub PrjTre_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles PrjTre.NodeMouseClick

        StaLbl.Text = ""
        ' Selecting on every click, right clicks included, is what lets the menu handlers read
        ' PrjTre.SelectedNode as the clicked node.
        PrjTre.SelectedNode = e.Node

        ' The root nodes are matched by Name because their image keys are "Points" and "Surfaces".
        ' Child surfaces carry "SurfTin" or "SurfGrid", which the StartsWith test catches. Any
        ' other node gets no menu.
        Select Case e.Node.Name
            Case "PointRoot" : PrjTre.ContextMenuStrip = PntMnu
            Case "SurfRoot" : PrjTre.ContextMenuStrip = SurMnu
            Case Else
                If e.Node.SelectedImageKey = "Point" Then
                    PrjTre.ContextMenuStrip = PntMnu
                ElseIf e.Node.SelectedImageKey.StartsWith("Surf") Then
                    PrjTre.ContextMenuStrip = SurMnu
                Else
                    PrjTre.ContextMenuStrip = Nothing
                End If
        End Select

    End Sub

    ''' <summary>
    ''' USERS4 acts as a signal from outside the form. The name is upper-cased before the EndsWith
    ''' test, so the check ignores case.
    ''' </summary>
    Private Sub SysVarChanged(ByVal sender As Object, _
ByVal e As Autodesk.AutoCAD.ApplicationServices.SystemVariableChangedEventArgs)

        ' Check user variable changed
        If e.Name.ToUpper.EndsWith("USERS4") Then SysVarReact(CStr(Application.GetSystemVariable("USERS4")))

    End Sub

    ''' <summary>
    ''' Collapsing and then expanding a root fires AfterExpand, which reloads that branch. For
    ''' example, setting USERS4 to "Points" reloads only the point list, while "All" reloads points
    ''' and surfaces. Any other value, empty included, rebuilds the whole tree.
    ''' </summary>
    Private Sub SysVarReact(ByVal UsrVal As String)
        ' Check user variable for requested change

        Select Case UsrVal

            Case "All" : PntNod.Collapse() : PntNod.Expand() : SurNod.Collapse() : SurNod.Expand()

            Case "Points" : PntNod.Collapse() : PntNod.Expand()

            Case "Surfaces" : SurNod.Collapse() : SurNod.Expand()

            Case Else : DocActivated(Nothing, Nothing)

        End Select

    End Sub

#End Region

#Region "TreeView Handling"

    ''' <summary>
    ''' Dispatches on the node Name assigned in TreeResetAll. Each case clears its branch, refills
    ''' it and reports a count in StaLbl, for example "(12) Alignments". PipeRoot loads nothing, so
    ''' after the placeholder is removed it stays empty.
    ''' </summary>
    Private Sub TreeAddBranch(ByVal ParNod As TreeNode)
        ' Adds containers to parent node from respective objects in drawing

        ' If no parent node or top level node - leave
        If ParNod Is Nothing OrElse ParNod Is TopNod Then Exit Sub

        ' The lock is needed because this runs from a modeless form event rather than a command.
        ' The transaction gives the GetObject calls below their context.
        Using DocLck As DocumentLock = ActDoc.LockDocument
            Using TrsAct As Transaction = ActDbs.TransactionManager.StartTransaction()

                ' Repainting is suspended while many nodes are added and resumes at EndUpdate.
                PrjTre.BeginUpdate()

                Select Case ParNod.Name

                    Case "AlignRoot"    ' Alignments

                        StaLbl.Text = "..."
                        AliNod.Nodes.Clear()

                        Dim AliLst As List(Of String) = Alignments.GetList
                        ' The names are sorted in place before any node is added, so node order
                        ' follows that sort.
                        GenStrings.SortNumericAlpha(AliLst)

                        For Each AliNam As String In AliLst
                            Dim AliInf As Alignments.AlignInfo = Alignments.GetInfo(AliNam)
                            ' The child node Name is the handle string of the alignment's HorOid,
                            ' and its text is the alignment name.
                            AliNod.Nodes.Add(AliInf.HorOid.Handle.ToString, AliNam, "Alignment", "Alignment")
                        Next

                        StaLbl.Text = "(" & AliNod.Nodes.Count & ") Alignments"

                    Case "PipeRoot"    ' PipeNetworks


                    Case "PointRoot"    ' Points

                        StaLbl.Text = "..."
                        PntNod.Nodes.Clear()

                        Dim FilLst As New List(Of TypedValue)
                        ' The filter matches only INSERT entities whose block name equals the
                        ' configured point symbol. SelectAll scans the whole drawing without
                        ' prompting the user.
                        FilLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
                        FilLst.Add(New TypedValue(DxfCode.BlockName, MapDefault.PntSymNam))

                        Dim ObjFlt As New SelectionFilter(FilLst.ToArray)
                        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(ObjFlt)

                        ' When the selection is not OK, for example when no matching block exists,
                        ' the branch stays empty and the status label keeps "...".
                        If SelRes.Status = PromptStatus.OK Then

                            Dim PntNam As New List(Of String)      ' Point names

                            ' Go thru all selected points looking for valid default attribute tag
                            Dim PntDic As New Dictionary(Of String, ObjectId)
                            ' The tag list comes from a comma-separated setting, split without
                            ' trimming. Each entry must therefore equal an attribute tag exactly,
                            ' and Contains compares case-sensitively.
                            Dim AttTag As New List(Of String)(MapDefault.PntAttNam.Split(CChar(",")))
                            Dim ObjIds As New List(Of ObjectId)(SelRes.Value.GetObjectIds)

                            For Each ObjOid As ObjectId In ObjIds

                                ' Opened read-only inside TrsAct, and valid only while that
                                ' transaction is live.
                                Dim PntBrf As BlockReference = CType(ObjOid.GetObject(OpenMode.ForRead), BlockReference)
                                If PntBrf.AttributeCollection.Count > 0 Then
                                    For Each AttOid As ObjectId In PntBrf.AttributeCollection
                                        Dim AttBrf As AttributeReference = CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
                                        If AttTag.Contains(AttBrf.Tag) Then
                                            ' Point names are dictionary keys. When two blocks carry
                                            ' the same name text, only the first is listed.
                                            If Not PntDic.ContainsKey(AttBrf.TextString) Then
                                                PntNam.Add(AttBrf.TextString)
                                                PntDic.Add(AttBrf.TextString, PntBrf.ObjectId)
                                            End If
                                            ' Only the first attribute whose tag is in the list
                                            ' names a block, and the remaining attributes are
                                            ' skipped.
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next

                            ' Sort point names
                            GenStrings.SortNumericAlpha(PntNam)

                            ' Fill branch
                            For Each PntKey As String In PntNam
                                ' The node Name stores the block reference handle string, which
                                ' PntLst and PntZom pass to ObjMix2Oid. The image key "Point" is
                                ' what NodeMouseClick tests for.
                                PntNod.Nodes.Add(PntDic.Item(PntKey).Handle.ToString, PntKey, "Point", "Point")
                            Next

                            StaLbl.Text = "(" & PntNod.Nodes.Count & ") Points"

                        End If

                    Case "SurfRoot"    ' Surfaces

                        StaLbl.Text = "..."
                        SurNod.Nodes.Clear()

                        For Each SurNam As KeyValuePair(Of String, String) In Surfaces.GetNameDict
                            ' A "TIN" value gives the SurfTin image and any other value gives
                            ' SurfGrid. Both begin with "Surf", so either kind gets the surface
                            ' menu.
                            Dim SurImg As String = CStr(IIf(SurNam.Value = "TIN", "SurfTin", "SurfGrid"))
                            ' Surface nodes use the surface name as both Name and Text, and SurLst
                            ' and SurZom read that Text back.
                            SurNod.Nodes.Add(SurNam.Key, SurNam.Key, SurImg, SurImg)
                        Next

                        StaLbl.Text = "(" & SurNod.Nodes.Count & ") Surfaces"

                End Select


                PrjTre.EndUpdate()
                ' Nothing was modified; committing simply ends the read-only transaction.
                TrsAct.Commit()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Rebuilds only the root skeleton without reading drawing objects. The node Names set here
    ''' must match the Select Case strings in TreeAddBranch and NodeMouseClick, or dispatch stops
    ''' working.
    ''' </summary>
    Private Sub TreeResetAll()
        ' Clear tree

        PrjTre.Nodes.Clear()

        TopNod = PrjTre.Nodes.Add("Drawing", "Drawing", "Drawing", "Drawing")     ' Top node

        AliNod = TopNod.Nodes.Add("AlignRoot", "Alignments", "Alignments", "Alignments")  ' Alignment node
        PipNod = TopNod.Nodes.Add("PipeRoot", "PipeNetworks", "PipeNetworks", "PipeNetworks")  ' Pipes node
        PntNod = TopNod.Nodes.Add("PointRoot", "Points", "Points", "Points")  ' Points node
        SurNod = TopNod.Nodes.Add("SurfRoot", "Surfaces", "Surfaces", "Surfaces")    ' Surfaces node

        ' Each "." child makes its category show an expander before any content is loaded.
        AliNod.Nodes.Add(".") : PipNod.Nodes.Add(".") : PntNod.Nodes.Add(".") : SurNod.Nodes.Add(".")

        ' This fires AfterExpand for TopNod, which TreeAddBranch ignores.
        TopNod.Expand()

        ' The root text becomes the drawing file name without its extension, for example
        ' "Site.dwg" becomes "Site".
        TopNod.Text = IO.Path.GetFileNameWithoutExtension(DwgName(ActEdt))

    End Sub

#End Region

#Region "ContextMenu Handling"

    Private Sub PntLst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PntLst.Click

        ' List selected point information
        Dim ObjOid As ObjectId = ObjMix2Oid(PrjTre.SelectedNode.Name)
        ' The result of ObjMix2Oid is checked with IsValid, so a node Name that yields no valid id
        ' does nothing.
        If ObjOid.IsValid = True Then
            Using DocLck As DocumentLock = ActDoc.LockDocument
                Using TrsAct As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim BrfRef As BlockReference = CType(ObjOid.GetObject(OpenMode.ForRead), BlockReference)
                    ' The block is converted by Points.Block2Survey, and its ToString text is
                    ' shown in a message box.
                    Dim FndPnt As SurveyPoint = Points.Block2Survey(BrfRef)
                    MsgBox(FndPnt.ToString)
                    TrsAct.Commit()
                End Using
            End Using
        End If

    End Sub

    Private Sub PntZom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PntZom.Click

        ' Zoom window to selected point
        Dim ObjOid As ObjectId = ObjMix2Oid(PrjTre.SelectedNode.Name)
        If ObjOid.IsValid = True Then
            Using DocLck As DocumentLock = ActDoc.LockDocument
                Using TrsAct As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim BrfRef As BlockReference = CType(ObjOid.GetObject(OpenMode.ForRead), BlockReference)
                    ' Centres the view on the block's insertion point.
                    ZoomCenter(ActEdt, BrfRef.Position, 0)
                    TrsAct.Commit()
                End Using
            End Using
        End If

    End Sub

    Private Sub SurClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurClr.Click

    End Sub

    Private Sub SurCon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurCon.Click

    End Sub

    Private Sub SurTri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurTri.Click

    End Sub

    Private Sub SurLst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurLst.Click

        Dim SurNam As String = PrjTre.SelectedNode.Text
        Using DocLck As DocumentLock = ActDoc.LockDocument
            Using TrsAct As Transaction = ActDbs.TransactionManager.StartTransaction
                ' The surface is found by name, its statistics dictionary fills a temporary grid
                ' shown through PromptOutput, and the grid is disposed afterwards.
                Dim SurDic As Dictionary(Of String, String) = Surfaces.GetStatDict(Surfaces.GetObjectId(SurNam), True)
                Using SurGrd As New DataGridView
                    GenDataGrid.FillFromDictionary(SurGrd, SurDic)
                    PromptOutput(SurGrd)
                End Using
                TrsAct.Commit()
            End Using
        End Using

    End Sub

    Private Sub SurZom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurZom.Click

        ' Zoom window to selected surface
        Dim SurNam As String = PrjTre.SelectedNode.Text
        Using DocLck As DocumentLock = ActDoc.LockDocument
            Using TrsAct As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ObjExt As Extents3d = Surfaces.Extents(SurNam)
                ' The zoom happens only when the surface extents pass IsValid, so an unknown or
                ' empty surface leaves the view unchanged.
                If IsValid(ObjExt) Then ZoomWindow(ActEdt, ObjExt.MinPoint, ObjExt.MaxPoint, 0.05F)
                TrsAct.Commit()
            End Using
        End Using


    End Sub

#End Region

End Class
