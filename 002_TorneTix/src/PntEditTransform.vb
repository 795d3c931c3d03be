' Lets the user move the survey points of one chosen point group by a rotation, a scale, a
' translation or a two-point match, preview the results in a grid and then write them back to the
' drawing. Each process button sets the shared fields OldBas, NewBas, UseAng and UseScl, then
' calls ShowFactors and CalcGrid, which places every point of GrpPts by polar offset from the new
' base and fills ResGrd with rows tagged by ObjectId. Accept reads those rows back, matches each
' tag to a point in GrpPts and sends the changed points to Points.Update. Loading the form gathers
' AllPts, which is used only to turn typed point names into locations. Loading also selects a
' group, which fills GrpPts through SelectedIndexChanged, and that has to happen before CalcGrid
' can run.
Imports System.Drawing.Color
Imports System.Math
Imports Microsoft.Win32

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp
Imports DotNetSupp.GenStrings

Public Class PntEditTransform

#Region " Private Variables "

    ''' <summary>
    ''' Source base point; CalcGrid measures each point's azimuth and distance from here.
    ''' </summary>
    Private OldBas As Point3d
    ''' <summary>
    ''' Destination of the base point; CalcGrid places each transformed point by polar offset from
    ''' here.
    ''' </summary>
    Private NewBas As Point3d
    '
    Private UseAng As Double = 0
    ''' <summary>
    ''' Multiplies every point's distance from the base in CalcGrid; 1 leaves distances unchanged.
    ''' </summary>
    Private UseScl As Double = 1
    '
    Private AllPts As Generic.List(Of SurveyPoint)
    ''' <summary>
    ''' Points of the selected group; only these are transformed, shown and written back.
    ''' </summary>
    Private GrpPts As Generic.List(Of SurveyPoint)
    '
    Private ObjKey As String = "PntTrnFrm"

#End Region

#Region " Form Event Handlers "

    ''' <summary>
    ''' Each grid row's Tag holds the ObjectId that CalcGrid stored, which finds the matching
    ''' SurveyPoint in GrpPts; its northing, easting and elevation are replaced from the New columns
    ''' and all points go to Points.Update in one call.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        If ResGrd.RowCount > 0 Then
            Using TrnDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim LclPts As New Generic.List(Of SurveyPoint)
                Dim LclRec As Integer
                Dim GrpRow As Integer
                Dim LclSur As SurveyPoint
                For GrpRow = 0 To (ResGrd.RowCount - 1)
                    Dim DatRow As DataGridViewRow = ResGrd.Rows.Item(GrpRow)
                    Dim LclObj As Object = DatRow.Tag
                    Dim LclOid As ObjectId
                    If IsNothing(LclObj) Then
                        LclOid = Nothing
                    Else
                        LclOid = CType(LclObj, ObjectId)
                    End If
                    ' The lookup depends on the grid rows coming from the current GrpPts, which
                    ' holds because changing the group clears the grid.
                    LclRec = PointList.IndexOf(GrpPts, LclOid)
                    LclSur = GrpPts.Item(LclRec)
                    LclSur.Northing = CType(ResGrd.Item("NewNor", GrpRow).Value, Double)
                    LclSur.Easting = CType(ResGrd.Item("NewEas", GrpRow).Value, Double)
                    LclSur.Elevation = CType(ResGrd.Item("NewElv", GrpRow).Value, Double)
                    LclPts.Add(LclSur)
                Next
                ' A failed update is only echoed to the command line; the dialog still closes and
                ' the transaction is still committed.
                If Not Points.Update(LclPts) Then
                    EchoString(ActEdt, "DS> Error updating one or more points !!!", True)
                End If
                ' Closing runs FormClosing, which saves the options, before the transaction
                ' commits.
                Me.Close()
                TrnDbs.Commit()
            End Using
        Else
            MsgBox("Nothing to Process", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reloads GrpPts for the new group and clears the grid, so rows built from the previous group
    ''' can't reach Accept.
    ''' </summary>
    Private Sub GrpLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpLst.SelectedIndexChanged
        Using NstDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            Me.Cursor = Cursors.WaitCursor
            ' Lets the wait cursor appear before the group fetch begins.
            GenSystem.DoEvents()
            GrpPts = Points.GetGroup(GrpLst.Text)
            ResGrd.Rows.Clear()
            Me.Cursor = Cursors.Default
            GenSystem.DoEvents()
        End Using
    End Sub

    ''' <summary>
    ''' Hides the dialog while Points.GroupMakeTemp runs, then, if it succeeds, adds
    ''' "TempPointGroup" to the list when it is absent and sets the list text to it.
    ''' </summary>
    Private Sub GrpTmp_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles GrpTmp.Click
        FormHide(ActEdt, Me, False)
        Using LclDbs As Transaction = ActDbs.TransactionManager.StartTransaction
            If Points.GroupMakeTemp Then
                GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            LclDbs.Commit()
        End Using
        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Focus goes to Cancel each time the form is activated.
    ''' </summary>
    Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Cancel.Focus()
    End Sub

    ''' <summary>
    ''' Saves the option checkbox states so Load can restore them next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("MapWorks", ObjKey, "MatOpt", MatOpt.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "RotOpt", RotOpt.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SclOpt", SclOpt.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TrnOpt", TrnOpt.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "AdjElv", AdjElv.Checked)
    End Sub

    ''' <summary>
    ''' Restores options with defaults of match and elevation adjustment on and the rest off, fills
    ''' the group list and gathers all drawing points; Accept stays disabled when there are no
    ''' groups.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then
            GenForms.SetDark(CType(Me, Control), AppUseBlu)
        End If
        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If
        MatOpt.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "MatOpt", True))
        RotOpt.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "RotOpt", False))
        SclOpt.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "SclOpt", False))
        TrnOpt.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "TrnOpt", False))
        AdjElv.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "AdjElv", True))
        Using NstDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            ' This local list hides the GrpLst control, so the control is reached through
            ' Me.GrpLst.
            Dim GrpLst As Generic.List(Of String) = Points.GroupNames()
            If GrpLst.Count > 0 Then
                Me.GrpLst.Items.AddRange(GrpLst.ToArray)
                ' Selecting the last group raises SelectedIndexChanged, which loads GrpPts for it.
                Me.GrpLst.SelectedIndex = GrpLst.Count - 1
                Accept.Enabled = True
            End If
            EchoString(ActEdt, "DS> Collecting Drawing Points ... ", False)
            GenSystem.DoEvents()
            AllPts = Points.GetAll()
            EchoString(ActEdt, "DS> Collecting Drawing Points ... Done.", True)
            GenSystem.DoEvents()
        End Using
        ' With no points the form is made invisible before the message so only the message shows,
        ' then it closes.
        If AllPts.Count = 0 Then
            Me.Opacity = 0
            MsgBox("No Points Found", MsgBoxStyle.Information, Me.Text)
            Me.Close()
        End If
    End Sub

