' Turns a set of geotagged JPEG or TIFF images into block references in model space. LoadFileList
' fills the PrcGrd grid from a file picker or a recursive folder scan. For each image it reads the
' position and view direction, then converts the position to drawing coordinates according to the
' drawing code read at load time. The user ticks rows by hand, with select all or none, or with a
' limiting boundary. Accept then inserts one block per ticked row, taking its layer, hyperlink and
' attribute values from the image's embedded properties and file details. Form options are read
' from the registry on load and written back on close.
Imports System.Math
Imports System.Text
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class ImgSymbols
    ''' <summary>
    ''' Drawing code fetched in MainForm_Load. LoadFileList keeps image positions as raw longitude
    ''' and latitude when it equals LL84 and converts them otherwise.
    ''' </summary>
    Private DwgCod As String = ""
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Block name selected on load. CheckMakeCamera builds a definition under this name when the
    ''' drawing lacks one.
    ''' </summary>
    Private DefBlk As String = "GpsCamera"
    ''' <summary>
    ''' Registry section for the saved options, also passed as the help topic to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "ImgSymPlc"

    ''' <summary>
    ''' Inserts one reference of the block named in BlkNam for each ticked row whose image file
    ''' exists. Rows whose file is missing are skipped without notice. Everything runs in one
    ''' transaction that commits after the last row, and the form then closes.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim FolPth As String

        If PrcGrd.Rows.Count > 0 Then
            ' Full drawing path, the base from which relative hyperlinks are computed.
            FolPth = SupExtEditor.DwgFull(SupExtEditor.ActEdt())

            Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim AcBlaTab As BlockTable
                Dim AcBlaTed As BlockTableRecord

                AcBlaTab = DirectCast(SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead, False), BlockTable)
                ' Indexing the block table by name expects BlkNam to hold an existing block;
                ' MainForm_Load makes sure the default one exists.
                AcBlaTed = DirectCast(AcBlaTab(BlkNam.Text).GetObject(OpenMode.ForRead), BlockTableRecord)

                Dim AcBlkRec As BlockTableRecord = DirectCast(AcBlaTab(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite), BlockTableRecord)

                For I As Integer = 0 To PrcGrd.RowCount - 1
                    If PrcGrd("PrcTog", I).Value = True Then
                        Dim ImgIdn As String = CStr(PrcGrd("ImgIdn", I).Value)
                        Dim ImgFil As String = CStr(PrcGrd("ImgFil", I).Value)
                        Dim NewEas As Double = CDbl(PrcGrd("PntEas", I).Value)
                        Dim NewNor As Double = CDbl(PrcGrd("PntNor", I).Value)
                        Dim NewElv As Double = CDbl(PrcGrd("PntElv", I).Value)
                        ' The direction column is passed through GenMath.Azimuth2Math before
                        ' becoming the block rotation.
                        Dim NewVue As Double = GenMath.Azimuth2Math(CDbl(PrcGrd("PntDir", I).Value))
                        Dim NewPnt As New Point3d(NewEas, NewNor, NewElv)

                        If IO.File.Exists(ImgFil) Then
                            Dim AtrPth As String
                            Dim AtrPrp As Dictionary(Of String, String)

                            AtrPth = ImgFil
                            AtrPrp = New Dictionary(Of String, String)

                            ' Each embedded image property is stored under its numeric id as text,
                            ' its bytes read as ASCII, passed through GenStrings.StripSpecial and
                            ' trimmed. These keys drive the layer tokens below and attribute tags
                            ' named by id.
                            Using AtrImg As System.Drawing.Image = System.Drawing.Image.FromFile(ImgFil)
                                For Each Property1 As Imaging.PropertyItem In AtrImg.PropertyItems
                                    AtrPrp.Add(Property1.Id.ToString, GenStrings.StripSpecial(Encoding.ASCII.GetString(Property1.Value), "").Trim)
                                Next
                            End Using

                            Using AcBlkRef As New BlockReference(NewPnt, AcBlaTed.ObjectId)
                                AcBlkRef.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                                ' Uniform scale: the same BlkScl value is used for X, Y and Z.
                                AcBlkRef.ScaleFactors = New Scale3d(System.Convert.ToDouble(BlkScl.Value), System.Convert.ToDouble(BlkScl.Value), System.Convert.ToDouble(BlkScl.Value))
                                AcBlkRef.Rotation = NewVue

                                'Parse any parameter(s)
                                If GenStrings.IsValid(BlkLay.Text) Then
                                    ' Only reached when the layer field holds text; otherwise the
                                    ' reference keeps the layer set by SetDatabaseDefaults.
                                    Dim AdkLay As String = BlkLay.Text

                                    If AdkLay.Contains("[FOLDER]") Then
                                        ' [FOLDER] is replaced with the piece of the image's
                                        ' directory path that GenStrings.SplitLast returns for a
                                        ' backslash separator.
                                        Dim FolNam As String = IO.Path.GetDirectoryName(ImgFil)
                                        Dim ImgDir As String = GenStrings.SplitLast(FolNam, "\")
                                        AdkLay = AdkLay.Replace("[FOLDER]", ImgDir)
                                    End If

                                    For Each keyPair As KeyValuePair(Of String, String) In AtrPrp
                                        Dim InnStr As String = ""
                                        Dim ParPos As Integer
                                        Dim ParClo As Integer

                                        ' Only the first "[" ... "]" token left in the name is
                                        ' examined on each pass. The loop ends when no "["
                                        ' remains. Which
                                        ' branch runs depends on that token, not on the current
                                        ' key.
                                        ParPos = AdkLay.IndexOf("[")
                                        If ParPos < 0 Then Exit For
                                        ParClo = AdkLay.IndexOf("]", ParPos)
                                        InnStr = AdkLay.Substring(ParPos, (ParClo - ParPos) + 1)
                                        'Array
                                        If InnStr.Contains(",") Then
                                            Dim CrlLst As List(Of String)
                                            Dim LayPrt As String
                                            Dim StrFul As String

                                            ' A token of the form [id,start,length] takes a
                                            ' substring of that property's value. For example,
                                            ' with property 271 holding ABCDEF, [271,1,3] becomes
                                            ' BCD. The token is replaced only on the pass whose
                                            ' key equals its id.
                                            CrlLst = New List(Of String)(InnStr.Replace("[", "").Replace("]", "").Split(CChar(",")))

                                            If CrlLst(0).Equals(keyPair.Key) Then
                                                StrFul = keyPair.Value
                                                LayPrt = StrFul.Substring(CInt(CrlLst(1)), CInt(CrlLst(2)))
                                                AdkLay = AdkLay.Replace(InnStr, LayPrt)
                                            End If
                                            'Single
                                        Else
                                            ' When the first token is a plain one, the current key
                                            ' replaces its own [key] token wherever it appears.
                                            ' Tokens whose id matches no property stay in the name
                                            ' as written.
                                            AdkLay = AdkLay.Replace("[" & keyPair.Key & "]", keyPair.Value)
                                        End If
                                    Next
                                    ' The resolved name goes to SupExtDatabase.LayerAdd, and the
                                    ' id it returns becomes the block's layer.
                                    AcBlkRef.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, AdkLay, -1)
                                End If

                                AcBlkRec.AppendEntity(AcBlkRef)

                                ' The hyperlink points at the image. With UseRel it is rewritten
                                ' relative to the drawing path by GenSystem.GetRelativePath, and
                                ' its description is the file name without extension.
                                If AddHyp.Checked = True Then
                                    If UseRel.Checked = True Then
                                        AtrPth = GenSystem.GetRelativePath(FolPth, AtrPth)
                                    End If
                                    Using AcHypCol As HyperLinkCollection = AcBlkRef.Hyperlinks
                                        Using AcHypLnk As New HyperLink
                                            AcHypLnk.Name = AtrPth
                                            AcHypLnk.Description = IO.Path.GetFileNameWithoutExtension(AtrPth)
                                            AcHypCol.Add(AcHypLnk)
                                        End Using
                                    End Using
                                End If

                                ' The reference is appended to model space and registered with the
                                ' transaction before the attribute step, because attributes can
                                ' only be appended to a reference already in the database.
                                AcTrans.AddNewlyCreatedDBObject(AcBlkRef, True)

                                If AddAtt.Checked = True Then
                                    'Check for attributes
                                    If AcBlaTed.HasAttributeDefinitions = True Then
                                        ' The file timestamp's text form is split on spaces: the
                                        ' first piece is used as FILEDATE and the second as
                                        ' FILETIME.
                                        Dim AtrDat() As String = Split(CStr(FileDateTime(ImgFil)), " ")
                                        Dim AcBlaEnt As Entity

                                        AtrPrp.Add("ID", ImgIdn)
                                        AtrPrp.Add("FILENAME", ImgFil)
                                        ' Size in kilobytes with group separators and a trailing
                                        ' line break. For example, 2,560,000 bytes gives 2500,
                                        ' shown as 2,500KB.
                                        AtrPrp.Add("FILESIZE", Format(FileLen(ImgFil) / 1024, "###,###,###") & "KB" & Chr(13) & Chr(10))
                                        AtrPrp.Add("FILEDATE", AtrDat(0))
                                        AtrPrp.Add("FILETIME", AtrDat(1))
                                        For Each AttIdn As ObjectId In AcBlaTed
                                            AcBlaEnt = CType(AcTrans.GetObject(AttIdn, OpenMode.ForWrite), Entity)
                                            If TypeOf AcBlaEnt Is AttributeDefinition Then
                                                Using AcAtrDef As AttributeDefinition = CType(AcBlaEnt, AttributeDefinition)
                                                    Using AcAtrRef As New AttributeReference
                                                        AcAtrRef.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                                                        ' BlockTransform at this point carries position,
                                                        ' scale and rotation.
                                                        AcAtrRef.SetAttributeFromBlock(AcAtrDef, AcBlkRef.BlockTransform)
                                                        If Not AtrPrp Is Nothing AndAlso AtrPrp.ContainsKey(AcAtrRef.Tag.ToUpper) AndAlso Not AtrPrp(AcAtrRef.Tag.ToUpper) Is Nothing Then
                                                            AcAtrRef.TextString = AtrPrp(AcAtrRef.Tag.ToUpper)
                                                        End If
                                                        AcBlkRef.AttributeCollection.AppendAttribute(AcAtrRef)
                                                        AcTrans.AddNewlyCreatedDBObject(AcAtrRef, True)
                                                    End Using
                                                End Using
                                            End If
                                        Next
                                    End If
                                End If
                            End Using
                        End If
                    End If
                Next
                ' Commit is reached only after every row has been processed, so the inserts are
                ' written together.
                AcTrans.Commit()
            End Using
            Me.Close()
        Else
            MsgBox("Nothing to Process", vbExclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Ticks the rows whose easting and northing fall inside a boundary and unticks the rest,
    ''' replacing any earlier ticks. The boundary is either the points of a picked entity or, with
    ''' the Rectangle keyword, the corners of a two-point window.
    ''' </summary>
    Private Sub AppLim_Click(sender As Object, e As EventArgs) Handles AppLim.Click
        Dim LimLst As List(Of Point3d)

        If Me.PrcGrd.RowCount > 0 Then
            ' The form is hidden so the user can pick in the drawing. It is shown again at the end
            ' whatever the outcome.
            SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)
            LimLst = New List(Of Point3d)

            Dim PntOptLim As PromptEntityOptions
            Dim PntResLim As PromptEntityResult
            PntOptLim = New PromptEntityOptions(vbLf & "DS> Select Limiting Object")
            PntOptLim.SetRejectMessage(vbLf & "DS> Selection Error !")
            PntOptLim.Keywords.Add("Rectangle")
            PntResLim = SupExtEditor.ActEdt().GetEntity(PntOptLim)
            If PntResLim.Status = PromptStatus.OK Then
                Using Transact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim AcEntLim As Entity = DirectCast(PntResLim.ObjectId.GetObject(OpenMode.ForRead), Entity)
                    LimLst = SupExtEntity.Points(AcEntLim, -1)
                    Transact.Commit()
                End Using
            ElseIf PntResLim.Status = PromptStatus.Keyword Then
                Dim PntOptOne As New PromptPointOptions(vbCrLf & "DS> First Corner")
                Dim PntResOne As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntOptOne)
                If PntResOne.Status = PromptStatus.OK Then
                    Dim PntOptOth As New PromptCornerOptions(vbCrLf & "DS> Other Corner", PntResOne.Value)
                    Dim PntResOth As PromptPointResult = SupExtEditor.ActEdt.GetCorner(PntOptOth)
                    If PntResOth.Status = PromptStatus.OK Then
                        Dim NewLmt As New Extents3d
                        NewLmt.AddPoint(PntResOne.Value)
                        NewLmt.AddPoint(PntResOth.Value)
                        LimLst = SupExtExtents3d.Points2D(NewLmt)
                    End If
                End If
            End If
            ' At least three points are needed to enclose an area. A cancelled prompt leaves the
            ' list empty and also ends here.
            If LimLst.Count > 2 Then
                For I As Integer = 0 To Me.PrcGrd.RowCount - 1
                    Dim NewEas As Double = CDbl(PrcGrd("PntEas", I).Value)
                    Dim NewNor As Double = CDbl(PrcGrd("PntNor", I).Value)
                    ' Elevation is set to zero so only the plan position decides containment.
                    Dim NewPnt As New Point3d(NewEas, NewNor, 0)

                    PrcGrd("PrcTog", I).Value = SupExtPoint3d.Encloses(LimLst, NewPnt)
                Next
            Else
                MsgBox("Insufficient points for inside/outside determination.", vbExclamation, Me.Text)
            End If

            SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)
        Else
            MsgBox("No images loaded for limit apply, select images first.", vbExclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the options under ObjKey so MainForm_Load can restore them next time; the grid rows
    ''' themselves are not saved.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("MapWorks", ObjKey, "BlkLay", BlkLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "BlkScl", BlkScl.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "AddHyp", AddHyp.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "AddAtt", AddAtt.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "UseRel", UseRel.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "NonIgn", NonIgn.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "NonCrd", NonCrd.Checked)
    End Sub

    ''' <summary>
    ''' Restores saved options, with scale 20.0, hyperlinks, relative paths and ignoring on, and
    ''' attributes and fallback coordinates off by default. It also seeds the fallback coordinates
    ''' from the view centre and fills the block list.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim AcDwg As Document = Application.DocumentManager.MdiActiveDocument
        Dim AcDbs As Database = AcDwg.Database
        Dim NowVue As Point3d

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) = True Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If System.Diagnostics.Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text

        Me.PrcGrd.Tag = My.Application.Info.Title & " " & Me.Text
        Me.BlkLay.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "BlkLay", ""))
        Me.BlkScl.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "BlkScl", "20.0"))
        Me.AddHyp.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "AddHyp", True))
        Me.AddAtt.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "AddAtt", False))
        Me.UseRel.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "UseRel", True))
        Me.NonIgn.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "NonIgn", True))
        Me.NonCrd.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "NonCrd", False))
        'Current View Center
        NowVue = CType(Application.GetSystemVariable("VIEWCTR"), Point3d)
        ' View centre rounded to whole units, the starting fallback position for images without
        ' coordinates.
        Me.NonNor.Text = NowVue.Y.ToString("0")
        Me.NonEas.Text = NowVue.X.ToString("0")
        'Get Target
        Using AcTrans As Transaction = AcDbs.TransactionManager.StartTransaction
            ' The drawing code labels the target system here and decides in LoadFileList whether
            ' positions are converted.
            DwgCod = Project.DwgCodeGet()
            TarInf.Text = DwgCod & " " & Project.SystemDetails(DwgCod).DesStr
            Me.BlkNam.Items.AddRange(SupExtDatabase.BlockList(AcDbs, False, False).ToArray)
            AcTrans.Commit()
        End Using
        ' The default block is created when missing and is always the initial selection, so Accept
        ' finds an existing block to look up.
        If Me.BlkNam.Items.Contains(DefBlk) = False Then
            CheckMakeCamera()
            Me.BlkNam.Items.Add(DefBlk)
        End If
        Me.BlkNam.Text = DefBlk
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Scans the chosen folder and all its subfolders, starting at the drawing's folder. Every file
    ''' ending in .tif, .jpg or .jpeg, in any letter case, is passed to LoadFileList.
    ''' </summary>
    Private Sub TbrFol_Click(sender As Object, e As EventArgs) Handles TbrFol.Click
        Dim FolRes As DialogResult

        Using FolOpn As FolderBrowserDialog = New FolderBrowserDialog
            FolOpn.Description = "Select Folder"
            FolOpn.ShowNewFolderButton = False
            FolOpn.SelectedPath = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
            FolRes = FolOpn.ShowDialog
            If FolRes = DialogResult.OK Then
                Dim SubDir As String()
                Dim ImgLst As List(Of String)

                ImgLst = New List(Of String)
                SubDir = IO.Directory.GetFiles(FolOpn.SelectedPath, "*.*", IO.SearchOption.AllDirectories)
                For Each TmpFil As String In SubDir
                    Select Case IO.Path.GetExtension(TmpFil).ToLower
                        Case ".tif", ".jpg", ".jpeg"
                            ImgLst.Add(TmpFil)
                    End Select
                Next
                LoadFileList(ImgLst.ToArray)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Lets the user pick several images directly; they go through the same LoadFileList path as a
    ''' folder scan.
    ''' </summary>
    Private Sub TbrLod_Click(sender As Object, e As EventArgs) Handles TbrLod.Click
        Dim FilOpn As OpenFileDialog
        Dim FilRes As DialogResult

        FilOpn = New OpenFileDialog
        FilOpn.Filter = "All Supported Formats|*.jpg;*.jpeg;*.tif|" &
                        "Joint Photographic Experts Group (*.jpg)|*.jpg|" &
                        "Joint Photographic Experts Group (*.jpeg)|*.jpeg|" &
                        "Tagged Image File (*.tif)|*.tif"
        FilOpn.Title = "Select Images"
        FilOpn.Multiselect = True
        FilRes = FilOpn.ShowDialog
        If FilRes = DialogResult.OK Then
            LoadFileList(FilOpn.FileNames)
        End If
    End Sub

    ''' <summary>
    ''' The fallback coordinate fields and pick button are enabled only while NonCrd is ticked,
    ''' since LoadFileList reads them only then.
    ''' </summary>
    Private Sub NonOptionChanged(sender As Object, e As EventArgs) Handles NonIgn.CheckedChanged, NonCrd.CheckedChanged
        Me.NonLbn.Enabled = Me.NonCrd.Checked
        Me.NonLbe.Enabled = Me.NonCrd.Checked
        Me.NonNor.Enabled = Me.NonCrd.Checked
        Me.NonEas.Enabled = Me.NonCrd.Checked
        Me.NonPik.Enabled = Me.NonCrd.Checked
    End Sub

    ''' <summary>
    ''' Fills the fallback coordinates from a point picked in the drawing, rounded to whole units.
    ''' Cancelling leaves them unchanged.
    ''' </summary>
    Private Sub NonPik_Click(sender As Object, e As EventArgs) Handles NonPik.Click
        Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Place Point: ")
        Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntOpt)

        If PntRes.Status = PromptStatus.OK Then
            Me.NonNor.Text = PntRes.Value.Y.ToString("0")
            Me.NonEas.Text = PntRes.Value.X.ToString("0")
        End If
    End Sub

    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        'SELECT ALL
        For I As Integer = 0 To Me.PrcGrd.RowCount - 1
            Me.PrcGrd("PrcTog", I).Value = True
        Next
    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        'DESELECT ALL
        For I As Integer = 0 To Me.PrcGrd.RowCount - 1
            Me.PrcGrd("PrcTog", I).Value = False
        Next
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        ' Loads otherwise append to the grid, and their default IDs continue from the current row
        ' count.
        Me.PrcGrd.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Renumbers the IDs of the rows after the first so they count up from the first row's ID. For
    ''' example, a first ID of 17 gives 18, 19, 20 below it. Nothing changes when the first ID is
    ''' not numeric.
    ''' </summary>
    Private Sub TbrNum_Click(sender As Object, e As EventArgs) Handles TbrNum.Click
        Dim NumIdn As String
        Dim NumFil As Integer

        If Me.PrcGrd.RowCount > 0 Then
            NumIdn = CStr(Me.PrcGrd("ImgIdn", 0).Value)
            If IsNumeric(NumIdn) Then
                NumFil = CInt(Val(NumIdn) + 1)
                For I As Integer = 1 To Me.PrcGrd.RowCount - 1
                    Me.PrcGrd("ImgIdn", I).Value = NumFil.ToString
                    NumFil = NumFil + 1
                Next
            End If
        Else
            MsgBox("Nothing To Process")
        End If
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        ' This and the following handlers pass the whole grid to the shared export helpers:
        ' clipboard, Excel, browser, file, drawing table and Word.
        GenDataGrid.SendToClipboard(Me.PrcGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(Me.PrcGrd, True)
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(Me.PrcGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        GenDataGrid.SendToFile(Me.PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(Me.PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(Me.PrcGrd, True)
    End Sub

    ''' <summary>
    ''' Creates a block definition named DefBlk in the active drawing when none exists, filling it
    ''' from the listed strings through SupExtBlockRec.AddStrings. The block table is opened for
    ''' write so the record can be added; an existing block is left untouched.
    ''' </summary>
    Private Sub CheckMakeCamera()
        Dim AcDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using AcTrans As Transaction = AcDbs.TransactionManager.StartTransaction
            Dim AcBlkTab As BlockTable
            Dim NewCmr As List(Of String)

            AcBlkTab = CType(AcDbs.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
            If AcBlkTab.Has(DefBlk) = False Then
                Using AcBlkTed As New BlockTableRecord
                    AcBlkTed.Name = DefBlk
                    AcBlkTab.Add(AcBlkTed)
                    AcTrans.AddNewlyCreatedDBObject(AcBlkTed, True)

                    NewCmr = New List(Of String)
                    NewCmr.Add("LA,0,-0.1,-0.1793,0.05,135.0,90.0")
                    NewCmr.Add("LA,0,-0.25,-0.45,0.05,180.0,90.0")
                    NewCmr.Add("LA,0,0.1328,0.0,0.9474,129.2949,50.7051")
                    NewCmr.Add("LA,0,-0.35,-0.35,0.05,180.0,0.0")
                    NewCmr.Add("LA,0,-0.35,-0.35,0.05,0.0,180.0")
                    NewCmr.Add("LA,0,-0.45,0.45,0.05,0.0,270.0")
                    NewCmr.Add("LA,0,-0.25,0.45,0.05,90.0,0.0")
                    NewCmr.Add("LA,0,-0.45,-0.45,0.05,270.0,180.0")
                    NewCmr.Add("LA,0,-0.1,0.1793,0.05,90.0,45.0")
                    NewCmr.Add("LL,0,-0.25,0.5,-0.45,0.5")
                    NewCmr.Add("LL,0,-0.2,-0.45,-0.2,0.45")
                    NewCmr.Add("LL,0,-0.45,-0.5,-0.25,-0.5")
                    NewCmr.Add("LL,0,-0.5,0.45,-0.5,-0.45")
                    NewCmr.Add("LL,0,-0.0646,0.2146,-0.2,0.35")
                    NewCmr.Add("LL,0,-0.05,-0.1793,-0.05,0.1793")
                    NewCmr.Add("LL,0,-0.2,-0.35,-0.0646,-0.2146")
                    NewCmr.Add("LL,0,0.0,-0.15,-0.05,-0.15")
                    NewCmr.Add("LL,0,0.0,0.15,0.0,-0.15")
                    NewCmr.Add("LL,0,-0.05,0.15,0.0,0.15")
                    NewCmr.Add("LL,0,0.0,0.1,0.866,0.6")
                    NewCmr.Add("LL,0,0.866,-0.6,0.0,-0.1")
                    SupExtBlockRec.AddStrings(AcBlkTed, NewCmr)
                End Using
            End If
            AcTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Appends one grid row per image that has a usable position, reporting progress per file.
    ''' GenImage.GetGeoInfo supplies the position, with longitude as X and latitude as Y. Each row
    ''' keeps the raw geographic values, the drawing coordinates, the view direction and distance,
    ''' and the full path.
    ''' </summary>
    Private Sub LoadFileList(ByVal FilArr As String())
        Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", FilArr.Length)
            Me.PrcGrd.SuspendLayout()
            For Each SglPth As String In FilArr
                Dim ImgGeo As GenImage.ImageInfo
                Dim PtmDat As Point3d
                Dim BolTry As Boolean = False
                Dim ImgNum As String
                Dim ImgFil As String
                Dim FilVal As Double

                ImgGeo = GenImage.GetGeoInfo(SglPth)
                PtmDat = New Point3d(ImgGeo.LngVal, ImgGeo.LatVal, ImgGeo.AltVal)
                'IF NOT ORIGIN ASSUME ITS REAL
                If PtmDat.Equals(Point3d.Origin) = False Then
                    If Not DwgCod = "LL84" Then
                        ' Unless the drawing code is LL84, the geographic point is converted by
                        ' Project.FromLatLon.
                        PtmDat = Project.FromLatLon(PtmDat, -1)
                    End If
                    BolTry = True
                Else
                    If Me.NonCrd.Checked = True Then
                        ' An image without coordinates is placed at the form's fallback easting
                        ' and northing, at elevation zero.
                        PtmDat = New Point3d(CDbl(Me.NonEas.Text), CDbl(Me.NonNor.Text), 0)
                        BolTry = True
                    Else
                        'IGNORING
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & System.IO.Path.GetFileNameWithoutExtension(SglPth) & "] Ignored, Zero Lat/Long !!!", True)
                    End If
                End If
                If BolTry = True Then
                    ' The ID defaults to the next row number, but digits in the file name replace
                    ' it. For example, IMG_0042 keeps 0042 and Val turns it into 42. A name
                    ' without digits leaves an empty string, which is not numeric, so the row
                    ' number stays.
                    ImgNum = Format(Me.PrcGrd.RowCount + 1, "")
                    ImgFil = System.IO.Path.GetFileNameWithoutExtension(SglPth)
                    ImgFil = Regex.Replace(ImgFil, "[^0-9]", String.Empty)
                    If IsNumeric(ImgFil) Then
                        FilVal = Val(ImgFil)
                        ImgNum = FilVal.ToString
                    End If
                    ' Values are added by position, so their order must match the grid's column
                    ' order.
                    PrcGrd.Rows.Add(
                        True,
                        ImgNum,
                        ImgGeo.LatVal,
                        ImgGeo.LngVal,
                        ImgGeo.AltVal,
                        PtmDat.Y,
                        PtmDat.X,
                        PtmDat.Z,
                        ImgGeo.VueDir,
                        ImgGeo.VueDis,
                        SglPth)
                    ' The first cell's tag records the row's index at the time it was added.
                    PrcGrd(0, Me.PrcGrd.RowCount - 1).Tag = Me.PrcGrd.RowCount - 1
                End If
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            Me.PrcGrd.ResumeLayout()
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            AcTrans.Commit()
        End Using
        ' Clearing the current cell leaves no row highlighted after the load.
        Me.PrcGrd.CurrentCell = Nothing
    End Sub

End Class
