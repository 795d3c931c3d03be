' Builds grade vectors: for each picked block reference that carries the chosen slope attribute,
' the code takes the primary surface elevation at the insertion point and projects a short probe
' along the block's rotation. It raises the probe's end by the slope percentage, then intersects
' the probe with the target surface. The result is drawn as a line or as temporary graphics and
' written back into the chosen attributes. Load fills the block and surface lists, Shown picks a
' block, and changing that block fills the tag lists. Accept does the work, and FormClosing saves
' the settings to the registry.
Imports Autodesk.AutoCAD


Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports System.Runtime.InteropServices


''' <summary>
''' Dialog whose controls are read directly by Accept_Click; the flow relies on IsInit, ObjKey,
''' SurDic and AppNam being shared across the event handlers.
''' </summary>
Public Class SurGradeVecs
    Inherits System.Windows.Forms.Form

#Region "SURGRADVEC Form"

    ''' <summary>
    ''' Stays True until MainForm_Load finishes, so filling BlkLst during Load cannot run the tag
    ''' loading in BlkLst_SelectedIndexChanged early.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Used both as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SurGrdVec"
    Private SurDic As Dictionary(Of String, String)
    ''' <summary>
    ''' Registered application name put on every created line as xdata; the delete step finds old
    ''' lines by this same name.
    ''' </summary>
    Private Const AppNam As String = "DSCS_GRADEVEC"

    'THis routine Calculates a vector (drawn as a line) from the surface
    'elevation to the location which intersects the second surface.
    '

    Private Sub Accept_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles Accept.Click

        Dim vecScl As Double
        Dim strNamPri As String
        Dim strNamTar As String
        Dim surPri, surTar As TinSurface

        ' A slope tag is required; without one a message is shown and the form stays open.
        If DotNetSupp.GenStrings.IsValid(SlpLst.Text) = True Then

            ' The form is hidden so the user can pick objects in the drawing.
            Call SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
            ' Horizontal length of the probe; the rise is vecScl * slo / 100, so a slope value of
            ' 5 lifts the end by 0.05.
            vecScl = 1.0# 'How Long the vector lines will be as a percentage of the slope.

            'Select the command blocks.

            Dim colFiltLst As New List(Of TypedValue)
            Dim objFilt As SelectionFilter
            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Anchor Blocks ...", True)

            ' Matches every block reference, whatever its name.
            colFiltLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
            objFilt = New SelectionFilter(colFiltLst.ToArray)

            Dim perSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(objFilt)
            ' A cancelled or failed pick does no work, but the form still closes further down.
            If perSel.Status <> PromptStatus.OK Then
            Else
                Dim colSelObjs As New List(Of ObjectId)(perSel.Value.GetObjectIds())

                ' All deletes, moves, new lines, attribute edits and xdata share this one
                ' transaction and are committed together.
                Using traAct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    'Get the BlockTableRecord for the ModelSpace.
                    Dim objBtrMs As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                    'Delete any previously imported geometry.
                    If DelOld.Checked = True Then
                        ' Skips the full-drawing search when the application name was never
                        ' registered, meaning no earlier run created lines.
                        If SupExtDatabase.HasAppId(SupExtDatabase.ActDbs, AppNam) = True Then
                            Dim dtmSta As Date = Now
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Deleting Old Geometry ... ", False)
                            DotNetSupp.GenSystem.DoEvents()

                            Dim colObjIds As New List(Of ObjectId)
                            Dim colTypVals As New List(Of TypedValue)
                            colTypVals.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                            Dim objFiltDel As New SelectionFilter(colTypVals.ToArray)
                            ' Finds every entity carrying xdata under AppNam, which are the lines
                            ' made by earlier "Lines" runs.
                            Dim perSelDel As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(colTypVals.ToArray))
                            ' Value is Nothing when no entity matches.
                            If perSelDel.Value Is Nothing = False Then
                                For Each objIdAct As ObjectId In perSelDel.Value.GetObjectIds()
                                    Dim entCur As Entity = objIdAct.GetObject(OpenMode.ForWrite)
                                    entCur.Erase()
                                Next
                            End If
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Deleting Old Geometry ... " & Now.Subtract(dtmSta).TotalSeconds.ToString("0.0000 Seconds"), True)
                            DotNetSupp.GenSystem.DoEvents()
                        Else
                            'Nothing to delete.
                        End If

                    End If

                    'Create the name CHECK.
                    strNamPri = Surfaces.KeyName(PriLst.Text)
                    ' Maps the text shown in each list to the surface key that TinSurface is built
                    ' from.
                    strNamTar = Surfaces.KeyName(TarLst.Text)

                    surPri = New TinSurface(strNamPri)
                    surTar = New TinSurface(strNamTar)

                    If surPri Is Nothing = False AndAlso surTar Is Nothing = False Then

                        Dim currm As New List(Of SupExtObjectId.ObjectIdPair)

                        Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing:", colSelObjs.Count)

                        ' Every selected id bumps the progress bar once, whether it is skipped or
                        ' processed.
                        For Each objIdAct As ObjectId In colSelObjs
                            ' Opened for read; it is upgraded only when an intersection is found.
                            Dim curblk As BlockReference = objIdAct.GetObject(OpenMode.ForRead)
                            Dim dicAtt As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(curblk)
                            ' The block rotation is turned into an azimuth so PntPolar can project
                            ' along the block's facing direction.
                            Dim curaze = DotNetSupp.GenMath.Math2Azimuth(curblk.Rotation)
                            ' Blocks without the chosen slope tag are skipped. The filter
                            ' accepts any block reference, not only the
                            ' block named in BlkLst.
                            If dicAtt.ContainsKey(SlpLst.Text) = False Then
                                Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                Continue For
                            End If
                            Dim slo = DotNetSupp.GenStrings.ToSlope(dicAtt.Item(SlpLst.Text))
                            ' The start height comes from the primary surface, not from the
                            ' block's own Z.
                            Dim mnz = surPri.ElevationAt(curblk.Position)

                            ' Same XY as the block, with Z set to the primary surface elevation.
                            Dim pr1 As New Point3d(curblk.Position.X, curblk.Position.Y, mnz)
                            Dim p2 = SupExtMath.PntPolar(pr1, curaze, vecScl, Double.MinValue)

                            'Elevate the p2 point using the specified percentage of slope.
                            SupExtPoint3d.SetElevAbsolute(p2, p2.Z + vecScl * (slo / 100))
                            ' tz is the point where the probe from pr1 toward p2 meets the target
                            ' surface; when IsValid rejects it, nothing is moved, drawn or filled
                            ' in.
                            Dim tz = surTar.Intersection(pr1, p2)
                            If SupExtPoint3d.IsValid(tz) = True Then
                                ' Upgrade before any change to the block below.
                                curblk.UpgradeOpen()
                                If SetElv.Checked = True Then
                                    ' The XY of pr1 and the block position are equal, so this
                                    ' displacement moves the block only vertically, onto the
                                    ' primary surface.
                                    Dim tvev = curblk.Position.GetVectorTo(pr1)
                                    curblk.TransformBy(Matrix3d.Displacement(tvev))
                                End If
                                ' "Lines" creates lasting entities that a later run can delete;
                                ' "Temporary" only draws transient graphics in the block's nearest
                                ' ACI color.
                                If DrwLst.Text.Equals("Lines") = True Then
                                    Dim linb As Line = New Line
                                    linb.SetDatabaseDefaults()
                                    linb.SetPropertiesFrom(curblk)
                                    linb.StartPoint = pr1
                                    linb.EndPoint = tz
                                    objBtrMs.AppendEntity(linb)
                                    traAct.AddNewlyCreatedDBObject(linb, True)
                                    ' The block/line pairs are held until after the loop, when
                                    ' xdata linking each line to its block is attached.
                                    Dim objIdPai As New SupExtObjectId.ObjectIdPair
                                    objIdPai.Item1 = curblk.ObjectId
                                    objIdPai.Item2 = linb.ObjectId
                                    currm.Add(objIdPai)
                                ElseIf DrwLst.Text.Equals("Temporary") = True Then
                                    SupExtEditor.DrawLine(SupExtEditor.ActEdt(), pr1, tz, SupExtColor.ClosestACI(SupExtEntity.TrueColor(curblk)))
                                End If

                                If DotNetSupp.GenStrings.IsValid(HndLst.Text) Then
                                    ' The block handle is stored as uppercase hexadecimal text.
                                    dicAtt(HndLst.Text) = curblk.Handle.Value.ToString("X")
                                End If

                                If DotNetSupp.GenStrings.IsValid(LenLst.Text) Then
                                    ' The distance from the surface start point to the
                                    ' intersection, with three decimals.
                                    dicAtt(LenLst.Text) = SupExtMath.Distance(pr1, tz, True).ToString("0.000")
                                End If

                                If DotNetSupp.GenStrings.IsValid(NorLst.Text) Then
                                    ' Northing is taken from Y and easting from X of the
                                    ' intersection.
                                    dicAtt(NorLst.Text) = tz.Y.ToString("0.000")
                                End If

                                If DotNetSupp.GenStrings.IsValid(EasLst.Text) Then
                                    dicAtt(EasLst.Text) = tz.X.ToString("0.000")
                                End If

                                If DotNetSupp.GenStrings.IsValid(ElvLst.Text) Then
                                    dicAtt(ElvLst.Text) = tz.Z.ToString("0.000")
                                End If

                            End If

                            ' Runs for every block that has the slope tag, including blocks with
                            ' no intersection, whose attribute values are then unchanged.
                            SupExtBlockRef.SetAttributes(curblk, dicAtt)

                            Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next

                        Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                        ' The application name is registered only when lines were made, and before
                        ' any xdata that refers to it is set.
                        If currm.Count > 0 Then
                            Call SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, AppNam)
                            'Add the xdata to the entities.
                            For Each objIdPai In currm
                                Using resLst As New ResultBuffer
                                    resLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                                    ' The line stores its source block's handle, tying each vector
                                    ' to the block it came from.
                                    resLst.Add(New TypedValue(DxfCode.ExtendedDataHandle, objIdPai.Item1.Handle))
                                    Dim entCur As Entity = objIdPai.Item2.GetObject(OpenMode.ForWrite)
                                    entCur.XData = resLst
                                End Using
                            Next

                        End If

                    End If

                    'Clean up the surfaces.
                    surPri = Nothing
                    ' Releasing the surface objects before the commit.
                    surTar = Nothing

                    'Commit the transaction.
                    traAct.Commit()
                End Using

                'A reminder to the user.
                If DrwLst.Text.Equals("Temporary") = True Then
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Use the GMCLEAR command to remove temporary geometry.", True)
                End If

            End If

            ' Reached after a finished run and after a cancelled pick alike.
            Me.Close()
        Else
            MsgBox("No Source Slope Field Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    ''' <summary>
    ''' Runs on every block change once IsInit is False, including the change made in
    ''' MainForm_Shown.
    ''' </summary>
    Private Sub BlkLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlkLst.SelectedIndexChanged
        'Purpose: To load all the attribute tags into the lists.
        If IsInit = False Then
            Using traSch As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Dim btrAct As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, BlkLst.Text, OpenMode.ForRead)
                ' The same tag list feeds all six attribute lists, so any tag can be chosen for
                ' any role.
                Dim lisAll As List(Of String) = SupExtBlockRec.TagList(btrAct)
                DotNetSupp.GenForms.SetToList(HndLst, lisAll)
                DotNetSupp.GenForms.SetToList(SlpLst, lisAll)
                DotNetSupp.GenForms.SetToList(LenLst, lisAll)
                DotNetSupp.GenForms.SetToList(NorLst, lisAll)
                DotNetSupp.GenForms.SetToList(EasLst, lisAll)
                DotNetSupp.GenForms.SetToList(ElvLst, lisAll)
                ' Guesses each role from the tag name; because of the ElseIf order a tag goes only
                ' to the first role it matches, and a later tag overwrites an earlier guess for
                ' the same role.
                For Each valCur As String In lisAll
                    If valCur.Contains("HAND") = True Then
                        HndLst.Text = valCur
                    ElseIf valCur.Contains("SLO") = True Then
                        SlpLst.Text = valCur
                    ElseIf valCur.Contains("LEN") = True Then
                        LenLst.Text = valCur
                    ElseIf valCur.Contains("NOR") = True Then
                        NorLst.Text = valCur
                    ElseIf valCur.Contains("EAS") = True Then
                        EasLst.Text = valCur
                    ElseIf valCur.Contains("ELEV") = True Then
                        ElvLst.Text = valCur
                    End If
                Next
            End Using
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' These values are read back in MainForm_Load and MainForm_Shown the next time the form
        ' opens.
        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwLst", DrwLst.Text)
        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "SetElv", SetElv.Checked)
        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "BlkVal", BlkLst.Text)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Works because KeyPreview is set in Load, so the form sees keys before its controls do.
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, e As EventArgs) Handles Me.Load

        ' Applies dark styling when the editor reports a dark theme.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) = True Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text

        'Set the default form values.
        DrwLst.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwLst", "Temporary")
        ' SetElv and DelOld default to True when nothing has been saved yet.
        SetElv.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "SetElv", True)
        DelOld.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DelOld", True)

        Using objTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' The block list is read inside a transaction because it comes from the drawing
            ' database.
            DotNetSupp.GenForms.SetToList(BlkLst, SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, True))

            SurDic = Surfaces.GetNameDict()

            PriLst.Items.AddRange(SupExtDictionary.KeyArray(SurDic))
            TarLst.Items.AddRange(SupExtDictionary.KeyArray(SurDic))
            ' Two surfaces are needed; by default the first is primary and the second is target,
            ' and with fewer than two Accept is disabled.
            If SurDic.Count >= 2 Then
                PriLst.SelectedIndex = 0
                TarLst.SelectedIndex = 1
            Else
                Accept.Enabled = False
            End If

        End Using

        Me.KeyPreview = True

        ' From here on, block changes load the attribute tags.
        IsInit = False

    End Sub
    Private Sub MainForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Picks in order: a single block, then a block named ANCHOR, then the last saved block if
        ' it still exists; each pick fills the tag lists.
        If BlkLst.Items.Count = 1 Then
            BlkLst.SelectedIndex = 0 'Only one choice so, pick it.
        ElseIf BlkLst.Items.Contains("ANCHOR") = True Then
            BlkLst.Text = "ANCHOR" 'Pick the command block.
        Else 'Try to get the last chosen from the registry.
            Dim strVal As String = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "BlkVal", "")
            If DotNetSupp.GenStrings.IsValid(strVal) = True AndAlso BlkLst.Items.Contains(strVal) = True Then
                BlkLst.Text = strVal
            End If
        End If

    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ' Opens help for this dialog under its ObjKey topic.
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

#End Region

End Class
