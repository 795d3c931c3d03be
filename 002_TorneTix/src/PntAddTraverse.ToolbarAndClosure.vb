Imports System.IO.Path
Imports System.Text.Encoding
Imports System.Windows.Forms.DataGridView

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp.GenDate
Imports DotNetSupp.GenFormat
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenDataGrid

Imports SupExtDataBase
Imports SupExtDwgEdit
Imports SupExtDataGrid
Imports SupExtMath


Partial Public Class PntAddTraverse
    Inherits System.Windows.Forms.Form

#Region "Tool Bar"
#Region "File"
    Private Sub TbrOpn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrOpn.Click

        'Get name of a file
        Dim FilNam As New OpenFileDialog
        FilNam.Filter = "All Supported Formats|*.drd;*.lup;*.prj;*.fbk;*.gsi;*.gts7;*.rw5;*.sdr" &
                        "|AASHTO SDMS Project (*.prj)|*.prj" &
                        "|Autodesk Fieldbook (*.fbk)|*.fbk" &
                        "|AlreMex Raw Data (*.drd)|*.drd" &
                        "|Leica GSI Raw File (*.gsi)|*.gsi" &
                        "|MinePro Loop File (*.lup)|*.lup" &
                        "|Sokkia SDR File (*.sdr)|*.sdr" &
                        "|Topcon FC-6/GTS-7 File (*.gts7)|*.gts7" &
                        "|Tripod Data Systems (*.rw5)|*.rw5"
        FilNam.Title = "Select Data Source"

        'Check if OK was pressed
        If FilNam.ShowDialog() = DialogResult.OK Then
            'Allow screen to update
            DotNetSupp.GenSystem.DoEvents()
            FileLoad(FilNam.FileName)

            'Store current file name
            CurFil = FilNam.FileName

            'Set window header
            Me.Text = FrmCap & " - [" & CurFil & "]"
        End If

        'Set focus to grid
        WrkGrd.Focus()

        'Deselect current cell
        WrkGrd.CurrentCell = Nothing
    End Sub

    Private Sub TbrNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        'Purpose: Clear grid so it is ready for work

        'Disable grid
        WrkGrd.Enabled = False

        'Clear WorkGrid
        WrkGrd.Rows.Clear()

        'Call Menu reaction
        MenuReact(Nothing, Nothing)

        'Set window header
        Me.Text = FrmCap

        'Disable grid
        WrkGrd.Enabled = False

        'Set focus to grid
        WrkGrd.Focus()

        'Clear current file name
        CurFil = ""
    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        'Allow only if grid has rows
        If WrkGrd.Rows.Count > 0 Then
            'Get name to save data file
            Dim NewFil As New SaveFileDialog
            NewFil.Filter = "AlreMex Raw Data (*.drd)|*.drd" &
                            "|Autodesk Uploadable File (COORDS ONLY)|*.auf" &
                            "|Carlson Survey/SurvCADD CRD (COORDS ONLY)|*.crd" &
                            "|Tripod Data Systems CR5 (COORDS ONLY)|*.cr5"
            NewFil.Title = "Create Data File"
            NewFil.FilterIndex = 0
            ' An existing file is overwritten without any prompt.
            NewFil.OverwritePrompt = False

            'Check if OK was pressed
            If NewFil.ShowDialog() = DialogResult.OK Then
                Dim SavFil As String, ExtNam As String, SavTyp As String

                'Get save file name and type
                SavFil = NewFil.FileName
                ExtNam = GetExtension(SavFil)
                ' E.g. "job.Drd" gives ".Drd", then "DRD". The check is case-insensitive, and
                ' every other extension goes to the coordinate writer.
                SavTyp = ExtNam.ToUpper.Replace(".", "")

                'Process save type
                Select Case SavTyp
                    Case "DRD"
                        ' Opened with append set to False, so an existing file is replaced.
                        Using NEW_FIL As New System.IO.StreamWriter(SavFil, False, [Default])
                            Dim I As Integer, J As Integer, RecOut As String

                            'Write heading
                            NEW_FIL.WriteLine("AlreMex RawData 1.0")

                            'Write out number of lines to follow
                            NEW_FIL.WriteLine(Format(WrkGrd.Rows.Count - 1))

                            'Write out data
                            For I = 0 To WrkGrd.Rows.Count - 2
                                RecOut = ""
                                For J = 0 To WrkGrd.Columns.Count - 1
                                    ' Fields are separated by "¦" with none before the first. A
                                    ' checked box writes as "True", and an empty cell writes as an
                                    ' empty field.
                                    RecOut &= IIf(J = 0, "", "¦") & Trim(WrkGrd.Item(J, I).Value)
                                Next

                                'Write current line
                                NEW_FIL.WriteLine(RecOut)
                            Next

                            'Close file
                            NEW_FIL.Close()
                        End Using

                        'Set file name
                        CurFil = SavFil

                        'Set window header
                        Me.Text = FrmCap & " - [" & CurFil & "]"

                    ' Coordinate exports keep only the store point, coordinates and description of
                    ' each row.
                    Case Else
                        'Create pointlist
                        Dim PntLst As New List(Of SurveyPoint), NewPnt As SurveyPoint
                        Dim I As Integer

                        'Add points
                        For I = 0 To WrkGrd.Rows.Count - 2
                            'Create and load new point
                            NewPnt = New SurveyPoint
                            NewPnt.Point = WrkGrd.Item("StoPnt", I).Value
                            NewPnt.Northing = WrkGrd.Item("RawNor", I).Value
                            NewPnt.Easting = WrkGrd.Item("RawEas", I).Value
                            NewPnt.Elevation = WrkGrd.Item("RawElv", I).Value
                            NewPnt.RawDescription = WrkGrd.Item("PntDes", I).Value
                            NewPnt.FullDescription = WrkGrd.Item("PntDes", I).Value

                            'Add point to list
                            PntLst.Add(NewPnt)
                        Next

                        'Write list to target file
                        If Not PntFileWrite(SavFil, PntLst) Then MsgBox("Error Writing File", MsgBoxStyle.Exclamation, FrmCap)
                End Select
            End If
        End If

        'Set focus to grid
        WrkGrd.Focus()
    End Sub