#End Region

#Region " Public Properties "

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens help using ObjKey as the topic key.
        ShowHelp(ActEdt, ObjKey)
    End Sub

#End Region

    ''' <summary>
    ''' The Rot, Ref and Tar pick buttons each put a picked point's name in their own text box and
    ''' focus it; all three use the same prompt.
    ''' </summary>
    Private Sub RotPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RotPik.Click
        Dim LclPnt As Points.PickPoint
        Using MatDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            LclPnt = Points.SelectPoint("DS> Scale Hub Point:", Nothing)
            If LclPnt.ValPik Then
                RotNum.Text = LclPnt.PntNam
                RotNum.Focus()
            End If
        End Using
    End Sub

    Private Sub RefPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefPik.Click
        Dim LclPnt As Points.PickPoint
        Using MatDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            LclPnt = Points.SelectPoint("DS> Scale Hub Point:", Nothing)
            If LclPnt.ValPik Then
                RefNum.Text = LclPnt.PntNam
                RefNum.Focus()
            End If
        End Using
    End Sub

    Private Sub TarPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TarPik.Click
        Dim LclPnt As Points.PickPoint
        Using MatDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            LclPnt = Points.SelectPoint("DS> Scale Hub Point:", Nothing)
            If LclPnt.ValPik Then
                TarNum.Text = LclPnt.PntNam
                TarNum.Focus()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Rotates about the hub point. With reference and target point names, their azimuths from the
    ''' hub are shown and the angle between them becomes UseAng; otherwise typed azimuths are used;
    ''' with neither, UseAng keeps its last value.
    ''' </summary>
    Private Sub RotPrc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RotPrc.Click
        If RotNum.Text.Length > 0 Then
            '
            OldBas = PointList.LocationOf(AllPts, RotNum.Text)
            If RefNum.Text.Length > 0 And TarNum.Text.Length > 0 Then
                Dim RefPnt As Point3d
                Dim TarPnt As Point3d
                RefPnt = PointList.LocationOf(AllPts, RefNum.Text)
                RefAng.Text = CType(SupExtMath.Azimuth(OldBas, RefPnt), String)
                TarPnt = PointList.LocationOf(AllPts, TarNum.Text)
                TarAng.Text = CType(SupExtMath.Azimuth(OldBas, TarPnt), String)
                UseAng = SupExtMath.Angle3P(OldBas, RefPnt, TarPnt, True)
                RotAng.Text = UseAng.ToString
            ElseIf RefAng.Text.Length > 0 And TarAng.Text.Length > 0 Then
                Dim RefPnt As Point3d
                Dim TarPnt As Point3d
                ' A distance of 1 is enough because only the directions matter to Angle3P.
                RefPnt = SupExtMath.PntPolar(OldBas, CType(RefAng.Text, Double), 1, Double.MinValue)
                TarPnt = SupExtMath.PntPolar(OldBas, CType(TarAng.Text, Double), 1, Double.MinValue)
                UseAng = SupExtMath.Angle3P(OldBas, RefPnt, TarPnt, True)
            End If
            ' The base does not move and scale is reset, so the result is a pure rotation about
            ' the hub.
            NewBas = OldBas
            UseScl = 1
            '
            ShowFactors()
            CalcGrid()
            '
        End If
    End Sub

    Private Sub SclPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SclPik.Click
        Dim LclPnt As Points.PickPoint
        Using MatDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            LclPnt = Points.SelectPoint("DS> Scale Point:", Nothing)
            If LclPnt.ValPik Then
                SclPnt.Text = LclPnt.PntNam
                SclPnt.Focus()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Selects the whole entry on focus so a new value replaces the old one.
    ''' </summary>
    Private Sub SclPrc_GotFocus(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles SclPnt.GotFocus, SclFac.GotFocus
        CType(sender, TextBox).SelectAll()
    End Sub

    ''' <summary>
    ''' Scales distances about the chosen point: the base stays put, rotation is 0 and UseScl comes
    ''' from SclFac.
    ''' </summary>
    Private Sub SclPrc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SclPrc.Click
        If SclPnt.Text.Length > 0 AndAlso SclFac.Text.Length > 0 Then
            '
            OldBas = PointList.LocationOf(AllPts, SclPnt.Text)
            NewBas = OldBas
            UseScl = ToDouble(SclFac.Text)
            UseAng = 0
            '
            ShowFactors()
            CalcGrid()
            '
        End If
    End Sub

    ''' <summary>
    ''' The four match pick buttons each put a picked point's name in their matching source or
    ''' target box.
    ''' </summary>
    Private Sub SprPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SprPik.Click
        Dim LclPnt As Points.PickPoint
        Using MatDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            LclPnt = Points.SelectPoint("DS> Source Primary Point:", Nothing)
            If LclPnt.ValPik Then
                SrcPri.Text = LclPnt.PntNam
                SrcPri.Focus()
            End If
        End Using
    End Sub

    Private Sub SsePik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SsePik.Click
        Dim LclPnt As Points.PickPoint
        Using MatDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            LclPnt = Points.SelectPoint("DS> Source Secondary Point:", Nothing)
            If LclPnt.ValPik Then
                SrcSec.Text = LclPnt.PntNam
                SrcSec.Focus()
            End If
        End Using
    End Sub

    Private Sub TprPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TprPik.Click
        Dim LclPnt As Points.PickPoint
        Using MatDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            LclPnt = Points.SelectPoint("DS> Target Primary Point:", Nothing)
            If LclPnt.ValPik Then
                TarPri.Text = LclPnt.PntNam
                TarPri.Focus()
            End If
        End Using
    End Sub

    Private Sub TsePik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsePik.Click
        Dim LclPnt As Points.PickPoint
        Using MatDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            LclPnt = Points.SelectPoint("DS> Target Secondary Point:", Nothing)
            If LclPnt.ValPik Then
                TarSec.Text = LclPnt.PntNam
                TarSec.Focus()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Selects the whole entry on focus so a new value replaces the old one.
    ''' </summary>
    Private Sub MatPrc_GotFocus(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles SrcPri.GotFocus, SrcSec.GotFocus, _
                                                                     TarPri.GotFocus, TarSec.GotFocus
        CType(sender, TextBox).SelectAll()
    End Sub

    ''' <summary>
    ''' Two-point match: the source primary moves onto the target primary, and the scale is the
    ''' ratio of the target pair's separation to the source pair's.
    ''' </summary>
    Private Sub MatPrc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MatPrc.Click
        If SrcPri.Text.Length > 0 AndAlso SrcSec.Text.Length > 0 AndAlso TarPri.Text.Length > 0 AndAlso TarSec.Text.Length > 0 Then
            Dim ValBas As Boolean
            Dim LclDis1 As Double
            Dim LclDis2 As Double
            Dim TarIns As Point3d
            '
            OldBas = PointList.LocationOf(AllPts, SrcPri.Text)
            NewBas = PointList.LocationOf(AllPts, TarPri.Text)
            ' These locals hide the text box controls of the same names, so the boxes are read
            ' through Me.
            Dim SrcSec As Point3d = PointList.LocationOf(AllPts, Me.SrcSec.Text)
            Dim TarSec As Point3d = PointList.LocationOf(AllPts, Me.TarSec.Text)
            '
            LclDis1 = SupExtMath.Distance(NewBas, TarSec, False)
            LclDis2 = SupExtMath.Distance(OldBas, SrcSec, False)
            ' For example, source points 100 apart and target points 102 apart give UseScl 1.02;
            ' if the source points coincide the Double division gives infinity or NaN rather than
            ' an exception.
            UseScl = LclDis1 / LclDis2
            '
            TarIns = New Point3d
            ' Intersects the line from SrcSec through OldBas with the line from TarSec through
            ' NewBas; a result above 0 means the lines meet at TarIns.
            ValBas = SupExtMath.PntIntDirDir(SrcSec, OldBas, TarSec, NewBas, TarIns) > 0
            If ValBas Then
                ' The angle at the intersection between the rays to OldBas and NewBas is the turn
                ' from the source direction to the target direction.
                UseAng = SupExtMath.Angle3P(TarIns, OldBas, NewBas, True)
            Else
                ' Lines that do not meet give no rotation, only scale and shift.
                UseAng = 0
            End If
            '
            ShowFactors()
            CalcGrid()
            '
        End If
    End Sub

    ''' <summary>
    ''' Both translate pick buttons put a picked point's name in their text box.
    ''' </summary>
    Private Sub TrnRpk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrnRpk.Click
        Dim LclPnt As Points.PickPoint
        Using MatDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            LclPnt = Points.SelectPoint("DS> Reference Point:", Nothing)
            If LclPnt.ValPik Then
                TrnRef.Text = LclPnt.PntNam
                TrnRef.Focus()
            End If
        End Using
    End Sub

    Private Sub TrnTap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrnTap.Click
        Dim LclPnt As Points.PickPoint
        Using MatDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            LclPnt = Points.SelectPoint("DS> Target Point:", Nothing)
            If LclPnt.ValPik Then
                TrnTar.Text = LclPnt.PntNam
                TrnTar.Focus()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Moves every point by the vector from the reference to the target point, with no scale or
    ''' rotation.
    ''' </summary>
    Private Sub TrnPrc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrnPrc.Click
        If TrnRef.Text.Length > 0 AndAlso TrnTar.Text.Length > 0 Then
            '
            OldBas = PointList.LocationOf(AllPts, TrnRef.Text)
            NewBas = PointList.LocationOf(AllPts, TrnTar.Text)
            UseScl = 1
            UseAng = 0
            '
            ShowFactors()
            CalcGrid()
            '
        End If
    End Sub

    ''' <summary>
    ''' Each toolbar button passes the results grid to a different export routine; none of them
    ''' change point data.
    ''' </summary>
    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        GenDataGrid.SendToFile(ResGrd)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        GenDataGrid.Copy(ResGrd)
    End Sub

    Private Sub TbrBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SendToBrowser(ResGrd)
    End Sub

    Private Sub TbrMtx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrMtx.Click
        SupExtDataGrid.SendToMtext(ResGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SendToTable(ResGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(ResGrd, False)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(ResGrd, False)
    End Sub

#Region " Routines "

    ''' <summary>
    ''' For each group point, its azimuth and distance from OldBas are turned by UseAng, scaled by
    ''' UseScl and laid off from NewBas. For example, with translation only, OldBas (100,200) and
    ''' NewBas (110,205), a point at (130,240) is 50 from the base and lands at (140,245).
    ''' </summary>
    Private Sub CalcGrid()
        Dim LclRec As Integer
        Dim LclOfs As Double
        Dim LclNew As Point3d
        '
        ResGrd.Rows.Clear()
        ResGrd.Enabled = True
        ResGrd.SuspendLayout()
        ' Elevation difference between the bases, added to each point only when AdjElv is checked.
        LclOfs = NewBas.Z - OldBas.Z
        ProgressInit(ActEdt, "Calculating: ", GrpPts.Count)
        For Each LclSur As SurveyPoint In GrpPts
            Dim OldLoc As Point3d = LclSur.Location
            Dim OldPol As Double = SupExtMath.Azimuth(OldBas, OldLoc)
            Dim OldDis As Double = SupExtMath.Distance(OldBas, OldLoc, False)
            Dim NewPol As Double = OldPol + UseAng
            Dim NewDis As Double = OldDis * UseScl
            ' Z is then set explicitly below, from either the adjusted or the original elevation.
            LclNew = SupExtMath.PntPolar(NewBas, NewPol, NewDis, Double.MinValue)
            If AdjElv.Checked Then
                LclNew.SetElevAbsolute(OldLoc.Z + LclOfs)
            Else
                LclNew.SetElevAbsolute(OldLoc.Z)
            End If
            ' Movement columns give the horizontal azimuth and distance from the old location to
            ' the new one, plus the elevation change.
            Dim MovAzi As Double = SupExtMath.Azimuth(OldLoc, LclNew)
            Dim MovDis As Double = SupExtMath.Distance(OldLoc, LclNew, False)
            Dim MovElv As Double = LclNew.Z - OldLoc.Z
            ' Northing is Y and easting is X; Accept reads the new values back by column name, so
            ' the New columns must keep holding these results.
            LclRec = ResGrd.Rows.Add(LclSur.Point, OldLoc.Y, OldLoc.X, OldLoc.Z, _
                                     LclNew.Y, LclNew.X, LclNew.Z, _
                                     GenFormat.FmtDmsAng(MovAzi, 0), MovDis, MovElv)
            ' The ObjectId tag is the only link Accept uses from a row back to its point, and it
            ' stays with the row through the sort below.
            ResGrd.Rows.Item(LclRec).Tag = LclSur.ObjectId
            ProgressBump(ActEdt)
        Next
        ResGrd.AutoResizeColumns()
        ResGrd.CurrentCell = Nothing
        ResGrd.ResumeLayout()
        ' Sorts by the first column, the point name, in ascending order once every row is in.
        DotNetSupp.GenDataGrid.Sort(ResGrd, 0, "A")
        ProgressStop(ActEdt)
    End Sub

    ''' <summary>
    ''' Each option checkbox enables its own layout panel and process button; setting Checked in
    ''' Load raises this when a value changes.
    ''' </summary>
    Private Sub GrayUnused(ByVal sender As Object, ByVal e As System.EventArgs) Handles MatOpt.CheckedChanged, _
                                                                                        RotOpt.CheckedChanged, _
                                                                                        SclOpt.CheckedChanged, _
                                                                                        TrnOpt.CheckedChanged
        MatLyo.Enabled = MatOpt.Checked
        MatPrc.Enabled = MatOpt.Checked
        RotLyo.Enabled = RotOpt.Checked
        RotPrc.Enabled = RotOpt.Checked
        SclLyo.Enabled = SclOpt.Checked
        SclPrc.Enabled = SclOpt.Checked
        TrnLyo.Enabled = TrnOpt.Checked
        TrnPrc.Enabled = TrnOpt.Checked
    End Sub

    ''' <summary>
    ''' Shows both bases as northing (Y), easting (X) and elevation, their differences, the scale
    ''' and the rotation, each to four decimals.
    ''' </summary>
    Private Sub ShowFactors()
        FacOln.Text = OldBas.Y.ToString("0.0000")
        FacOle.Text = OldBas.X.ToString("0.0000")
        FacOlz.Text = OldBas.Z.ToString("0.0000")
        FacNen.Text = NewBas.Y.ToString("0.0000")
        FacNee.Text = NewBas.X.ToString("0.0000")
        FacNez.Text = NewBas.Z.ToString("0.0000")
        FacVer.Text = Format((NewBas.Y - OldBas.Y), "0.0000")
        FacHor.Text = Format((NewBas.X - OldBas.X), "0.0000")
        FacElv.Text = Format((NewBas.Z - OldBas.Z), "0.0000")
        FacScl.Text = Format(UseScl, "0.0000")
        FacRot.Text = Format(UseAng, "0.0000")
    End Sub

#End Region

End Class
