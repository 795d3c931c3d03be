' Sweeps a cross-section template block along a picked polyline path and writes the resulting 3D
' section and string polylines into model space. Load fills the block and surface lists and
' restores the interval and grouping settings that FormClosing saves. IsInit keeps the preview
' handler idle until Load ends. Accept reads the block's polyline vertices as offset and elevation
' pairs, its MText positions as named points and its rays as side slopes. At evenly spaced
' stations it places each template point off the path and projects the end slopes onto the chosen
' surface, then draws one Polyline3d per station and one per named point or side across all
' stations, optionally grouped with the path.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class SurTplDesign

#Region "Variables"

    ''' <summary>
    ''' True until MainForm_Load finishes, so filling BlkLst during load does not trigger a preview
    ''' render.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Used as the registry subkey for saved settings and as the help topic, so changing it orphans
    ''' previously stored TarInt and GrpRes values.
    ''' </summary>
    Private ObjKey As String = "SurTplDes"

#End Region

#Region "Control Events"

    ''' <summary>
    ''' Validates both list choices, hides the dialog for the path pick, builds everything inside
    ''' one transaction and closes the form whether or not a path was picked.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        If GenStrings.IsValid(SurNam.Text) = True Then
            If GenStrings.IsValid(BlkLst.Text) = True Then

                'Hide Dialog
                FormHide(ActEdt, Me, False)

                'Prompt Path Object
                Dim POO As New PromptEntityOptions(ControlChars.Lf & "DS> Path Object:")
                POO.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
                ' Only lightweight, 2D and 3D polylines are accepted; the later assignment of the
                ' path to a Curve relies on this filter.
                POO.AddAllowedClass(GetType(Polyline), True)
                POO.AddAllowedClass(GetType(Polyline2d), True)
                POO.AddAllowedClass(GetType(Polyline3d), True)
                Dim POR As PromptEntityResult = ActEdt.GetEntity(POO)

                ' On cancel or a failed pick nothing is drawn, but the form still closes below.
                If POR.Status = PromptStatus.OK Then

                    Dim GrpAdd As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
                    ' Taken before the stations run and later used as the group's dictionary key.
                    Dim dstKey As String = GenDateTime.DateTimeKey(Nothing)

                    'Start Transaction
                    Using MyTrs As Transaction = ActDbs.TransactionManager.StartTransaction

                        Dim ModelRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                        'Get Source Path
                        Dim PathObj As Entity = POR.ObjectId.GetObject(OpenMode.ForRead)

                        'Get Selected Block
                        Dim SelBlk As BlockTableRecord = BlockRecByName(ActDbs, BlkLst.Text, OpenMode.ForRead)

                        'Build Block Point List
                        Dim BlkPts As New List(Of Point2d)
                        ' Each MText marks a template point, keyed by its text. A repeated text in
                        ' one block gets a numbered key.
                        Dim AnoPts As New Dictionary(Of String, Point2d)
                        ' Each ray is kept as base and second point in template space; the X
                        ' direction of the second point decides which side it daylights on.
                        Dim RayPts As New List(Of KeyValuePair(Of Point2d, Point2d))
                        ' Other entity types in the block are ignored. Polyline vertices keep
                        ' block order, which becomes the order of points across each section.
                        For Each BlkObj As ObjectId In SelBlk
                            Dim BlkEnt As Entity = BlkObj.GetObject(OpenMode.ForRead)
                            Select Case True
                                Case TypeOf BlkEnt Is MText
                                    Dim BlkAno As MText = BlkEnt
                                    Dim AnoKey As String = BlkAno.Text
                                    ' The first "CL" is stored as CL, a second as CL-2 and a third
                                    ' as CL-3, since the loop steps past keys already taken.
                                    Dim AnoIdx As Integer = 1
                                    While AnoPts.ContainsKey(AnoKey)
                                        AnoIdx += 1
                                        AnoKey = BlkAno.Text & "-" & AnoIdx.ToString
                                    End While
                                    AnoPts.Add(AnoKey, SupExtPoint3d.To2D(BlkAno.Location))
                                Case TypeOf BlkEnt Is Polyline
                                    Dim BlkPly As Polyline = BlkEnt
                                    For Each BlkPt As Point3d In SupExtCurve.Points(BlkPly)
                                        BlkPts.Add(New Point2d(BlkPt.X, BlkPt.Y))
                                    Next
                                Case TypeOf BlkEnt Is Ray
                                    Dim BlkRay As Ray = BlkEnt
                                    RayPts.Add(New KeyValuePair(Of Point2d, Point2d) _
                                               (SupExtPoint3d.To2D(BlkRay.BasePoint), SupExtPoint3d.To2D(BlkRay.SecondPoint)))
                            End Select
                        Next

                        'Set Point List Range
                        If BlkPts.Count > 1 Then

                            ' A section needs at least two template vertices. Stations are
                            ' measured on a flattened copy so spacing is horizontal, while
                            ' elevations come from the original curve.
                            Dim MyCrv As Curve = PathObj
                            Dim FltCrv As Curve = SupExtCurve.Flattened(MyCrv)
                            Dim SrcLen As Double = SupExtCurve.Length2D(FltCrv)
                            ' The station count is the length over the target interval rounded by
                            ' CInt, and the spacing is stretched to fit: a path 105 long with
                            ' TarInt 10 gives CInt(10.5) = 10 (round half to even), DstInt = 10.5
                            ' and stations 0 through 10.
                            Dim SrcInt As Integer = CInt(SrcLen / CDbl(TarInt.Value))
                            Dim DstInt As Double = SrcLen / SrcInt
                            Dim GrpPre As String = GenDateTime.DateTimeKey(Nothing) & "-"

                            Dim ResPts As New Dictionary(Of String, List(Of Point3d))

                            ' The range works out to SrcInt.
                            ProgressInit(ActEdt, "Evaluating:", CLng(SrcLen / DstInt))

                            'Build Point List
                            For StaIdx As Integer = 0 To SrcInt
                                ' The first and last stations use 0 and SrcLen exactly, so the
                                ' final section sits on the path end rather than drifting by
                                ' rounding in StaIdx * DstInt.
                                Dim Ctr As Double = If(StaIdx = 0, 0.0, If(StaIdx = SrcInt, SrcLen, StaIdx * DstInt))

                                'Get Path Point
                                Dim PathPnt As Point3d = PointAtDist(FltCrv, Ctr, True)
                                Dim PathAng As Double = DirectionAtPoint(FltCrv, PathPnt, 0.01)
                                ' The parameter found on the flattened curve is read back on the
                                ' original curve to recover the station point with its elevation.
                                Dim PrmPek As Double = FltCrv.GetParameterAtPoint(PathPnt)
                                Dim MyNatPnt As Point3d = MyCrv.GetPointAtParameter(PrmPek)

                                'Get Section Angles
                                Dim AngCar101 As Double = PathAng + 270.0
                                ' Negative template offsets go out along PathAng + 270 and
                                ' positive ones along PathAng + 90, the two perpendiculars to the
                                ' path direction.
                                Dim AngCar102 As Double = PathAng + 90.0

                                'Build Plane Intersect List
                                Dim ModIntPnts As New List(Of Point3d)

                                For Each BlkPt As Point2d In BlkPts

                                    'Calculate Section Plot Points
                                    Dim Pnt2 As Point3d = Nothing
                                    ' A vertex at X = 0 sits on the path point; others go out the
                                    ' absolute X distance on their side. Whatever Z PntPolar
                                    ' returns is then overwritten with the path elevation plus the
                                    ' template Y.
                                    If BlkPt.X = 0.0 Then
                                        Pnt2 = MyNatPnt
                                    ElseIf BlkPt.X < 0.0 Then
                                        Pnt2 = PntPolar(MyNatPnt, AngCar101, Math.Abs(BlkPt.X), Double.MinValue)
                                    ElseIf BlkPt.X > 0.0 Then
                                        Pnt2 = PntPolar(MyNatPnt, AngCar102, Math.Abs(BlkPt.X), Double.MinValue)
                                    End If

                                    'Set Section Plot Elevations
                                    SetElevAbsolute(Pnt2, MyNatPnt.Z + BlkPt.Y)

                                    'Set Group Results
                                    If AnoPts.Count > 0 Then
                                        ' A named point collects a section point only when its
                                        ' MText location equals the vertex exactly, so each key
                                        ' gathers at most one point per station and later becomes
                                        ' a longitudinal string.
                                        For Each BlkAno As KeyValuePair(Of String, Point2d) In AnoPts
                                            Dim ResKey As String = GrpPre & BlkAno.Key
                                            If BlkAno.Value.Equals(BlkPt) = True Then
                                                If ResPts.ContainsKey(ResKey) = False Then
                                                    ResPts.Add(ResKey, New List(Of Point3d) _
                                                               (New Point3d() {Pnt2}))
                                                Else
                                                    ResPts(ResKey).Add(Pnt2)
                                                End If
                                            End If
                                        Next
                                    End If

                                    'Add Point to List
                                    ModIntPnts.Add(Pnt2)

                                Next

                                ' Each slope ray is projected a fixed 100 units sideways from the
                                ' section end, with the rise scaled by the ray slope.
                                Dim PltDst As Double = 100.0
                                ' Counts points inserted at the front of ModIntPnts, which shift
                                ' the indices of the template points.
                                Dim LftCnt As Integer = 0

                                'Set Ray Intersect Results
                                For Each BlkRay As KeyValuePair(Of Point2d, Point2d) In RayPts

                                    Dim BasPnt As Point2d = BlkRay.Key
                                    Dim SecPnt As Point2d = BlkRay.Value
                                    Dim SrcIdx As Integer = -1
                                    Dim NatAng As Double = 0.0

                                    ' A ray pointing to negative X is tied to the first vertex
                                    ' matching its base, one pointing to positive X to the last; a
                                    ' vertical ray matches neither and is skipped.
                                    If SecPnt.X < BasPnt.X Then
                                        NatAng = AngCar101
                                        SrcIdx = BlkPts.IndexOf(BasPnt)
                                    ElseIf SecPnt.X > BasPnt.X Then
                                        NatAng = AngCar102
                                        SrcIdx = BlkPts.LastIndexOf(BasPnt)
                                    End If

                                    If SrcIdx > -1 Then

                                        'Build Plot Point
                                        Dim FrcPnt As Point3d = ModIntPnts(SrcIdx + LftCnt)
                                        Dim SrcElv As Double = Surfaces.ElevAtPoint(FrcPnt, SurNam.Text)
                                        Dim SrcDif As Double = SrcElv - FrcPnt.Z
                                        Dim DifX As Double = SecPnt.Y - BasPnt.Y
                                        Dim DifY As Double = SecPnt.X - BasPnt.X
                                        ' Rise over run in template space: a ray from (5, 0) to
                                        ' (9, -1) gives DifX = -1, DifY = 4 and NatDst = -0.25, so
                                        ' the target end lies 100 units out and 25 lower than
                                        ' FrcPnt.
                                        Dim NatDst As Double = DifX / Math.Abs(DifY)
                                        Dim TarElv As Double = PltDst * NatDst
                                        Dim PltVec As Point3d = PntPolar(FrcPnt, NatAng, PltDst, FrcPnt.Z + TarElv)
                                        ' The segment from the section end to PltVec is
                                        ' intersected with the chosen surface.
                                        Dim IntPnt As Point3d = Surfaces.Intersection(SurNam.Text, FrcPnt, PltVec)

                                        ' A zero point is treated as no hit. Only rays based on
                                        ' the first or last template vertex add results; hits from
                                        ' inner vertices are dropped.
                                        If IntPnt.Equals(New Point3d) = False Then
                                            If SrcIdx = 0 Then
                                                ' Inserting at the front keeps the daylight point
                                                ' ahead of the first template point, matching the
                                                ' order of the section.
                                                ModIntPnts.Insert(0, IntPnt)
                                                LftCnt += 1
                                                Dim ResKey As String = GrpPre & "LFT"
                                                If ResPts.ContainsKey(ResKey) = False Then
                                                    ResPts.Add(ResKey, New List(Of Point3d) _
                                                               (New Point3d() {IntPnt}))
                                                Else
                                                    ResPts(ResKey).Add(IntPnt)
                                                End If
                                            ElseIf SrcIdx = BlkPts.Count - 1 Then
                                                ModIntPnts.Add(IntPnt)
                                                Dim ResKey As String = GrpPre & "RGT"
                                                If ResPts.ContainsKey(ResKey) = False Then
                                                    ResPts.Add(ResKey, New List(Of Point3d) _
                                                               (New Point3d() {IntPnt}))
                                                Else
                                                    ResPts(ResKey).Add(IntPnt)
                                                End If
                                            End If
                                        End If

                                    End If

                                Next

                                'Purge Duplicate Points
                                SupExtPoint3d.PurgeDups(ModIntPnts, False)

                                ' A Polyline3d needs at least two vertices, so sections left
                                ' degenerate after duplicate removal are skipped.
                                If ModIntPnts.Count > 1 Then
                                    Using CutPly As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(ModIntPnts), False)
                                        CutPly.SetDatabaseDefaults()
                                        ' Layer and other entity properties are copied from the
                                        ' path, so output follows its styling.
                                        CutPly.SetPropertiesFrom(PathObj)
                                        ModelRec.AppendEntity(CutPly)
                                        MyTrs.AddNewlyCreatedDBObject(CutPly, True)
                                        GrpAdd.Add(CutPly.ObjectId)
                                    End Using
                                End If

                                ProgressBump(ActEdt)

                                'Keep from Locking-Up
                                GenSystem.DoEvents()

                            Next

                            ProgressStop(ActEdt)

                            'Build Group Results
                            For Each ResPly As KeyValuePair(Of String, List(Of Point3d)) In ResPts
                                ' Strings are drawn in dictionary order; a named point or side
                                ' matched at only one station yields no polyline.
                                If ResPly.Value.Count > 1 Then
                                    Using CutPly As New Polyline3d _
                                        (Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(ResPly.Value), False)
                                        CutPly.SetDatabaseDefaults()
                                        CutPly.SetPropertiesFrom(PathObj)
                                        ModelRec.AppendEntity(CutPly)
                                        MyTrs.AddNewlyCreatedDBObject(CutPly, True)
                                        GrpAdd.Add(CutPly.ObjectId)
                                    End Using
                                End If
                            Next

                        End If

                        'Add to Group
                        If GrpRes.Checked = True Then
                            ' The group holds every created polyline plus the picked path and is
                            ' stored under the date key taken before the stations.
                            Dim GrpMems As ObjectIdCollection = SupExtObjectId.ToCollection(GrpAdd)
                            GrpMems.Add(POR.ObjectId)
                            Dim GrpDict As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
                            Dim NewGrp As New Group("Added: " & Format(Now, ""), True)
                            GrpDict.SetAt(dstKey, NewGrp)
                            ActTrn.AddNewlyCreatedDBObject(NewGrp, True)
                            NewGrp.Append(GrpMems)
                        End If

                        'Stop Transaction
                        MyTrs.Commit()

                    End Using

                End If

                'Close Dialog
                Me.Close()

            Else
                MsgBox("No Block Selected", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("No Surface Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    ''' <summary>
    ''' Renders a preview of the chosen block: AutoCAD captures an image of the record, while
    ''' BricsCAD uses its stored preview icon stretched to fit.
    ''' </summary>
    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged

        If IsInit = False Then
            Using MyTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ThmRec As BlockTableRecord
                ThmRec = BlockRecByName(ActDbs, BlkLst.Text, OpenMode.ForRead)
                Dim OldImg As System.Drawing.Image = PrvImg.Image
                If ProductType(ActEdt) = ProductEnum.AutoCAD Then
                    PrvImg.Image = ImageCapture(ThmRec, PrvImg.Width, PrvImg.Height, 0.95)
                ElseIf ProductType(ActEdt) = ProductEnum.BricsCAD Then
                    PrvImg.Image = ThmRec.PreviewIcon
                    PrvImg.SizeMode = PictureBoxSizeMode.StretchImage
                End If
                ' The previous image is disposed only when a different object replaced it, so an
                ' image still on display is not freed.
                If OldImg IsNot Nothing AndAlso OldImg IsNot PrvImg.Image Then OldImg.Dispose()
                MyTrs.Commit()
            End Using
        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        'Close Dialog
        Me.Close()
    End Sub

    ''' <summary>
    ''' Settings are written on every close, including Cancel and after Accept.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Save Form Settings
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TarInt", TarInt.Value)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GrpRes", GrpRes.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        'Set Dark Title Bar
        If DarkTheme(ActEdt) = True Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        'Set Debug Mode
        If Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If

        'Get Form Settings
        TarInt.Value = GenRegistry.RegGetValue("MapWorks", ObjKey, "TarInt", 10.0)
        ' Defaults of 10 and False apply when FormClosing has not yet saved a value.
        GrpRes.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GrpRes", False)

        Using MyTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            'Get Blocks
            BlkLst.Items.AddRange(BlockList(ActDbs, False, False).ToArray)
            'Get Surfaces
            SurNam.Items.AddRange(KeyArray(Surfaces.GetNameDict))
            ' The first surface is preselected; with no surfaces or no blocks Accept is disabled,
            ' which the click handler also checks.
            If SurNam.Items.Count > 0 Then
                SurNam.Text = CStr(SurNam.Items.Item(0))
            Else
                Accept.Enabled = False
            End If
            If BlkLst.Items.Count = 0 Then Accept.Enabled = False
            MyTrs.Commit()
        End Using

        'Initialization Complete
        IsInit = False

        'Set Focus on Dialog Button
        Accept.Focus()

    End Sub

    ''' <summary>
    ''' Opens help for the topic named by ObjKey.
    ''' </summary>
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        'Show Help
        ShowHelp(ActEdt, ObjKey)
    End Sub

#End Region

End Class