#End Region
#Region "Edit"
    Private Sub TbrCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCut.Click
        Cut(WrkGrd)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        GenDataGrid.Copy(WrkGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SendToExcel(WrkGrd, False)
    End Sub

    Private Sub TbrHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrPst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPst.Click
        Paste(WrkGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SendToTable(WrkGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SendToWord(WrkGrd, False)
    End Sub
#End Region
#End Region

    Private Sub WrkGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WrkGrd.CurrentCellDirtyStateChanged
        'Need to push changes to Database as soon as possible
        If WrkGrd.IsCurrentCellDirty Then WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub WrkGrd_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles WrkGrd.DefaultValuesNeeded
        ' New rows start with the record toggle checked.
        e.Row.Cells("RecTog").Value = True
    End Sub

    Private Sub WrkGrd_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles WrkGrd.RowValidating
        'Process coordinates if required
        If PrcEnt.Checked AndAlso WrkGrd.Enabled Then CoordCalc(e.RowIndex + 1)
    End Sub

    Private Sub CloAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloAdd.Click
        DotNetSupp.GenDataGrid.RowAdd(CloGrd)
    End Sub

    Private Sub CloCal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloCal.Click
        'Purpose: Run Closure Calculations
        'Variables: 
        '       Beginning Point Location
        '       Ending Point Location
        '       Compare Point Location
        '       Natural distance
        '       Closure ratio
        '       Grid distance
        '       Departure sum
        'Variables to use
        Dim BegLoc As Point3d, EndLoc As Point3d, CmpLoc As Point3d
        Dim DisNat As Double, CloRst As Double, DisGrd As Double, DepSum As Double

        'Summary:
        '       3 points are to be given to calculate the closure conditions and then update the fields properly
        'Required:
        '       Compute northing, easting and elevation differences and corresponding traverse ratio

        'Confirm user has specified needed values
        If BegNum.Text.Length > 0 Then
            If EndNum.Text.Length > 0 Then
                If CmpNum.Text.Length > 0 Then
                    'Start points
                    For I = 0 To CloGrd.RowCount - 2
                        CmpLoc = TrvPts.LocationOf(CloGrd.Item(0, I).Value)

                        'Get grid distance
                        If I > 0 Then
                            'Distances
                            DisGrd += Distance(BegLoc, CmpLoc, False)
                            CloRst += Math.Abs(CmpLoc.Y - BegLoc.Y)
                            DepSum += Math.Abs(CmpLoc.X - BegLoc.X)
                        End If

                        'Save location for distance check
                        BegLoc = CmpLoc
                    Next

                    'Find begin, end and compare locations
                    BegLoc = TrvPts.LocationOf(BegNum.Text)
                    EndLoc = TrvPts.LocationOf(EndNum.Text)
                    CmpLoc = TrvPts.LocationOf(CmpNum.Text)

                    'Calculate results
                    CloNor.Text = Format(EndLoc.Y - CmpLoc.Y, FormatStr(6, False))
                    CloEas.Text = Format(EndLoc.X - CmpLoc.X, FormatStr(6, False))
                    CloElv.Text = Format(EndLoc.Z - CmpLoc.Z, FormatStr(6, False))
                    CloAzi.Text = FmtDmsAng(Azimuth(EndLoc, CmpLoc), 0)
                    CloErr.Text = Format(Distance(EndLoc, CmpLoc, False), FormatStr(6, False))
                    CloDis.Text = Format(DisGrd, FormatStr(3, False))

                    'Find natural distance
                    DisNat = Distance(EndLoc, CmpLoc, False)

                    'Calculate ratios
                    If DisNat > 0 Then
                        'Compute ratio
                        CloRst = DisGrd / DisNat

                        'If large value or error set text as required
                        If CloRst > 1000000.0 Then
                            CloRat.Text = "1/1,000,000+"
                        Else
                            CloRat.Text = "1/" & Format(CloRst, "#,###,###")
                        End If
                    Else
                        ' The end point coincides with the compare point, so there is no misclosure
                        ' to divide by.
                        CloRat.Text = "1/Infinity"
                    End If

                    'Angle
                    If IsValid(EndFor.Text) And IsValid(CmpFor.Text) Then
                        'Calculate azimuth of 3 points
                        Dim Azi As Double, AziPrv As Double, AziDif As Double
                        Dim Loc0 As Point3d, Loc1 As Point3d, Loc2 As Point3d, Loc3 As Point3d

                        'Calculate locations
                        Loc0 = TrvPts.LocationOf(EndNum.Text)
                        Loc1 = TrvPts.LocationOf(EndFor.Text)
                        AziPrv = Azimuth(Loc0, Loc1)
                        Loc2 = TrvPts.LocationOf(CmpNum.Text)
                        Loc3 = TrvPts.LocationOf(CmpFor.Text)
                        Azi = Azimuth(Loc2, Loc3)

                        'Calculate difference
                        AziDif = Azi - AziPrv

                        'Post results
                        CloAng.Text = FmtDmsAng(AziDif, 0)
                    End If
                Else
                    MsgBox("Compare Number not Specified", MsgBoxStyle.Exclamation, FrmCap)
                End If
            Else
                MsgBox("Ending Number not Specified", MsgBoxStyle.Exclamation, FrmCap)
            End If
        Else
            MsgBox("Begin Number not Specified", MsgBoxStyle.Exclamation, FrmCap)
        End If
    End Sub

    Private Sub CloClr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloClr.Click
        'Clear rows
        CloGrd.Rows.Clear()

        'CLear Closure
        ClosureClear()
    End Sub

    Private Sub CloDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloDel.Click
        RowDelete(CloGrd)
    End Sub

    Private Sub CloIns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloIns.Click
        RowInsert(CloGrd)
    End Sub

    Private Sub CloLup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloLup.Click
        'Purpose: Loop through WorkGrid for traverse points
        'Variables:
        Dim BegNdx As Integer, CmpNdx As Integer, EndNdx As Integer
        Dim ErrMsg As String = ""

        'Clear grid and closure values
        CloClr_Click(Nothing, Nothing)

        'Locate indicies
        BegNdx = TrvPts.IndexOf(BegNum.Text)
        EndNdx = TrvPts.IndexOf(EndNum.Text)
        CmpNdx = TrvPts.IndexOf(CmpNum.Text)

        'Check for errors
        If BegNdx = -1 Then ErrMsg &= "Beginning Point Not Found!" & vbCrLf
        If EndNdx = -1 Then ErrMsg &= "Ending Point Not Found!" & vbCrLf
        If CmpNdx = -1 Then ErrMsg &= "Compare Point Not Found!" & vbCrLf

        'Check if error message 
        If ErrMsg = "" Then
            'Variables
            Dim ShtCod As String
            Dim StoPnt As String

            'Add start point of traverse
            CloGrd.Rows.Add(BegNum.Text)

            'Add all traverse points
            For I = 0 To WrkGrd.RowCount - 2
                'store values
                ShtCod = WrkGrd.Item("ShtCod", I).FormattedValue
                StoPnt = WrkGrd.Item("StoPnt", I).FormattedValue

                'Check if traverse shot
                If ShtCod = "TR" AndAlso StoPnt <> BegNum.Text AndAlso StoPnt <> EndFor.Text Then CloGrd.Rows.Add(StoPnt)
            Next
        Else
            ErrMsg &= vbCrLf
            ErrMsg &= "Confirm Coordinates are Calculated!"
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, FrmCap)
        End If
    End Sub

    Private Sub ClosureClear()
        'Purpose: Clear closure values
        'Variables: None

        'Initialize closure calculations    
        CloNor.Text = ""
        CloEas.Text = ""
        CloElv.Text = ""
        CloAzi.Text = ""
        CloRat.Text = ""
        CloErr.Text = ""
        CloDis.Text = ""
        CloAng.Text = ""
    End Sub

    Private Sub PltBeg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PltBeg.Click
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AcBlkTblRcd As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            'Add points
            Dim RetLst As List(Of SurveyPoint) = Points.GetAll
            ' Works on a new list, so adding points never grows the list returned by GetAll.
            Dim PtsTmp As New List(Of SurveyPoint)(RetLst)

            'Add new points
            For I = 0 To WrkGrd.RowCount - 2
                Dim ShtCod As String = WrkGrd.Item("ShtCod", I).FormattedValue
                Dim StoPnt As String = WrkGrd.Item("StoPnt", I).FormattedValue

                'Find values index
                Dim PntNdx As Integer = PtsTmp.IndexOf(StoPnt)

                If PntNdx = -1 Then
                    'Create point
                    Dim NewPnt As New SurveyPoint
                    NewPnt.Point = WrkGrd.Item("StoPnt", I).FormattedValue
                    NewPnt.Northing = Val(WrkGrd.Item("RawNor", I).FormattedValue)
                    NewPnt.Easting = Val(WrkGrd.Item("RawEas", I).Value)
                    NewPnt.Elevation = Val(WrkGrd.Item("RawElv", I).Value)
                    NewPnt.RawDescription = WrkGrd.Item("PntDes", I).FormattedValue
                    NewPnt.FullDescription = WrkGrd.Item("PntDes", I).FormattedValue
                    ' Only points whose northing and easting sum to a nonzero value are added. Val
                    ' gives 0 for blank text, so rows without coordinates are dropped, and so is a
                    ' point such as N 100, E -100.
                    If Math.Abs(NewPnt.Northing + NewPnt.Easting) <> 0 Then PtsTmp.Add(NewPnt)
                Else
                    'Find point
                    Dim NewPnt As SurveyPoint = PtsTmp.Item(PntNdx)
                    NewPnt.Northing = Val(WrkGrd.Item("RawNor", I).FormattedValue)
                    NewPnt.Easting = Val(WrkGrd.Item("RawEas", I).Value)
                    NewPnt.Elevation = Val(WrkGrd.Item("RawElv", I).Value)
                    NewPnt.RawDescription = WrkGrd.Item("PntDes", I).FormattedValue
                    NewPnt.FullDescription = WrkGrd.Item("PntDes", I).FormattedValue
                    'Replace point
                    PtsTmp.Item(PntNdx) = NewPnt
                End If

                'Update progress meter
                PntPro.Value = (I / Math.Max(1, WrkGrd.RowCount - 2)) * 100
            Next

            'Add to database
            Points.Add(PtsTmp, True, "")

            'Get updated list of points
            Dim PntLst As List(Of SurveyPoint) = Points.GetAll

            'Create and add lines if required
            For I = 0 To WrkGrd.RowCount - 2
                'Check if needed
                Dim DrwFlg As Boolean = True

                'Check what kind of shot this is
                Dim LayNam As String = "0"
                Dim ShtCod As String = WrkGrd.Item("ShtCod", I).FormattedValue
                Dim OccPnt As String = WrkGrd.Item("OccPnt", I).FormattedValue
                Dim StoPnt As String = WrkGrd.Item("StoPnt", I).FormattedValue

                'Check type
                Select Case ShtCod
                    Case "TR"
                        If Not PltTrl.Checked Then
                            DrwFlg = False
                        Else
                            LayNam = PltTl1.Text
                        End If
                    Case "SS"
                        If Not PltSsl.Checked Then
                            DrwFlg = False
                        Else
                            LayNam = PltSl1.Text
                        End If
                End Select

                'Check if drawing requested and occpnt and stopnt not blank
                If DrwFlg AndAlso OccPnt.Length > 0 AndAlso StoPnt.Length > 0 Then
                    'Find occupy and store point locations
                    Dim LocOcc As Point3d = PntLst.LocationOf(OccPnt)
                    Dim LocSto As Point3d = PntLst.LocationOf(StoPnt)

                    'Create collection with points
                    Dim PntCol As New Point3dCollection
                    PntCol.Add(LocOcc)
                    PntCol.Add(LocSto)

                    'Create linear feature
                    Using NewLin As New Polyline3d(Poly3dType.SimplePoly, PntCol, False)
                        'Set properties
                        NewLin.SetDatabaseDefaults()
                        NewLin.LayerId = LayerAdd(ActDbs, LayNam, -1)

                        'Add feature
                        AcBlkTblRcd.AppendEntity(NewLin)
                        Trans.AddNewlyCreatedDBObject(NewLin, True)
                    End Using
                End If

                'Update progress meter
                LinPro.Value = (I / Math.Max(1, WrkGrd.RowCount - 2)) * 100
            Next

            'Commit changes
            Trans.Commit()
        End Using
    End Sub

    Private Sub AddRecord(ByVal TG As String, ByVal OP As String, ByVal PC As String,
                          ByVal AT As String, ByVal BP As String, ByVal HA As String,
                          ByVal VA As String, ByVal SD As String, ByVal HI As String,
                          ByVal HR As String, ByVal PT As String, ByVal NC As String,
                          ByVal EC As String, ByVal EL As String, ByVal DE As String)
        'Add a record to the grid
        WrkGrd.Rows.Add(IIf(TG = "T", True, False), OP, PC, AT, BP, HA, VA, SD, HI, HR, PT, NC, EC, EL, "", "", "", DE)
    End Sub
End Class
