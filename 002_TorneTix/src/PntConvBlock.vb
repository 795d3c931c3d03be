' Converts selected block inserts into survey points. BlkSel_Click fills OidLst with the chosen
' inserts. Accept_Click then reads each insert's attributes, or for blocks without attributes the
' text and leaders inside the block definition, to build a point number, description and location.
' It can erase the source inserts and posts the points into the chosen point group. The attribute
' tag boxes are filled by BlockSuppPick, and all options are loaded from the registry on load and
' saved on close.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenSystem

Public Class PntConvBlock
    ''' <summary>
    ''' Inserts collected by BlkSel_Click and consumed by Accept_Click; each successful selection
    ''' replaces the whole list, while a cancelled selection keeps the previous one.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Serves both as the registry subkey for saved options and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "PntCnvBlk"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AcBlkTbl As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
            Dim AcBlkTblRec As BlockTableRecord : Dim Oid As ObjectId : Dim BlkRef As BlockReference
            Dim Attlst As AttributeCollection : Dim AttOid As ObjectId : Dim AttRef As AttributeReference : Dim Attkey, Attval As String
            Dim PntStr As String : Dim PntDes As String : Dim EntStr As String : Dim PntPnt As Point3d : Dim SrvPnt As SurveyPoint : Dim SvpOid As ObjectId
            Dim BlkEnt As Entity : Dim Entoid As ObjectId : Dim Leader As Leader
            Dim GrpRec As Group : Dim Grpoid As ObjectId : Dim GrpEnt As ObjectId
            ProgressInit(ActEdt, "Processing:", OidLst.Count)
            Dim PntLst As New List(Of SurveyPoint)
            For Each Oid In OidLst
                BlkRef = Oid.GetObject(OpenMode.ForWrite, False, True)
                ' These defaults mean an insert with no matching attribute or text still yields a
                ' point named "<Auto>" at its insertion point with an empty description.
                PntStr = "<Auto>" : PntPnt = BlkRef.Position : PntDes = ""
                If BlkRef.AttributeCollection.Count > 0 Then
                    Attlst = BlkRef.AttributeCollection
                    For Each AttOid In Attlst
                        AttRef = AcTrn.GetObject(AttOid, OpenMode.ForRead)
                        Attkey = AttRef.Tag : Attval = AttRef.TextString
                        ' Matching tests whether the comma-separated tag box contains the tag,
                        ' case-insensitively, so tag "EL" also matches a box holding "ELEV".
                        ' Point-number tags win over description tags, which win over elevation
                        ' tags, so a tag listed in several boxes only fills the first.
                        If BlkPnt.Text.ToUpper.Contains(Attkey.ToUpper) Then
                            PntStr = Attval
                        ElseIf BlkDes.Text.ToUpper.Contains(Attkey.ToUpper) Then
                            PntDes = Attval
                        ElseIf BlkElv.Text.Equals("*") OrElse BlkElv.Text.ToUpper.Contains(Attkey.ToUpper) Then
                            ' Elevation from attributes is applied only when BlkObt is checked;
                            ' text that is still not numeric after stripping leaves the insertion
                            ' Z unchanged, and a later matching attribute overrides an earlier
                            ' one.
                            If BlkObt.Checked Then
                                Attval = StripSpecial(StripAlpha(Attval), ".")
                                If IsNumeric(Attval) Then PntPnt.SetElevAbsolute(Val(Attval))
                            End If
                        End If
                    Next AttOid
                Else
                    ' Attribute-less blocks are read from the shared block definition, so every
                    ' insert of the same block gets the same texts; only the leader start point is
                    ' mapped through this insert's BlockTransform.
                    AcBlkTblRec = AcBlkTbl(BlkRef.Name).GetObject(OpenMode.ForRead)
                    For Each Entoid In AcBlkTblRec
                        BlkEnt = AcTrn.GetObject(Entoid, OpenMode.ForRead)
                        If TypeOf (BlkEnt) Is Leader Then
                            ' Leader geometry is used only when the position option's text begins
                            ' with "Leader"; otherwise the insertion point stays.
                            If BlkPos.Text.StartsWith("Leader") Then
                                Leader = BlkEnt
                                Dim LdrPnt As Point3d = Leader.StartPoint.TransformBy(BlkRef.BlockTransform)
                                ' The Z test uses the untransformed leader start: a leader drawn
                                ' at Z 0 supplies only X and Y and keeps the insert's elevation,
                                ' any other Z replaces the whole point.
                                If Leader.StartPoint.Z.Equals(0.0) Then
                                    PntPnt = New Point3d(LdrPnt.X, LdrPnt.Y, PntPnt.Z)
                                Else
                                    PntPnt = LdrPnt
                                End If
                            End If
                        ElseIf SupExtEntity.HasText(BlkEnt) Then
                            EntStr = SupExtEntity.GetText(BlkEnt, True)
                            ' Text beginning with "N=" or "E=" is ignored. Other text that is
                            ' numeric after stripping becomes an elevation when it holds a dot
                            ' (e.g. "12.35") or a point number when it does not (e.g. "105").
                            ' Non-numeric text becomes the description, and later entities
                            ' override earlier ones of the same kind.
                            If Not EntStr.Trim.StartsWith("N=") AndAlso Not EntStr.Trim.StartsWith("E=") Then
                                EntStr = StripNonNumber(EntStr, True)
                                If IsNumeric(EntStr) Then
                                    If EntStr.Contains(".") Then
                                        PntPnt.SetElevAbsolute(ToDouble(EntStr))
                                    Else
                                        PntStr = EntStr
                                    End If
                                Else
                                    PntDes = SupExtEntity.GetText(BlkEnt, True)
                                End If
                            End If
                        End If
                    Next Entoid
                End If
                ' Only valid locations become points; the progress bar advances for every insert
                ' either way.
                If PntPnt.IsValid Then
                    SrvPnt = New SurveyPoint
                    SrvPnt.Point = PntStr
                    SrvPnt.Location = PntPnt
                    SrvPnt.Layer = BlkRef.Layer
                    SrvPnt.RawDescription = PntDes
                    PntLst.Add(SrvPnt)
                End If
                ProgressBump(ActEdt)
            Next Oid
            ProgressStop(ActEdt)
            ' Erasing runs only after every insert has been read, so deletion cannot affect the
            ' points already built.
            If BlkDel.Checked Then
                For Each SvpOid In OidLst
                    BlkRef = SvpOid.GetObject(OpenMode.ForWrite)
                    ' "SRVPNO1" inserts are removed only through their owning groups. A group
                    ' whose name does not start with "DSPG" and that holds exactly three entities
                    ' has all its members and itself erased. An insert with no such group is left
                    ' in place, while inserts of any other block are erased directly.
                    If BlkRef.Name.ToUpper = "SRVPNO1" Then
                        For Each Grpoid In SupExtGroup.GroupOwnerIds(SvpOid)
                            GrpRec = Grpoid.GetObject(OpenMode.ForWrite)
                            If Not GrpRec.Name.StartsWith("DSPG") And GrpRec.NumEntities = 3 Then
                                For Each GrpEnt In SupExtGroup.ObjectIds(GrpRec)
                                    If GrpEnt.IsValid Then
                                        BlkEnt = GrpEnt.GetObject(OpenMode.ForWrite)
                                        BlkEnt.Erase()
                                    End If
                                Next GrpEnt
                                GrpRec.Erase()
                            End If
                        Next Grpoid
                    Else
                        BlkRef.Erase()
                    End If
                Next SvpOid
            End If
            ' Posting happens inside the same transaction, so the erasures and the new points are
            ' committed together at the end.
            EchoString(ActEdt, "DS> Posting Points to Drawing ... ", False)
            DoEvents()
            ' The list is audited before being added to the group named in PntGrp.
            PointList.Audit(PntLst)
            Points.Add(PntLst, False, PntGrp.Text)
            EchoString(ActEdt, "DS> Posting Points to Drawing ... Done.", True)
            DoEvents()
            AcTrn.Commit()
        End Using
        ' Closing the form raises FormClosing, which saves the current options.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The three tag buttons share BlockSuppPick, each passing the text box it fills.
    ''' </summary>
    Private Sub BlkPar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkPar.Click
        BlockSuppPick(BlkPnt)
    End Sub

    Private Sub BlkEar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkEar.Click
        BlockSuppPick(BlkElv)
    End Sub

    Private Sub BlkDar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkDar.Click
        BlockSuppPick(BlkDes)
    End Sub

    ''' <summary>
    ''' Picks one example insert and selects its block name in BlkLst, ready for BlkSel_Click to
    ''' filter on.
    ''' </summary>
    Private Sub BlkPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkPik.Click
        Dim Options As New PromptEntityOptions(vbLf & "DS> Example Insert: ")
        Options.SetRejectMessage(vbLf & "DS> Selection Error !")
        Options.AddAllowedClass(GetType(BlockReference), True)
        Dim Prompt As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Options)
        If Prompt.Status = PromptStatus.OK Then
            Dim Oid As ObjectId = Prompt.ObjectId
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim SrvRef As BlockReference = Oid.GetObject(OpenMode.ForRead)
                BlkLst.Text = SrvRef.Name
                Trans.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The form is hidden during the drawing selection and shown again afterwards, whatever the
    ''' outcome.
    ''' </summary>
    Private Sub BlkSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkSel.Click
        FormHide(ActEdt, Me, False)
        Dim Filter As SelectionFilter, FilLst As New List(Of TypedValue), Prompt As PromptSelectionResult, Item As String
        FilLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
        ' A single selected "*" adds no name filter, so any insert qualifies. Several selected
        ' names are wrapped in "<OR" … "OR>" so an insert of any of them passes.
        If BlkLst.SelectedItems.Count = 1 Then
            If Not BlkLst.Text = "*" Then
                FilLst.Add(New TypedValue(DxfCode.BlockName, BlockNames(BlkLst.Text)))
            End If
        Else
            FilLst.Add(New TypedValue(DxfCode.Operator, "<OR"))
            For Each Item In BlkLst.SelectedItems
                FilLst.Add(New TypedValue(DxfCode.BlockName, BlockNames(Item)))
            Next Item
            FilLst.Add(New TypedValue(DxfCode.Operator, "OR>"))
        End If
        EchoString(ActEdt, "DS> Select Blocks to process...", True)
        Filter = New SelectionFilter(FilLst.ToArray)
        Prompt = ActEdt.GetSelection(Filter)
        If Prompt.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(Prompt.Value.GetObjectIds())
            ' Accept becomes usable only once a selection returns at least one insert.
            Accept.Enabled = OidLst.Count > 0
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Saved options are read back by MainForm_Load, whose defaults apply until a value has first
    ''' been stored.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("MapWorks", ObjKey, "BlkPnt", BlkPnt.Text)
        RegPutValue("MapWorks", ObjKey, "BlkElv", BlkElv.Text)
        RegPutValue("MapWorks", ObjKey, "BlkDes", BlkDes.Text)
        RegPutValue("MapWorks", ObjKey, "BlkObt", BlkObt.Checked)
        RegPutValue("MapWorks", ObjKey, "BlkDel", BlkDel.Checked)
        RegPutValue("MapWorks", ObjKey, "BlkPos", BlkPos.SelectedIndex)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        BlkPnt.Text = RegGetValue("MapWorks", ObjKey, "BlkPnt", PntAttNam)
        BlkElv.Text = RegGetValue("MapWorks", ObjKey, "BlkElv", PntAttElv)
        BlkDes.Text = RegGetValue("MapWorks", ObjKey, "BlkDes", PntAttDes)
        BlkObt.Checked = RegGetValue("MapWorks", ObjKey, "BlkObt", False)
        BlkDel.Checked = RegGetValue("MapWorks", ObjKey, "BlkDel", True)
        BlkPos.SelectedIndex = RegGetValue("MapWorks", ObjKey, "BlkPos", 0)
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            BlkLst.Items.AddRange(BlockList(ActDbs, False, False).ToArray)
            ' "*" is appended after the real block names and selected, so the default selection
            ' means all blocks.
            BlkLst.Items.Add("*") : BlkLst.Text = "*"
            Dim GrpLst As List(Of String) = Points.GroupNames
            ' The target group defaults to the first existing group name; with no groups PntGrp
            ' stays empty.
            If GrpLst.Count > 0 Then
                PntGrp.Items.AddRange(GrpLst.ToArray)
                PntGrp.Text = PntGrp.Items(0)
            End If
            Tx.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Uses a nested pick so an attribute inside an insert can be chosen directly; picks of
    ''' anything other than an attribute change nothing.
    ''' </summary>
    Private Sub BlockSuppPick(ByRef TxtCon As TextBox)
        FormHide(ActEdt, Me, False)
        Dim Options As New PromptNestedEntityOptions(vbCrLf & "Select Attribute:")
        Dim Prompt As PromptEntityResult = SupExtEditor.ActEdt.GetNestedEntity(Options)
        If Prompt.Status = PromptStatus.OK Then
            Dim Oid As ObjectId = Prompt.ObjectId
            Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                If TypeOf (Ent) Is AttributeReference Then
                    Dim Att As AttributeReference = CType(Ent, AttributeReference)
                    Dim Tag As String = Att.Tag.ToUpper
                    ' The tag is added in upper case only if the box does not already contain it
                    ' as a substring, and the list is then re-sorted, e.g. "PNT" plus picked "NO"
                    ' gives "NO,PNT".
                    If Not TxtCon.Text.ToUpper.Contains(Tag) Then
                        TxtCon.Text &= "," & Tag
                        Dim Ary As New List(Of String)(TxtCon.Text.Split(","c)) : Ary.Sort()
                        TxtCon.Text = Join(Ary.ToArray, ",")
                    End If
                End If
            End Using
        End If
        SupExtEditor.FormShow(ActEdt, Me, False)
    End Sub

End Class
