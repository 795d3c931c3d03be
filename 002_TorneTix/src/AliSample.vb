''' <summary>
''' A dialog samples an alignment at listed stations. At each station it builds a line across the
''' alignment, reaching SrcDis to each side, and intersects it with every checked related figure,
''' writing each figure's offset and elevation into the station grid. Choosing an alignment fills
''' AliGrd with its data and FigGrd with its figures, and BuildColumns then rebuilds the station
''' grid's columns. StaPrc fills LinLst and PntLst, and DrwLin and DrwPnt draw only from those
''' lists. Checking, clearing or reordering figures rebuilds the columns and disables both draw
''' buttons, so StaPrc must run again before drawing.
''' </summary>
Public Class AliSample

    ''' <summary>
    ''' The current alignment. BegSta turns a station into a distance along the alignment polyline,
    ''' and TotLen limits which generated stations are kept.
    ''' </summary>
    Private AliInf As New Alignments.AlignInfo
    ''' <summary>
    ''' Holds one cross line per station row from the last StaPrc run; DrwLin draws from it.
    ''' </summary>
    Private LinLst As New List(Of Segment)
    ''' <summary>
    ''' Holds one pipe-delimited record per figure hit, laid out as
    ''' name|X|Y|elevation|station|offset; DrwPnt reads the fields by these positions.
    ''' </summary>
    Private PntLst As New List(Of String)
    ''' <summary>
    ''' Serves as the registry subkey for the saved increment and search distance, and as the help
    ''' topic key.
    ''' </summary>
    Private ObjKey As String = "AliSmpFig"
    '
    Private Sub AddPrc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddPrc.Click
        '
        If AddBeg.Text.Length > 0 AndAlso AddEnd.Text.Length > 0 AndAlso AddInc.Text.Length > 0 Then
            ' Range mode needs begin, end and increment. A station is kept only while its distance
            ' from the alignment start is under TotLen. For example, begin 0, end 800 and step 50
            ' on an alignment with BegSta 0 and TotLen 620 add 13 rows (0 to 600).
            Dim TmpBeg As Double = DotNetSupp.GenStrings.ToDouble(AddBeg.Text)
            Dim TmpEnd As Double = DotNetSupp.GenStrings.ToDouble(AddEnd.Text)
            Dim TmpInc As Double = DotNetSupp.GenStrings.ToDouble(AddInc.Text)
            For Sta As Double = TmpBeg To TmpEnd Step TmpInc
                If Sta - AliInf.BegSta < AliInf.TotLen Then
                    ' Rows.Add inserts above the grid's trailing new-row placeholder, so the row
                    ' just added is at RowCount - 2.
                    StaGrd.Rows.Add()
                    For CelCnt As Integer = 1 To StaGrd.ColumnCount - 1
                        ' The figure columns start as empty strings rather than unset values.
                        StaGrd(CelCnt, StaGrd.RowCount - 2).Value = ""
                    Next
                    StaGrd(0, StaGrd.RowCount - 2).Value = Sta
                End If
            Next
            ' An ascending sort on the station column keeps the rows in station order whatever
            ' order they were added in.
            DotNetSupp.GenDataGrid.Sort(StaGrd, 0, "A")
            '
        ElseIf AddBeg.Text.Length > 0 AndAlso AddEnd.Text.Length = 0 Then
            ' With only a begin value, one station is added, and no TotLen check is made.
            StaGrd.Rows.Add()
            StaGrd(0, StaGrd.RowCount - 2).Value = DotNetSupp.GenStrings.ToDouble(AddBeg.Text)
            DotNetSupp.GenDataGrid.Sort(StaGrd, 0, "A")
            '
        Else
            ' Reached when begin is blank, or when begin and end are filled but the increment is
            ' blank.
            MsgBox("One or more fields are blank!", MsgBoxStyle.Exclamation, Me.Text)
        End If
        '
        StaGrd.CurrentCell = Nothing
        '
    End Sub
    Private Sub AliPik_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AliPik.Click
        '
        Dim EntOpt As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        ' Picking in the drawing is an alternative to choosing from the list. A cancelled prompt
        ' leaves everything unchanged.
        EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim EntRes As Autodesk.AutoCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOpt)
        If EntRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Dim AliOid As Autodesk.AutoCAD.DatabaseServices.ObjectId = EntRes.ObjectId
            Using SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' AliInf is replaced before the validity check, so a pick that yields no valid
                ' HorOid still overwrites the current alignment data.
                AliInf = Alignments.GetInfo(AliOid)
                If AliInf.HorOid.IsValid Then
                    AliLst.Text = AliInf.AliNam
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)
                End If
            End Using
        End If
        '
    End Sub
    ''' <summary>
    ''' Reloads AliInf by name and refills the data grid and the figure grid inside one transaction,
    ''' then rebuilds the station columns for the new figures.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        '
        Using SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            AliGrd.Rows.Clear()
            AliGrd.SuspendLayout()
            AliInf = Alignments.GetInfo(AliLst.Text)
            AliGrd.Rows.Add("Name:", AliInf.AliNam)
            AliGrd.Rows.Add("Site:", AliInf.AliSit)
            AliGrd.Rows.Add("BegSta:", AliInf.BegSta.ToString("N2"))
            AliGrd.Rows.Add("EndSta:", AliInf.EndSta.ToString("N2"))
            ' Length is EndSta minus BegSta; for example, 1000.00 to 1620.00 shows 620.00.
            AliGrd.Rows.Add("Length:", DotNetSupp.GenDouble.Subtract(AliInf.EndSta, AliInf.BegSta).ToString("N2"))
            AliGrd.Rows.Add("NumPts:", AliInf.NumPts.ToString)
            ' Northing comes from Y and easting from X, both here and in the extents rows below.
            AliGrd.Rows.Add("BegNor:", AliInf.BegPnt.Y.ToString("N2"))
            AliGrd.Rows.Add("BegEas:", AliInf.BegPnt.X.ToString("N2"))
            AliGrd.Rows.Add("EndNor:", AliInf.EndPnt.Y.ToString("N2"))
            AliGrd.Rows.Add("EndEas:", AliInf.EndPnt.X.ToString("N2"))
            AliGrd.Rows.Add("NorMin:", AliInf.ExtBox.MinPoint.Y.ToString("N2"))
            AliGrd.Rows.Add("NorMax:", AliInf.ExtBox.MaxPoint.Y.ToString("N2"))
            AliGrd.Rows.Add("EasMin:", AliInf.ExtBox.MinPoint.X.ToString("N2"))
            AliGrd.Rows.Add("EasMax:", AliInf.ExtBox.MaxPoint.X.ToString("N2"))
            AliGrd.Rows.Add("ElvMin:", AliInf.ExtBox.MinPoint.Z.ToString("N2"))
            AliGrd.Rows.Add("ElvMax:", AliInf.ExtBox.MaxPoint.Z.ToString("N2"))
            AliGrd.CurrentCell = Nothing
            AliGrd.ResumeLayout()
            FigGrd.Rows.Clear()
            Dim RelFig As New Dictionary(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId)(System.StringComparer.OrdinalIgnoreCase)
            RelFig = Alignments.RelatedFigures(AliInf.HorOid)
            For Each KeyPair As KeyValuePair(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId) In RelFig
                ' Each related figure starts checked. Its ObjectId goes in the row Tag, which
                ' StaPrc later uses to open the figure.
                Dim RowIdx As Integer = FigGrd.Rows.Add(True, KeyPair.Key)
                FigGrd.Rows(RowIdx).Tag = KeyPair.Value
            Next
            FigGrd.CurrentCell = Nothing
            ' Sorting by name before BuildColumns makes the column pairs follow alphabetical
            ' figure order.
            DotNetSupp.GenDataGrid.Sort(FigGrd, 1, "A")
            BuildColumns()
        End Using
        '
    End Sub
    Private Sub DrwLin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DrwLin.Click
        '
        If LinLst.Count > 0 Then
            ' All lines are added to model space inside one transaction. Without the Commit below,
            ' they would be discarded when the transaction is disposed.
            Using Tsc As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Using Btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    For Each Sgm As Segment In LinLst
                        SupExtBlockRec.AddLine(Btr, Sgm.BegPnt, Sgm.EndPnt)
                    Next
                End Using
                Tsc.Commit()
            End Using
            ' A redraw makes the new entities visible right away.
            SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)
            MsgBox("(" & LinLst.Count & ") Lines Drawn", MsgBoxStyle.Information, Me.Text)
        Else
            MsgBox("No Lines Defined ... Process List First", MsgBoxStyle.Exclamation, Me.Text)
        End If
        '
    End Sub
    Private Sub DrwPnt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DrwPnt.Click
        '
        If PntLst.Count > 0 Then
            ' Set when Points.Add returns fewer or more results than points were submitted.
            Dim Err As Boolean = False
            Dim sptLst As New List(Of SurveyPoint)
            Using Tsc As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim Btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                For Each Pnt As String In PntLst
                    ' Fields are 1 = X (easting), 2 = Y (northing), 3 = elevation, 4 = station and
                    ' 5 = offset. Field 0, the figure name, is not used here.
                    Dim Tmp As New List(Of String)(Pnt.Split("|"c))
                    Dim sptFig As New SurveyPoint
                    sptFig.Point = "<Auto>"
                    sptFig.Northing = DotNetSupp.GenStrings.ToDouble(Tmp(2))
                    sptFig.Easting = DotNetSupp.GenStrings.ToDouble(Tmp(1))
                    sptFig.Elevation = DotNetSupp.GenStrings.ToDouble(Tmp(3))
                    ' The description is the formatted station, a space, then the offset with two
                    ' decimals; for example, an offset of 12.3 ends in "12.30".
                    sptFig.RawDescription = DotNetSupp.GenFormat.FmtStation(DotNetSupp.GenStrings.ToDouble(Tmp(4)), 0) & " " & DotNetSupp.GenStrings.ToDouble(Tmp(5)).ToString("N2")
                    ' Points are placed on the drawing's current layer.
                    sptFig.Layer = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("CLAYER")
                    sptLst.Add(sptFig)
                Next
                ' Commit runs even when some points fail, so any points that were created are
                ' kept.
                Err = (Points.Add(sptLst, True, DotNetSupp.GenDateTime.DateTimeKey(Nothing)).Count <> sptLst.Count)
                Tsc.Commit()
                SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)
            End Using
            If Not Err Then
                MsgBox("(" & sptLst.Count & ") Points Drawn", MsgBoxStyle.Information, Me.Text)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Creating One or More Points !!!", True)
            End If
        Else
            MsgBox("No Points Defined ... Process List First", MsgBoxStyle.Exclamation, Me.Text)
        End If
        '
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "AddInc", AddInc.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "SrcDis", SrcDis.Text)
        '
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '
        If e.KeyCode = Keys.Escape Then
            ' This works from any control because Load sets KeyPreview.
            Me.Close()
        End If
        '
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            ' The form switches to dark colours when the editor reports a dark theme.
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        '
        If Not Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        '
        AddInc.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "AddInc", "100.0")
        ' "100.0" is used when no saved value exists.
        SrcDis.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "SrcDis", "100.0")
        '
        Using Tsc As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' A transaction is open while the alignment and surface names are read from the
            ' drawing.
            Dim AliLin As List(Of String) = Alignments.GetList()
            If AliLin.Count > 0 Then AliLst.Items.AddRange(AliLin.ToArray)
            ' "(Object)" at index 0 is the value StaPrc checks to take elevation from the figure
            ' itself. The other entries are surface names passed to Surfaces.ElevAtPoint.
            ElvSrc.Items.Add("(Object)")
            ElvSrc.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict))
            ElvSrc.SelectedIndex = 0
        End Using
        '
        If AliLst.Items.Count > 0 Then AliLst.SelectedIndex = 0
        ' This lets the form see Escape before the focused control handles it.
        KeyPreview = True
        '
        If Diagnostics.Debugger.IsAttached Then
            ' Under a debugger these test values replace the saved increment.
            AddBeg.Text = "0"
            AddEnd.Text = "800"
            AddInc.Text = "50"
        End If
        '
    End Sub
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        '
        ElvSrc.Width = Me.Width - 600.0
        '
    End Sub
    Private Sub StaCde_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaCde.Click
        DotNetSupp.GenDataGrid.ColumnDelete(StaGrd)
    End Sub
    Private Sub ObjClr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ObjClr.Click
        '
        For Ln As Integer = 0 To FigGrd.RowCount - 1
            FigGrd(0, Ln).Value = False
        Next
        '
    End Sub
    ''' <summary>
    ''' A checkbox edit stays uncommitted until focus leaves the cell. Committing it here makes the
    ''' new checked value visible to BuildColumns immediately.
    ''' </summary>
    Private Sub ObjGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FigGrd.CurrentCellDirtyStateChanged
        '
        If FigGrd.IsCurrentCellDirty() Then
            FigGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            BuildColumns()
        End If
        '
    End Sub
    Private Sub ObjMdn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ObjMdn.Click
        ' Rows are moved and the columns rebuilt so the column pairs follow the new figure order.
        DotNetSupp.GenDataGrid.MoveRowsDown(FigGrd)
        BuildColumns()
    End Sub
    Private Sub ObjMup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ObjMup.Click
        DotNetSupp.GenDataGrid.MoveRowsUp(FigGrd)
        BuildColumns()
    End Sub
    Private Sub ObjSet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ObjSet.Click
        For Ln As Integer = 0 To FigGrd.RowCount - 1
            ' Setting values in code does not raise the dirty-state event, so BuildColumns is
            ' called explicitly.
            FigGrd(0, Ln).Value = True
        Next
        BuildColumns()
    End Sub
    Private Sub StaAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaAdd.Click
        DotNetSupp.GenDataGrid.RowAdd(StaGrd)
    End Sub
    Private Sub StaCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaCpy.Click
        DotNetSupp.GenDataGrid.SendToClipboard(StaGrd)
    End Sub
    Private Sub StaDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaDel.Click
        DotNetSupp.GenDataGrid.RowDelete(StaGrd)
    End Sub
    Private Sub StaExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaExl.Click
        ' Exports the alignment data grid, not the station grid; StaExp, StaPrt and StaWrd do the
        ' same.
        DotNetSupp.GenDataGrid.SendToExcel(AliGrd, False)
    End Sub
    Private Sub StaExp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaExp.Click
        DotNetSupp.GenDataGrid.SendToFile(AliGrd)
    End Sub
    Private Sub StaLod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaLod.Click
        DotNetSupp.GenDataGrid.FileLoad(StaGrd, "Alignment Sample Data (*.asd)", "")
    End Sub
    Private Sub StaNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaNew.Click
        ' This disables drawing but leaves LinLst and PntLst as they were until the next StaPrc.
        StaGrd.Rows.Clear()
        DrwLin.Enabled = False
        DrwPnt.Enabled = False
    End Sub
    Private Sub StaPrc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaPrc.Click
        '
        If DotNetSupp.GenStrings.IsValid(AliLst.Text) Then
            If FigGrd.RowCount > 0 Then
                ' One row is only the new-row placeholder, so at least one real station is needed.
                If StaGrd.RowCount > 1 Then
                    ' Clearing both lists means the drawing buttons act only on this run's
                    ' results.
                    LinLst.Clear()
                    PntLst.Clear()
                    Dim SrcRad As Double = DotNetSupp.GenStrings.ToDouble(SrcDis.Text)
                    Using Tsc As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", StaGrd.RowCount - 2)
                        ' All stations are projected onto this polyline using distances measured
                        ' from its start.
                        Dim AliLin As Autodesk.AutoCAD.DatabaseServices.Polyline = Alignments.GetPolyLine(AliInf.HorOid)
                        For RowCnt As Integer = 0 To StaGrd.RowCount - 2
                            ' Station text such as "1+250.00" loses its "+" and becomes 1250. Text
                            ' that still isn't numeric fails the cast.
                            Dim StaDbl As Double = CType(StaGrd.Item("_Station", RowCnt).Value.ToString.Replace("+", ""), Double)
                            ' With a BegSta of 1000, station 1250 lies 250 units along the
                            ' polyline.
                            Dim StaPrj As Double = StaDbl - AliInf.BegSta
                            Dim BasPnt As Autodesk.AutoCAD.Geometry.Point3d = AliLin.GetPointAtDist(StaPrj)
                            '
                            ' generate perpendicular to figure line
                            '
                            Dim LinObj As New Autodesk.AutoCAD.DatabaseServices.Line
                            ' At the very start no point exists behind the station, so the
                            ' direction is taken 0.1 ahead. Elsewhere it is taken 0.1 behind,
                            ' which reverses the azimuth, so the +90 and +270 are swapped to keep
                            ' StartPoint on the same side.
                            If StaPrj = 0 Then
                                Dim Pnt1 As Autodesk.AutoCAD.Geometry.Point3d = AliLin.GetPointAtDist(StaPrj + 0.1)
                                LinObj.StartPoint = SupExtMath.PntPolar(BasPnt, SupExtMath.Azimuth(BasPnt, Pnt1) + 270.0, SrcRad, Double.MinValue)
                                LinObj.EndPoint = SupExtMath.PntPolar(BasPnt, SupExtMath.Azimuth(BasPnt, Pnt1) + 90.0, SrcRad, Double.MinValue)
                            Else
                                Dim Pnt1 As Autodesk.AutoCAD.Geometry.Point3d = AliLin.GetPointAtDist(StaPrj - 0.1)
                                LinObj.StartPoint = SupExtMath.PntPolar(BasPnt, SupExtMath.Azimuth(BasPnt, Pnt1) + 90.0, SrcRad, Double.MinValue)
                                LinObj.EndPoint = SupExtMath.PntPolar(BasPnt, SupExtMath.Azimuth(BasPnt, Pnt1) + 270.0, SrcRad, Double.MinValue)
                            End If
                            '
                            ' reset elevations
                            '
                            SupExtPoint3d.SetElevAbsolute(LinObj.StartPoint, 0)
                            SupExtPoint3d.SetElevAbsolute(LinObj.EndPoint, 0)
                            ' Each station row adds one segment whether or not any figure crosses
                            ' it.
                            Dim Sgm As New Segment
                            Sgm.BegPnt = LinObj.StartPoint
                            Sgm.EndPnt = LinObj.EndPoint
                            LinLst.Add(Sgm)
                            '
                            ' interate through figures
                            '
                            For FigCnt As Integer = 0 To FigGrd.RowCount - 1
                                ' Only checked figures are sampled. These are exactly the figures
                                ' that BuildColumns gave _name_Ofs and _name_Elv columns, so the
                                ' cell writes below find their columns.
                                If FigGrd(0, FigCnt).Value = True Then
                                    Dim FigNam As String = CType(FigGrd(1, FigCnt).Value, String)
                                    Dim FigOid As Autodesk.AutoCAD.DatabaseServices.ObjectId = CType(FigGrd.Rows(FigCnt).Tag, Autodesk.AutoCAD.DatabaseServices.ObjectId)
                                    Dim FigPnt As New Autodesk.AutoCAD.Geometry.Point3dCollection
                                    '
                                    ' get figure data
                                    '
                                    Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                    ' The figure's vertices and bulges are rebuilt as a flat
                                    ' polyline, so arcs are kept and the intersection is found in
                                    ' plan.
                                    Dim FigVer As List(Of Vertex3d) = GenFigures.GetData(FigEnt)
                                    Using FigLin As New Autodesk.AutoCAD.DatabaseServices.Polyline(FigVer.Count)
                                        For Ver As Integer = 0 To FigVer.Count - 1
                                            FigLin.AddVertexAt(Ver, SupExtPoint3d.To2D(FigVer(Ver).Point), FigVer(Ver).Bulge, 0, 0)
                                        Next
                                        ' OnBothOperands keeps only crossings that lie on both the
                                        ' figure and the finite cross line, so figures beyond
                                        ' SrcDis give no hit.
                                        FigLin.IntersectWith(LinObj, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands, FigPnt, IntPtr.Zero, IntPtr.Zero)
                                    End Using
                                    '
                                    ' define offset point
                                    '
                                    Dim OfsPnt As Autodesk.AutoCAD.Geometry.Point3d = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(FigPnt), BasPnt, SrcRad)
                                    If SupExtPoint3d.IsValid(OfsPnt) Then
                                        Dim Ofs As Double = SupExtMath.Distance(BasPnt, OfsPnt, False)
                                        Dim Elv As Double = 0
                                        If ElvSrc.Text = "(Object)" Then
                                            '
                                            ' define object elevation
                                            '
                                            Dim FigCrv As Autodesk.AutoCAD.DatabaseServices.Curve = FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                            Dim FlaCrv As Autodesk.AutoCAD.DatabaseServices.Curve = SupExtCurve.Flattened(FigCrv)
                                            Dim FigPrm As Double = FlaCrv.GetParameterAtPoint(OfsPnt)
                                            ' Rounding to 8 places and taking the absolute value
                                            ' turn tiny noise such as -1E-12 near the curve start
                                            ' into a usable parameter.
                                            FigPrm = Math.Abs(DotNetSupp.GenDouble.RoundTo(FigPrm, 8))
                                            Dim FigPnt3d As Autodesk.AutoCAD.Geometry.Point3d = FigCrv.GetPointAtParameter(FigPrm)
                                            Elv = FigPnt3d.Z
                                            FlaCrv.Dispose()
                                        Else
                                            '
                                            ' define surface elevation
                                            '
                                            Dim SrfElv As Double = Surfaces.ElevAtPoint(OfsPnt, ElvSrc.Text)
                                            ' A surface result at or below -32000 counts as no
                                            ' elevation, so Elv stays 0.
                                            If SrfElv > -32000 Then Elv = SrfElv
                                        End If
                                        '
                                        ' write to station grid
                                        '
                                        StaGrd.Item("_" & FigNam & "_Ofs", RowCnt).Value = Format(Ofs, "0.000")
                                        StaGrd.Item("_" & FigNam & "_Elv", RowCnt).Value = Format(Elv, "0.000")
                                        '
                                        ' assemble point list
                                        '
                                        PntLst.Add(FigNam & "|" & OfsPnt.X & "|" & OfsPnt.Y & "|" & Elv & "|" & StaDbl & "|" & Ofs)
                                    End If
                                End If
                            Next FigCnt
                            ' The cross line was never added to the database, so it is disposed
                            ' here.
                            LinObj.Dispose()
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next RowCnt
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        Tsc.Commit()
                    End Using
                    StaGrd.CurrentCell = Nothing
                    ' Drawing is enabled only after a complete run, since both lists now match the
                    ' grid.
                    DrwLin.Enabled = True
                    DrwPnt.Enabled = True
                Else
                    MsgBox("No Station Data Found", MsgBoxStyle.Exclamation, Me.Text)
                End If
            Else
                MsgBox("No Related Figures Found", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Alignment Not Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
        '
    End Sub
    Private Sub StaPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaPrt.Click
        SupExtDataGrid.SendToBrowser(AliGrd)
    End Sub
    Private Sub StaSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaSav.Click
        DotNetSupp.GenDataGrid.FileSave(StaGrd, "Alignment Sample Data (*.asd)")
    End Sub
    Private Sub StaWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaWrd.Click
        DotNetSupp.GenDataGrid.SendToWord(AliGrd, False)
    End Sub
    Private Sub StaGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles StaGrd.CellEndEdit
        '
        If e.ColumnIndex = 0 Then
            ' The typed station is stored as a Double so sorting is numeric. Non-numeric text
            ' throws here.
            StaGrd(0, StaGrd.CurrentCell.RowIndex).Value = CType(StaGrd(0, StaGrd.CurrentCell.RowIndex).Value, Double)
        End If
        '
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Columns are removed from last to first so the remaining indexes stay valid. Every column
    ''' except _Station goes, which also discards earlier results. Each checked figure then gets an
    ''' _name_Ofs and _name_Elv pair in FigGrd order; for example, EP and CL checked give _Station,
    ''' _EP_Ofs, _EP_Elv, _CL_Ofs and _CL_Elv.
    ''' </summary>
    Private Sub BuildColumns()
        '
        StaGrd.SuspendLayout()
        For ColIdx As Integer = StaGrd.ColumnCount - 1 To 0 Step -1
            If StaGrd.Columns(ColIdx).Name <> "_Station" Then StaGrd.Columns.Remove(StaGrd.Columns(ColIdx).Name)
        Next
        For RowCnt As Integer = 0 To FigGrd.RowCount - 1
            If FigGrd(0, RowCnt).Value = True Then
                Dim FigNam As String = CType(FigGrd(1, RowCnt).Value, String)
                StaGrd.Columns.Add("_" & FigNam & "_Ofs", FigNam & " Offset")
                StaGrd.Columns(StaGrd.ColumnCount - 1).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
                StaGrd.Columns.Add("_" & FigNam & "_Elv", FigNam & " Elevation")
                StaGrd.Columns(StaGrd.ColumnCount - 1).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
            End If
        Next
        StaGrd.ResumeLayout()
        '
        DrwLin.Enabled = False
        DrwPnt.Enabled = False
        '
    End Sub
End Class
